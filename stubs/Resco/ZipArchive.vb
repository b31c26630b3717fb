' Stands in for Resco.IO.ZipArchive (Resco MobileForms Toolkit): hands on to
' System.IO.Compression.ZipArchive.

Imports System.IO
Imports System.IO.Compression

Namespace Resco.IO

    Public Enum ZipArchiveMode
        Open
        Create
    End Enum

    ''' <summary>
    ''' A zip file on disk. Paths may use "\" (the handheld's separator); "\" alone is the root of the
    ''' archive.
    ''' </summary>
    Public Class ZipArchive

        Private ReadOnly m_stream As FileStream
        Private ReadOnly m_zip As System.IO.Compression.ZipArchive

        ''' <summary>
        ''' Open reads and updates an existing archive; Create makes a new one.
        ''' </summary>
        Public Sub New(ByVal path As String, ByVal mode As ZipArchiveMode, ByVal share As FileShare)
            If mode = ZipArchiveMode.Create Then
                m_stream = New FileStream(Local(path), FileMode.Create, FileAccess.ReadWrite, share)
                m_zip = New System.IO.Compression.ZipArchive(m_stream, System.IO.Compression.ZipArchiveMode.Create)
            Else
                m_stream = New FileStream(Local(path), FileMode.Open, FileAccess.ReadWrite, share)
                m_zip = New System.IO.Compression.ZipArchive(m_stream, System.IO.Compression.ZipArchiveMode.Update)
            End If
        End Sub

        Private Shared Function Local(ByVal path As String) As String
            Return path.Replace("\"c, System.IO.Path.DirectorySeparatorChar)
        End Function

        ''' <summary>
        ''' The entry-name prefix of an archive folder: "" for the root, else "folder/".
        ''' </summary>
        Private Shared Function Prefix(ByVal archivePath As String) As String
            Dim p As String = archivePath.Replace("\"c, "/"c).Trim("/"c)
            Return If(p = "", "", p & "/")
        End Function

        ''' <summary>
        ''' Stores the files of sourceFolder (with its subfolders when recurse) under archivePath,
        ''' replacing entries of the same name. The last argument is not used.
        ''' </summary>
        Public Sub Add(ByVal sourceFolder As String, ByVal archivePath As String, ByVal recurse As Boolean, ByVal x As Object)
            Dim root As String = Local(sourceFolder).TrimEnd(System.IO.Path.DirectorySeparatorChar)
            Dim opt As SearchOption = If(recurse, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)
            For Each file As String In Directory.GetFiles(root, "*", opt)
                Dim name As String = Prefix(archivePath) & file.Substring(root.Length + 1).Replace(System.IO.Path.DirectorySeparatorChar, "/"c)
                If m_zip.Mode = System.IO.Compression.ZipArchiveMode.Update Then
                    Dim old As ZipArchiveEntry = m_zip.GetEntry(name)
                    If old IsNot Nothing Then old.Delete()
                End If
                m_zip.CreateEntryFromFile(file, name)
            Next
        End Sub

        ''' <summary>
        ''' Writes every file stored under archivePath into destFolder, keeping subfolders and
        ''' overwriting files that exist. The last argument is not used.
        ''' </summary>
        Public Sub Extract(ByVal archivePath As String, ByVal destFolder As String, ByVal x As Object)
            Dim pre As String = Prefix(archivePath)
            Dim dest As String = Local(destFolder)
            For Each entry As ZipArchiveEntry In m_zip.Entries
                If Not entry.FullName.StartsWith(pre) OrElse entry.FullName.EndsWith("/") Then Continue For
                Dim target As String = System.IO.Path.Combine(dest, entry.FullName.Substring(pre.Length).Replace("/"c, System.IO.Path.DirectorySeparatorChar))
                Directory.CreateDirectory(System.IO.Path.GetDirectoryName(target))
                entry.ExtractToFile(target, True)
            Next
        End Sub

        Public Sub Close()
            m_zip.Dispose()
            m_stream.Dispose()
        End Sub

    End Class

End Namespace

Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Collections

''' <summary>
''' Declares no fields, so each call is independent of earlier ones.
''' </summary>
Public Class int_pW_Helper

    Public Enum Platform
        Unknown = -1
        PocketPC2000 = 0
        PocketPC2002 = 1
        PocketPC2003 = 2
    End Enum

    Public Enum PWGENTYPE
        NUMERIC = 0
        ALPHABETICUPPER = 1
        ALPHABETICLOWER = 2
        ALPHABETICMIXED = 3
        ALPHANUMERICUPPER = 4
        ALPHANUMERICLOWER = 5
        ALPHANUMERICMIXED = 6
    End Enum

#Region "API Declarations"

#Region "coredll"

    Private Const SPI_GETPLATFORMTYPE As Integer = &H101
    Private Declare Function SystemParametersInfo Lib "coredll.dll" Alias "SystemParametersInfo" (ByVal uiAction As Integer, ByVal uiParam As Integer, ByVal pvParam As String, ByVal fWinIni As Integer) As Integer
    Private Declare Function CreateProcess Lib "coredll.dll" (ByVal pszImageName As String, ByVal pszCmdLine As String, ByVal psaProcess As IntPtr, ByVal psaThread As IntPtr, ByVal fInheritHandles As Boolean, ByVal fdwCreate As Int32, ByVal pvEnvironment As IntPtr, ByVal pszCurDir As IntPtr, ByVal psiStartInfo As IntPtr, ByVal pProcInfo As IntPtr) As Integer

    Private Const PROV_RSA_FULL As Integer = 1
    Private Const CRYPT_VERIFYCONTEXT As Integer = &HF0000000
    Private Declare Function CryptAcquireContext Lib "coredll.dll" (ByRef phProv As IntPtr, ByVal pszContainer As IntPtr, ByVal pszProvider As IntPtr, ByVal dwProvType As Integer, ByVal dwFlags As Integer) As Boolean
    Private Declare Function CryptGenRandom Lib "coredll.dll" (ByVal hProv As IntPtr, ByVal dwLen As Integer, ByVal pbBuffer As Byte()) As Boolean
    Private Declare Function CryptReleaseContext Lib "coredll.dll" (ByVal hProv As IntPtr, ByVal dwFlags As Integer) As Boolean
#End Region

#End Region

#Region "Functions"

    ''' <summary>
    ''' Reads the platform name via SPI_GETPLATFORMTYPE and combines it with the OS major version:
    ''' major 3 gives PocketPC2002 for the name "PocketPC" and PocketPC2000 for any other name,
    ''' major 4 gives PocketPC2003 only for "PocketPC", and every other case, including a failed
    ''' call, gives Unknown.
    ''' </summary>
    Public Function GetPlatform() As Platform
        ' The space-filled string acts as the output buffer; its length is passed as the buffer
        ' size.
        Dim strBuff As String = "                                   "
        Dim strPlatform As String = String.Empty
        Dim oSys As System.OperatingSystem = Environment.OSVersion
        Dim PTSize As Integer = SystemParametersInfo(SPI_GETPLATFORMTYPE, strBuff.Length, strBuff, 0)

        If PTSize Then
            ' The API writes a null-terminated name, so only the text before the first Chr(0) is
            ' kept, e.g. "PocketPC" from "PocketPC" followed by a null and leftover spaces.
            strPlatform = strBuff.Substring(0, strBuff.IndexOf(Chr(0)))
            If oSys.Version.Major = 3 Then
                If (strPlatform = "PocketPC") Then
                    Return Platform.PocketPC2002
                Else
                    Return Platform.PocketPC2000
                End If
            ElseIf oSys.Version.Major = 4 Then
                If (strPlatform = "PocketPC") Then
                    Return Platform.PocketPC2003
                Else
                    Return Platform.Unknown
                End If
            End If
        End If
        Return Platform.Unknown
    End Function

    ''' <summary>
    ''' Starts the executable with Parameters as its command line and does not wait for it; False
    ''' means CreateProcess returned 0 or the call threw.
    ''' </summary>
    Public Function Execute(ByVal Executable As String, Optional ByVal Parameters As String = "") As Boolean
        Try
            If CreateProcess(Executable, Parameters, IntPtr.Zero, IntPtr.Zero, False, 0, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero) = 0 Then Return False
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lists root folders that carry both the Directory and Temporary attributes, preceded by "\My
    ''' Documents" when AddPersonalFolder is True.
    ''' </summary>
    Public Function FindStorageCards(Optional ByVal AddPersonalFolder As Boolean = False) As String()
        Dim dirRoot As New DirectoryInfo("\")
        Dim sysObject As FileSystemInfo
        Dim fsiArray As FileSystemInfo()
        Dim lstDirList As New ArrayList
        Dim attrDirectory As FileAttributes = FileAttributes.Directory Or FileAttributes.Temporary
        Dim lngTopBound As Integer
        Dim lngCounter As Integer
        Dim strDirList() As String

        If AddPersonalFolder = True Then
            lstDirList.Add("\My Documents")
        End If

        fsiArray = dirRoot.GetFileSystemInfos()
        For Each sysObject In fsiArray
            ' Both bits must be set: a folder with only Directory fails the mask test.
            If (sysObject.Attributes And attrDirectory) = attrDirectory Then
                lstDirList.Add(sysObject.FullName)
            End If
        Next

        lngTopBound = lstDirList.Count - 1
        ' With no entries lngTopBound is -1 and ReDim makes a zero-length array, so callers never
        ' get Nothing.
        ReDim strDirList(lngTopBound)
        For lngCounter = 0 To lngTopBound
            strDirList(lngCounter) = CType(lstDirList(lngCounter), String)
        Next

        Return strDirList
    End Function

    ''' <summary>
    ''' Returns only file names, without path, matching "*." &amp; Extension, e.g. "ico" gives names
    ''' such as "a.ico"; a missing folder gives a zero-length array.
    ''' </summary>
    Public Function FindFilesInFolder(ByVal Path As String, ByVal Extension As String) As String()
        Dim dirRoot As New DirectoryInfo(Path)
        Dim fsiFile As FileInfo
        Dim lstFiles As New ArrayList
        Dim lngTopBound As Integer
        Dim lngCounter As Integer
        Dim strFiles() As String

        If dirRoot.Exists Then
            For Each fsiFile In dirRoot.GetFiles("*." & Extension)
                lstFiles.Add(fsiFile.Name)
            Next
        End If

        lngTopBound = lstFiles.Count - 1
        ReDim strFiles(lngTopBound)
        For lngCounter = 0 To lngTopBound
            strFiles(lngCounter) = lstFiles.Item(lngCounter).ToString
        Next

        Return strFiles
    End Function

    ''' <summary>
    ''' Fills a new ImageList and a new name-to-index Hashtable, both handed back ByRef and
    ''' replacing whatever the caller passed, and returns the display names in image order. The
    ''' optional Standard image takes index 0, then each .ico file in the app's icons folder is
    ''' added at 16x16.
    ''' </summary>
    Friend Function LoadIcons(ByRef Images As ImageList, Optional ByVal Standard As Image = Nothing, Optional ByRef Icons As Hashtable = Nothing) As String()

        Images = New ImageList
        Dim IconList As New ArrayList
        Icons = New Hashtable
        Dim IconCounter As Integer = 0

        If Not Standard Is Nothing Then
            Images.Images.Add(Standard)
            IconList.Add(intLT.getMessage("lblStandard"))
            Icons.Add(intLT.getMessage("lblStandard"), IconCounter)
            IconCounter = 1
        End If

        ' The folder is created if absent so the listing below reads an existing, possibly empty,
        ' folder.
        If Not Directory.Exists(strAppPath & "\icons") Then Directory.CreateDirectory(strAppPath & "\icons")


        ' now check the icons directory of the app
        Dim strItem As String
        Dim lngTopBound As Integer
        Dim lngCounter As Integer
        Dim strIconList() As String
        For Each strItem In FindFilesInFolder(strAppPath & "\icons", "ico")
            ' Any exception for a file is swallowed and the loop moves on; IconCounter advances
            ' only after every step for that file succeeds.
            Try
                Using srIcon As New StreamReader(strAppPath & "\icons\" & strItem)
                    Images.Images.Add(New Icon(srIcon.BaseStream, 16, 16))
                End Using
                ' The name drops ".ico", so "home.ico" is listed and keyed as "home".
                IconList.Add(strItem.Replace(".ico", ""))
                Icons.Add(strItem.Replace(".ico", ""), IconCounter)
                IconCounter += 1
            Catch ex As Exception
            End Try
        Next

        lngTopBound = IconList.Count - 1
        ReDim strIconList(lngTopBound)
        For lngCounter = 0 To lngTopBound
            strIconList(lngCounter) = CType(IconList(lngCounter), String)
        Next

        Return strIconList
    End Function

    ''' <summary>
    ''' Returns a value in [MinValue, MaxValue). With a provider handle it takes four bytes from
    ''' CryptGenRandom, clears the sign bit and reduces modulo the range size; e.g. 1000 with range
    ''' 48 to 58 gives 48 + 1000 Mod 10 = 48. With no handle or a failed call it falls back to
    ''' R.Next with the same bounds.
    ''' </summary>
    Private Function NextRandom(ByVal R As Random, ByVal hProv As IntPtr, ByVal MinValue As Integer, ByVal MaxValue As Integer) As Integer
        Dim bytes(3) As Byte
        If Not hProv.Equals(IntPtr.Zero) AndAlso CryptGenRandom(hProv, bytes.Length, bytes) Then
            Return MinValue + ((BitConverter.ToInt32(bytes, 0) And &H7FFFFFFF) Mod (MaxValue - MinValue))
        End If
        Return R.Next(MinValue, MaxValue)
    End Function

    ''' <summary>
    ''' Builds a password of exactly Length characters (empty when Length is 0 or less) from the
    ''' character class chosen by Type, using CryptGenRandom when a context can be acquired and
    ''' System.Random otherwise.
    ''' </summary>
    Public Function PWGen(ByVal Length As Integer, ByVal Type As PWGENTYPE) As String
        Dim Result As String = ""
        Dim R As New Random
        Dim hProv As IntPtr = IntPtr.Zero
        Dim intchar As Integer
        Dim c As Integer = 0

        ' The wait cursor is reset to the default only after the loop and cleanup finish.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' A failed acquire leaves hProv zero, which tells NextRandom to use the Random fallback.
        If Not CryptAcquireContext(hProv, IntPtr.Zero, IntPtr.Zero, PROV_RSA_FULL, CRYPT_VERIFYCONTEXT) Then
            hProv = IntPtr.Zero
        End If

        Try
            While c < Length
                Select Case Type
                    ' Single classes draw directly from one ASCII range, such as 48..57 for
                    ' '0'..'9'; mixed classes draw from a wider span and reject codes in the gaps,
                    ' so c advances only on accepted characters.
                    Case PWGENTYPE.NUMERIC

                        ' Zuhören bei : alle Zahlen
                        intchar = NextRandom(R, hProv, 48, 58)
                        Result &= Chr(intchar).ToString
                        c += 1
                    Case PWGENTYPE.ALPHABETICUPPER
                        intchar = NextRandom(R, hProv, 65, 91)
                        Result &= Chr(intchar).ToString
                        c += 1
                    Case PWGENTYPE.ALPHABETICLOWER
                        ' Zuhören bei : Alle Kleinbuchstaben
                        intchar = NextRandom(R, hProv, 97, 123)
                        Result &= Chr(intchar).ToString
                        c += 1
                    Case PWGENTYPE.ALPHABETICMIXED
                        intchar = NextRandom(R, hProv, 65, 123)
                        ' And binds tighter than Or, so this reads (65..90) Or (97..122); codes
                        ' 91..96 between 'Z' and 'a' are rejected and redrawn.
                        If intchar > 64 And intchar < 91 Or intchar > 96 And intchar < 123 Then
                            Result &= Chr(intchar).ToString
                            c += 1
                        End If
                    Case PWGENTYPE.ALPHANUMERICLOWER
                        intchar = NextRandom(R, hProv, 48, 123)
                        If intchar > 47 And intchar < 58 Or intchar > 96 And intchar < 123 Then
                            Result &= Chr(intchar).ToString
                            c += 1
                        End If
                    Case PWGENTYPE.ALPHANUMERICUPPER
                        intchar = NextRandom(R, hProv, 48, 91)
                        If intchar > 47 And intchar < 58 Or intchar > 64 And intchar < 91 Then
                            Result &= Chr(intchar).ToString
                            c += 1
                        End If
                    Case PWGENTYPE.ALPHANUMERICMIXED
                        ' Of the 75 codes 48..122 only 62 are accepted; the other 13 punctuation
                        ' codes are redrawn.
                        intchar = NextRandom(R, hProv, 48, 123)
                        If intchar > 47 And intchar < 58 Or intchar > 64 And intchar < 91 Or intchar > 96 And intchar < 123 Then
                            Result &= Chr(intchar).ToString
                            c += 1
                        End If
                End Select
            End While
        Finally
            If Not hProv.Equals(IntPtr.Zero) Then
                CryptReleaseContext(hProv, 0)
            End If
        End Try

        System.Windows.Forms.Cursor.Current = Cursors.Default

        Return Result
    End Function

#End Region

End Class

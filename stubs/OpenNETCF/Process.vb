' Stands in for OpenNETCF.Diagnostics.Process (OpenNETCF Smart Device Framework): hands on to
' System.Diagnostics.Process.

Namespace OpenNETCF.Diagnostics

    Public Class Process

        ''' <summary>
        ''' Opens fileName (a program, or a document with the application the system associates);
        ''' Nothing when that fails. Never throws.
        ''' </summary>
        Public Shared Function Start(ByVal fileName As String, ByVal arguments As String) As System.Diagnostics.Process
            Try
                If IO.Path.DirectorySeparatorChar = "/"c Then fileName = fileName.Replace("\", "/")
                Return System.Diagnostics.Process.Start(fileName, arguments)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class

End Namespace

' Stands in for OpenNETCF.Windows.Forms.Clipboard (OpenNETCF Smart Device Framework): hands on to
' System.Windows.Forms.Clipboard, the system-wide clipboard.

Namespace OpenNETCF.Windows.Forms

    Public Class Clipboard

        ' Holds the text while the system clipboard cannot be reached (no display, no STA thread).
        Private Shared mText As String = ""
        Private Shared mOwnOnly As Boolean = False

        ''' <summary>
        ''' An empty text clears the clipboard. Never throws.
        ''' </summary>
        Public Shared Sub SetClipboardText(ByVal text As String)
            If text Is Nothing Then text = ""
            mText = text
            Try
                If text = "" Then
                    System.Windows.Forms.Clipboard.Clear()
                    ' Under X11 Clear is a request held until the next message loop; asking the
                    ' clipboard sends it now, also after Run has ended (Sub Main).
                    System.Windows.Forms.Clipboard.ContainsText()
                Else
                    System.Windows.Forms.Clipboard.SetText(text)
                End If
                mOwnOnly = False
            Catch ex As Exception
                mOwnOnly = True
            End Try
        End Sub

        ''' <summary>
        ''' The clipboard's text, "" when it holds none. Never throws.
        ''' </summary>
        Public Shared Function GetClipboardText() As String
            If Not mOwnOnly Then
                Try
                    Dim text As String = System.Windows.Forms.Clipboard.GetText()
                    If text Is Nothing Then Return ""
                    Return text
                Catch ex As Exception
                End Try
            End If
            Return mText
        End Function

    End Class

End Namespace

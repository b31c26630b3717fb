' Stands in for OpenNETCF.Windows.Forms.ApplicationEx and OpenNETCF.Windows.Forms.IMessageFilter
' (OpenNETCF Smart Device Framework): hands on to System.Windows.Forms.Application.

Namespace OpenNETCF.Windows.Forms

    ''' <summary>
    ''' Sees the input messages of the UI thread before they are dispatched; True drops the message.
    ''' </summary>
    Public Interface IMessageFilter
        Function PreFilterMessage(ByRef m As Microsoft.WindowsCE.Forms.Message) As Boolean
    End Interface

    Public Class ApplicationEx

        ''' <summary>
        ''' Blocks until Application.Exit is called or mainForm closes.
        ''' </summary>
        Public Shared Sub Run(ByVal mainForm As System.Windows.Forms.Form)
            Dim context As New System.Windows.Forms.ApplicationContext(mainForm)
            Dim quit As New QuitFilter(context)
            System.Windows.Forms.Application.AddMessageFilter(quit)
            Try
                System.Windows.Forms.Application.Run(context)
            Catch ex As NullReferenceException When mainForm.IsDisposed
                ' Mono's Run fails on a main form that Application.Exit closed while it loaded (the
                ' first-run assistant left): the program has ended, as Run returns on the handheld.
            End Try
            System.Windows.Forms.Application.RemoveMessageFilter(quit)
        End Sub

        ''' <summary>
        ''' The filters of Application are applied in every message loop of the thread, so the filter
        ''' also sees the messages of ShowDialog loops.
        ''' </summary>
        Public Shared Sub AddMessageFilter(ByVal filter As IMessageFilter)
            System.Windows.Forms.Application.AddMessageFilter(New FilterAdapter(filter))
        End Sub

        Private Class FilterAdapter
            Implements System.Windows.Forms.IMessageFilter

            Private mFilter As IMessageFilter

            Public Sub New(ByVal filter As IMessageFilter)
                mFilter = filter
            End Sub

            Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
                Dim ceMessage As New Microsoft.WindowsCE.Forms.Message
                ceMessage.Msg = m.Msg
                Return mFilter.PreFilterMessage(ceMessage)
            End Function
        End Class

        ''' <summary>
        ''' Application.Exit called in a modal dialog disposes the main form, but a dialog that
        ''' refuses to close keeps its message loop, and the quit message of the disposed main form
        ''' reaches no loop (Mono). Once the main form is disposed, the open dialogs are hidden,
        ''' innermost first, so their loops end; then the main loop is ended.
        ''' </summary>
        Private Class QuitFilter
            Implements System.Windows.Forms.IMessageFilter

            Private mContext As System.Windows.Forms.ApplicationContext

            Public Sub New(ByVal context As System.Windows.Forms.ApplicationContext)
                mContext = context
            End Sub

            Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
                If mContext.MainForm Is Nothing OrElse Not mContext.MainForm.IsDisposed Then Return False
                Dim forms As System.Windows.Forms.FormCollection = System.Windows.Forms.Application.OpenForms
                For i As Integer = forms.Count - 1 To 0 Step -1
                    If forms(i).Modal AndAlso forms(i).Visible Then
                        forms(i).Hide()
                        Return False
                    End If
                Next
                mContext.MainForm = Nothing
                System.Windows.Forms.Application.ExitThread()
                Return True
            End Function
        End Class

    End Class

End Namespace

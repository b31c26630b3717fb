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
            Try
                System.Windows.Forms.Application.Run(mainForm)
            Catch ex As NullReferenceException When mainForm.IsDisposed
                ' Mono's Run fails on a main form that Application.Exit closed while it loaded (the
                ' first-run assistant left): the program has ended, as Run returns on the handheld.
            End Try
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

    End Class

End Namespace

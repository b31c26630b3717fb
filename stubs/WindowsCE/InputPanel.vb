' Stands in for Microsoft.WindowsCE.Forms.InputPanel and Microsoft.WindowsCE.Forms.Message (.NET
' Compact Framework). The handheld's soft keyboard is a device: here only its Enabled flag is kept.

Namespace Microsoft.WindowsCE.Forms

    ''' <summary>
    ''' Enabled says whether the soft keyboard is shown; EnabledChanged is raised when it changes.
    ''' </summary>
    Public Class InputPanel

        Private mEnabled As Boolean = False

        Public Event EnabledChanged As EventHandler

        Public Property Enabled() As Boolean
            Get
                Return mEnabled
            End Get
            Set(ByVal value As Boolean)
                If value = mEnabled Then Exit Property
                mEnabled = value
                RaiseEvent EnabledChanged(Me, EventArgs.Empty)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A window message; Msg holds its WM_* number.
    ''' </summary>
    Public Structure Message

        Private mMsg As Integer

        Public Property Msg() As Integer
            Get
                Return mMsg
            End Get
            Set(ByVal value As Integer)
                mMsg = value
            End Set
        End Property

    End Structure

End Namespace

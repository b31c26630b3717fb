' Stands in for pocketWorks.dev.License, the program's licence check. The check stays in force: the
' program is always unregistered and no key is accepted.

Namespace pocketWorks.dev

    Public Class License

        Public Sub New(ByVal vendor As String, ByVal product As String, ByVal data As Byte())
        End Sub

        Public ReadOnly Property REGISTERED() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' "" while unregistered.
        ''' </summary>
        Public ReadOnly Property OWNER_NAME() As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' Refuses every key: returns False.
        ''' </summary>
        Public Function Register(ByVal key As String) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Nothing is stored, so there is nothing to remove.
        ''' </summary>
        Public Sub UnRegister()
        End Sub

    End Class

End Namespace

' Stands in for OpenNETCF.Windows.Forms.SoundPlayer (OpenNETCF Smart Device Framework): hands on to
' System.Media.SoundPlayer. A missing or unplayable file, or no sound device, plays nothing.

Namespace OpenNETCF.Windows.Forms

    Public Class SoundPlayer

        Private mLocation As String = ""

        Public Property SoundLocation() As String
            Get
                Return mLocation
            End Get
            Set(ByVal value As String)
                mLocation = value
            End Set
        End Property

        Public Sub Play()
            Dim player As System.Media.SoundPlayer = LoadSound()
            Try
                If player IsNot Nothing Then player.Play()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Returns when the sound has ended.
        ''' </summary>
        Public Sub PlaySync()
            Dim player As System.Media.SoundPlayer = LoadSound()
            Try
                If player IsNot Nothing Then player.PlaySync()
            Catch ex As Exception
            End Try
        End Sub

        Private Function LoadSound() As System.Media.SoundPlayer
            Try
                If mLocation = "" OrElse Not IO.File.Exists(mLocation) OrElse Not HasSoundCard() Then Return Nothing
                Dim player As New System.Media.SoundPlayer(mLocation)
                player.Load()
                Return player
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Mono's System.Media.SoundPlayer hangs when ALSA finds no sound card, so on Linux a card
        ''' must be listed in /proc/asound/cards.
        ''' </summary>
        Private Shared Function HasSoundCard() As Boolean
            If IO.Path.DirectorySeparatorChar <> "/"c Then Return True
            Try
                Dim cards As String = IO.File.ReadAllText("/proc/asound/cards")
                Return cards.Trim <> "" AndAlso Not cards.Contains("no soundcards")
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace

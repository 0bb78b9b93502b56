' Stand-in for Windows Media Player's COM interop (WMPLib and AxWMPLib), which cannot be had
' off Windows. It holds only the members TnAlarm uses; play() writes one line naming the file it
' would play to standard output.
Namespace WMPLib
    Public Interface WindowsMediaPlayer
        Property URL As String
    End Interface

    Public Class WindowsMediaPlayerClass
        Implements WindowsMediaPlayer

        Public Property URL As String Implements WindowsMediaPlayer.URL

        Public ReadOnly Property Ctlcontrols As WMPControls
            Get
                Return New WMPControls(Me)
            End Get
        End Property
    End Class

    Public Class WMPControls
        Private ReadOnly player As WindowsMediaPlayerClass

        Public Sub New(player As WindowsMediaPlayerClass)
            Me.player = player
        End Sub

        Public Sub play()
            System.Console.WriteLine("WMPLib stand-in: play " & player.URL)
        End Sub
    End Class
End Namespace

Namespace AxWMPLib
    Public Class AxWindowsMediaPlayer
    End Class
End Namespace

' Stand-in for Windows Media Player (WMPLib), which has no COM here: each action writes a line to
' standard output saying what the player does.
Namespace WMPLib

    Public Interface WindowsMediaPlayer
        Property URL As String
        ReadOnly Property controls As IWMPControls
        ReadOnly Property settings As IWMPSettings
    End Interface

    Public Interface IWMPControls
        Sub [stop]()
        Sub [next]()
        Sub previous()
    End Interface

    Public Interface IWMPSettings
        Property volume As Integer
    End Interface

    Public Class WindowsMediaPlayerClass
        Implements WindowsMediaPlayer, IWMPControls, IWMPSettings

        Private Address As String
        Private Level As Integer = 50

        Public Property URL As String Implements WindowsMediaPlayer.URL
            Get
                Return Address
            End Get
            Set(ByVal value As String)
                ' Setting the URL here only stores it and prints a line, whereas the real player
                ' opens the media and starts playing it while its autoStart setting is on.
                Address = value
                Console.WriteLine("player plays " & value)
            End Set
        End Property

        Public ReadOnly Property controls As IWMPControls Implements WindowsMediaPlayer.controls
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property settings As IWMPSettings Implements WindowsMediaPlayer.settings
            Get
                Return Me
            End Get
        End Property

        Public Sub [stop]() Implements IWMPControls.stop
            Console.WriteLine("player stops")
        End Sub

        Public Sub [next]() Implements IWMPControls.next
            Console.WriteLine("player goes to the next item")
        End Sub

        Public Sub previous() Implements IWMPControls.previous
            Console.WriteLine("player goes to the previous item")
        End Sub

        ''' <summary>
        ''' The player's 0 to 100 scale.
        ''' </summary>
        Public Property volume As Integer Implements IWMPSettings.volume
            Get
                Return Level
            End Get
            Set(ByVal value As Integer)
                Level = Math.Max(0, Math.Min(100, value))
                Console.WriteLine("player volume " & Level)
            End Set
        End Property
    End Class
End Namespace

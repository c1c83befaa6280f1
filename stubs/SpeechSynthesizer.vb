' Stand-in for System.Speech.Synthesis, which Mono lacks: speaking writes a line to standard
' output with the voice's name and the text.
Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.Speech.Recognition

Namespace System.Speech.Synthesis

    Public Class VoiceInfo
        Public ReadOnly Property Name As String

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class InstalledVoice
        Public ReadOnly Property VoiceInfo As VoiceInfo

        Public Sub New(ByVal name As String)
            VoiceInfo = New VoiceInfo(name)
        End Sub
    End Class

    Public Class SpeechSynthesizer
        ''' <summary>
        ''' The voice list is fixed to these two names, whereas the real SpeechSynthesizer lists the
        ''' voices installed on the machine.
        ''' </summary>
        Private Shared ReadOnly Installed() As String = {"Alice", "Bruno"}

        Private Current As String = Installed(0)

        Public ReadOnly Property Voice As VoiceInfo
            Get
                Return New VoiceInfo(Current)
            End Get
        End Property

        Public Function GetInstalledVoices() As ReadOnlyCollection(Of InstalledVoice)
            Return Installed.Select(Function(name) New InstalledVoice(name)).ToList.AsReadOnly
        End Function

        Public Sub SelectVoice(ByVal name As String)
            If Not Installed.Contains(name) Then Throw New ArgumentException("No voice named " & name & " is installed.")
            Current = name
        End Sub

        Public Sub SpeakAsync(ByVal text As String)
            Console.WriteLine(Voice.Name & " says: " & Grammar.Words(text))
        End Sub
    End Class
End Namespace

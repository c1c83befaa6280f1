' Stand-in for System.Speech.Recognition, which Mono lacks: in the microphone's place each line
' of standard input is one utterance, judged against the loaded SRGS grammars.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Threading
Imports System.Xml

Namespace System.Speech.Recognition

    Public Class RecognitionResult
        Public ReadOnly Property Text As String

        Public Sub New(ByVal text As String)
            Me.Text = text
        End Sub
    End Class

    Public Class RecognitionEventArgs
        Inherits EventArgs

        Public ReadOnly Property Result As RecognitionResult

        Public Sub New(ByVal text As String)
            Result = New RecognitionResult(text)
        End Sub
    End Class

    Public Class SpeechRecognizedEventArgs
        Inherits RecognitionEventArgs

        Public Sub New(ByVal text As String)
            MyBase.New(text)
        End Sub
    End Class

    Public Class SpeechHypothesizedEventArgs
        Inherits RecognitionEventArgs

        Public Sub New(ByVal text As String)
            MyBase.New(text)
        End Sub
    End Class

    Public Class SpeechRecognitionRejectedEventArgs
        Inherits RecognitionEventArgs

        Public Sub New(ByVal text As String)
            MyBase.New(text)
        End Sub
    End Class

    ''' <summary>
    ''' The phrases an SRGS file describes: its root rule, with rule, ruleref, one-of and item.
    ''' </summary>
    Public Class Grammar
        Private ReadOnly Rules As New Dictionary(Of String, XmlElement)
        Friend ReadOnly Phrases As List(Of String)

        Public Sub New(ByVal path As String)
            Dim doc As New XmlDocument
            doc.Load(path)
            For Each rule As XmlElement In doc.GetElementsByTagName("rule", doc.DocumentElement.NamespaceURI)
                Rules(rule.GetAttribute("id")) = rule
            Next
            Phrases = Expand(Rules(doc.DocumentElement.GetAttribute("root")))
        End Sub

        Private Function Expand(ByVal node As XmlNode) As List(Of String)
            Dim result As New List(Of String) From {""}
            For Each child As XmlNode In node.ChildNodes
                Dim options As List(Of String)
                Select Case child.LocalName
                    Case "one-of"
                        options = child.ChildNodes.Cast(Of XmlNode).SelectMany(AddressOf Expand).ToList
                    Case "ruleref"
                        options = Expand(Rules(child.Attributes("uri").Value.TrimStart("#"c)))
                    Case "#text"
                        options = New List(Of String) From {child.Value}
                    ' Any other element is expanded as words. A tag element's text therefore
                    ' becomes part of a phrase, where SRGS treats tag content as semantics. An
                    ' item's repeat attribute is also ignored, so each item counts exactly once.
                    Case Else
                        options = Expand(child)
                End Select
                result = (From a In result From b In options Select Words(a & " " & b)).ToList
            Next
            Return result
        End Function

        Friend Shared Function Words(ByVal text As String) As String
            Return String.Join(" ", text.Split({" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries))
        End Function
    End Class

    ''' <summary>
    ''' Raises its events on the thread that loaded the first grammar, as the real recognizer does
    ''' through that thread's synchronization context.
    ''' </summary>
    Public Class SpeechRecognizer
        Public Event SpeechRecognized As EventHandler(Of SpeechRecognizedEventArgs)
        Public Event SpeechHypothesized As EventHandler(Of SpeechHypothesizedEventArgs)
        Public Event SpeechRecognitionRejected As EventHandler(Of SpeechRecognitionRejectedEventArgs)

        Private ReadOnly Grammars As New List(Of Grammar)
        Private Context As SynchronizationContext

        Public Sub UnloadAllGrammars()
            Grammars.Clear()
        End Sub

        Public Sub LoadGrammar(ByVal grammar As Grammar)
            Grammars.Add(grammar)
            If Context IsNot Nothing Then Exit Sub
            Context = If(SynchronizationContext.Current, New SynchronizationContext)
            Dim listener As New Thread(AddressOf Listen)
            listener.IsBackground = True
            listener.Start()
        End Sub

        Private Sub Listen()
            Dim line As String = Console.ReadLine()
            Do While line IsNot Nothing
                Context.Post(AddressOf Hear, line)
                line = Console.ReadLine()
            Loop
        End Sub

        Private Sub Hear(ByVal state As Object)
            Dim heard As String = CStr(state)
            ' Each input line raises SpeechHypothesized exactly once, with the whole line, before
            ' the verdict. The real recognizer may raise it several times as partial audio
            ' arrives.
            RaiseEvent SpeechHypothesized(Me, New SpeechHypothesizedEventArgs(heard))
            Dim words As String = Grammar.Words(heard)
            Dim phrase As String = Grammars.SelectMany(Function(g) g.Phrases).FirstOrDefault(Function(p) String.Equals(p, words, StringComparison.OrdinalIgnoreCase))
            If phrase IsNot Nothing Then
                RaiseEvent SpeechRecognized(Me, New SpeechRecognizedEventArgs(phrase))
            Else
                RaiseEvent SpeechRecognitionRejected(Me, New SpeechRecognitionRejectedEventArgs(heard))
            End If
        End Sub
    End Class
End Namespace

' The jobs of SoldaZo: frmMain runs on a thread of its own, as the program runs it, with the
' console's input and output in place of the microphone and the speakers.
Imports System.Collections.Concurrent
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports SoldaZo
Imports Xunit

''' <summary>
''' xUnit builds a new instance for each test. The constructor snapshots the shipped .dat files, and
''' Dispose puts them back, so a test may append to or edit them freely.
''' </summary>
Public Class FormTests
    Implements IDisposable

    Private ReadOnly Res As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Resources")
    ''' <summary>
    ''' Maps each .dat path directly under Res to its bytes as read when the test starts.
    ''' </summary>
    Private ReadOnly Shipped As Dictionary(Of String, Byte())
    ''' <summary>
    ''' Stands in for Console.In once Start runs, so lines the test adds become heard utterances.
    ''' </summary>
    Private ReadOnly Mic As New Microphone
    ''' <summary>
    ''' Stands in for Console.Out, so every spoken or player line is queued for Heard in the order
    ''' it was written.
    ''' </summary>
    Private ReadOnly Speakers As New Speaker
    Private Form As frmMain
    ''' <summary>
    ''' Set only by Run, for the tests that need the whole program to exit.
    ''' </summary>
    Private Program As Process

    ''' <summary>
    ''' One thread runs every form, as one runs the program's.
    ''' </summary>
    Private Shared ReadOnly UI As Control = StartUI()

    ''' <summary>
    ''' The control is created on the new thread, so its handle belongs there and Invoke marshals
    ''' onto it. The wait ensures c is assigned before it is returned. Application.Run with no form
    ''' keeps that thread's message loop alive for all tests, and the background flag lets the test
    ''' process exit anyway.
    ''' </summary>
    Private Shared Function StartUI() As Control
        Dim ready As New ManualResetEventSlim
        Dim c As Control = Nothing
        Dim t As New Thread(Sub()
                                c = New Control
                                c.CreateControl()
                                ready.Set()
                                Application.Run()
                            End Sub)
        t.IsBackground = True
        ' Windows Forms, including drag and drop, expects a single-threaded apartment.
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        ready.Wait()
        Return c
    End Function

    Public Sub New()
        Shipped = Directory.GetFiles(Res, "*.dat").ToDictionary(Function(f) f, AddressOf File.ReadAllBytes)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Completing the collection makes the blocked TryTake in Microphone.ReadLine give up, so
        ' ReadLine returns Nothing. That ends the listener loop reading the console.
        Mic.Lines.CompleteAdding()
        ' Close must run on the form's own thread, hence Invoke.
        If Form IsNot Nothing Then Form.Invoke(New MethodInvoker(AddressOf Form.Close))
        If Program IsNot Nothing AndAlso Not Program.HasExited Then Program.Kill()
        For Each f In Shipped
            File.WriteAllBytes(f.Key, f.Value)
        Next
    End Sub

    Private Class Microphone
        Inherits TextReader
        Public ReadOnly Lines As New BlockingCollection(Of String)

        ''' <summary>
        ''' Blocks until a line is added. It returns Nothing only after CompleteAdding, which a
        ''' reader takes as end of input.
        ''' </summary>
        Public Overrides Function ReadLine() As String
            Dim line As String = Nothing
            Lines.TryTake(line, Timeout.Infinite)
            Return line
        End Function
    End Class

    Private Class Speaker
        Inherits TextWriter
        Public ReadOnly Lines As New BlockingCollection(Of String)

        Public Overrides ReadOnly Property Encoding As Encoding = Encoding.UTF8

        Public Overrides Sub WriteLine(ByVal value As String)
            Lines.Add(value)
        End Sub
    End Class

    ''' <summary>
    ''' Starts the form and returns the greeting.
    ''' </summary>
    Private Function Start() As String
        ' The console is redirected before the form exists, so a recognizer the form starts reads
        ' Mic from its first line.
        Console.SetIn(Mic)
        Console.SetOut(Speakers)
        ' The form is created and shown on the shared UI thread, so its handlers run there. A
        ' recognizer set up during loading then posts heard lines to that thread.
        UI.Invoke(New MethodInvoker(Sub()
                                        Form = New frmMain
                                        Form.Show()
                                    End Sub))
        Return Heard()
    End Function

    ''' <summary>
    ''' Starts the program itself, for the jobs that end it, and returns the greeting.
    ''' </summary>
    Private Function Run() As String
        ' The relative SoldaZo.exe and its Resources are found through the working directory.
        ' Redirected input and output make the pipes the program's console.
        Program = Process.Start(New ProcessStartInfo("mono", "SoldaZo.exe") With {.WorkingDirectory = Path.GetDirectoryName(Application.ExecutablePath), .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        Return Program.StandardOutput.ReadLine()
    End Function

    Private Function Heard() As String
        Dim line As String = Nothing
        ' Waits at most ten seconds. On timeout the result is Nothing, so the assertion fails
        ' instead of the test hanging.
        Speakers.Lines.TryTake(line, 10000)
        Return line
    End Function

    Private Function Say(ByVal text As String) As String
        ' Queues one utterance and returns the first line written afterwards, which may be a
        ' player line rather than speech.
        Mic.Lines.Add(text)
        Return Heard()
    End Function

    Private Function OnForm(ByVal f As Func(Of Object)) As Object
        Return Form.Invoke(f)
    End Function

    Private Sub OnForm(ByVal a As Action)
        Form.Invoke(a)
    End Sub

    Private Function Ctl(ByVal name As String) As Object
        ' Searches nested containers too. A missing name throws at index 0.
        Return Form.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' Raises a control's event the way a click or a drop does.
    ''' </summary>
    Private Sub Raise(ByVal name As String, ByVal handler As String, ByVal e As EventArgs)
        ' The protected On method is called through reflection, which raises the public event and
        ' so reaches the form's handlers. For example, OnLinkClicked raises LinkClicked.
        OnForm(Function() Ctl(name).GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Ctl(name), {e}))
    End Sub

    Private Sub Click(ByVal link As String)
        ' The link object is read on the UI thread, like every other control access.
        Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(OnForm(Function() Ctl(link).Links(0))))
    End Sub

    <Theory>
    <InlineData("Bruno", "Bruno")>
    <InlineData("Nobody", "Alice")>
    Public Sub StartGreetsInTheConfiguredVoiceOrTheCurrentOne(ByVal configured As String, ByVal speaking As String)
        ' Nobody is not an installed voice, so the greeting is expected in the current voice. That
        ' is Alice, the first of the two.
        File.AppendAllText(Path.Combine(Res, "cfg.dat"), vbLf & "voiceName|" & configured)
        Assert.Equal(speaking & " says: hello, I am listening", Start())
        Assert.Equal(Screen.PrimaryScreen.WorkingArea, OnForm(Function() Form.Bounds))
        Assert.True(OnForm(Function() Ctl("pctLogo").Visible))
        ' The logo is expected to be centred, taking it as 400 wide. For example, a form 1920 wide
        ' gives a left edge of 760.
        Assert.Equal((Form.Width - 400) \ 2, OnForm(Function() Ctl("pctLogo").Left), 1)
        Dim grammar As String = File.ReadAllText(Path.Combine(Res, "gra.grxml"))
        For Each name In {"computer", "standby", "console", "close", "time", "play music", "stop music", "next song", "previous song", "volume up", "volume down"}
            Assert.Contains("<item>" & name & "</item>", grammar)
        Next
        ' The grammar file must list every command as its own item.
        Assert.DoesNotContain("spoken name", grammar)
    End Sub

    <Fact>
    Public Sub HeardCommandShowsAndRunsEveryLineWithItsName()
        ' The leading line breaks keep the appended command on a line of its own, even if the file
        ' lacks a final newline.
        File.AppendAllText(Path.Combine(Res, "cmds.dat"), vbLf & vbLf & "*|root.standby||time|that is all" & vbLf)
        Start()
        ' The hour and minute are each spoken as a number of one or two digits, with no leading
        ' zero.
        Assert.Matches("^Bruno says: it's [1-9]?[0-9] and [1-9]?[0-9]$", Say("computer time"))
        ' The appended line shares the name time, so both it and the built-in time command run.
        Assert.Equal("Bruno says: that is all", Heard())
        Assert.Equal("computer time", OnForm(Function() Ctl("lblCommand").Text))
    End Sub

    <Fact>
    Public Sub ConsoleAndStandbySwitchTheMode()
        Start()
        Assert.Equal("Bruno says: console mode", Say("computer console"))
        Assert.True(OnForm(Function() Ctl("pnlEdit").Visible AndAlso Ctl("lblCommand").Visible AndAlso Not Ctl("pctLogo").Visible))
        Assert.Equal("Bruno says: standby mode", Say("computer standby"))
        Assert.True(OnForm(Function() Not Ctl("pnlEdit").Visible AndAlso Ctl("pctLogo").Visible))
    End Sub

    <Fact>
    Public Sub MusicCommandsDriveThePlayer()
        Start()
        Assert.Equal("player plays /music/playlist.m3u", Say("computer play music"))
        Assert.Equal("Bruno says: playing music", Heard())
        ' The volume moves in steps of 10 from the player's starting 50. Each Heard call discards
        ' the spoken confirmation that follows a player line.
        Assert.Equal("player volume 60", Say("computer volume up"))
        Heard()
        Assert.Equal("player volume 50", Say("computer volume down"))
        Heard()
        Assert.Equal("player goes to the next item", Say("computer next song"))
        Heard()
        Assert.Equal("player goes to the previous item", Say("computer previous song"))
        Heard()
        Assert.Equal("player stops", Say("computer stop music"))
    End Sub

    <Fact>
    Public Sub ProgramCommandsSpeakTheirOutputOrTheError()
        ' The third command writes 200000 bytes to standard error before printing done. It is
        ' expected to speak done, so its output must arrive however much goes to standard error.
        File.AppendAllText(Path.Combine(Res, "cmds.dat"), vbLf & "x|/bin/echo|out of echo|echo|unused" & vbLf & "x|/nowhere/program||broken|unused" & vbLf & "x|/bin/sh|-c ""head -c 200000 /dev/zero >&2; echo done""|noisy|unused")
        Dim expected As String = ""
        Try
            ' Captures whatever message the platform gives for a missing program, so the expected
            ' speech matches it exactly.
            Process.Start(New ProcessStartInfo("/nowhere/program") With {.UseShellExecute = False})
        Catch ex As Exception
            expected = ex.Message
        End Try
        Start()
        Assert.Equal("Bruno says: out of echo", Say("computer echo"))
        Assert.Equal("Bruno says: " & expected, Say("computer broken"))
        Assert.Equal("Bruno says: done", Say("computer noisy"))
    End Sub

    <Fact>
    Public Sub RejectedSpeechGetsTheRepeatPhraseOnlyAfterTheComputerName()
        Start()
        Assert.Equal("Bruno says: please repeat", Say("computer fly"))
        ' Speech without the computer name must produce no reply. Otherwise Heard below would
        ' return that reply instead of standby mode.
        Mic.Lines.Add("hello there")
        Assert.Equal("Bruno says: standby mode", Say("computer standby"))
    End Sub

    <Fact>
    Public Sub SavedCommandsAreHeardWithoutARestart()
        Start()
        Say("computer console")
        Click("lblEditCommands")
        ' Renames the time command to clock in the edited text before saving.
        OnForm(Sub() Ctl("txtFile").Text = Ctl("txtFile").Text.Replace("||time|", "||clock|"))
        Click("lblSave")
        Assert.Matches("^Bruno says: it's ", Say("computer clock"))
        Assert.Equal("Bruno says: please repeat", Say("computer time"))
    End Sub

    <Fact>
    Public Sub SavedConfigurationRenamesTheComputerAndReselectsTheVoice()
        Start()
        Say("computer console")
        Click("lblEditCfg")
        ' Nothing is returned while the combo box is hidden, so the assertion also checks that it
        ' shows for the configuration file.
        Assert.Equal({"Alice", "Bruno"}, OnForm(Function() If(Ctl("cmbVoices").Visible, Enumerable.Cast(Of String)(Ctl("cmbVoices").Items).ToArray, Nothing)))
        OnForm(Sub() Ctl("txtFile").Text = Ctl("txtFile").Text.Replace("|computer", "|jarvis").Replace("|Bruno", "|Alice"))
        Click("lblSave")
        ' Saving the configuration greets again, now in the newly chosen voice.
        Assert.Equal("Alice says: hello, I am listening", Heard())
        ' The old name no longer addresses the program, so this line gives no reply before jarvis
        ' console.
        Mic.Lines.Add("computer standby")
        Assert.Equal("Alice says: console mode", Say("jarvis console"))
    End Sub

    <Fact>
    Public Sub CancelLeavesEachFile()
        Start()
        For Each link In {"lblEditCommands", "lblEditCfg", "lblEditMusicPlaylist"}
            Click(link)
            OnForm(Sub() Ctl("txtFile").Text = "changed")
            Click("lblCancel")
        Next
        ' After Cancel, every shipped file must still hold its original bytes.
        For Each f In Shipped
            Assert.Equal(f.Value, File.ReadAllBytes(f.Key))
        Next
    End Sub

    <Fact>
    Public Sub ChosenVoiceSpeaks()
        Start()
        ' Choosing a voice in the combo box greets again in that voice.
        OnForm(Sub() Ctl("cmbVoices").SelectedItem = "Alice")
        Assert.Equal("Alice says: hello, I am listening", Heard())
    End Sub

    <Fact>
    Public Sub DroppedFilesJoinThePlaylistOnly()
        Start()
        Dim drop As New DragEventArgs(New DataObject(DataFormats.FileDrop, {"/music/a.mp3", "/music/b.mp3"}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        Click("lblEditCommands")
        Raise("txtFile", "OnDragDrop", drop)
        ' A drop onto the commands editor must leave its text unchanged.
        Assert.DoesNotContain("a.mp3", OnForm(Function() Ctl("txtFile").Text))
        Click("lblCancel")
        Click("lblEditMusicPlaylist")
        Raise("txtFile", "OnDragDrop", drop)
        Click("lblSave")
        ' Blank lines are ignored when comparing, so only the two dropped paths may appear, in
        ' drop order.
        Assert.Equal({"/music/a.mp3", "/music/b.mp3"}, File.ReadAllLines(Path.Combine(Res, "mpl.dat")).Where(Function(l) l <> ""))
    End Sub

    <Fact>
    Public Sub StandbyShowsTheConfiguredLogo()
        Dim logo As String = Path.Combine(Path.GetTempPath(), "soldazo-logo.png")
        Using b As New Bitmap(40, 30)
            b.Save(logo)
        End Using
        File.AppendAllText(Path.Combine(Res, "cfg.dat"), vbLf & "logoPath|" & logo)
        Start()
        ' The logo may load after the form shows, so this polls for up to five seconds, reading
        ' the image size on the UI thread each time.
        Assert.True(SpinWait.SpinUntil(Function() OnForm(Function() Ctl("pctLogo").Image.Size).Equals(New Size(40, 30)), 5000))
    End Sub

    <Fact>
    Public Sub CloseCommandEndsTheProgram()
        Assert.Equal("Bruno says: hello, I am listening", Run())
        Program.StandardInput.WriteLine("computer close")
        ' Exiting within ten seconds shows the close command ended the process.
        Assert.True(Program.WaitForExit(10000))
    End Sub

    <Fact>
    Public Sub CloseIconEndsTheProgram()
        Run()
        Dim corner As Rectangle = Screen.PrimaryScreen.WorkingArea
        For i = 1 To 10
            ' Clicks 8 pixels in from the top right corner of the working area. It tries up to ten
            ' times, a second apart, since the window may not be up at first.
            Process.Start("xdotool", "mousemove " & (corner.Right - 8) & " " & (corner.Top + 8) & " click 1").WaitForExit()
            If Program.WaitForExit(1000) Then Exit For
        Next
        Assert.True(Program.HasExited)
    End Sub
End Class

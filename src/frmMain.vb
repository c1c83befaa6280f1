' Runs a voice-controlled assistant window. At load it reads a pipe-delimited config and command
' list from a Resources folder, writes an SRGS grammar from them and loads it into the shared
' Windows speech recognizer. A recognized phrase "<computer name> <command name>" is matched
' against the command list and either runs a built-in action (mode switch, time, Windows Media
' Player control) or starts a program whose standard output is spoken back. The rich text box
' txtFile is the scratch buffer for every file read and for grammar building, so loadCfg and
' loadCommands must run before updateGrammarFile, and that before loadRecoCommands.
Imports System
Imports System.IO
Imports System.Drawing
Imports Microsoft
Imports WMPLib
Imports System.Speech
Imports System.Diagnostics
Imports System.Speech.Synthesis
Imports System.Speech.Recognition

Public Class frmMain
    ''' <summary>
    ''' Appending "\..\" to the executable's own path makes the path resolve against the
    ''' executable's folder, so all four data files sit in a Resources folder beside the program.
    ''' </summary>
    Private FILE_CMDS As String = Application.ExecutablePath & "\..\" & "Resources" & "\" & "cmds.dat"
    Private FILE_GRA As String = Application.ExecutablePath & "\..\" & "Resources" & "\" & "gra.grxml"
    Private FILE_CFG As String = Application.ExecutablePath & "\..\" & "Resources" & "\" & "cfg.dat"
    Private FILE_MPL As String = Application.ExecutablePath & "\..\" & "Resources" & "\" & "mpl.dat"

    Public Enum Mode
        Standby
        Console
    End Enum

    Public Enum MusicCommand
        cPlay
        cStop
        cNext
        cPrev
        cMoreVolume
        cLessVolume
    End Enum

    Public Enum Doing
        none
        editCommands
        editCfg
        editMusicPlaylist
    End Enum

    ''' <summary>
    ''' CurrentMode selects the layout in refreshFormContent. CurrentDoing records which file the
    ''' editor holds, so Save writes back to the matching file and file drops are accepted only for
    ''' the playlist.
    ''' </summary>
    Private CurrentMode As Mode
    Private CurrentDoing As Doing

    Dim wmp As WindowsMediaPlayer = New WindowsMediaPlayerClass
    Private MusicPath As String

    Private ComputerName As String
    Private VoiceName As String
    Private RepeatPhrase As String
    Private HelloPhrase As String
    Private LogoPath As String

    ''' <summary>
    ''' WithEvents is what lets the Reco_* handlers below attach through Handles clauses.
    ''' </summary>
    Private WithEvents Reco As New SpeechRecognizer
    Dim Synth As New SpeechSynthesizer

    ''' <summary>
    ''' Raw lines of cmds.dat split on line feeds, including comment and blank lines, which each
    ''' reader skips itself.
    ''' </summary>
    Private CommandsList() As String

    Private Sub frmMain_Click(sender As Object, e As EventArgs) Handles Me.Click
    End Sub

    Private Sub frmMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        txtFile.AllowDrop = True

        ' The config comes first because the grammar embeds ComputerName, and the commands second
        ' because the grammar lists their spoken names. Each of these steps overwrites txtFile,
        ' which ends up holding the grammar XML.
        loadCfg()
        loadCommands()
        loadLogo()
        updateGrammarFile()

        ' gra.grxml has just been rewritten by updateGrammarFile, so the recognizer gets the
        ' current command set.
        loadRecoCommands()

        CurrentMode = Mode.Standby
        refreshForm()
        refreshFormContent()

        ' Voices load last: setting the combo's selection fires cmbVoices_SelectedIndexChanged,
        ' which speaks HelloPhrase, and that value is only set once loadCfg has run.
        loadVoices()
    End Sub

    Private Sub loadLogo()
        ' The fallback to the other picture box's image applies only when assigning ImageLocation
        ' itself throws.
        Try
            pctLogo.ImageLocation = LogoPath
        Catch ex As Exception
            pctLogo.Image = pctLogoFenrara.Image
        End Try
    End Sub

    Private Sub loadRecoCommands()
        ' Unloading first makes a rebuilt grammar replace the previous one instead of being loaded
        ' alongside it on every save.
        Reco.UnloadAllGrammars()
        Reco.LoadGrammar(New Grammar(FILE_GRA))
    End Sub

    ''' <summary>
    ''' With updateNameOnly True the voice list is not added again, so reloading after a config save
    ''' leaves no duplicate entries. If the configured name is missing, e.g. a voice that is not
    ''' installed, FindStringExact returns -1 and the synthesizer's current voice is selected
    ''' instead.
    ''' </summary>
    Private Sub loadVoices(Optional ByVal updateNameOnly As Boolean = False)
        If Not updateNameOnly Then
            For Each s As Speech.Synthesis.InstalledVoice In Synth.GetInstalledVoices
                cmbVoices.Items.Add(s.VoiceInfo.Name)
            Next
        End If
        If Not cmbVoices.FindStringExact(VoiceName) = -1 Then
            cmbVoices.SelectedIndex = cmbVoices.FindStringExact(VoiceName)
        Else : cmbVoices.SelectedItem = Synth.Voice.Name
        End If
    End Sub

    Private Sub loadCommands()
        txtFile.LoadFile(FILE_CMDS, RichTextBoxStreamType.PlainText)
        CommandsList = txtFile.Text.Split(vbLf.ToCharArray)
    End Sub

    Private Sub Reco_SpeechRecognized(ByVal sender As Object, ByVal e As System.Speech.Recognition.SpeechRecognizedEventArgs) Handles Reco.SpeechRecognized
        checkCommand(e.Result.Text)
    End Sub

    Private Sub Reco_SpeechHypothesized(ByVal sender As Object, ByVal e As System.Speech.Recognition.SpeechHypothesizedEventArgs) Handles Reco.SpeechHypothesized
        lblCommand.Text = e.Result.Text
    End Sub

    ''' <summary>
    ''' Only rejected speech that begins with the computer name gets the repeat prompt, so talk not
    ''' addressed to the assistant stays silent.
    ''' </summary>
    Private Sub Reco_SpeechRecognitionRejected(ByVal sender As Object, ByVal e As System.Speech.Recognition.SpeechRecognitionRejectedEventArgs) Handles Reco.SpeechRecognitionRejected
        If e.Result.Text.StartsWith(ComputerName) Then
            Synth.SpeakAsync(RepeatPhrase)
        End If
    End Sub

    ''' <summary>
    ''' Compares the text against every command line, so two lines with the same spoken name both
    ''' run and both reply. Example: with computerName "jarvis" and a line "*|root.time||time|",
    ''' hearing "jarvis time" matches and the reply becomes the current time.
    ''' </summary>
    Private Sub checkCommand(ByVal text As String)
        lblCommand.Text = text

        If text = "" Then
            Synth.SpeakAsync(RepeatPhrase)
            Exit Sub
        End If

        Dim cmd As String
        Dim action As String
        Dim name As String
        Dim arguments As String
        Dim resp As String
        For Each c As String In CommandsList
            ' VB's Trim strips spaces, so a line of spaces is skipped like an empty one.
            If c.StartsWith("#") OrElse Trim(c) = "" Then Continue For
            ' Each non-#, non-blank line must hold at least five "|" fields, or indexing throws: 0
            ' command ("*" for built-in), 1 action key or program path, 2 arguments, 3 spoken name,
            ' 4 reply.
            name = Trim(c.Split("|")(3))
            ' The match is exact and case-sensitive, with one space between the computer name and
            ' the command name, the same form the grammar produces.
            If text = ComputerName & " " & name Then
                cmd = Trim(c.Split("|")(0))
                action = Trim(c.Split("|")(1))
                arguments = Trim(c.Split("|")(2))
                resp = Trim(c.Split("|")(4))
                ' "*" marks a built-in, keyed by the action field. Any other command field treats
                ' the action as a program to start. Built-ins speak the line's reply field, except
                ' root.time, which replaces it; an unknown key does nothing but still speaks the
                ' reply.
                If cmd = "*" Then
                    Select Case action
                        Case "root.standby"
                            CurrentMode = Mode.Standby
                            refreshFormContent()
                        Case "root.console"
                            CurrentMode = Mode.Console
                            refreshFormContent()
                        ' End stops the process at once, so this command's reply is never spoken.
                        Case "root.close"
                            End
                        Case "root.time"
                            ' The numbers are not padded: at 9:05 the reply is "it's 9 and 5".
                            resp = "it's " & Now.Hour & " and " & Now.Minute
                        Case "music.play"
                            musicControl(MusicCommand.cPlay)
                        Case "music.stop"
                            musicControl(MusicCommand.cStop)
                        Case "music.next"
                            musicControl(MusicCommand.cNext)
                        Case "music.prev"
                            musicControl(MusicCommand.cPrev)
                        Case "music.morevolume"
                            musicControl(MusicCommand.cMoreVolume)
                        Case "music.lessvolume"
                            musicControl(MusicCommand.cLessVolume)
                    End Select
                Else
                    ' The program runs hidden, with its output captured; ReadToEnd returns only
                    ' when the program closes its output, and that text becomes the spoken reply.
                    Try
                        Dim myProcess As Process = New Process()
                        myProcess.StartInfo.FileName = action
                        myProcess.StartInfo.Arguments = arguments
                        ' Redirecting the standard streams requires UseShellExecute False, so the
                        ' action must name an executable rather than a document to open.
                        myProcess.StartInfo.UseShellExecute = False
                        myProcess.StartInfo.CreateNoWindow = True
                        myProcess.StartInfo.RedirectStandardInput = True
                        myProcess.StartInfo.RedirectStandardOutput = True
                        myProcess.StartInfo.RedirectStandardError = True
                        myProcess.Start()

                        Dim sIn As StreamWriter = myProcess.StandardInput
                        sIn.AutoFlush = True

                        Dim sOut As StreamReader = myProcess.StandardOutput
                        Dim sErr As StreamReader = myProcess.StandardError
                        ' The error stream is drained alongside, so a program that writes much to
                        ' it does not block with its output still open.
                        sErr.ReadToEndAsync()
                        Dim resFromApp As String = sOut.ReadToEnd()

                        ' Once output has ended, the process gets one second to exit before it is
                        ' killed.
                        If Not myProcess.WaitForExit(1000) Then myProcess.Kill()
                        sIn.Close()
                        sOut.Close()
                        sErr.Close()
                        myProcess.Close()

                        resp = resFromApp

                    Catch ex As Exception
                        ' A start failure, such as a missing program, has its exception message
                        ' spoken as the reply.
                        resp = ex.Message
                    End Try
                End If

                ' SpeakAsync lets the recognition handler return while the reply is still being
                ' spoken.
                Synth.SpeakAsync(resp)
            End If
        Next
    End Sub

    Private Sub pctX_Click(sender As Object, e As EventArgs) Handles pctX.Click
        End
    End Sub

    ''' <summary>
    ''' Fills the working area of the primary screen, which excludes the taskbar.
    ''' </summary>
    Private Sub refreshForm()
        Me.Left = Screen.PrimaryScreen.WorkingArea.Left
        Me.Top = Screen.PrimaryScreen.WorkingArea.Top
        Me.Width = Screen.PrimaryScreen.WorkingArea.Width
        Me.Height = Screen.PrimaryScreen.WorkingArea.Height
    End Sub

    Private Sub refreshFormContent()

        ' The close picture is pinned to the top-right corner in both modes.
        pctX.Top = Me.Top
        pctX.Left = Me.Width - pctX.Width

        Select Case CurrentMode
            Case Mode.Standby
                pctLogo.Visible = True
                pctLogoFenrara.Visible = False
                lblCommand.Visible = False
                pnlEdit.Visible = False

                ' Centers the logo: on a 1920-pixel-wide form with a 200-pixel logo, Left = (1920
                ' - 200) / 2 = 860.
                pctLogo.Left = (Me.Width - pctLogo.Width) / 2
                pctLogo.Top = (Me.Height - pctLogo.Height) / 2
            Case Mode.Console
                pctLogo.Visible = False
                pctLogoFenrara.Visible = True
                lblCommand.Visible = True
                pnlEdit.Visible = True

                pctLogo.Left = 0
                pctLogo.Top = 0

                ' Keeps the panel's left margin on the right too: with Left 20 on a 1920-pixel
                ' form, Width = 1920 - 40 = 1880.
                pnlEdit.Width = Me.Width - pnlEdit.Left * 2
                pnlEdit.Height = Me.Height - pnlEdit.Top

                refreshPnlEditContent()
        End Select
    End Sub

    Private Sub refreshPnlEditContent()
        ' The same margin rule places txtFile inside the panel.
        txtFile.Width = pnlEdit.Width - txtFile.Left * 2
        txtFile.Height = pnlEdit.Height - txtFile.Top * 2
    End Sub

    ''' <summary>
    ''' cPlay loads the configured musicPath as the player URL instead of resuming. Next and
    ''' previous act on whatever the player has loaded, and each volume command moves it by 10.
    ''' </summary>
    Private Sub musicControl(ByVal Command As MusicCommand)

        Select Case Command
            Case MusicCommand.cPlay
                wmp.URL = MusicPath
            Case MusicCommand.cStop
                wmp.controls.stop()
            Case MusicCommand.cNext
                wmp.controls.next()
            Case MusicCommand.cPrev
                wmp.controls.previous()
            Case MusicCommand.cMoreVolume
                wmp.settings.volume += 10
            Case MusicCommand.cLessVolume
                wmp.settings.volume -= 10
        End Select

    End Sub

    ''' <summary>
    ''' Each edit link records its target in CurrentDoing, then loads that file into the shared
    ''' txtFile, replacing whatever it held.
    ''' </summary>
    Private Sub lblEditCommands_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblEditCommands.LinkClicked
        CurrentDoing = Doing.editCommands
        txtFile.LoadFile(FILE_CMDS, RichTextBoxStreamType.PlainText)
        ShowSaveCancel()
    End Sub

    Private Sub lblEditCfg_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblEditCfg.LinkClicked
        CurrentDoing = Doing.editCfg
        ' The voice picker is shown only while editing the config.
        cmbVoices.Visible = True
        txtFile.LoadFile(FILE_CFG, RichTextBoxStreamType.PlainText)
        ShowSaveCancel()
    End Sub

    Private Sub lblEditMusicPlaylist_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblEditMusicPlaylist.LinkClicked
        CurrentDoing = Doing.editMusicPlaylist
        txtFile.LoadFile(FILE_MPL, RichTextBoxStreamType.PlainText)
        ShowSaveCancel()
    End Sub

    Private Sub ShowSaveCancel()
        lblSave.Visible = True
        lblCancel.Visible = True
        lblEditCommands.Visible = False
        lblEditCfg.Visible = False
        lblEditMusicPlaylist.Visible = False
        txtFile.Visible = True
    End Sub

    Private Sub HideSaveCancel()
        lblSave.Visible = False
        lblCancel.Visible = False
        lblEditCommands.Visible = True
        lblEditCfg.Visible = True
        lblEditMusicPlaylist.Visible = True
        cmbVoices.Visible = False
        txtFile.Visible = False
    End Sub

    ''' <summary>
    ''' Saving commands or config rebuilds and reloads the grammar, because both the names and the
    ''' computer name feed it. Config also re-selects the voice without adding entries again and
    ''' reloads the logo. The playlist is only written to disk.
    ''' </summary>
    Private Sub lblSave_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblSave.LinkClicked
        Select Case CurrentDoing
            Case Doing.editCommands
                txtFile.SaveFile(FILE_CMDS, RichTextBoxStreamType.PlainText)
                loadCommands()
                updateGrammarFile()
                loadRecoCommands()
            Case Doing.editCfg
                txtFile.SaveFile(FILE_CFG, RichTextBoxStreamType.PlainText)
                loadCfg()
                updateGrammarFile()
                loadRecoCommands()
                loadVoices(True)
                loadLogo()
            Case Doing.editMusicPlaylist
                txtFile.SaveFile(FILE_MPL, RichTextBoxStreamType.PlainText)
        End Select

        ' txtFile is hidden here; after a commands or config save it holds the grammar XML, not
        ' the edited file.
        HideSaveCancel()
    End Sub

    Private Sub lblCancel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblCancel.LinkClicked
        HideSaveCancel()
    End Sub

    Private Sub txtFile_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtFile.DragDrop
        If CurrentDoing = Doing.editMusicPlaylist Then
            ' Each dropped path goes on a new line at the end of the text, only while the playlist
            ' is being edited.
            Dim FileList As String() = e.Data.GetData(DataFormats.FileDrop)
            For Each File As String In FileList
                txtFile.Text = txtFile.Text & vbCrLf & File
            Next
        End If
    End Sub

    Private Sub txtFile_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtFile.DragEnter
        ' Outside playlist editing the drop effect is not set, so the drop is refused.
        If CurrentDoing = Doing.editMusicPlaylist Then
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        End If
    End Sub

    Private Sub cmbVoices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbVoices.SelectedIndexChanged
        ' The greeting is spoken on every voice change, including selections made from code in
        ' loadVoices.
        Synth.SelectVoice(cmbVoices.SelectedItem.ToString)
        Synth.SpeakAsync(HelloPhrase)
    End Sub

    ''' <summary>
    ''' Builds an SRGS grammar whose root rule is the computer name followed by one command name, so
    ''' the recognizer accepts only "&lt;name&gt; &lt;command&gt;" phrases. The XML is assembled in
    ''' txtFile and saved as plain text to gra.grxml. Chr(34) supplies the double quotes around
    ''' attribute values.
    ''' </summary>
    Private Sub updateGrammarFile()
        Dim plhFirst As String = "<grammar version=" & Chr(34) & "1.0" & Chr(34) & " mode=" & Chr(34) & "voice" & Chr(34) & " root=" & Chr(34) & "commands" & Chr(34) & " xml:lang=" & Chr(34) & "en-US" & Chr(34) & " xml:base=" & Chr(34) & "http://www.contoso.com/" & Chr(34) & " xmlns=" & Chr(34) & "http://www.w3.org/2001/06/grammar" & Chr(34) & " xmlns:sapi=" & Chr(34) & "http://schemas.microsoft.com/Speech/2002/06/SRGSExtensions" & Chr(34) & ">" _
                                        & "<rule id=" & Chr(34) & "commands" & Chr(34) & ">" _
                                            & "<ruleref uri=" & Chr(34) & "#active" & Chr(34) & "/>" _
                                            & "<ruleref uri=" & Chr(34) & "#object" & Chr(34) & "/>" _
                                        & "</rule>" _
                                        & "<rule id=" & Chr(34) & "active" & Chr(34) & ">" _
                                            & "<one-of>" _
                                                & "<item>"
        Dim plhMiddle As String = "</item>" _
                                  & "</one-of>" _
                              & "</rule>" _
                              & "<rule id=" & Chr(34) & "object" & Chr(34) & ">" _
                                  & "<item>" _
                                      & "<one-of>"
        Dim plhLast As String = "</one-of>" _
                              & "</item>" _
                          & "</rule>" _
                      & "</grammar>"

        txtFile.Text = plhFirst
        txtFile.Text = txtFile.Text & ComputerName & plhMiddle

        For Each c As String In CommandsList
            If c.StartsWith("#") OrElse Trim(c) = "" Then Continue For
            ' Every non-comment, non-blank command line adds its spoken-name field as one choice.
            txtFile.Text = txtFile.Text & "<item>" & Trim(c.Split("|")(3)) & "</item>"
        Next

        txtFile.Text = txtFile.Text & plhLast

        txtFile.SaveFile(FILE_GRA, RichTextBoxStreamType.PlainText)
    End Sub

    ''' <summary>
    ''' Reads "key|value" lines: "computerName | jarvis" sets ComputerName to "jarvis". Unknown keys
    ''' and blank lines fall through the Select, and a key absent from the file keeps its previous
    ''' value.
    ''' </summary>
    Private Sub loadCfg()
        txtFile.LoadFile(FILE_CFG, RichTextBoxStreamType.PlainText)

        Dim lines() As String = txtFile.Text.Split(vbLf.ToCharArray)
        For Each line As String In lines
            If line.StartsWith("#") Then Continue For
            Select Case Trim(line.Split("|")(0))
                Case "computerName"
                    ComputerName = Trim(line.Split("|")(1))
                Case "voiceName"
                    VoiceName = Trim(line.Split("|")(1))
                Case "musicPath"
                    MusicPath = Trim(line.Split("|")(1))
                Case "repeatPhrase"
                    RepeatPhrase = Trim(line.Split("|")(1))
                Case "helloPhrase"
                    HelloPhrase = Trim(line.Split("|")(1))
                Case "logoPath"
                    LogoPath = Trim(line.Split("|")(1))
            End Select
        Next
    End Sub
End Class

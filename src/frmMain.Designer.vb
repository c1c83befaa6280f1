<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pctLogo = New System.Windows.Forms.PictureBox()
        Me.pctX = New System.Windows.Forms.PictureBox()
        Me.lblEditCommands = New System.Windows.Forms.LinkLabel()
        Me.txtFile = New System.Windows.Forms.RichTextBox()
        Me.lblSave = New System.Windows.Forms.LinkLabel()
        Me.lblCancel = New System.Windows.Forms.LinkLabel()
        Me.pnlEdit = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblEditCfg = New System.Windows.Forms.LinkLabel()
        Me.lblEditMusicPlaylist = New System.Windows.Forms.LinkLabel()
        Me.cmbVoices = New System.Windows.Forms.ComboBox()
        Me.lblCommand = New System.Windows.Forms.Label()
        Me.pctLogoFenrara = New System.Windows.Forms.PictureBox()
        CType(Me.pctLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEdit.SuspendLayout()
        CType(Me.pctLogoFenrara, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pctLogo
        '
        Me.pctLogo.ErrorImage = My.Resources.Resources.logow
        Me.pctLogo.Image = My.Resources.Resources.logow
        Me.pctLogo.Location = New System.Drawing.Point(13, 13)
        Me.pctLogo.Margin = New System.Windows.Forms.Padding(4)
        Me.pctLogo.Name = "pctLogo"
        Me.pctLogo.Size = New System.Drawing.Size(400, 99)
        Me.pctLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pctLogo.TabIndex = 1
        Me.pctLogo.TabStop = False
        '
        'pctX
        '
        Me.pctX.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pctX.Image = My.Resources.Resources.wait
        Me.pctX.Location = New System.Drawing.Point(596, 13)
        Me.pctX.Margin = New System.Windows.Forms.Padding(4)
        Me.pctX.Name = "pctX"
        Me.pctX.Size = New System.Drawing.Size(16, 16)
        Me.pctX.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pctX.TabIndex = 0
        Me.pctX.TabStop = False
        '
        'lblEditCommands
        '
        Me.lblEditCommands.AutoSize = True
        Me.lblEditCommands.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEditCommands.LinkColor = System.Drawing.Color.White
        Me.lblEditCommands.Location = New System.Drawing.Point(4, 0)
        Me.lblEditCommands.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEditCommands.Name = "lblEditCommands"
        Me.lblEditCommands.Size = New System.Drawing.Size(122, 16)
        Me.lblEditCommands.TabIndex = 3
        Me.lblEditCommands.TabStop = True
        Me.lblEditCommands.Text = "Edit Commands"
        '
        'txtFile
        '
        Me.txtFile.DetectUrls = False
        Me.txtFile.Location = New System.Drawing.Point(4, 50)
        Me.txtFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(308, 323)
        Me.txtFile.TabIndex = 2
        Me.txtFile.Text = ""
        Me.txtFile.Visible = False
        '
        'lblSave
        '
        Me.lblSave.AutoSize = True
        Me.lblSave.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSave.LinkColor = System.Drawing.Color.White
        Me.lblSave.Location = New System.Drawing.Point(280, 0)
        Me.lblSave.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSave.Name = "lblSave"
        Me.lblSave.Size = New System.Drawing.Size(44, 16)
        Me.lblSave.TabIndex = 4
        Me.lblSave.TabStop = True
        Me.lblSave.Text = "Save"
        Me.lblSave.Visible = False
        '
        'lblCancel
        '
        Me.lblCancel.AutoSize = True
        Me.lblCancel.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCancel.LinkColor = System.Drawing.Color.White
        Me.lblCancel.Location = New System.Drawing.Point(4, 16)
        Me.lblCancel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCancel.Name = "lblCancel"
        Me.lblCancel.Size = New System.Drawing.Size(57, 16)
        Me.lblCancel.TabIndex = 5
        Me.lblCancel.TabStop = True
        Me.lblCancel.Text = "Cancel"
        Me.lblCancel.Visible = False
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.lblEditCommands)
        Me.pnlEdit.Controls.Add(Me.lblEditCfg)
        Me.pnlEdit.Controls.Add(Me.lblEditMusicPlaylist)
        Me.pnlEdit.Controls.Add(Me.lblSave)
        Me.pnlEdit.Controls.Add(Me.lblCancel)
        Me.pnlEdit.Controls.Add(Me.cmbVoices)
        Me.pnlEdit.Controls.Add(Me.txtFile)
        Me.pnlEdit.Location = New System.Drawing.Point(13, 171)
        Me.pnlEdit.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlEdit.Name = "pnlEdit"
        Me.pnlEdit.Size = New System.Drawing.Size(337, 408)
        Me.pnlEdit.TabIndex = 7
        '
        'lblEditCfg
        '
        Me.lblEditCfg.AutoSize = True
        Me.lblEditCfg.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEditCfg.LinkColor = System.Drawing.Color.White
        Me.lblEditCfg.Location = New System.Drawing.Point(134, 0)
        Me.lblEditCfg.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEditCfg.Name = "lblEditCfg"
        Me.lblEditCfg.Size = New System.Drawing.Size(138, 16)
        Me.lblEditCfg.TabIndex = 9
        Me.lblEditCfg.TabStop = True
        Me.lblEditCfg.Text = "Edit Configuration"
        '
        'lblEditMusicPlaylist
        '
        Me.lblEditMusicPlaylist.AutoSize = True
        Me.lblEditMusicPlaylist.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEditMusicPlaylist.LinkColor = System.Drawing.Color.White
        Me.lblEditMusicPlaylist.Location = New System.Drawing.Point(280, 0)
        Me.lblEditMusicPlaylist.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEditMusicPlaylist.Name = "lblEditMusicPlaylist"
        Me.lblEditMusicPlaylist.Size = New System.Drawing.Size(146, 16)
        Me.lblEditMusicPlaylist.TabIndex = 10
        Me.lblEditMusicPlaylist.TabStop = True
        Me.lblEditMusicPlaylist.Text = "Edit Music Playlist"
        '
        'cmbVoices
        '
        Me.cmbVoices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVoices.FormattingEnabled = True
        Me.cmbVoices.Location = New System.Drawing.Point(68, 19)
        Me.cmbVoices.Name = "cmbVoices"
        Me.cmbVoices.Size = New System.Drawing.Size(152, 24)
        Me.cmbVoices.TabIndex = 8
        Me.cmbVoices.Visible = False
        '
        'lblCommand
        '
        Me.lblCommand.AutoSize = True
        Me.lblCommand.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCommand.Location = New System.Drawing.Point(13, 116)
        Me.lblCommand.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCommand.Name = "lblCommand"
        Me.lblCommand.Size = New System.Drawing.Size(82, 16)
        Me.lblCommand.TabIndex = 8
        Me.lblCommand.Text = "Command"
        '
        'pctLogoFenrara
        '
        Me.pctLogoFenrara.ErrorImage = My.Resources.Resources.logow
        Me.pctLogoFenrara.Image = My.Resources.Resources.logow
        Me.pctLogoFenrara.Location = New System.Drawing.Point(13, 13)
        Me.pctLogoFenrara.Margin = New System.Windows.Forms.Padding(4)
        Me.pctLogoFenrara.Name = "pctLogoFenrara"
        Me.pctLogoFenrara.Size = New System.Drawing.Size(400, 99)
        Me.pctLogoFenrara.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pctLogoFenrara.TabIndex = 9
        Me.pctLogoFenrara.TabStop = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(625, 610)
        Me.Controls.Add(Me.lblCommand)
        Me.Controls.Add(Me.pnlEdit)
        Me.Controls.Add(Me.pctX)
        Me.Controls.Add(Me.pctLogo)
        Me.Controls.Add(Me.pctLogoFenrara)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmMain"
        Me.Text = "Fenrara"
        CType(Me.pctLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEdit.ResumeLayout(False)
        Me.pnlEdit.PerformLayout()
        CType(Me.pctLogoFenrara, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pctX As System.Windows.Forms.PictureBox
    Friend WithEvents pctLogo As System.Windows.Forms.PictureBox
    Friend WithEvents txtFile As System.Windows.Forms.RichTextBox
    Friend WithEvents lblEditCommands As System.Windows.Forms.LinkLabel
    Friend WithEvents lblSave As System.Windows.Forms.LinkLabel
    Friend WithEvents lblCancel As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlEdit As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblCommand As System.Windows.Forms.Label
    Friend WithEvents cmbVoices As System.Windows.Forms.ComboBox
    Friend WithEvents lblEditCfg As System.Windows.Forms.LinkLabel
    Friend WithEvents pctLogoFenrara As System.Windows.Forms.PictureBox
    Friend WithEvents lblEditMusicPlaylist As System.Windows.Forms.LinkLabel

End Class

Imports lordaRo

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Regenerator
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Regenerator))
        Me.bwMaster = New System.ComponentModel.BackgroundWorker()
        Me.mnuDestro = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuDxInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDxSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDxGameFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDxSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDxLinks = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDxLinksFMania = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDxLinksFManiaForum = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDxLinksSGForum = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDxLinksFifaMaster = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDxLinksFifasoccer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDxLinksRSSSF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDxExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.dlgOpen = New System.Windows.Forms.FolderBrowserDialog()
        Me.lblStatus = New lordaRo.i68Label()
        Me.boxBar = New lordaRo.i68BevelBox()
        Me.chboxBar = New System.Windows.Forms.CheckBox()
        Me.pbOperation = New System.Windows.Forms.ProgressBar()
        Me.lblDescriptor = New lordaRo.i68Label()
        Me.lblMain = New lordaRo.i68Label()
        Me.btnGo = New lordaRo.i68BevelButton()
        Me.btnCancel = New lordaRo.i68BevelButton()
        Me.btnFlag = New System.Windows.Forms.Button()
        Me.mnuDestro.SuspendLayout()
        Me.boxBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'bwMaster
        '
        '
        'mnuDestro
        '
        Me.mnuDestro.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDxInfo, Me.mnuDxSeparator1, Me.mnuDxGameFolder, Me.mnuDxSeparator2, Me.mnuDxLinks, Me.mnuDxExit})
        Me.mnuDestro.Name = "mnuDestro"
        Me.mnuDestro.Size = New System.Drawing.Size(191, 104)
        '
        'mnuDxInfo
        '
        Me.mnuDxInfo.Name = "mnuDxInfo"
        Me.mnuDxInfo.Size = New System.Drawing.Size(190, 22)
        Me.mnuDxInfo.Text = "Info"
        '
        'mnuDxSeparator1
        '
        Me.mnuDxSeparator1.Name = "mnuDxSeparator1"
        Me.mnuDxSeparator1.Size = New System.Drawing.Size(187, 6)
        '
        'mnuDxGameFolder
        '
        Me.mnuDxGameFolder.Name = "mnuDxGameFolder"
        Me.mnuDxGameFolder.Size = New System.Drawing.Size(190, 22)
        Me.mnuDxGameFolder.Text = "Set Main Game Folder"
        '
        'mnuDxSeparator2
        '
        Me.mnuDxSeparator2.Name = "mnuDxSeparator2"
        Me.mnuDxSeparator2.Size = New System.Drawing.Size(187, 6)
        '
        'mnuDxLinks
        '
        Me.mnuDxLinks.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDxLinksFMania, Me.mnuDxLinksFManiaForum, Me.mnuDxLinksSGForum, Me.mnuDxLinksFifaMaster, Me.mnuDxLinksFifasoccer, Me.mnuDxLinksRSSSF})
        Me.mnuDxLinks.Name = "mnuDxLinks"
        Me.mnuDxLinks.Size = New System.Drawing.Size(190, 22)
        Me.mnuDxLinks.Text = "Links"
        '
        'mnuDxLinksFMania
        '
        Me.mnuDxLinksFMania.Name = "mnuDxLinksFMania"
        Me.mnuDxLinksFMania.Size = New System.Drawing.Size(293, 22)
        Me.mnuDxLinksFMania.Text = "Fifamania.it"
        '
        'mnuDxLinksFManiaForum
        '
        Me.mnuDxLinksFManiaForum.Name = "mnuDxLinksFManiaForum"
        Me.mnuDxLinksFManiaForum.Size = New System.Drawing.Size(293, 22)
        Me.mnuDxLinksFManiaForum.Text = "Fifamania Forum"
        '
        'mnuDxLinksSGForum
        '
        Me.mnuDxLinksSGForum.Name = "mnuDxLinksSGForum"
        Me.mnuDxLinksSGForum.Size = New System.Drawing.Size(293, 22)
        Me.mnuDxLinksSGForum.Text = "Soccergaming Forum"
        '
        'mnuDxLinksFifaMaster
        '
        Me.mnuDxLinksFifaMaster.Name = "mnuDxLinksFifaMaster"
        Me.mnuDxLinksFifaMaster.Size = New System.Drawing.Size(293, 22)
        Me.mnuDxLinksFifaMaster.Text = "FifaMaster"
        '
        'mnuDxLinksFifasoccer
        '
        Me.mnuDxLinksFifasoccer.Name = "mnuDxLinksFifasoccer"
        Me.mnuDxLinksFifasoccer.Size = New System.Drawing.Size(293, 22)
        Me.mnuDxLinksFifasoccer.Text = "Fifasoccer.ru"
        '
        'mnuDxLinksRSSSF
        '
        Me.mnuDxLinksRSSSF.Name = "mnuDxLinksRSSSF"
        Me.mnuDxLinksRSSSF.Size = New System.Drawing.Size(293, 22)
        Me.mnuDxLinksRSSSF.Text = "Record Sport Soccer Statistics Foundation"
        '
        'mnuDxExit
        '
        Me.mnuDxExit.Name = "mnuDxExit"
        Me.mnuDxExit.Size = New System.Drawing.Size(190, 22)
        Me.mnuDxExit.Text = "Exit"
        '
        'dlgOpen
        '
        Me.dlgOpen.Description = "Browse for Fifa11 main folder..."
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus.ContextMenuStrip = Me.mnuDestro
        Me.lblStatus.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Lavender
        Me.lblStatus.HoverColor = System.Drawing.Color.Lime
        Me.lblStatus.IsMouseActive = False
        Me.lblStatus.Location = New System.Drawing.Point(18, 103)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.ShadowColor = System.Drawing.Color.Black
        Me.lblStatus.ShadowOffsets = New System.Drawing.Point(3, 4)
        Me.lblStatus.Size = New System.Drawing.Size(147, 22)
        Me.lblStatus.TabIndex = 24
        Me.lblStatus.Text = "Scrolling Values"
        '
        'boxBar
        '
        Me.boxBar.BackColor = System.Drawing.Color.SlateGray
        Me.boxBar.BorderColor = System.Drawing.Color.SlateGray
        Me.boxBar.BorderSize = 5.0!
        Me.boxBar.BorderStyle = System.Windows.Forms.ButtonBorderStyle.Outset
        Me.boxBar.ContextMenuStrip = Me.mnuDestro
        Me.boxBar.Controls.Add(Me.chboxBar)
        Me.boxBar.Controls.Add(Me.pbOperation)
        Me.boxBar.Controls.Add(Me.lblDescriptor)
        Me.boxBar.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.boxBar.Location = New System.Drawing.Point(122, 269)
        Me.boxBar.Name = "boxBar"
        Me.boxBar.Size = New System.Drawing.Size(360, 66)
        Me.boxBar.TabIndex = 23
        Me.boxBar.Visible = False
        '
        'chboxBar
        '
        Me.chboxBar.Appearance = System.Windows.Forms.Appearance.Button
        Me.chboxBar.BackColor = System.Drawing.Color.Transparent
        Me.chboxBar.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chboxBar.Checked = True
        Me.chboxBar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chboxBar.ContextMenuStrip = Me.mnuDestro
        Me.chboxBar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chboxBar.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chboxBar.Location = New System.Drawing.Point(16, 31)
        Me.chboxBar.Name = "chboxBar"
        Me.chboxBar.Size = New System.Drawing.Size(324, 25)
        Me.chboxBar.TabIndex = 25
        Me.chboxBar.Text = "Take care of edited files stored directly in folders"
        Me.chboxBar.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chboxBar.UseVisualStyleBackColor = False
        '
        'pbOperation
        '
        Me.pbOperation.Location = New System.Drawing.Point(18, 31)
        Me.pbOperation.Name = "pbOperation"
        Me.pbOperation.Size = New System.Drawing.Size(322, 23)
        Me.pbOperation.TabIndex = 26
        '
        'lblDescriptor
        '
        Me.lblDescriptor.BackColor = System.Drawing.Color.Transparent
        Me.lblDescriptor.ContextMenuStrip = Me.mnuDestro
        Me.lblDescriptor.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescriptor.ForeColor = System.Drawing.Color.DarkOrange
        Me.lblDescriptor.HoverColor = System.Drawing.Color.Lime
        Me.lblDescriptor.IsMouseActive = False
        Me.lblDescriptor.Location = New System.Drawing.Point(18, 11)
        Me.lblDescriptor.Name = "lblDescriptor"
        Me.lblDescriptor.ShadowColor = System.Drawing.Color.Black
        Me.lblDescriptor.ShadowOffsets = New System.Drawing.Point(2, 3)
        Me.lblDescriptor.Size = New System.Drawing.Size(322, 19)
        Me.lblDescriptor.TabIndex = 25
        Me.lblDescriptor.Text = "Click to change behavior..."
        '
        'lblMain
        '
        Me.lblMain.BackColor = System.Drawing.Color.Transparent
        Me.lblMain.ContextMenuStrip = Me.mnuDestro
        Me.lblMain.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMain.ForeColor = System.Drawing.Color.DarkOrange
        Me.lblMain.HoverColor = System.Drawing.Color.Lime
        Me.lblMain.IsMouseActive = False
        Me.lblMain.Location = New System.Drawing.Point(18, 68)
        Me.lblMain.Name = "lblMain"
        Me.lblMain.ShadowColor = System.Drawing.Color.Black
        Me.lblMain.ShadowOffsets = New System.Drawing.Point(5, 8)
        Me.lblMain.Size = New System.Drawing.Size(409, 25)
        Me.lblMain.TabIndex = 21
        Me.lblMain.Text = "Opening application"
        '
        'btnGo
        '
        Me.btnGo.Backcolor = System.Drawing.Color.SlateGray
        Me.btnGo.BorderColor = System.Drawing.Color.SlateGray
        Me.btnGo.BorderSize = 5.0!
        Me.btnGo.BorderStyle = System.Windows.Forms.ButtonBorderStyle.Outset
        Me.btnGo.Caption = "GO!"
        Me.btnGo.ContextMenuStrip = Me.mnuDestro
        Me.btnGo.Font = New System.Drawing.Font("Arial Rounded MT Bold", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGo.ForeColor = System.Drawing.Color.LimeGreen
        Me.btnGo.HoverColor = System.Drawing.Color.DarkGreen
        Me.btnGo.IsMouseActive = True
        Me.btnGo.Location = New System.Drawing.Point(18, 285)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(65, 50)
        Me.btnGo.TabIndex = 15
        '
        'btnCancel
        '
        Me.btnCancel.Backcolor = System.Drawing.Color.SlateGray
        Me.btnCancel.BorderColor = System.Drawing.Color.SlateGray
        Me.btnCancel.BorderSize = 5.0!
        Me.btnCancel.BorderStyle = System.Windows.Forms.ButtonBorderStyle.Outset
        Me.btnCancel.Caption = "EXIT"
        Me.btnCancel.ContextMenuStrip = Me.mnuDestro
        Me.btnCancel.Font = New System.Drawing.Font("Arial Rounded MT Bold", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.Tomato
        Me.btnCancel.HoverColor = System.Drawing.Color.DarkRed
        Me.btnCancel.IsMouseActive = True
        Me.btnCancel.Location = New System.Drawing.Point(521, 285)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(65, 50)
        Me.btnCancel.TabIndex = 14
        '
        'btnFlag
        '
        Me.btnFlag.BackgroundImage = CType(resources.GetObject("btnFlag.BackgroundImage"), System.Drawing.Image)
        ' Mono draws no button at all with a stretched background image; the flags are made at the button's size.
        Me.btnFlag.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Tile
        Me.btnFlag.ContextMenuStrip = Me.mnuDestro
        Me.btnFlag.FlatAppearance.BorderSize = 0
        Me.btnFlag.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnFlag.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnFlag.Location = New System.Drawing.Point(432, 80)
        Me.btnFlag.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFlag.Name = "btnFlag"
        Me.btnFlag.Size = New System.Drawing.Size(65, 32)
        Me.btnFlag.TabIndex = 26
        Me.btnFlag.UseVisualStyleBackColor = True
        '
        'Regenerator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.SlateGray
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(600, 360)
        Me.ContextMenuStrip = Me.mnuDestro
        Me.Controls.Add(Me.btnFlag)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.boxBar)
        Me.Controls.Add(Me.lblMain)
        Me.Controls.Add(Me.btnGo)
        Me.Controls.Add(Me.btnCancel)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "Regenerator"
        Me.Text = "Regenerator"
        Me.mnuDestro.ResumeLayout(False)
        Me.boxBar.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As i68BevelButton
    Friend WithEvents btnGo As i68BevelButton
    Friend WithEvents bwMaster As System.ComponentModel.BackgroundWorker
    Friend WithEvents lblMain As i68Label
    Friend WithEvents boxBar As i68BevelBox
    Friend WithEvents lblStatus As i68Label
    Friend WithEvents mnuDestro As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuDxInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDxSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDxLinks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDxLinksFMania As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDxLinksFManiaForum As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDxLinksSGForum As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDxLinksFifaMaster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDxLinksFifasoccer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDxLinksRSSSF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDxExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblDescriptor As i68Label
    Friend WithEvents pbOperation As System.Windows.Forms.ProgressBar
    Friend WithEvents chboxBar As System.Windows.Forms.CheckBox
    Friend WithEvents dlgOpen As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents mnuDxSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDxGameFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnFlag As System.Windows.Forms.Button

End Class

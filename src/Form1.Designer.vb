<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RegisterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.LabelPhase = New System.Windows.Forms.Label
        Me.MoreButton = New System.Windows.Forms.Button
        Me.ActiveEXE = New System.Windows.Forms.CheckedListBox
        Me.ButtonC = New System.Windows.Forms.Button
        Me.AppName = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Explain2 = New System.Windows.Forms.Label
        Me.Explain1 = New System.Windows.Forms.Label
        Me.Button12 = New System.Windows.Forms.Button
        Me.PhaseBack = New System.Windows.Forms.Label
        Me.ShowStage = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.PercentLabel = New System.Windows.Forms.Label
        Me.ShowPercent = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Button1 = New System.Windows.Forms.Button
        Me.BackComplete = New System.Windows.Forms.Timer(Me.components)
        Me.OperationCancel = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(404, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem, Me.VersionToolStripMenuItem, Me.RegisterToolStripMenuItem})
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
        Me.AboutToolStripMenuItem.Text = "&About"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'VersionToolStripMenuItem
        '
        Me.VersionToolStripMenuItem.Name = "VersionToolStripMenuItem"
        Me.VersionToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.VersionToolStripMenuItem.Text = "&Version"
        '
        'RegisterToolStripMenuItem
        '
        Me.RegisterToolStripMenuItem.Name = "RegisterToolStripMenuItem"
        Me.RegisterToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.RegisterToolStripMenuItem.Text = "&Register"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(15, 114)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(144, 17)
        Me.CheckBox1.TabIndex = 49
        Me.CheckBox1.Text = "Advanced Registry Scan"
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(101, 113)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(79, 42)
        Me.Button2.TabIndex = 48
        Me.Button2.Text = "Bypass Phase 1"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'LabelPhase
        '
        Me.LabelPhase.Location = New System.Drawing.Point(12, 33)
        Me.LabelPhase.Name = "LabelPhase"
        Me.LabelPhase.Size = New System.Drawing.Size(161, 17)
        Me.LabelPhase.TabIndex = 47
        Me.LabelPhase.Text = "Current Phase 1/7:"
        '
        'MoreButton
        '
        Me.MoreButton.Location = New System.Drawing.Point(326, 183)
        Me.MoreButton.Name = "MoreButton"
        Me.MoreButton.Size = New System.Drawing.Size(55, 22)
        Me.MoreButton.TabIndex = 46
        Me.MoreButton.Text = "More"
        Me.MoreButton.UseVisualStyleBackColor = True
        Me.MoreButton.Visible = False
        '
        'ActiveEXE
        '
        Me.ActiveEXE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ActiveEXE.FormattingEnabled = True
        Me.ActiveEXE.HorizontalScrollbar = True
        Me.ActiveEXE.Location = New System.Drawing.Point(202, 53)
        Me.ActiveEXE.Name = "ActiveEXE"
        Me.ActiveEXE.Size = New System.Drawing.Size(179, 122)
        Me.ActiveEXE.TabIndex = 45
        Me.ActiveEXE.Visible = False
        '
        'ButtonC
        '
        Me.ButtonC.Location = New System.Drawing.Point(15, 178)
        Me.ButtonC.Name = "ButtonC"
        Me.ButtonC.Size = New System.Drawing.Size(92, 22)
        Me.ButtonC.TabIndex = 44
        Me.ButtonC.Text = "Change Name"
        Me.ButtonC.UseVisualStyleBackColor = True
        '
        'AppName
        '
        Me.AppName.Location = New System.Drawing.Point(12, 158)
        Me.AppName.Name = "AppName"
        Me.AppName.Size = New System.Drawing.Size(112, 17)
        Me.AppName.TabIndex = 43
        Me.AppName.Text = "ApplicationName"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 141)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 17)
        Me.Label3.TabIndex = 42
        Me.Label3.Text = "Capturing:"
        '
        'Explain2
        '
        Me.Explain2.Location = New System.Drawing.Point(199, 134)
        Me.Explain2.Name = "Explain2"
        Me.Explain2.Size = New System.Drawing.Size(182, 71)
        Me.Explain2.TabIndex = 41
        Me.Explain2.Text = "This is the final step all temp files are cleared and the application is captured" & _
            "."
        '
        'Explain1
        '
        Me.Explain1.Location = New System.Drawing.Point(199, 54)
        Me.Explain1.Name = "Explain1"
        Me.Explain1.Size = New System.Drawing.Size(182, 71)
        Me.Explain1.TabIndex = 40
        Me.Explain1.Text = "Phase 5 if the registry analyzation phase. This can take hours but you can leave " & _
            "it running the background."
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(101, 66)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(79, 42)
        Me.Button12.TabIndex = 39
        Me.Button12.Text = "Abort"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'PhaseBack
        '
        Me.PhaseBack.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PhaseBack.Location = New System.Drawing.Point(192, 32)
        Me.PhaseBack.Name = "PhaseBack"
        Me.PhaseBack.Size = New System.Drawing.Size(203, 183)
        Me.PhaseBack.TabIndex = 38
        Me.PhaseBack.Text = "Phase 1:"
        '
        'ShowStage
        '
        Me.ShowStage.Location = New System.Drawing.Point(102, 221)
        Me.ShowStage.Name = "ShowStage"
        Me.ShowStage.Size = New System.Drawing.Size(293, 17)
        Me.ShowStage.TabIndex = 37
        Me.ShowStage.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(21, 221)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(161, 17)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Current Stage:"
        '
        'PercentLabel
        '
        Me.PercentLabel.Location = New System.Drawing.Point(176, 238)
        Me.PercentLabel.Name = "PercentLabel"
        Me.PercentLabel.Size = New System.Drawing.Size(42, 17)
        Me.PercentLabel.TabIndex = 35
        '
        'ShowPercent
        '
        Me.ShowPercent.Location = New System.Drawing.Point(138, 238)
        Me.ShowPercent.Name = "ShowPercent"
        Me.ShowPercent.Size = New System.Drawing.Size(42, 17)
        Me.ShowPercent.TabIndex = 34
        Me.ShowPercent.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(21, 238)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(161, 17)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Progress:"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.Color.White
        Me.ProgressBar1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ProgressBar1.Location = New System.Drawing.Point(15, 258)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(378, 10)
        Me.ProgressBar1.Step = 2
        Me.ProgressBar1.TabIndex = 32
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(15, 66)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(79, 42)
        Me.Button1.TabIndex = 31
        Me.Button1.Text = "Complete Phase One"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'BackComplete
        '
        Me.BackComplete.Interval = 1000
        '
        'OperationCancel
        '
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(404, 279)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.LabelPhase)
        Me.Controls.Add(Me.MoreButton)
        Me.Controls.Add(Me.ActiveEXE)
        Me.Controls.Add(Me.ButtonC)
        Me.Controls.Add(Me.AppName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Explain2)
        Me.Controls.Add(Me.Explain1)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.PhaseBack)
        Me.Controls.Add(Me.ShowStage)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PercentLabel)
        Me.Controls.Add(Me.ShowPercent)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "Capture Applcation"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RegisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents LabelPhase As System.Windows.Forms.Label
    Friend WithEvents MoreButton As System.Windows.Forms.Button
    Friend WithEvents ActiveEXE As System.Windows.Forms.CheckedListBox
    Friend WithEvents ButtonC As System.Windows.Forms.Button
    Friend WithEvents AppName As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Explain2 As System.Windows.Forms.Label
    Friend WithEvents Explain1 As System.Windows.Forms.Label
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents PhaseBack As System.Windows.Forms.Label
    Friend WithEvents ShowStage As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PercentLabel As System.Windows.Forms.Label
    Friend WithEvents ShowPercent As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents BackComplete As System.Windows.Forms.Timer
    Friend WithEvents OperationCancel As System.Windows.Forms.Timer

End Class

Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmECL
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents txtFileOut As System.Windows.Forms.TextBox
	Public WithEvents txtFileIn As System.Windows.Forms.TextBox
	Public WithEvents cmdProcess As System.Windows.Forms.Button
	Public WithEvents chkComments As System.Windows.Forms.CheckBox
	Public WithEvents ChkNullKeys As System.Windows.Forms.CheckBox
	Public CmDialog1Open As System.Windows.Forms.OpenFileDialog
	Public CmDialog1Save As System.Windows.Forms.SaveFileDialog
	Public CmDialog1Font As System.Windows.Forms.FontDialog
	Public CmDialog1Color As System.Windows.Forms.ColorDialog
	Public CmDialog1Print As System.Windows.Forms.PrintDialog
	Public WithEvents txtReport As System.Windows.Forms.TextBox
	Public WithEvents cmdSaveFile As System.Windows.Forms.Button
	Public WithEvents cmdExit As System.Windows.Forms.Button
	Public WithEvents cmdLoadFile As System.Windows.Forms.Button
	Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmECL))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtFileOut = New System.Windows.Forms.TextBox()
        Me.txtFileIn = New System.Windows.Forms.TextBox()
        Me.cmdProcess = New System.Windows.Forms.Button()
        Me.chkComments = New System.Windows.Forms.CheckBox()
        Me.ChkNullKeys = New System.Windows.Forms.CheckBox()
        Me.cmdSaveFile = New System.Windows.Forms.Button()
        Me.cmdLoadFile = New System.Windows.Forms.Button()
        Me.CmDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.CmDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.CmDialog1Font = New System.Windows.Forms.FontDialog()
        Me.CmDialog1Color = New System.Windows.Forms.ColorDialog()
        Me.CmDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.txtReport = New System.Windows.Forms.TextBox()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl0Percent = New System.Windows.Forms.Label()
        Me.lblPercent = New System.Windows.Forms.Label()
        Me.lbl100Percent = New System.Windows.Forms.Label()
        Me.picBoxPercent = New System.Windows.Forms.PictureBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me.picBoxPercent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtFileOut
        '
        Me.txtFileOut.AcceptsReturn = True
        Me.txtFileOut.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileOut.BackColor = System.Drawing.SystemColors.Window
        Me.txtFileOut.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFileOut.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFileOut.Location = New System.Drawing.Point(12, 99)
        Me.txtFileOut.MaxLength = 0
        Me.txtFileOut.Name = "txtFileOut"
        Me.txtFileOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFileOut.Size = New System.Drawing.Size(546, 20)
        Me.txtFileOut.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.txtFileOut, "IMEX converted data file")
        '
        'txtFileIn
        '
        Me.txtFileIn.AcceptsReturn = True
        Me.txtFileIn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileIn.BackColor = System.Drawing.SystemColors.Window
        Me.txtFileIn.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFileIn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFileIn.Location = New System.Drawing.Point(12, 38)
        Me.txtFileIn.MaxLength = 0
        Me.txtFileIn.Name = "txtFileIn"
        Me.txtFileIn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFileIn.Size = New System.Drawing.Size(546, 20)
        Me.txtFileIn.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtFileIn, "Eclipse input data file to be converted")
        '
        'cmdProcess
        '
        Me.cmdProcess.BackColor = System.Drawing.SystemColors.Control
        Me.cmdProcess.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdProcess.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdProcess.Location = New System.Drawing.Point(8, 140)
        Me.cmdProcess.Name = "cmdProcess"
        Me.cmdProcess.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdProcess.Size = New System.Drawing.Size(100, 26)
        Me.cmdProcess.TabIndex = 6
        Me.cmdProcess.Text = "Convert &To IMEX"
        Me.ToolTip1.SetToolTip(Me.cmdProcess, "Start Processing")
        Me.cmdProcess.UseVisualStyleBackColor = False
        '
        'chkComments
        '
        Me.chkComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkComments.BackColor = System.Drawing.SystemColors.Control
        Me.chkComments.Checked = True
        Me.chkComments.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkComments.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkComments.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkComments.Location = New System.Drawing.Point(8, 486)
        Me.chkComments.Name = "chkComments"
        Me.chkComments.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkComments.Size = New System.Drawing.Size(481, 16)
        Me.chkComments.TabIndex = 8
        Me.chkComments.Text = "Include &comments keywords"
        Me.ToolTip1.SetToolTip(Me.chkComments, "Include original comments")
        Me.chkComments.UseVisualStyleBackColor = False
        '
        'ChkNullKeys
        '
        Me.ChkNullKeys.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ChkNullKeys.BackColor = System.Drawing.SystemColors.Control
        Me.ChkNullKeys.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkNullKeys.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkNullKeys.Location = New System.Drawing.Point(9, 464)
        Me.ChkNullKeys.Name = "ChkNullKeys"
        Me.ChkNullKeys.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkNullKeys.Size = New System.Drawing.Size(166, 16)
        Me.ChkNullKeys.TabIndex = 7
        Me.ChkNullKeys.Text = "Include &null keywords"
        Me.ToolTip1.SetToolTip(Me.ChkNullKeys, "Keywords have no equivalent, but do not effect the conversion")
        Me.ChkNullKeys.UseVisualStyleBackColor = False
        '
        'cmdSaveFile
        '
        Me.cmdSaveFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSaveFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSaveFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSaveFile.Location = New System.Drawing.Point(563, 97)
        Me.cmdSaveFile.Name = "cmdSaveFile"
        Me.cmdSaveFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSaveFile.Size = New System.Drawing.Size(55, 23)
        Me.cmdSaveFile.TabIndex = 5
        Me.cmdSaveFile.Text = "Browse"
        Me.ToolTip1.SetToolTip(Me.cmdSaveFile, "Browse for Output File")
        Me.cmdSaveFile.UseVisualStyleBackColor = False
        '
        'cmdLoadFile
        '
        Me.cmdLoadFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLoadFile.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.cmdLoadFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLoadFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLoadFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLoadFile.Location = New System.Drawing.Point(564, 37)
        Me.cmdLoadFile.Name = "cmdLoadFile"
        Me.cmdLoadFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLoadFile.Size = New System.Drawing.Size(55, 23)
        Me.cmdLoadFile.TabIndex = 2
        Me.cmdLoadFile.Text = "Browse"
        Me.ToolTip1.SetToolTip(Me.cmdLoadFile, "Browse Disk for Input File")
        Me.cmdLoadFile.UseVisualStyleBackColor = False
        '
        'txtReport
        '
        Me.txtReport.AcceptsReturn = True
        Me.txtReport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReport.BackColor = System.Drawing.SystemColors.Window
        Me.txtReport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtReport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtReport.Location = New System.Drawing.Point(8, 185)
        Me.txtReport.MaxLength = 0
        Me.txtReport.Multiline = True
        Me.txtReport.Name = "txtReport"
        Me.txtReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtReport.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtReport.Size = New System.Drawing.Size(603, 273)
        Me.txtReport.TabIndex = 10
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(556, 482)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(55, 23)
        Me.cmdExit.TabIndex = 9
        Me.cmdExit.Text = "E&xit"
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(16, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(158, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Name of &IMEX file to be created"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(16, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(169, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name of &E100 file to be converted"
        '
        'lbl0Percent
        '
        Me.lbl0Percent.AutoSize = True
        Me.lbl0Percent.Location = New System.Drawing.Point(119, 123)
        Me.lbl0Percent.Name = "lbl0Percent"
        Me.lbl0Percent.Size = New System.Drawing.Size(21, 13)
        Me.lbl0Percent.TabIndex = 11
        Me.lbl0Percent.Text = "0%"
        Me.lbl0Percent.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblPercent
        '
        Me.lblPercent.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblPercent.AutoSize = True
        Me.lblPercent.Location = New System.Drawing.Point(358, 123)
        Me.lblPercent.Name = "lblPercent"
        Me.lblPercent.Size = New System.Drawing.Size(15, 13)
        Me.lblPercent.TabIndex = 12
        Me.lblPercent.Text = "%"
        Me.lblPercent.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl100Percent
        '
        Me.lbl100Percent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl100Percent.AutoSize = True
        Me.lbl100Percent.Location = New System.Drawing.Point(578, 123)
        Me.lbl100Percent.Name = "lbl100Percent"
        Me.lbl100Percent.Size = New System.Drawing.Size(33, 13)
        Me.lbl100Percent.TabIndex = 13
        Me.lbl100Percent.Text = "100%"
        Me.lbl100Percent.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'picBoxPercent
        '
        Me.picBoxPercent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picBoxPercent.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picBoxPercent.Location = New System.Drawing.Point(114, 141)
        Me.picBoxPercent.Name = "picBoxPercent"
        Me.picBoxPercent.Size = New System.Drawing.Size(489, 25)
        Me.picBoxPercent.TabIndex = 14
        Me.picBoxPercent.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(495, 482)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(55, 23)
        Me.cmdHelp.TabIndex = 15
        Me.cmdHelp.Text = "&About"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(17, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(0, 13)
        Me.Label3.TabIndex = 16
        '
        'frmECL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(627, 514)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.picBoxPercent)
        Me.Controls.Add(Me.lbl100Percent)
        Me.Controls.Add(Me.lblPercent)
        Me.Controls.Add(Me.lbl0Percent)
        Me.Controls.Add(Me.txtFileOut)
        Me.Controls.Add(Me.txtFileIn)
        Me.Controls.Add(Me.cmdProcess)
        Me.Controls.Add(Me.chkComments)
        Me.Controls.Add(Me.ChkNullKeys)
        Me.Controls.Add(Me.txtReport)
        Me.Controls.Add(Me.cmdSaveFile)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdLoadFile)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(372, 429)
        Me.MinimumSize = New System.Drawing.Size(350, 350)
        Me.Name = "frmECL"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Data Importer Version WRITTEN IN FORM -> LOAD"
        CType(Me.picBoxPercent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl0Percent As System.Windows.Forms.Label
    Friend WithEvents lblPercent As System.Windows.Forms.Label
    Friend WithEvents lbl100Percent As System.Windows.Forms.Label
    Friend WithEvents picBoxPercent As System.Windows.Forms.PictureBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents Label3 As Label
#End Region
End Class

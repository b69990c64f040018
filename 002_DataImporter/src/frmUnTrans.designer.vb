<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmUnTrans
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
#End Region 
	Public WithEvents txtFile As System.Windows.Forms.TextBox
	Public WithEvents cmdBrowse As System.Windows.Forms.Button
	Public WithEvents cmdExit As System.Windows.Forms.Button
	Public WithEvents lstUnTrans As System.Windows.Forms.ListBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUnTrans))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.txtFile = New System.Windows.Forms.TextBox
		Me.cmdBrowse = New System.Windows.Forms.Button
		Me.cmdExit = New System.Windows.Forms.Button
		Me.lstUnTrans = New System.Windows.Forms.ListBox
		Me.SuspendLayout()
		Me.txtFile.AcceptsReturn = True
		Me.txtFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtFile.BackColor = System.Drawing.SystemColors.Window
		Me.txtFile.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFile.Location = New System.Drawing.Point(8, 256)
		Me.txtFile.MaxLength = 0
		Me.txtFile.Name = "txtFile"
		Me.txtFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFile.Size = New System.Drawing.Size(322, 20)
		Me.txtFile.TabIndex = 4
		Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse.Location = New System.Drawing.Point(337, 256)
		Me.cmdBrowse.Name = "cmdBrowse"
		Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBrowse.Size = New System.Drawing.Size(65, 21)
		Me.cmdBrowse.TabIndex = 3
		Me.cmdBrowse.Text = "&Browse..."
		Me.cmdBrowse.UseVisualStyleBackColor = False
		Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
		Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdExit.Location = New System.Drawing.Point(337, 293)
		Me.cmdExit.Name = "cmdExit"
		Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdExit.Size = New System.Drawing.Size(65, 25)
		Me.cmdExit.TabIndex = 2
		Me.cmdExit.Text = "&Exit"
		Me.cmdExit.UseVisualStyleBackColor = False
		Me.lstUnTrans.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lstUnTrans.BackColor = System.Drawing.SystemColors.Window
		Me.lstUnTrans.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstUnTrans.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstUnTrans.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstUnTrans.ItemHeight = 16
		Me.lstUnTrans.Location = New System.Drawing.Point(8, 8)
		Me.lstUnTrans.Name = "lstUnTrans"
		Me.lstUnTrans.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstUnTrans.Size = New System.Drawing.Size(394, 228)
		Me.lstUnTrans.TabIndex = 0
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(408, 323)
		Me.Controls.Add(txtFile)
		Me.Controls.Add(cmdBrowse)
		Me.Controls.Add(cmdExit)
		Me.Controls.Add(lstUnTrans)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MinimumSize = New System.Drawing.Size(350, 350)
		Me.Name = "frmUnTrans"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text = "Summary of Keywords not tanslated"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
End Class

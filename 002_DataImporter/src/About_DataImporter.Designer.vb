<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class About_DataImporter
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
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

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(About_DataImporter))
    Me.Label1 = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
    Me.Button1 = New System.Windows.Forms.Button()
    Me.PictureBox1 = New System.Windows.Forms.PictureBox()
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(82, 14)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(110, 13)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "DataImporter 2020.10"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(82, 32)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(120, 13)
    Me.Label2.TabIndex = 1
    Me.Label2.Text = "Copyright (c) 1998-2020"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(82, 51)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(132, 13)
    Me.Label3.TabIndex = 2
    Me.Label3.Text = "Fabrikam Simulation Ltd."
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(82, 70)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(131, 13)
    Me.Label4.TabIndex = 3
    Me.Label4.Text = "Phone: +1 (555) 010-0100"
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Location = New System.Drawing.Point(82, 90)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(117, 13)
    Me.Label5.TabIndex = 4
    Me.Label5.Text = "Fax: +1 (555) 010-0199"
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Location = New System.Drawing.Point(82, 110)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(121, 13)
    Me.Label6.TabIndex = 5
    Me.Label6.Text = "Email: support@fabrikam.example"
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.Location = New System.Drawing.Point(81, 130)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(152, 13)
    Me.Label7.TabIndex = 6
    Me.Label7.Text = "Web Site: http://www.fabrikam.example"
    '
    'RichTextBox1
    '
    Me.RichTextBox1.Enabled = False
    Me.RichTextBox1.Location = New System.Drawing.Point(27, 158)
    Me.RichTextBox1.Name = "RichTextBox1"
    Me.RichTextBox1.Size = New System.Drawing.Size(226, 130)
    Me.RichTextBox1.TabIndex = 7
    Me.RichTextBox1.Text = resources.GetString("RichTextBox1.Text")
    '
    'Button1
    '
    Me.Button1.Location = New System.Drawing.Point(140, 301)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(113, 33)
    Me.Button1.TabIndex = 8
    Me.Button1.Text = "OK"
    Me.Button1.UseVisualStyleBackColor = True
    '
    'PictureBox1
    '
    Me.PictureBox1.ErrorImage = CType(resources.GetObject("PictureBox1.ErrorImage"), System.Drawing.Image)
    Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
    Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
    Me.PictureBox1.Location = New System.Drawing.Point(35, 14)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(41, 57)
    Me.PictureBox1.TabIndex = 9
    Me.PictureBox1.TabStop = False
    '
    'About_DataImporter
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(289, 346)
    Me.Controls.Add(Me.PictureBox1)
    Me.Controls.Add(Me.Button1)
    Me.Controls.Add(Me.RichTextBox1)
    Me.Controls.Add(Me.Label7)
    Me.Controls.Add(Me.Label6)
    Me.Controls.Add(Me.Label5)
    Me.Controls.Add(Me.Label4)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.Label1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "About_DataImporter"
    Me.Padding = New System.Windows.Forms.Padding(9)
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = "About DataImporter"
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
  Friend WithEvents Button1 As System.Windows.Forms.Button
  Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

End Class

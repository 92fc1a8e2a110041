<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
	Inherits System.Windows.Forms.Form

	'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

	'Wird vom Windows Form-Designer benötigt.
	Private components As System.ComponentModel.IContainer

	'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
	'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
	'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
		Me.Info1 = New System.Windows.Forms.TextBox()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.PDF = New System.Windows.Forms.Button()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ProgressBar1 = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'Info1
		'
		Me.Info1.Location = New System.Drawing.Point(12, 56)
		Me.Info1.Multiline = True
		Me.Info1.Name = "Info1"
		Me.Info1.ReadOnly = True
		Me.Info1.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.Info1.Size = New System.Drawing.Size(581, 243)
		Me.Info1.TabIndex = 8
		Me.Info1.WordWrap = False
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(12, 23)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(100, 23)
		Me.Button1.TabIndex = 10
		Me.Button1.Text = "Start"
		Me.Button1.UseVisualStyleBackColor = True
		'
		'PDF
		'
		Me.PDF.BackColor = System.Drawing.SystemColors.ControlLightLight
		Me.PDF.Image = CType(resources.GetObject("PDF.Image"), System.Drawing.Image)
		Me.PDF.Location = New System.Drawing.Point(565, 23)
		Me.PDF.Name = "PDF"
		Me.PDF.Size = New System.Drawing.Size(27, 26)
		Me.PDF.TabIndex = 9
		Me.PDF.UseVisualStyleBackColor = False
		'
		'ProgressBar1
		'
		Me.ProgressBar1.AutoSize = True
		Me.ProgressBar1.Location = New System.Drawing.Point(409, 31)
		Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(147, 13)
		Me.ProgressBar1.TabIndex = 14
		Me.ProgressBar1.Text = "□□□□□□□□□□□□□□□□□□□□"
		Me.ProgressBar1.Visible = False
		'
		'Form1
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(605, 305)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.PDF)
		Me.Controls.Add(Me.Info1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "Form1"
		Me.Text = "BAGMED2TAB"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

	Friend WithEvents Info1 As TextBox
	Friend WithEvents Button1 As Button
	Friend WithEvents PDF As Button
	Friend WithEvents ToolTip1 As ToolTip
	Friend WithEvents ProgressBar1 As Label
End Class

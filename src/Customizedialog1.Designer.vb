<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Customizedialog1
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
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
		Me.OK_Button = New System.Windows.Forms.Button
		Me.Cancel_Button = New System.Windows.Forms.Button
		Me.bttasm = New System.Windows.Forms.Button
		Me.btcomm = New System.Windows.Forms.Button
		Me.btinstr = New System.Windows.Forms.Button
		Me.btman = New System.Windows.Forms.Button
		Me.lbltasm = New System.Windows.Forms.Label
		Me.lblinstr = New System.Windows.Forms.Label
		Me.tbtasm = New System.Windows.Forms.TextBox
		Me.tbinstr = New System.Windows.Forms.TextBox
		Me.lblcomm = New System.Windows.Forms.Label
		Me.tbcomm = New System.Windows.Forms.TextBox
		Me.lblmancol = New System.Windows.Forms.Label
		Me.tbman = New System.Windows.Forms.TextBox
		Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
		Me.btDefaults = New System.Windows.Forms.Button
		Me.FontDialog1 = New System.Windows.Forms.FontDialog
		Me.tbFont = New System.Windows.Forms.TextBox
		Me.lblFont = New System.Windows.Forms.Label
		Me.btFont = New System.Windows.Forms.Button
		Me.TableLayoutPanel1.SuspendLayout()
		Me.SuspendLayout()
		'
		'TableLayoutPanel1
		'
		Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.TableLayoutPanel1.ColumnCount = 2
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
		Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 225)
		Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
		Me.TableLayoutPanel1.RowCount = 1
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
		Me.TableLayoutPanel1.TabIndex = 0
		'
		'OK_Button
		'
		Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
		Me.OK_Button.Location = New System.Drawing.Point(3, 3)
		Me.OK_Button.Name = "OK_Button"
		Me.OK_Button.Size = New System.Drawing.Size(67, 23)
		Me.OK_Button.TabIndex = 0
		Me.OK_Button.Text = "OK"
		'
		'Cancel_Button
		'
		Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
		Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
		Me.Cancel_Button.Name = "Cancel_Button"
		Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
		Me.Cancel_Button.TabIndex = 1
		Me.Cancel_Button.Text = "Cancel"
		'
		'bttasm
		'
		Me.bttasm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.bttasm.Location = New System.Drawing.Point(263, 140)
		Me.bttasm.Name = "bttasm"
		Me.bttasm.Size = New System.Drawing.Size(75, 23)
		Me.bttasm.TabIndex = 12
		Me.bttasm.Text = "Change"
		Me.bttasm.UseVisualStyleBackColor = True
		'
		'btcomm
		'
		Me.btcomm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btcomm.Location = New System.Drawing.Point(263, 100)
		Me.btcomm.Name = "btcomm"
		Me.btcomm.Size = New System.Drawing.Size(75, 23)
		Me.btcomm.TabIndex = 11
		Me.btcomm.Text = "Change"
		Me.btcomm.UseVisualStyleBackColor = True
		'
		'btinstr
		'
		Me.btinstr.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btinstr.Location = New System.Drawing.Point(263, 61)
		Me.btinstr.Name = "btinstr"
		Me.btinstr.Size = New System.Drawing.Size(75, 23)
		Me.btinstr.TabIndex = 14
		Me.btinstr.Text = "Change"
		Me.btinstr.UseVisualStyleBackColor = True
		'
		'btman
		'
		Me.btman.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btman.Location = New System.Drawing.Point(263, 23)
		Me.btman.Name = "btman"
		Me.btman.Size = New System.Drawing.Size(75, 23)
		Me.btman.TabIndex = 13
		Me.btman.Text = "Change"
		Me.btman.UseVisualStyleBackColor = True
		'
		'lbltasm
		'
		Me.lbltasm.AutoSize = True
		Me.lbltasm.Location = New System.Drawing.Point(10, 126)
		Me.lbltasm.Name = "lbltasm"
		Me.lbltasm.Size = New System.Drawing.Size(115, 13)
		Me.lbltasm.TabIndex = 9
		Me.lbltasm.Text = "TASM Instruction color"
		'
		'lblinstr
		'
		Me.lblinstr.AutoSize = True
		Me.lblinstr.Location = New System.Drawing.Point(11, 48)
		Me.lblinstr.Name = "lblinstr"
		Me.lblinstr.Size = New System.Drawing.Size(82, 13)
		Me.lblinstr.TabIndex = 10
		Me.lblinstr.Text = "Instruction color"
		'
		'tbtasm
		'
		Me.tbtasm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.tbtasm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.tbtasm.Location = New System.Drawing.Point(12, 143)
		Me.tbtasm.Name = "tbtasm"
		Me.tbtasm.Size = New System.Drawing.Size(245, 20)
		Me.tbtasm.TabIndex = 4
		Me.tbtasm.Tag = "tasm"
		'
		'tbinstr
		'
		Me.tbinstr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.tbinstr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.tbinstr.Location = New System.Drawing.Point(12, 64)
		Me.tbinstr.Name = "tbinstr"
		Me.tbinstr.Size = New System.Drawing.Size(245, 20)
		Me.tbinstr.TabIndex = 3
		Me.tbinstr.Tag = "instr"
		'
		'lblcomm
		'
		Me.lblcomm.AutoSize = True
		Me.lblcomm.Location = New System.Drawing.Point(11, 87)
		Me.lblcomm.Name = "lblcomm"
		Me.lblcomm.Size = New System.Drawing.Size(80, 13)
		Me.lblcomm.TabIndex = 7
		Me.lblcomm.Text = "Comment color:"
		'
		'tbcomm
		'
		Me.tbcomm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.tbcomm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.tbcomm.Location = New System.Drawing.Point(12, 103)
		Me.tbcomm.Name = "tbcomm"
		Me.tbcomm.Size = New System.Drawing.Size(245, 20)
		Me.tbcomm.TabIndex = 5
		Me.tbcomm.Tag = "comm"
		'
		'lblmancol
		'
		Me.lblmancol.AutoSize = True
		Me.lblmancol.Location = New System.Drawing.Point(12, 9)
		Me.lblmancol.Name = "lblmancol"
		Me.lblmancol.Size = New System.Drawing.Size(125, 13)
		Me.lblmancol.TabIndex = 8
		Me.lblmancol.Text = "Manifest constants color:"
		'
		'tbman
		'
		Me.tbman.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.tbman.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.tbman.Location = New System.Drawing.Point(12, 25)
		Me.tbman.Name = "tbman"
		Me.tbman.Size = New System.Drawing.Size(245, 20)
		Me.tbman.TabIndex = 6
		Me.tbman.Tag = "man"
		'
		'ColorDialog1
		'
		Me.ColorDialog1.AnyColor = True
		'
		'btDefaults
		'
		Me.btDefaults.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btDefaults.Location = New System.Drawing.Point(264, 228)
		Me.btDefaults.Name = "btDefaults"
		Me.btDefaults.Size = New System.Drawing.Size(75, 23)
		Me.btDefaults.TabIndex = 15
		Me.btDefaults.Text = "&Defaults"
		Me.btDefaults.UseVisualStyleBackColor = True
		'
		'tbFont
		'
		Me.tbFont.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.tbFont.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.tbFont.Location = New System.Drawing.Point(11, 183)
		Me.tbFont.Name = "tbFont"
		Me.tbFont.Size = New System.Drawing.Size(246, 20)
		Me.tbFont.TabIndex = 4
		Me.tbFont.Tag = "tasm"
		'
		'lblFont
		'
		Me.lblFont.AutoSize = True
		Me.lblFont.Location = New System.Drawing.Point(9, 166)
		Me.lblFont.Name = "lblFont"
		Me.lblFont.Size = New System.Drawing.Size(31, 13)
		Me.lblFont.TabIndex = 9
		Me.lblFont.Text = "Font:"
		'
		'btFont
		'
		Me.btFont.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btFont.Location = New System.Drawing.Point(263, 181)
		Me.btFont.Name = "btFont"
		Me.btFont.Size = New System.Drawing.Size(75, 23)
		Me.btFont.TabIndex = 12
		Me.btFont.Text = "Change"
		Me.btFont.UseVisualStyleBackColor = True
		'
		'Customizedialog1
		'
		Me.AcceptButton = Me.OK_Button
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.Cancel_Button
		Me.ClientSize = New System.Drawing.Size(351, 266)
		Me.Controls.Add(Me.btDefaults)
		Me.Controls.Add(Me.btFont)
		Me.Controls.Add(Me.bttasm)
		Me.Controls.Add(Me.btcomm)
		Me.Controls.Add(Me.btinstr)
		Me.Controls.Add(Me.btman)
		Me.Controls.Add(Me.lblFont)
		Me.Controls.Add(Me.lbltasm)
		Me.Controls.Add(Me.tbFont)
		Me.Controls.Add(Me.lblinstr)
		Me.Controls.Add(Me.tbtasm)
		Me.Controls.Add(Me.tbinstr)
		Me.Controls.Add(Me.lblcomm)
		Me.Controls.Add(Me.tbcomm)
		Me.Controls.Add(Me.lblmancol)
		Me.Controls.Add(Me.tbman)
		Me.Controls.Add(Me.TableLayoutPanel1)
		Me.DoubleBuffered = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Customizedialog1"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Customize"
		Me.TableLayoutPanel1.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents OK_Button As System.Windows.Forms.Button
	Friend WithEvents Cancel_Button As System.Windows.Forms.Button
	Friend WithEvents bttasm As System.Windows.Forms.Button
	Friend WithEvents btcomm As System.Windows.Forms.Button
	Friend WithEvents btinstr As System.Windows.Forms.Button
	Friend WithEvents btman As System.Windows.Forms.Button
	Friend WithEvents lbltasm As System.Windows.Forms.Label
	Friend WithEvents lblinstr As System.Windows.Forms.Label
	Friend WithEvents tbtasm As System.Windows.Forms.TextBox
	Friend WithEvents tbinstr As System.Windows.Forms.TextBox
	Friend WithEvents lblcomm As System.Windows.Forms.Label
	Friend WithEvents tbcomm As System.Windows.Forms.TextBox
	Friend WithEvents lblmancol As System.Windows.Forms.Label
	Friend WithEvents tbman As System.Windows.Forms.TextBox
	Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
	Friend WithEvents btDefaults As System.Windows.Forms.Button
	Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
	Friend WithEvents tbFont As System.Windows.Forms.TextBox
	Friend WithEvents lblFont As System.Windows.Forms.Label
	Friend WithEvents btFont As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Find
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
        Me.tbfind = New System.Windows.Forms.TextBox()
        Me.tbrep = New System.Windows.Forms.TextBox()
        Me.btfind = New System.Windows.Forms.Button()
        Me.btrepall = New System.Windows.Forms.Button()
        Me.cbcase = New System.Windows.Forms.CheckBox()
        Me.cbWhere = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btRep = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tbfind
        '
        Me.tbfind.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbfind.Location = New System.Drawing.Point(13, 13)
        Me.tbfind.Name = "tbfind"
        Me.tbfind.Size = New System.Drawing.Size(158, 20)
        Me.tbfind.TabIndex = 0
        '
        'tbrep
        '
        Me.tbrep.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbrep.Location = New System.Drawing.Point(12, 42)
        Me.tbrep.Name = "tbrep"
        Me.tbrep.Size = New System.Drawing.Size(159, 20)
        Me.tbrep.TabIndex = 1
        '
        'btfind
        '
        Me.btfind.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btfind.Location = New System.Drawing.Point(177, 11)
        Me.btfind.Name = "btfind"
        Me.btfind.Size = New System.Drawing.Size(75, 23)
        Me.btfind.TabIndex = 2
        Me.btfind.Text = "&Find"
        Me.btfind.UseVisualStyleBackColor = True
        '
        'btrepall
        '
        Me.btrepall.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btrepall.Location = New System.Drawing.Point(177, 69)
        Me.btrepall.Name = "btrepall"
        Me.btrepall.Size = New System.Drawing.Size(75, 23)
        Me.btrepall.TabIndex = 3
        Me.btrepall.Text = "Replace &All"
        Me.btrepall.UseVisualStyleBackColor = True
        '
        'cbcase
        '
        Me.cbcase.AutoSize = True
        Me.cbcase.Location = New System.Drawing.Point(13, 69)
        Me.cbcase.Name = "cbcase"
        Me.cbcase.Size = New System.Drawing.Size(82, 17)
        Me.cbcase.TabIndex = 4
        Me.cbcase.Text = "Match &case"
        Me.cbcase.UseVisualStyleBackColor = True
        '
        'cbWhere
        '
        Me.cbWhere.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbWhere.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbWhere.FormattingEnabled = True
        Me.cbWhere.Items.AddRange(New Object() {"Selection", "All"})
        Me.cbWhere.Location = New System.Drawing.Point(12, 109)
        Me.cbWhere.Name = "cbWhere"
        Me.cbWhere.Size = New System.Drawing.Size(159, 21)
        Me.cbWhere.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 93)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Look in:"
        '
        'btRep
        '
        Me.btRep.Location = New System.Drawing.Point(177, 40)
        Me.btRep.Name = "btRep"
        Me.btRep.Size = New System.Drawing.Size(75, 23)
        Me.btRep.TabIndex = 7
        Me.btRep.Text = "&Replace"
        Me.btRep.UseVisualStyleBackColor = True
        '
        'Find
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(264, 143)
        Me.Controls.Add(Me.btRep)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbWhere)
        Me.Controls.Add(Me.cbcase)
        Me.Controls.Add(Me.btrepall)
        Me.Controls.Add(Me.btfind)
        Me.Controls.Add(Me.tbrep)
        Me.Controls.Add(Me.tbfind)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Find"
        Me.ShowIcon = False
        Me.Text = "Find and Replace"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbfind As System.Windows.Forms.TextBox
    Friend WithEvents tbrep As System.Windows.Forms.TextBox
    Friend WithEvents btfind As System.Windows.Forms.Button
    Friend WithEvents btrepall As System.Windows.Forms.Button
    Friend WithEvents cbcase As System.Windows.Forms.CheckBox
    Friend WithEvents cbWhere As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btRep As System.Windows.Forms.Button
End Class

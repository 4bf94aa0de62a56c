<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SysSettings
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GSMBox = New System.Windows.Forms.ComboBox()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Sec1Point = New System.Windows.Forms.ComboBox()
        Me.Sec2Point = New System.Windows.Forms.ComboBox()
        Me.Sec3Point = New System.Windows.Forms.ComboBox()
        Me.Sec4Point = New System.Windows.Forms.ComboBox()
        Me.GSMLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Sec5Point = New System.Windows.Forms.ComboBox()
        Me.Sec6Point = New System.Windows.Forms.ComboBox()
        Me.Sec7Point = New System.Windows.Forms.ComboBox()
        Me.Sec8Point = New System.Windows.Forms.ComboBox()
        Me.Sec9Point = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Walk duration,min"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(144, 48)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(40, 20)
        Me.TextBox2.TabIndex = 3
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(57, 504)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Save"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 77)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Select COM"
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(110, 74)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(74, 21)
        Me.ComboBox1.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 107)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Password"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(71, 104)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(113, 20)
        Me.TextBox4.TabIndex = 10
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(15, 3)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(40, 17)
        Me.RadioButton1.TabIndex = 11
        Me.RadioButton1.Text = "EN"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Location = New System.Drawing.Point(61, 3)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(40, 17)
        Me.RadioButton2.TabIndex = 12
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "BG"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.RadioButton1)
        Me.Panel1.Controls.Add(Me.RadioButton2)
        Me.Panel1.Location = New System.Drawing.Point(15, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(117, 29)
        Me.Panel1.TabIndex = 13
        '
        'GSMBox
        '
        Me.GSMBox.FormattingEnabled = True
        Me.GSMBox.Location = New System.Drawing.Point(110, 134)
        Me.GSMBox.Name = "GSMBox"
        Me.GSMBox.Size = New System.Drawing.Size(74, 21)
        Me.GSMBox.TabIndex = 15
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Checked = True
        Me.RadioButton3.Location = New System.Drawing.Point(3, 10)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(125, 17)
        Me.RadioButton3.TabIndex = 16
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "GSM call immediately"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(3, 33)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(140, 17)
        Me.RadioButton4.TabIndex = 17
        Me.RadioButton4.Text = "GSM call when overtime"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.RadioButton3)
        Me.Panel2.Controls.Add(Me.RadioButton4)
        Me.Panel2.Location = New System.Drawing.Point(15, 161)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(169, 59)
        Me.Panel2.TabIndex = 13
        '
        'Sec1Point
        '
        Me.Sec1Point.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Sec1Point.FormattingEnabled = True
        Me.Sec1Point.Items.AddRange(New Object() {"XXX", "XXX.", "XX.X", "XX.X.", "X.XX", "X.XX.", "X.X.X", "X.X.X."})
        Me.Sec1Point.Location = New System.Drawing.Point(110, 257)
        Me.Sec1Point.Name = "Sec1Point"
        Me.Sec1Point.Size = New System.Drawing.Size(74, 21)
        Me.Sec1Point.TabIndex = 16
        '
        'Sec2Point
        '
        Me.Sec2Point.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Sec2Point.FormattingEnabled = True
        Me.Sec2Point.Items.AddRange(New Object() {"XXX", "XXX.", "XX.X", "XX.X.", "X.XX", "X.XX.", "X.X.X", "X.X.X."})
        Me.Sec2Point.Location = New System.Drawing.Point(110, 284)
        Me.Sec2Point.Name = "Sec2Point"
        Me.Sec2Point.Size = New System.Drawing.Size(74, 21)
        Me.Sec2Point.TabIndex = 17
        '
        'Sec3Point
        '
        Me.Sec3Point.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Sec3Point.FormattingEnabled = True
        Me.Sec3Point.Items.AddRange(New Object() {"XXX", "XXX.", "XX.X", "XX.X.", "X.XX", "X.XX.", "X.X.X", "X.X.X."})
        Me.Sec3Point.Location = New System.Drawing.Point(110, 311)
        Me.Sec3Point.Name = "Sec3Point"
        Me.Sec3Point.Size = New System.Drawing.Size(74, 21)
        Me.Sec3Point.TabIndex = 18
        '
        'Sec4Point
        '
        Me.Sec4Point.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Sec4Point.FormattingEnabled = True
        Me.Sec4Point.Items.AddRange(New Object() {"XXX", "XXX.", "XX.X", "XX.X.", "X.XX", "X.XX.", "X.X.X", "X.X.X."})
        Me.Sec4Point.Location = New System.Drawing.Point(110, 338)
        Me.Sec4Point.Name = "Sec4Point"
        Me.Sec4Point.Size = New System.Drawing.Size(74, 21)
        Me.Sec4Point.TabIndex = 19
        '
        'GSMLabel
        '
        Me.GSMLabel.AutoSize = True
        Me.GSMLabel.Location = New System.Drawing.Point(12, 137)
        Me.GSMLabel.Name = "GSMLabel"
        Me.GSMLabel.Size = New System.Drawing.Size(53, 13)
        Me.GSMLabel.TabIndex = 14
        Me.GSMLabel.Text = "GSM Port"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 264)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Sector1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 287)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Sector2"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(18, 314)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(44, 13)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Sector3"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(18, 341)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(44, 13)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "Sector4"
        '
        'Sec5Point
        '
        Me.Sec5Point.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Sec5Point.FormattingEnabled = True
        Me.Sec5Point.Items.AddRange(New Object() {"XXX", "XXX.", "XX.X", "XX.X.", "X.XX", "X.XX.", "X.X.X", "X.X.X."})
        Me.Sec5Point.Location = New System.Drawing.Point(110, 365)
        Me.Sec5Point.Name = "Sec5Point"
        Me.Sec5Point.Size = New System.Drawing.Size(74, 21)
        Me.Sec5Point.TabIndex = 24
        '
        'Sec6Point
        '
        Me.Sec6Point.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Sec6Point.FormattingEnabled = True
        Me.Sec6Point.Items.AddRange(New Object() {"XXX", "XXX.", "XX.X", "XX.X.", "X.XX", "X.XX.", "X.X.X", "X.X.X."})
        Me.Sec6Point.Location = New System.Drawing.Point(110, 392)
        Me.Sec6Point.Name = "Sec6Point"
        Me.Sec6Point.Size = New System.Drawing.Size(74, 21)
        Me.Sec6Point.TabIndex = 25
        '
        'Sec7Point
        '
        Me.Sec7Point.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Sec7Point.FormattingEnabled = True
        Me.Sec7Point.Items.AddRange(New Object() {"XXX", "XXX.", "XX.X", "XX.X.", "X.XX", "X.XX.", "X.X.X", "X.X.X."})
        Me.Sec7Point.Location = New System.Drawing.Point(110, 419)
        Me.Sec7Point.Name = "Sec7Point"
        Me.Sec7Point.Size = New System.Drawing.Size(74, 21)
        Me.Sec7Point.TabIndex = 26
        '
        'Sec8Point
        '
        Me.Sec8Point.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Sec8Point.FormattingEnabled = True
        Me.Sec8Point.Items.AddRange(New Object() {"XXX", "XXX.", "XX.X", "XX.X.", "X.XX", "X.XX.", "X.X.X", "X.X.X."})
        Me.Sec8Point.Location = New System.Drawing.Point(110, 446)
        Me.Sec8Point.Name = "Sec8Point"
        Me.Sec8Point.Size = New System.Drawing.Size(74, 21)
        Me.Sec8Point.TabIndex = 27
        '
        'Sec9Point
        '
        Me.Sec9Point.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Sec9Point.FormattingEnabled = True
        Me.Sec9Point.Items.AddRange(New Object() {"XXX", "XXX.", "XX.X", "XX.X.", "X.XX", "X.XX.", "X.X.X", "X.X.X."})
        Me.Sec9Point.Location = New System.Drawing.Point(110, 473)
        Me.Sec9Point.Name = "Sec9Point"
        Me.Sec9Point.Size = New System.Drawing.Size(74, 21)
        Me.Sec9Point.TabIndex = 28
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(18, 368)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(44, 13)
        Me.Label8.TabIndex = 29
        Me.Label8.Text = "Sector5"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(18, 395)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(44, 13)
        Me.Label9.TabIndex = 30
        Me.Label9.Text = "Sector6"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(18, 422)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(44, 13)
        Me.Label10.TabIndex = 31
        Me.Label10.Text = "Sector7"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(18, 449)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(44, 13)
        Me.Label11.TabIndex = 32
        Me.Label11.Text = "Sector8"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(18, 476)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(44, 13)
        Me.Label12.TabIndex = 33
        Me.Label12.Text = "Sector9"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label13.Location = New System.Drawing.Point(18, 235)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(110, 15)
        Me.Label13.TabIndex = 34
        Me.Label13.Text = "Display Point Position"
        '
        'SysSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(196, 537)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Sec9Point)
        Me.Controls.Add(Me.Sec8Point)
        Me.Controls.Add(Me.Sec7Point)
        Me.Controls.Add(Me.Sec6Point)
        Me.Controls.Add(Me.Sec5Point)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Sec4Point)
        Me.Controls.Add(Me.Sec3Point)
        Me.Controls.Add(Me.Sec2Point)
        Me.Controls.Add(Me.Sec1Point)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.GSMBox)
        Me.Controls.Add(Me.GSMLabel)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SysSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "System Settings"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GSMBox As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Sec1Point As System.Windows.Forms.ComboBox
    Friend WithEvents Sec2Point As System.Windows.Forms.ComboBox
    Friend WithEvents Sec3Point As System.Windows.Forms.ComboBox
    Friend WithEvents Sec4Point As System.Windows.Forms.ComboBox
    Friend WithEvents GSMLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Sec5Point As System.Windows.Forms.ComboBox
    Friend WithEvents Sec6Point As System.Windows.Forms.ComboBox
    Friend WithEvents Sec7Point As System.Windows.Forms.ComboBox
    Friend WithEvents Sec8Point As System.Windows.Forms.ComboBox
    Friend WithEvents Sec9Point As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
End Class

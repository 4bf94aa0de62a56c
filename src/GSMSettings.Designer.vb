<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GSMSettings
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
        Me.SectorLabel = New System.Windows.Forms.Label()
        Me.SectorTextBox = New System.Windows.Forms.TextBox()
        Me.TelBox = New System.Windows.Forms.TextBox()
        Me.TelLabel = New System.Windows.Forms.Label()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.DialBox = New System.Windows.Forms.CheckBox()
        Me.AlarmSMSBox = New System.Windows.Forms.CheckBox()
        Me.SysSMSBox = New System.Windows.Forms.CheckBox()
        Me.ReleBox = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'SectorLabel
        '
        Me.SectorLabel.AutoSize = True
        Me.SectorLabel.Location = New System.Drawing.Point(12, 18)
        Me.SectorLabel.Name = "SectorLabel"
        Me.SectorLabel.Size = New System.Drawing.Size(38, 13)
        Me.SectorLabel.TabIndex = 0
        Me.SectorLabel.Text = "Sector"
        '
        'SectorTextBox
        '
        Me.SectorTextBox.Location = New System.Drawing.Point(157, 11)
        Me.SectorTextBox.Name = "SectorTextBox"
        Me.SectorTextBox.Size = New System.Drawing.Size(33, 20)
        Me.SectorTextBox.TabIndex = 1
        '
        'TelBox
        '
        Me.TelBox.Location = New System.Drawing.Point(57, 38)
        Me.TelBox.Name = "TelBox"
        Me.TelBox.Size = New System.Drawing.Size(133, 20)
        Me.TelBox.TabIndex = 2
        '
        'TelLabel
        '
        Me.TelLabel.AutoSize = True
        Me.TelLabel.Location = New System.Drawing.Point(12, 41)
        Me.TelLabel.Name = "TelLabel"
        Me.TelLabel.Size = New System.Drawing.Size(33, 13)
        Me.TelLabel.TabIndex = 3
        Me.TelLabel.Text = "Tel.N"
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(57, 167)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(75, 23)
        Me.SaveButton.TabIndex = 4
        Me.SaveButton.Text = "Save"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'DialBox
        '
        Me.DialBox.AutoSize = True
        Me.DialBox.Location = New System.Drawing.Point(57, 64)
        Me.DialBox.Name = "DialBox"
        Me.DialBox.Size = New System.Drawing.Size(44, 17)
        Me.DialBox.TabIndex = 10
        Me.DialBox.Text = "Dial"
        Me.DialBox.UseVisualStyleBackColor = True
        '
        'AlarmSMSBox
        '
        Me.AlarmSMSBox.AutoSize = True
        Me.AlarmSMSBox.Location = New System.Drawing.Point(57, 87)
        Me.AlarmSMSBox.Name = "AlarmSMSBox"
        Me.AlarmSMSBox.Size = New System.Drawing.Size(78, 17)
        Me.AlarmSMSBox.TabIndex = 11
        Me.AlarmSMSBox.Text = "Alarm SMS"
        Me.AlarmSMSBox.UseVisualStyleBackColor = True
        '
        'SysSMSBox
        '
        Me.SysSMSBox.AutoSize = True
        Me.SysSMSBox.Location = New System.Drawing.Point(57, 110)
        Me.SysSMSBox.Name = "SysSMSBox"
        Me.SysSMSBox.Size = New System.Drawing.Size(86, 17)
        Me.SysSMSBox.TabIndex = 12
        Me.SysSMSBox.Text = "System SMS"
        Me.SysSMSBox.UseVisualStyleBackColor = True
        '
        'ReleBox
        '
        Me.ReleBox.AutoSize = True
        Me.ReleBox.Location = New System.Drawing.Point(57, 133)
        Me.ReleBox.Name = "ReleBox"
        Me.ReleBox.Size = New System.Drawing.Size(84, 17)
        Me.ReleBox.TabIndex = 13
        Me.ReleBox.Text = "Rele Control"
        Me.ReleBox.UseVisualStyleBackColor = True
        '
        'GSMSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(232, 215)
        Me.Controls.Add(Me.ReleBox)
        Me.Controls.Add(Me.SysSMSBox)
        Me.Controls.Add(Me.AlarmSMSBox)
        Me.Controls.Add(Me.DialBox)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.TelLabel)
        Me.Controls.Add(Me.TelBox)
        Me.Controls.Add(Me.SectorTextBox)
        Me.Controls.Add(Me.SectorLabel)
        Me.Name = "GSMSettings"
        Me.Text = "GSMSettings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SectorLabel As System.Windows.Forms.Label
    Friend WithEvents SectorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TelBox As System.Windows.Forms.TextBox
    Friend WithEvents TelLabel As System.Windows.Forms.Label
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents DialBox As System.Windows.Forms.CheckBox
    Friend WithEvents AlarmSMSBox As System.Windows.Forms.CheckBox
    Friend WithEvents SysSMSBox As System.Windows.Forms.CheckBox
    Friend WithEvents ReleBox As System.Windows.Forms.CheckBox
End Class

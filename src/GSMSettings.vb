' Provides a dialog that edits the GSM alarm settings of one sector, with its labels in one of two
' languages chosen by Lang. Typing a sector number raises GetTel, and a listener is expected to
' answer by setting the flag properties and then TelString, whose setter pushes every stored value
' into the controls. Pressing Save copies the controls back into the fields and closes the dialog
' with OK, so the caller reads the results through the same properties.
Option Compare Text
Public Class GSMSettings
    Public Event GetTel(ByVal TelN As UInt16)
#Region " Property "
    ''' <summary>
    ''' Lang is read only in Load and in the sector error messages, so it must be set before the
    ''' form is shown; 1 selects the Bulgarian texts and any other value selects English.
    ''' </summary>
    Private MyLang As UInt16 = 1
    ''' <summary>
    ''' Holds the last parsed sector; 65535 marks text that did not parse.
    ''' </summary>
    Private MySector As UInt16 = 0
    Private MyTel As String
    Private MyD_E As Boolean
    Private MySMS_E As Boolean
    Private MySysSMS_E As Boolean
    Private MyRele_E As Boolean

    ' Nastroiki na qzik  ------------------------------------------------------
    Public Property Lang() As UInt16
        Get
            Return MyLang
        End Get
        Set(ByVal Value As UInt16)
            MyLang = Value
        End Set
    End Property

    Public ReadOnly Property Sector() As UInt16
        Get
            Return MySector
        End Get
    End Property

    Public Property TelString() As String
        Get
            Return MyTel
        End Get
        Set(ByVal Value As String)
            MyTel = Value
            ' UpdateTextBox reads every stored field at this moment, so the flag properties must
            ' be set before TelString or the check boxes show older values. Invoke runs it on the
            ' form's thread, which needs the form's handle to exist already.
            Me.Invoke(New EventHandler(AddressOf Me.UpdateTextBox))
        End Set
    End Property

    Public Property DialE() As Boolean
        Get
            Return MyD_E
        End Get
        Set(ByVal Value As Boolean)
            MyD_E = Value
        End Set
    End Property

    Public Property SMS_E() As Boolean
        Get
            Return MySMS_E
        End Get
        Set(ByVal Value As Boolean)
            MySMS_E = Value
        End Set
    End Property

    Public Property SysSMS_E() As Boolean
        Get
            Return MySysSMS_E
        End Get
        Set(ByVal Value As Boolean)
            MySysSMS_E = Value
        End Set
    End Property

    Public Property Rele_E() As Boolean
        Get
            Return MyRele_E
        End Get
        Set(ByVal Value As Boolean)
            MyRele_E = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Sets the language of the labels and clears every input, so Save stays disabled until a valid
    ''' sector is typed.
    ''' </summary>
    Private Sub GSMSettings_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Nastroiki na qzik  ----------------------------------------------------------------------
        If (MyLang = 1) Then
            Me.SectorLabel.Text = "Сектор(0...9)"
            Me.TelLabel.Text = "Тел.№"
            Me.DialBox.Text = "Аларма Звъни"
            Me.AlarmSMSBox.Text = "Алармен SMS"
            Me.SysSMSBox.Text = "Системен SMS"
            Me.ReleBox.Text = "Релета"
        Else
            Me.SectorLabel.Text = "Sector(0...9)"
            Me.TelLabel.Text = "Tel.№"
            Me.DialBox.Text = "Alarm Ring"
            Me.AlarmSMSBox.Text = "Alarm SMS"
            Me.SysSMSBox.Text = "System SMS"
            Me.ReleBox.Text = "Releys"
        End If
        ' Init Form
        Me.TelBox.Text = ""
        Me.SectorTextBox.Text = ""
        Me.DialBox.Checked = False
        Me.SysSMSBox.Checked = False
        Me.AlarmSMSBox.Checked = False
        Me.ReleBox.Checked = False
        ' The relay option is shown only for sector 0.
        Me.ReleBox.Visible = False
        Me.SaveButton.Enabled = False
        Me.SectorTextBox.Focus()
    End Sub

    ' Sektor ----------------------------------------------------------------------------------------
    Private Sub SectorTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SectorTextBox.TextChanged
        ' Empty text is ignored, so clearing the box after an error does not raise GetTel again.
        If (Not (Me.SectorTextBox.Text = "")) Then
            ' Geting Sector
            MySector = 65535
            ' Save stays off until this text gives a sector from 0 to 9.
            Me.SaveButton.Enabled = False
            Try
                ' Text that is not a number, or a number that does not fit, throws and goes to
                ' Catch with MySector still 65535.
                MySector = CType(Me.SectorTextBox.Text, Int16)     ' Korekciq Tyk Kato ne e pyrvi iztegliane
                If (MySector = 0) Then
                    Me.ReleBox.Visible = True      ' Shovem vyprosa dali tarsim tel. No ot Sector 0
                Else
                    Me.ReleBox.Visible = False
                End If
                ' Enable Save Buton
                If (MySector >= 0 And MySector < 10) Then
                    Me.SaveButton.Enabled = True
                Else        ' Neveren Nomer
                    If (MyLang = 1) Then
                        If MessageBox.Show("Изберете Сектор от 1 до 9 или Сектор 0 за администратора") = Windows.Forms.DialogResult.OK Then
                            Me.SectorTextBox.Text = ""
                            Me.SectorTextBox.Focus()
                        End If
                    Else
                        If MessageBox.Show("Chose Sector from 1 to 9 or Sector 0 for the instaler") = Windows.Forms.DialogResult.OK Then
                            Me.SectorTextBox.Text = ""
                            Me.SectorTextBox.Focus()
                        End If
                    End If
                    Exit Sub
                End If
            Catch ex As Exception
                If (MyLang = 1) Then
                    MessageBox.Show("Изберете Сектор от 1 до 9 или Сектор 0 за администратора")
                Else
                    MessageBox.Show("Chose Sector from 1 to 9 or Sector 0 for the instaler")
                End If
            End Try
            ' Only a sector that parsed and passed the range check reaches here, so GetTel carries
            ' a value from 0 to 9.
            If (MySector <> 65535) Then
                RaiseEvent GetTel(MySector)
            End If
        End If
    End Sub

    Private Sub UpdateTextBox()
        Me.TelBox.Text = MyTel
        Me.DialBox.Checked = MyD_E
        Me.AlarmSMSBox.Checked = MySMS_E
        Me.SysSMSBox.Checked = MySysSMS_E
        Me.ReleBox.Checked = MyRele_E
        ' Focus
        Me.SectorTextBox.Focus()
        Me.SectorTextBox.SelectAll()
    End Sub

    ' Save made by Manager ----------------------------------------------------------------------
    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        ' Save 
        MyTel = Me.TelBox.Text
        MyD_E = Me.DialBox.Checked
        Me.SMS_E = Me.AlarmSMSBox.Checked
        Me.SysSMS_E = Me.SysSMSBox.Checked
        Me.Rele_E = Me.ReleBox.Checked
        ' Setting DialogResult closes a modal dialog and returns OK to ShowDialog; Sector keeps
        ' the number that was typed.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class

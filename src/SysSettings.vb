' Text comparison makes every string "=" in this class case-insensitive, which includes the "NONE"
' check on the GSM port list and the empty-text checks on Save.
Option Compare Text
Public Class SysSettings

    Private F1Com, F1Password As String
    Private F1WT As Short
    Private MyL As Short
    Private F1GSM As String
    Private MyGSMCALL As Boolean
    ''' <summary>
    ''' Point(9) holds ten bytes, indices 0 to 9. Load and Save read and write indices 0 to 8, one
    ''' per sector combo box.
    ''' </summary>
    Private Point(9) As Byte

    Public Property Lang() As Short
        Get
            Lang = MyL
        End Get
        Set(ByVal Value As Short)
            MyL = Value
        End Set
    End Property

    Public Property ComName() As String
        Get
            ComName = F1Com
        End Get
        Set(ByVal Value As String)
            F1Com = Value
        End Set
    End Property

    Public Property GSMName() As String
        Get
            GSMName = F1GSM
        End Get
        Set(ByVal Value As String)
            F1GSM = Value
        End Set
    End Property

    Public Property GSMCALL() As Boolean
        Get
            GSMCALL = MyGSMCALL
        End Get
        Set(ByVal Value As Boolean)
            MyGSMCALL = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Password = F1Password
        End Get
        Set(ByVal Value As String)
            F1Password = Value
        End Set
    End Property


    Public Property WalkTime() As Short
        Get
            WalkTime = F1WT
        End Get
        Set(ByVal Value As Short)
            F1WT = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the array itself, so a caller who changes its elements changes this
    ''' form's values. The setter keeps the caller's array, which needs at least nine elements
    ''' before the form loads or saves.
    ''' </summary>
    Public Property DecPoint() As Byte()
        Get
            DecPoint = Point
        End Get

        Set(ByVal Value As Byte())
            Point = Value
        End Set
    End Property

    ''' <summary>
    ''' The form is filled from the fields, so callers set the properties before the form is shown.
    ''' Setting the radio buttons here also runs their CheckedChanged handlers, which rewrite MyL,
    ''' MyGSMCALL and some captions.
    ''' </summary>
    Private Sub SysSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Port As String
        TextBox2.Text = F1WT.ToString
        TextBox4.Text = F1Password
        ComboBox1.Text = F1Com
        GSMBox.Text = F1GSM
        If MyGSMCALL Then
            RadioButton3.Checked = True
        Else RadioButton4.Checked = True
        End If
        ' Only the value 1 selects the Bulgarian texts. Any other value, such as 0 or 5, falls to
        ' the English branch.
        If MyL = 1 Then
            RadioButton2.Checked = True
            Me.Text = "Системни настройки"
            Label2.Text = "Време за реакция"
            Label4.Text = "Избор на порт"
            Label5.Text = "Парола"
            GSMLabel.Text = "GSM порт"
            ' This item is added before the port loop, so the "none" choice is always first in
            ' GSMBox, ahead of every serial port name.
            GSMBox.Items.Add("НЯМА")
            Button1.Text = "Запис"
            RadioButton3.Text = "GSM известяване веднага"
            RadioButton4.Text = "GSM при просрочено време"
            Label13.Text = "Позиция на точката на дисплея"
            Label1.Text = "Сектор 1"
            Label3.Text = "Сектор 2"
            Label6.Text = "Сектор 3"
            Label7.Text = "Сектор 4"
            Label8.Text = "Сектор 5"
            Label9.Text = "Сектор 6"
            Label10.Text = "Сектор 7"
            Label11.Text = "Сектор 8"
            Label12.Text = "Сектор 9"
        Else
            RadioButton1.Checked = True
            Me.Text = "System Settings"
            Label2.Text = "Walk duration,min"
            Label4.Text = "Select COM"
            Label5.Text = "Password"
            GSMLabel.Text = "GSM Port"
            GSMBox.Items.Add("NONE")
            Button1.Text = "Save"
            RadioButton3.Text = "GSM call immediately"
            RadioButton4.Text = "GSM call when overtime"
            Label13.Text = "Display Point Position"
            Label1.Text = "Sector 1"
            Label3.Text = "Sector 2"
            Label6.Text = "Sector 3"
            Label7.Text = "Sector 4"
            Label8.Text = "Sector 5"
            Label9.Text = "Sector 6"
            Label10.Text = "Sector 7"
            Label11.Text = "Sector 8"
            Label12.Text = "Sector 9"
        End If
        ' Each stored byte is used directly as an item index, so it must be less than that combo
        ' box's item count.
        Sec1Point.SelectedIndex = Point(0)
        Sec2Point.SelectedIndex = Point(1)
        Sec3Point.SelectedIndex = Point(2)
        Sec4Point.SelectedIndex = Point(3)
        Sec5Point.SelectedIndex = Point(4)
        Sec6Point.SelectedIndex = Point(5)
        Sec7Point.SelectedIndex = Point(6)
        Sec8Point.SelectedIndex = Point(7)
        Sec9Point.SelectedIndex = Point(8)
        ' Both port lists get the same names. ComboBox1 has no "none" entry, so a COM port is
        ' required, while the GSM port can be left as none.
        For Each Port In System.IO.Ports.SerialPort.GetPortNames()
            ComboBox1.Items.Add(Port)
            GSMBox.Items.Add(Port)
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The language is taken from the radio buttons first, so every message below appears in
        ' the language now shown.
        If RadioButton1.Checked = True Then MyL = 0 Else MyL = 1
        ' IsNumeric also accepts decimals; Val("2.6") gives 2.6, which is stored as 3 after
        ' conversion to Short. A value beyond the Short range is refused like text.
        If Not IsNumeric(TextBox2.Text) OrElse Math.Abs(Val(TextBox2.Text)) > Short.MaxValue Then
            ' The checks run in order: walk time, COM port, then password. Each value that passes
            ' is stored before the next check, so a later failure leaves earlier fields already
            ' updated while the form stays open.
            If MyL = 1 Then MessageBox.Show("Времето за реакция трябва да е цяло число", "Грешна стойност") _
            Else MessageBox.Show("Walk duration must be an integer", "Data error")
            TextBox2.Focus()
            Exit Sub
        End If
        ' Val returns a Double, and the conversion to Short rounds half to even. For example,
        ' "2.5" is stored as 2 and "3.5" as 4.
        F1WT = Val(TextBox2.Text)
        If ComboBox1.Text = "" Then
            If MyL = 1 Then MessageBox.Show("Не е избран Com порт", "Грешна стойност") _
            Else MessageBox.Show("No Com port selected", "Data error")
            ComboBox1.Focus()
            Exit Sub
        End If
        F1Com = ComboBox1.Text
        If TextBox4.Text = "" Then
            If MyL = 1 Then MessageBox.Show("Не е въведена парола", "Грешна стойност") _
            Else MessageBox.Show("Password missed", "Data error")
            TextBox4.Focus()
            Exit Sub
        End If
        ' SelectedIndex is stored as a Byte, so each index must be from 0 to 255.
        Point(0) = Sec1Point.SelectedIndex
        Point(1) = Sec2Point.SelectedIndex
        Point(2) = Sec3Point.SelectedIndex
        Point(3) = Sec4Point.SelectedIndex
        Point(4) = Sec5Point.SelectedIndex
        Point(5) = Sec6Point.SelectedIndex
        Point(6) = Sec7Point.SelectedIndex
        Point(7) = Sec8Point.SelectedIndex
        Point(8) = Sec9Point.SelectedIndex
        F1Password = TextBox4.Text
        F1GSM = GSMBox.Text
        ' Setting DialogResult closes a form shown with ShowDialog and returns OK to the caller,
        ' who then reads the properties.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' The handler does not test Checked, so it also runs when this button is cleared. It changes
    ''' only these captions, so the sector labels and the "none" entry keep the language chosen at
    ''' load.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        MyL = 0
        Me.Text = "System Settings"
        Label2.Text = "Walk duration,min"
        Label4.Text = "Select COM"
        Label5.Text = "Password"
        GSMLabel.Text = "GSM Port"
        Button1.Text = "Save"
        RadioButton3.Text = "GSM call immediately"
        RadioButton4.Text = "GSM call when overtime"
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        MyL = 1
        Me.Text = "Системни настройки"
        Label2.Text = "Време за реакция"
        Label4.Text = "Избор на порт"
        Label5.Text = "Парола"
        GSMLabel.Text = "GSM порт"
        Button1.Text = "Запис"
        RadioButton3.Text = "GSM известяване веднага"
        RadioButton4.Text = "GSM при просрочено време"
    End Sub

    ''' <summary>
    ''' MyGSMCALL changes as soon as the radio button changes, not on Save, so closing the form
    ''' without saving still keeps the new choice.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        MyGSMCALL = True
    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        MyGSMCALL = False
    End Sub

    Private Sub GSMBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GSMBox.SelectedIndexChanged
        ' Both spellings are tested because the "none" item is added in whichever language was
        ' active at load. Any real port selection shows Panel2.
        If GSMBox.SelectedItem = "NONE" Or GSMBox.SelectedItem = "НЯМА" Then Panel2.Visible = False Else Panel2.Visible = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sec8Point.SelectedIndexChanged
    End Sub

    Private Sub Label11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label11.Click

    End Sub

    Private Sub Label12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label12.Click

    End Sub
End Class

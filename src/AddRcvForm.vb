Public Class AddRcvForm
    Private MyAddress As UInt16
    Private MyGroupValue As UInt16

    ''' <summary>
    ''' The receiver's address, shown in the dialog. Form1 sets it before each ShowDialog.
    ''' </summary>
    Public Property RcvNomber() As UInt16
        Get
            Return MyAddress
        End Get
        Set(ByVal Value As UInt16)
            MyAddress = Value
            If Form1.MyLang = 1 Then
                Label1.Text = "Приемник N: " + Value.ToString
            Else
                Label1.Text = "Receiver N: " + Value.ToString
            End If
        End Set
    End Property

    ''' <summary>
    ''' The receiver's group. Form1 uses it as a sector, so only 1 to 9 closes the dialog with OK.
    ''' </summary>
    Public Property MyGroup() As UInt16
        Get
            Return MyGroupValue
        End Get
        Set(ByVal Value As UInt16)
            MyGroupValue = Value
            TextBox1.Text = Value.ToString
        End Set
    End Property

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If IsNumeric(TextBox1.Text) AndAlso Val(TextBox1.Text) >= 1 AndAlso Val(TextBox1.Text) <= 9 Then
            MyGroupValue = Val(TextBox1.Text)
            Me.DialogResult = Windows.Forms.DialogResult.OK
        ElseIf Form1.MyLang = 1 Then
            MessageBox.Show("Изберете Група от 1 до 9!")
        Else
            MessageBox.Show("Chose Group from 1 to 9!")
        End If
    End Sub

    Private Sub AddRcvForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Form1.MyLang = 1 Then
            Me.Text = "Група на приемника"
            Label2.Text = "Група (1-9):"
            Button1.Text = "Запис"
        Else
            Me.Text = "Receiver's Group"
            Label2.Text = "Group (1-9):"
            Button1.Text = "Save"
        End If
    End Sub
End Class

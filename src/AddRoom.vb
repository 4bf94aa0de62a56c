''' <summary>
''' A dialog that collects a sector from ComboBox1 and a room number from TextBox1, with labels in
''' one of two languages depending on Form1.MyLang. Every text edit checks both values and enables
''' Button1 only when the sector is 1–9 and the room is 1–999. The caller reads GetSector and
''' GetRoom after the dialog returns OK.
''' </summary>
Public Class AddRoom

    ''' <summary>
    ''' Both fields stay -1 until parsed, so a cancelled dialog returns -1.
    ''' </summary>
    Private MyValF As Short = -1
    Private MyValR As Short = -1

    Public ReadOnly Property GetSector() As Short
        Get
            Return MyValF
        End Get

    End Property

    Public ReadOnly Property GetRoom() As Short
        Get
            Return MyValR
        End Get

    End Property

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The sector is re-read because it may have changed since the last text edit. The room
        ' keeps its last parsed value, and only positivity is checked here.
        MyValF = CShort(ComboBox1.SelectedItem)
        If MyValF > 0 AndAlso MyValR > 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Button1.Enabled = False
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Try
            MyValR = CShort(TextBox1.Text)
            MyValF = CShort(ComboBox1.SelectedItem)

            If MyValF > 0 And MyValF < 10 And MyValR > 0 And MyValR < 1000 Then
                Button1.Enabled = True
            Else
                Button1.Enabled = False
                If Form1.MyLang = 1 Then
                    MessageBox.Show("Изберете Сектор от 1 до 9, Стая от 1 до 999!")
                Else
                    MessageBox.Show("Chose Sector from 1 to 9, Room from 1 to 999!")
                End If
            End If
        Catch ex As Exception
            Button1.Enabled = False
            If Form1.MyLang = 1 Then
                MessageBox.Show("Изберете Сектор от 1 до 9, Стая от 1 до 999!")
            Else
                MessageBox.Show("Chose Sector from 1 to 9, Room from 1 to 999!")
            End If
        End Try

    End Sub

    Private Sub AddRoom_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Form1.MyLang = 1 Then
            Me.Text = "Нова стая"
            Label1.Text = "Въведете стая N:"
            Label2.Text = "Въведете Сектор N:"

            Button1.Text = "Запис"
        Else
            Me.Text = "Add Room"
            Label1.Text = "Enter Room N:"
            Label2.Text = "Enter Sector N:"

            Button1.Text = "Save"
        End If

        ' Save stays disabled until a valid room is typed.
        ComboBox1.SelectedItem = "1"
        Button1.Enabled = False
    End Sub
End Class

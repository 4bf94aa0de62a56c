' Password dialog: Button1 closes it with OK only when TextBox1 matches the value given through
' SetPassword, and Option Compare Text makes that match ignore case.
Option Compare Text

Public Class Login
    Private MyPW As String
    Public Property SetPassword As String
        Get
            Return MyPW
        End Get
        Set(value As String)
            MyPW = value
        End Set
    End Property
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If TextBox1.Text = MyPW Then
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            ' None keeps the dialog open after a wrong entry, and the box is cleared for another
            ' try.
            DialogResult = Windows.Forms.DialogResult.None
            TextBox1.Text = ""
            TextBox1.Focus()
        End If
    End Sub
End Class

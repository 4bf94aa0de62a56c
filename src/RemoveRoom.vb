Public Class RemoveRoom

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Form1 reads the room back from SelectedItem, so nothing chosen closes nothing.
        If ComboBox1.SelectedItem IsNot Nothing Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Button1.Enabled = False
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Button1.Enabled = ComboBox1.SelectedItem IsNot Nothing
    End Sub

    Private Sub RemoveRoom_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Form1.MyLang = 1 Then
            Me.Text = "Изтрий стая"
            Button1.Text = "Изтрий"
        Else
            Me.Text = "Remove Room"
            Button1.Text = "Remove"
        End If
        Button1.Enabled = False
    End Sub
End Class

' Dialog that confirms a button action. OutString's setter stores the text and hands it to
' UpdateTextBox on the form's thread, which shows it and enables Button1. The ComboBox choice sets
' the prompt and decides whether Button1 may be pressed. Button1 then closes the dialog with OK.
Option Compare Text

Public Class LearnButton
    Public ReadOnly Property MyButton As Object
        Get
            ' Read when asked: Button1 exists only once InitializeComponent has run.
            Return Button1
        End Get
    End Property
    Public Property OutString As String
        Get
            Return TextBox1.Text
        End Get
        Set(value As String)
            MyText = value
            ' Invoke runs UpdateTextBox on the thread that owns the form, so the setter may be
            ' called from another thread, but only once the form's handle exists.
            Me.Invoke(New EventHandler(AddressOf UpdateTextBox))
        End Set
    End Property
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private MyText As String
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' These four item texts are add and replace in both languages; for them Button1 stays
        ' disabled while TextBox1 is empty, whereas any other choice enables it at once.
        If ComboBox1.SelectedItem = "Add Button" Or ComboBox1.SelectedItem = "Добави бутон" Or ComboBox1.SelectedItem = "Смени" Or ComboBox1.SelectedItem = "Replace" Then
            If Form1.MyLang = 1 Then
                Label2.Text = "Натисни новия бутон!"
            Else
                Label2.Text = "Press new Button!"
            End If
            Button1.Enabled = TextBox1.Text <> ""
        Else
            If Form1.MyLang = 1 Then
                Label2.Text = "Бутонът ще беде изтрит!"
            Else
                Label2.Text = "Button will be removed!"
            End If
            Button1.Enabled = True
        End If
    End Sub

    Private Sub UpdateTextBox()
        TextBox1.Text = MyText
        Button1.Enabled = True
    End Sub
End Class

Public Class MenuTests
    Private Shared Function Menus(ByVal Program As Form1) As Boolean()
        Return {Program.VievToolStripMenuItem.Enabled, Program.EditButtonToolStripMenuItem.Enabled, Program.SystemSetingsToolStripMenuItem.Enabled, Program.GSMSettingsToolStripMenuItem.Enabled}
    End Function

    ''' <summary>A wrong password keeps Login open and empties it; the right one, in any case, enables
    ''' the menus; Logout disables them again.</summary>
    <Fact>
    Public Sub LoginNeedsThePasswordAndLogoutUndoesIt()
        Using Ward As New Ward(Ward.Settings.Replace("PassWord=1234", "PassWord=Secret"))
            Ward.Start()
            Ward.Click(Ward.Program.LoginToolStripMenuItem)
            Dim Box As Login = Ward.Dialog(Of Login)()
            For Each Typed As String In {"Wrong", "SECRET"}
                Ward.On(Box, Sub()
                                 Box.TextBox1.Text = Typed
                                 Box.Button1.PerformClick()
                             End Sub)
                If Typed = "Wrong" Then
                    Assert.True(Box.Visible)
                    Assert.Equal("", Box.TextBox1.Text)
                    Assert.Equal({False, False, False, False}, Menus(Ward.Program))
                End If
            Next
            Ward.WaitFor(Function() Menus(Ward.Program).All(Function(Enabled) Enabled))
            Ward.On(Ward.Program, AddressOf Ward.Program.LogoffToolStripMenuItem.PerformClick)
            Assert.Equal({False, False, False, False}, Menus(Ward.Program))
        End Using
    End Sub

    ''' <summary>View events lists every logged event, or those of the sector chosen.</summary>
    <Fact>
    Public Sub ViewEventsFiltersBySector()
        Using Ward As New Ward()
            Ward.Make("ButtonCodes/03_1")
            Ward.Make("ButtonCodes/05_2")
            Ward.Make("EventLog.txt", "01,02,26,10,00" + vbTab + " - Sector 3 Room 1 Bed 1 " + vbTab + "2" + vbTab + "3" + vbNewLine +
                                      "01,02,26,10,05" + vbTab + " - Sector 5 Room 2 Bed 2 " + vbTab + "2" + vbTab + "5" + vbNewLine +
                                      "01,02,26,10,09" + vbTab + " - Sector 3 Room 1 reset " + vbTab + "1" + vbTab + "3" + vbNewLine)
            Ward.Start()
            Ward.Login()
            Ward.Click(Ward.Program.VievToolStripMenuItem)
            Dim Events As VievEventLog = Ward.Dialog(Of VievEventLog)()
            Assert.Equal({"All", "3", "5"}, Events.ComboBox2.Items.Cast(Of Object).Select(Function(Item) Item.ToString()))
            Assert.Equal(4, Events.ListView1.Items.Count)
            Ward.On(Events, Sub() Events.ComboBox2.SelectedIndex = 1)
            Assert.Equal({"01,02,26,10,00 - Sector 3 Room 1 Bed 1 ", "01,02,26,10,09 - Sector 3 Room 1 reset "}, Events.ListView1.Items.Cast(Of ListViewItem).Select(Function(Item) Item.Text))
            Assert.Equal(Color.Blue, Events.ListView1.Items(1).ForeColor)
        End Using
    End Sub
End Class

Public Class ReceiverTests
    ''' <summary>Each receiver shows its address and buzzes while its dialog sets its group 1 to 9;
    ''' the folder is renamed and the group stored in the receiver. A receiver left at group 0 keeps it,
    ''' and the next one is still set.</summary>
    <Fact>
    Public Sub EditGroupsStoresEachReceiversGroup()
        Using Ward As New Ward()
            Ward.Receiver(1, 0)
            Ward.Receiver(2, 3)
            Ward.Start()
            Ward.Login()
            Ward.Click(Ward.Program.EditReceiverToolStripMenuItem)
            Dim Edit As AddRcvForm = Ward.Dialog(Of AddRcvForm)()
            Assert.Equal({1, 0}, {CInt(Edit.RcvNomber), CInt(Edit.MyGroup)})
            Ward.Program.BeginInvoke(New Action(Sub()
                                                    Edit.TextBox1.Text = "12"
                                                    Edit.Button1.PerformClick()
                                                End Sub))
            Assert.Equal("Chose Group from 1 to 9!", Ward.Message())
            Assert.True(Edit.Visible)
            Ward.On(Edit, Sub() Edit.DialogResult = DialogResult.Cancel)
            Ward.WaitFor(Function() Edit.Visible AndAlso Edit.RcvNomber = 2)
            Assert.Equal("3", Edit.TextBox1.Text)
            Ward.On(Edit, Sub()
                              Edit.TextBox1.Text = "4"
                              Edit.Button1.PerformClick()
                          End Sub)
            Ward.WaitFor(Function() Ward.Bus.Heard.Contains("$402LC1FFF,1"))
            Assert.Equal({"1_0", "2_4"}, Directory.GetDirectories(Ward.Folder + "/Receivers").Select(Function(D) Path.GetFileName(D)).OrderBy(Function(D) D))
            Assert.Equal({"$001LC11", "$001PY40", "$001WR3E00", "$001PY00", "$001WRFE00"}, Ward.Bus.Heard.Where(Function(Line) Line.Substring(2, 2) = "01" AndAlso Not Line.Contains("TS")))
            Assert.Equal(4, Ward.Bus.Receivers(1).Group)
        End Using
    End Sub

    ''' <summary>Reset Receivers leaves only the folder 1_0 and makes every receiver forget its address.</summary>
    <Fact>
    Public Sub ResetReceiversForgetsAddresses()
        Using Ward As New Ward()
            Ward.Receiver(1, 3)
            Ward.Receiver(2, 3)
            Ward.Start()
            Ward.Login()
            Ward.On(Ward.Program, AddressOf Ward.Program.ResetReceiversToolStripMenuItem.PerformClick)
            Assert.Equal({"1_0"}, Directory.GetDirectories(Ward.Folder + "/Receivers").Select(Function(D) Path.GetFileName(D)))
            Ward.WaitFor(Function() Ward.Bus.Heard.Contains("$000SS0"))
        End Using
    End Sub

    ''' <summary>A silent receiver is reported once, to the window and the dialer, and "Connected"
    ''' when it answers again; while logged in a new receiver is found and gets its folder.</summary>
    <Fact>
    Public Sub BusSupervisesAndDiscoversReceivers()
        Using Ward As New Ward()
            Dim Receiver As Stubs.Bus.Receiver = Ward.Receiver(1, 3)
            Ward.Start()
            ' More posts at once than the queue's 100 slots: the bus cycle polls again once they are sent.
            Ward.On(Ward.Program, Sub()
                                      For N As Integer = 1 To 101
                                          Ward.Program.MyCom.PostWrite(0, 0, "LC1" + N.ToString)
                                      Next
                                  End Sub)
            Ward.WaitFor(Function() Ward.Bus.Heard.SkipWhile(Function(Line) Line <> "$000LC11").Any(Function(Line) Line.Contains("TS")), 30)
            Receiver.Silent = True
            Ward.WaitFor(Function() Ward.Program.ToolStripTextBox1.Text = "Receiver 1 missed!")
            Ward.WaitFor(Function() Ward.Dialer.Heard.Contains("SYS=Receiver 1 missed!"))
            Thread.Sleep(3000)
            Assert.Equal(1, Ward.Dialer.Heard.Where(Function(Line) Line = "SYS=Receiver 1 missed!").Count())
            Receiver.Silent = False
            Ward.WaitFor(Function() Ward.Program.ToolStripTextBox1.Text = "Connected")
            Ward.Login()
            Ward.Bus.Add(0, 0)
            Ward.WaitFor(Function() Directory.Exists(Ward.Folder + "/Receivers/2_0") And Ward.Bus.Heard.Contains("$002LC102"))
        End Using
    End Sub
End Class

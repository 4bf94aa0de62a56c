Public Class GsmTests
    ''' <summary>The phone book read from the dialer shows per sector, an empty number too; a
    ''' changed slot is written back.</summary>
    <Fact>
    Public Sub PhoneBookIsReadAndAChangedSlotWritten()
        Using Ward As New Ward()
            Ward.Dialer.Numbers(3) = "123"
            Ward.Dialer.Flags(3) = "1010"
            Ward.Dialer.Flags(5) = "0100"
            Ward.Start()
            Ward.Login()
            Ward.WaitFor(Function() Ward.Dialer.Heard.Contains("TLR9"))
            Thread.Sleep(1000)
            ' Two slots where one read ends the first line and starts the second: both are kept. They
            ' come just after a link check's answer, so that no other answer comes between the two reads.
            Dim Checks As Integer = Ward.Dialer.Heard.Count(Function(Line) Line = "TS")
            Ward.WaitFor(Function() Ward.Dialer.Heard.Count(Function(Line) Line = "TS") > Checks)
            Thread.Sleep(50)
            Ward.Split("gsm-dialer", "6=66:0001" + vbCrLf + "7=77:", "1000" + vbCrLf)
            Ward.Click(Ward.Program.GSMSettingsToolStripMenuItem)
            Dim Book As GSMSettings = Ward.Dialog(Of GSMSettings)()
            Dim Shown As Func(Of Object()) = Function() {Book.TelBox.Text, Book.DialBox.Checked, Book.AlarmSMSBox.Checked, Book.SysSMSBox.Checked}
            Ward.On(Book, Sub() Book.SectorTextBox.Text = "5")
            Assert.Equal({"", False, True, False}, Shown())
            Ward.On(Book, Sub() Book.SectorTextBox.Text = "7")
            Assert.Equal({"77", True, False, False}, Shown())
            ' A sector out of range after a good one leaves nothing to save.
            Book.BeginInvoke(New Action(Sub() Book.SectorTextBox.Text = "15"))
            Assert.Equal("Chose Sector from 1 to 9 or Sector 0 for the instaler", Ward.Message())
            Assert.False(Book.SaveButton.Enabled)
            Ward.On(Book, Sub() Book.SectorTextBox.Text = "3")
            Assert.Equal({"123", True, False, True}, Shown())
            Ward.On(Book, Sub()
                              Book.TelBox.Text = "456"
                              Book.SaveButton.PerformClick()
                          End Sub)
            Ward.WaitFor(Function() Ward.Dialer.Heard.Contains("TLW3=456:1010"))
            Assert.Equal("456", Ward.Dialer.Numbers(3))
        End Using
    End Sub

    ''' <summary>The menu box follows the dialer: SIM out, SIM back, then no answer at all.</summary>
    <Fact>
    Public Sub StatusFollowsTheDialer()
        Using Ward As New Ward()
            Ward.Start()
            Dim Status As ToolStripTextBox = Ward.Program.GSMToolStripTextBox
            ' More lines at once than the queue's 100 slots: the link checks again once they are sent.
            Ward.On(Ward.Program, Sub()
                                      For N As Integer = 1 To 101
                                          Ward.Program.GSMcom.PostWrite("SYS=" + N.ToString)
                                      Next
                                  End Sub)
            Ward.WaitFor(Function() Ward.Dialer.Heard.SkipWhile(Function(Line) Line <> "SYS=1").Contains("TS"), 60)
            Ward.Dialer.NoSim = True
            Ward.WaitFor(Function() Status.Text = "GSM SIM PROBLEM!")
            Ward.Dialer.NoSim = False
            Ward.WaitFor(Function() Status.Text = "GSM OK!")
            Ward.Dialer.Close()
            Ward.WaitFor(Function() Status.Text = "GSM COM PROBLEM!", 20)
            Assert.Equal(Color.Red, Status.BackColor)
        End Using
    End Sub

    ''' <summary>When the RS-485 port fails the program logs it, sends one system message, says so
    ''' and reopens System Settings, once if cancelled; the GSM link goes on while the message stays open.</summary>
    <Fact>
    Public Sub PortFailureIsReportedAndSettingsReopen()
        Using Ward As New Ward()
            Ward.Start()
            Ward.WaitFor(Function() Ward.Bus.Heard.Contains("$000LC1FFF"))
            Ward.Pairs(0).Kill()
            Ward.WaitFor(Function() Ward.Log().Last().Contains(" -  Port Problem!      " + vbTab + "3"))
            ' Long enough for GSM_RS's four TS checks, which the dialer answers only if the bridge reads them.
            Thread.Sleep(8000)
            Assert.Equal("GSM OK!", Ward.Program.GSMToolStripTextBox.Text)
            Assert.Equal("COM Port problem", Ward.Message())
            Ward.Cancel(Ward.Dialog(Of SysSettings)())
            Ward.WaitFor(Function() Ward.Dialer.Heard.Contains("SYS=RS-485 Com-port problem!"))
            Thread.Sleep(2000)
            Assert.Single(Ward.Dialer.Heard.Where(Function(Line) Line = "SYS=RS-485 Com-port problem!"))
            Assert.Empty(Application.OpenForms.OfType(Of SysSettings))
        End Using
    End Sub
End Class

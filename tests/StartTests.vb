<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's first start and its shutdown against real pty ports.
''' </summary>
Public Class StartTests
    ''' <summary>An empty data folder gets the default settings, a log line and System Settings; Save
    ''' writes the settings, opens the ports and talks to the bus and the dialer.</summary>
    <Fact>
    Public Sub FirstStartWritesDefaultsAndOpensPortsOnSave()
        ' Nothing leaves the data folder empty, so the program writes the default settings itself
        ' and opens System Settings.
        Using Ward As New Ward(Nothing)
            Ward.Start()
            Dim Settings As SysSettings = Ward.Dialog(Of SysSettings)()
            Assert.Equal("WalkTime=3, PassWord=1234, ComName=, Lang=1, GSMName=, GSMCALL=1,", File.ReadAllLines(Ward.Folder + "/SystemSet.txt")(0))
            Assert.Contains("Системата Включена", Ward.Log()(0))
            Ward.On(Settings, Sub()
                                  ' RadioButton1 saves Lang=0.
                                  Settings.RadioButton1.Checked = True
                                  Settings.TextBox2.Text = "2"
                                  Settings.ComboBox1.Text = Ward.Data + "/rs485"
                                  Settings.GSMBox.Text = Ward.Data + "/gsm"
                                  Settings.Button1.PerformClick()
                              End Sub)
            ' No ButtonCodes folder exists yet, so Save reports that no rooms are defined.
            Assert.Equal("No Rooms defined", Ward.Message())
            Assert.Equal(String.Format("WalkTime=2, PassWord=1234, ComName={0}/rs485, Lang=0, GSMName={0}/gsm,GSMCALL=1,SPP=111111111,", Ward.Data), File.ReadAllLines(Ward.Folder + "/SystemSet.txt")(0))
            Ward.WaitFor(Function() Ward.Bus.Heard.Contains("$000LC1FFF") And Ward.Dialer.Heard.Contains("TLR9"))
            ' Leaving out the AD? lines, the bus first hears PY00 and then LC1FFF, both sent to
            ' address 000.
            Assert.Equal({"$000PY00", "$000LC1FFF"}, Ward.Bus.Heard.Where(Function(Line) Not Line.Contains("AD?")).Take(2))
            ' The dialer hears TLR0 to TLR9 in that order.
            Assert.Equal(Enumerable.Range(0, 10).Select(Function(n) "TLR" + n.ToString), Ward.Dialer.Heard.Where(Function(Line) Line.StartsWith("TLR")))
            Assert.True(Ward.Program.MyTimer.Enabled)
        End Using
    End Sub

    ''' <summary>Closing the main window logs "System Stopped" and ends the program's process.</summary>
    <Fact>
    Public Sub ClosingLogsAndEndsTheProgram()
        Using Ward As New Ward()
            ' A separate process, because closing Form1 ends its whole process and would otherwise
            ' end the test runner.
            Dim Start As New ProcessStartInfo("mono", GetType(Stubs.Bus).Assembly.Location + " program") With {.UseShellExecute = False}
            Start.EnvironmentVariables("ProgramData") = Ward.Data
            Dim Program As Process = Process.Start(Start)
            Try
                ' This bus line shows the program has started and opened its port.
                Ward.WaitFor(Function() Ward.Bus.Heard.Contains("$000LC1FFF"))
                Ward.CloseWindow("Nurce system")
                Assert.True(Program.WaitForExit(10000))
            Finally
                ' A program left running would take the next test's X events.
                If Not Program.HasExited Then Program.Kill()
            End Try
            ' Only the end of the last log line is checked, with its tab-separated fields.
            Assert.EndsWith(vbTab + " - System Stopped     " + vbTab + "3" + vbTab + "0", Ward.Log().Last())
        End Using
    End Sub
End Class

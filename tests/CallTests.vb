Public Class CallTests
    Private Const Code As String = "AAAAAAAAAAAAAAAA"

    Private Shared Function Ward(Optional ByVal Immediately As Boolean = True) As Ward
        Dim Started As New Ward(Ward.Settings.Replace("GSMCALL=1", If(Immediately, "GSMCALL=1", "GSMCALL=0")))
        Started.Make("ButtonCodes/03_12/1_" + Code, " ")
        Started.Receiver(1, 3)
        Started.Start()
        Return Started
    End Function

    ''' <summary>A learned bed pressed turns red, shows on its sector's display, buzzes, logs in
    ''' orange and, in "immediately" mode, alarms the dialer at once.</summary>
    <Fact>
    Public Sub BedCallAlarmsItsSector()
        Using Ward As Ward = CallTests.Ward()
            Ward.Bus.Press(1, Code, "1")
            Ward.WaitFor(Function() Ward.Room(3, 12).Button1.BackColor = Color.Red)
            Ward.WaitFor(Function() Ward.Dialer.Heard.Contains("AL3:12, ") And Ward.Bus.Heard.Contains("$300PY40"))
            Assert.Contains("$300LC1F12,1", Ward.Bus.Heard)
            Assert.EndsWith(vbTab + " - Sector 3 Room 12 Bed 1 " + vbTab + "2" + vbTab + "3", Ward.Log().Last())
            Assert.EndsWith("|2", Ward.Program.ListBox1.Items(Ward.Program.ListBox1.Items.Count - 1))
            Assert.Equal("1", File.ReadAllText(Ward.Folder + "/ButtonCodes/03_12/1_" + Code))
            ' Two presses where one read ends the first line and starts the second: both are taken.
            ' The receiver keeps silent meanwhile, so that no poll answer comes between the two reads.
            Ward.Make("ButtonCodes/03_12/2_BBBBBBBBBBBBBBBB", " ")
            Ward.Make("ButtonCodes/03_12/3_CCCCCCCCCCCCCCCC", " ")
            Ward.Bus.Receivers(0).Silent = True
            Ward.Split("rs485-bus", "$301OK,BBBBBBBBBBBBBBBB,R,1" + vbCrLf + "$301OK,CCCCCCCCCCCCCCCC", ",R,1" + vbCrLf)
            Ward.WaitFor(Function() Ward.Room(3, 12).Button2.BackColor = Color.Red And Ward.Room(3, 12).Button3.BackColor = Color.Red)
        End Using
    End Sub

    ''' <summary>A call left open for the walk time buzzes overdue, logs in red and, in "overtime"
    ''' mode, only then alarms the dialer.</summary>
    <Fact>
    Public Sub OverdueCallAlarmsAfterTheWalkTime()
        Using Ward As Ward = CallTests.Ward(Immediately:=False)
            Ward.Bus.Press(1, Code, "0")
            Ward.WaitFor(Function() Ward.Bus.Heard.Contains("$300PY40"))
            Assert.DoesNotContain(Ward.Dialer.Heard, Function(Line) Line.StartsWith("AL"))
            Ward.WaitFor(Function() Ward.Bus.Heard.Contains("$300PY10"), 75)
            Ward.WaitFor(Function() Ward.Dialer.Heard.Contains("AL3:12, "))
            Assert.EndsWith(vbTab + " - Duty Time Sector 3 !" + vbTab + "3" + vbTab + "3", Ward.Log().Last())
        End Using
    End Sub

    ''' <summary>Bed 6 resets the room: beds recoloured from their zones, the code taken off the
    ''' display, a blue log line, and the buzzer off once the sector has no call left.</summary>
    <Fact>
    Public Sub ResetButtonEndsTheRoomsCall()
        Using Ward As Ward = CallTests.Ward()
            Ward.Make("ButtonCodes/03_12/2_BBBBBBBBBBBBBBBB", " ")
            Ward.Make("ButtonCodes/03_12/6_RRRRRRRRRRRRRRRR", " ")
            For Each Press As String In {Code + " 1", "BBBBBBBBBBBBBBBB 0", "RRRRRRRRRRRRRRRR 0"}
                Ward.Bus.Press(1, Press.Split(" ")(0), Press.Split(" ")(1))
                Ward.WaitFor(Function() Ward.Bus.Receivers(0).Press = "")
                Ward.WaitFor(Function() Ward.Bus.Heard.Contains("$300PY40"))
            Next
            Ward.WaitFor(Function() Ward.Bus.Heard.Contains("$300LC1FFF,1"))
            Dim Room As Room_N = Ward.Room(3, 12)
            Assert.Equal({Color.Yellow, Color.Green, Color.Green}, {Room.Button1.BackColor, Room.Button2.BackColor, Room.Button6.BackColor})
            Assert.EndsWith(vbTab + " - Sector 3 Room 12 reset " + vbTab + "1" + vbTab + "3", Ward.Log().Last())
            Ward.WaitFor(Function() Ward.Bus.Heard.Contains("$300PY00"))
        End Using
    End Sub

    ''' <summary>Rooms wait on a sector's display as 3-character codes padded with F, and the display
    ''' shows them in turn, one a tick.</summary>
    <Fact>
    Public Sub SectorDisplayRotatesPaddedRoomCodes()
        Using Ward As New Ward()
            For Each Room As Integer In {7, 42, 105}
                Ward.Make("ButtonCodes/03_" + Room.ToString + "/1_" + Room.ToString.PadLeft(16, "C"c), " ")
            Next
            For Each Room As Integer In {121, 232, 212}
                Ward.Make("ButtonCodes/04_" + Room.ToString + "/1_" + Room.ToString.PadLeft(16, "D"c), " ")
            Next
            Ward.Receiver(1, 3)
            Ward.Start()
            For Each Room As Integer In {7, 42, 105}
                Ward.Bus.Press(1, Room.ToString.PadLeft(16, "C"c), "0")
                Ward.WaitFor(Function() Ward.Bus.Receivers(0).Press = "")
            Next
            Dim Shown As Func(Of String()) = Function() Ward.Bus.Heard.Where(Function(Line) Line.StartsWith("$300LC1")).Select(Function(Line) Line.Substring(7, 3)).ToArray()
            Dim Before As Integer = Shown().Length
            Ward.WaitFor(Function() Shown().Length >= Before + 4, 20)
            Dim Turns As String() = Shown().Skip(Before).Take(4).ToArray()
            Dim First As Integer = Array.IndexOf({"FF7", "F42", "105"}, Turns(0))
            Assert.Equal(Enumerable.Range(First, 4).Select(Function(i) {"FF7", "F42", "105"}(i Mod 3)), Turns)
            ' Room 212 spans the join of rooms 121 and 232 in either order, and is still a room of its own.
            For Each Room As Integer In {121, 232, 212}
                Ward.Bus.Press(1, Room.ToString.PadLeft(16, "D"c), "0")
                Ward.WaitFor(Function() Ward.Bus.Receivers(0).Press = "")
            Next
            Ward.WaitFor(Function() Ward.Bus.Heard.Contains("$400LC1212,1"), 20)
        End Using
    End Sub
End Class

''' <summary>
''' Drives the room panels end to end: each test seeds ButtonCodes folders named sector_room, starts
''' the program and works its menus and dialogs, then checks both the folders on disk and the Room_N
''' panels found through Ward.Room. An action that opens a modal dialog or message box is posted
''' with BeginInvoke or Ward.Click, which leaves the test thread free to find the dialog with Dialog
''' and to answer boxes with Message. Ward.On, which waits for its action to finish, is kept for
''' actions that return at once. Learning a bed and editing rooms need a login first.
''' </summary>
Public Class RoomTests
    ''' <summary>One panel per room folder, labelled from the folder name, beds coloured from their files.</summary>
    <Fact>
    Public Sub StartDrawsRoomsFromTheirFolders()
        Using Ward As New Ward()
            Ward.Make("ButtonCodes/03_12/1_AAAAAAAAAAAAAAAA", "1")
            Ward.Make("ButtonCodes/03_12/2_BBBBBBBBBBBBBBBB", " ")
            ' A room folder with no bed files still gets a panel, so two panels in all. Its label
            ' drops the leading zero: 04_7 reads "Room 7".
            Ward.Make("ButtonCodes/04_7")
            Ward.Start()
            Assert.Equal(2, Ward.Program.Controls.OfType(Of Room_N).Count())
            Dim Room As Room_N = Ward.Room(3, 12)
            Assert.Equal({Color.Yellow, Color.Green, Color.Silver, Color.Silver, Color.Silver, Color.Silver}, {Room.Button1, Room.Button2, Room.Button3, Room.Button4, Room.Button5, Room.Button6}.Select(Function(B) B.BackColor))
            Assert.Equal("Room 7", Ward.Room(4, 7).Label2.Text)
        End Using
    End Sub

    ''' <summary>A bed's click opens the learn dialog for its sector and room only while logged in.</summary>
    <Fact>
    Public Sub BedClickLearnsOnlyWhileLoggedIn()
        Using Ward As New Ward()
            Ward.Make("ButtonCodes/03_12")
            Ward.Start()
            ' Logged out, the click opens nothing, so Invoke comes back and the next line can
            ' check that no LearnButton is open.
            Ward.On(Ward.Program, AddressOf Ward.Room(3, 12).Button2.PerformClick)
            Assert.Empty(Application.OpenForms.OfType(Of LearnButton))
            Ward.Login()
            ' Logged in, the click opens a modal dialog, so it is posted and the dialog is fetched
            ' from the test thread.
            Ward.Program.BeginInvoke(New Action(AddressOf Ward.Room(3, 12).Button2.PerformClick))
            Dim Learn As LearnButton = Ward.Dialog(Of LearnButton)()
            Assert.Equal("Sector: 3,Room: 12", Learn.Text)
            Assert.Equal("Button 2", Learn.Label1.Text)
            Ward.Cancel(Learn)
        End Using
    End Sub

    ''' <summary>Add Room creates the room's folder and panel; bad and duplicate rooms are refused.</summary>
    <Fact>
    Public Sub AddRoomCreatesFolderAndRefusesBadOrDuplicateRooms()
        Using Ward As New Ward()
            Ward.Make("ButtonCodes/02_5")
            Ward.Start()
            Ward.Login()
            ' 0 and 1000 fall outside 1 to 999, and x is no number. Typing alone brings the
            ' message, and Save stays disabled after it.
            For Each Bad As String In {"0", "1000", "x"}
                Ward.Click(Ward.Program.AddRoomToolStripMenuItem)
                Dim Refused As AddRoom = Ward.Dialog(Of AddRoom)()
                ' Posted, because setting the text shows a modal message box that Message then
                ' closes.
                Ward.Program.BeginInvoke(New Action(Sub() Refused.TextBox1.Text = Bad))
                Assert.Equal("Chose Sector from 1 to 9, Room from 1 to 999!", Ward.Message())
                Assert.False(Refused.Button1.Enabled)
                Ward.Cancel(Refused)
            Next
            For Each Room As String In {"12", "5"}
                Ward.Click(Ward.Program.AddRoomToolStripMenuItem)
                Dim Add As AddRoom = Ward.Dialog(Of AddRoom)()
                Ward.On(Add, Sub()
                                 ' Room 12 is typed before its sector is picked, room 5 after its sector.
                                 If Room = "12" Then Add.TextBox1.Text = Room
                                 Add.ComboBox1.SelectedItem = If(Room = "12", "3", "2")
                                 ' Both orders end with the same text in the box before Save.
                                 Add.TextBox1.Text = Room
                                 Add.Button1.PerformClick()
                             End Sub)
            Next
            Assert.Equal("Room Sector 2 Nomber5 already exist!", Ward.Message())
            ' The refused entries and the duplicate add no folder. The new sector is written with
            ' two digits and the room as typed, so the folder is 03_12.
            Assert.Equal({"02_5", "03_12"}, Directory.GetDirectories(Ward.Folder + "/ButtonCodes").Select(Function(D) Path.GetFileName(D)).OrderBy(Function(D) D))
            Assert.Equal("Sector 3", Ward.Room(3, 12).Label1.Text)
        End Using
    End Sub

    ''' <summary>Remove Room lists the rooms and deletes only the chosen one; nothing chosen deletes nothing.</summary>
    <Fact>
    Public Sub RemoveRoomDeletesOnlyTheChosenRoom()
        Using Ward As New Ward()
            Ward.Make("ButtonCodes/03_12")
            Ward.Make("ButtonCodes/04_7")
            Ward.Start()
            Ward.Login()
            Ward.Click(Ward.Program.RemoveRoomToolStripMenuItem)
            Dim Remove As RemoveRoom = Ward.Dialog(Of RemoveRoom)()
            Ward.On(Remove, AddressOf Remove.Button1.PerformClick)
            Assert.True(Remove.Visible)
            ' The list has one "Sector s,Room r" entry for each room folder. It is sorted here
            ' because folder listing order is not fixed.
            Assert.Equal({"Sector 3,Room 12", "Sector 4,Room 7"}, Remove.ComboBox1.Items.Cast(Of String).OrderBy(Function(I) I))
            Ward.On(Remove, Sub()
                                Remove.ComboBox1.SelectedItem = "Sector 3,Room 12"
                                Remove.Button1.PerformClick()
                            End Sub)
            ' Waits until only one panel is left after the delete.
            Ward.WaitFor(Function() Ward.Program.Controls.OfType(Of Room_N).Count() = 1)
            Assert.False(Directory.Exists(Ward.Folder + "/ButtonCodes/03_12"))
            Assert.Equal("Room 7", Ward.Room(4, 7).Label2.Text)
        End Using
    End Sub

    ''' <summary>A bed learns a new code from the bus, then replaces it, then loses it.</summary>
    <Fact>
    Public Sub BedButtonIsLearnedReplacedAndRemoved()
        Using Ward As New Ward()
            Ward.Make("ButtonCodes/03_12")
            Ward.Receiver(1, 3)
            Ward.Start()
            Ward.Login()
            Dim Beds As String = Ward.Folder + "/ButtonCodes/03_12"
            ' Three passes on bed 1, each working on the file the pass before left behind.
            For Each Choice As String In {"Add Button", "Replace", "Remove"}
                Ward.Program.BeginInvoke(New Action(AddressOf Ward.Room(3, 12).Button1.PerformClick))
                Dim Learn As LearnButton = Ward.Dialog(Of LearnButton)()
                ' Remove first: it enables Write at once, which Add and Replace take back until a code comes.
                Ward.On(Learn, Sub()
                                   Learn.ComboBox1.SelectedItem = "Remove"
                                   Learn.ComboBox1.SelectedItem = Choice
                               End Sub)
                If Choice <> "Remove" Then
                    Assert.False(Learn.Button1.Enabled)
                    Ward.Bus.Press(1, If(Choice = "Replace", "BBBBBBBBBBBBBBBB", "AAAAAAAAAAAAAAAA"), "0")
                    Ward.WaitFor(Function() Learn.Button1.Enabled)
                End If
                Ward.On(Learn, AddressOf Learn.Button1.PerformClick)
                ' The bed file changes on Write, so the files are listed only after the dialog has
                ' closed.
                Ward.WaitFor(Function() Not Learn.Visible)
                Dim Files As String() = Directory.GetFiles(Beds).Select(Function(F) Path.GetFileName(F)).ToArray()
                Select Case Choice
                    Case "Add Button"
                        Assert.Equal({"1_AAAAAAAAAAAAAAAA"}, Files)
                        Ward.WaitFor(Function() Ward.Room(3, 12).Button1.BackColor = Color.Green)
                    Case "Replace"
                        ' Replace renames the bed's file to the new code rather than adding a
                        ' second file.
                        Assert.Equal({"1_BBBBBBBBBBBBBBBB"}, Files)
                    Case "Remove"
                        Assert.Empty(Files)
                        Ward.WaitFor(Function() Ward.Room(3, 12).Button1.BackColor = Color.Silver)
                End Select
            Next
        End Using
    End Sub
End Class

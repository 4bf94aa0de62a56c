' Runs the main window of a bed call-button system: it loads SystemSet.txt, opens the RS-485
' receiver port MyCom and an optional GSM port, and builds one room control per ButtonCodes
' directory. A button code flows from NewMsgReceived to CheckLog, which colours the bed and adds
' or removes the room's 3-character code in the sector list MyLCD. MyTimer_Tick shows each list on
' its sector display and raises sounds, log lines and GSM alarms. Serial handlers reach the
' controls through Me.Invoke and shared fields. Redrow must fill B_R before codes arrive, and
' Option Compare Text makes = and <> on strings ignore case.
Option Compare Text
Imports System.IO

Public Class Form1
    Const Debug As Boolean = False
    ''' <summary>
    ''' Highest sector number. The timer loops over sectors 1 to MaxSector, and MyLCD and TimeCouner
    ''' are sized 0 to MaxSector so a sector number indexes them directly, with slot 0 left out of
    ''' that loop. SecPointPosition holds one digit per sector at index sector minus 1.
    ''' </summary>
    Const MaxSector As Byte = 9
    Dim RoomNomber As UInt16
    Public MyLang As UInt16 = 1
    ''' <summary>
    ''' Links one room, identified by sector and room number, to the six bed buttons of its Room_N
    ''' control. Redrow fills B_R with one entry per room directory, and CheckLog and GetButton
    ''' search it by Sector and Room. Copying the structure copies the Button references, so setting
    ''' BackColor on a copy's button recolours the control on screen.
    ''' </summary>
    Public Structure ButtonRooms
        Public Room As UInt16
        Public Sector As UInt16
        Public Butt1 As Button
        Public Butt2 As Button
        Public Butt3 As Button
        Public Butt4 As Button
        Public Butt5 As Button
        Public Butt6 As Button
    End Structure

    ''' <summary>
    ''' Stored as the Tag of each room control. Redrow disposes every form control whose Tag is set,
    ''' so this Tag is what marks a control as a room that gets rebuilt.
    ''' </summary>
    Public Structure RoomDesript
        Public RSector As UInt16
        Public RNomber As UInt16
    End Structure

    ''' <summary>
    ''' Result of IndexE: val1 holds the first run of digits found in a name and val2 the second,
    ''' each left at 0 when that run is absent.
    ''' </summary>
    Public Structure MyVal
        Public val1 As UInt16
        Public val2 As UInt64
    End Structure

    ''' <summary>
    ''' Room lookup list, cleared and refilled by Redrow in directory order; 500 is only the
    ''' starting capacity, not a limit.
    ''' </summary>
    Public B_R As New List(Of ButtonRooms)(500)
    ''' <summary>
    ''' ListString, LBContent and LBCode carry values into DoUpdate and AddItem, which run through
    ''' Me.Invoke and take no arguments. Invoke waits for its target, so each field is read before
    ''' the caller continues.
    ''' </summary>
    Dim ListString As String = Nothing
    Dim LBContent As String

    Dim LBCode As UInt16

    Dim ToolStripTextBox1Text As String = Nothing

    ''' <summary>
    ''' Rooms that fit in one row of the form, set by Redrow from the screen width; RoomsCount is
    ''' the number of room directories found.
    ''' </summary>
    Dim MyRooms2Row As UInt16
    Dim RoomsCount As UInt16

    ''' <summary>
    ''' Set by LearnButton when an unassigned bed-6 button is being learned; CheckLog then also
    ''' hands a reset code already in use to the learn dialog, once, and clears the flag.
    ''' </summary>
    Dim LearnResetButton As Boolean = False
    ''' <summary>
    ''' Current learn dialog. LearnButton replaces it with a new instance each time, and CheckLog
    ''' writes captured codes into its OutString.
    ''' </summary>
    Dim MyForm3 As New LearnButton
    Dim MyForm As Form
    Dim MyAddRcv As New AddRcvForm

    ''' <summary>
    ''' The calls below give PostWrite a sector number first, then a receiver address, then the
    ''' command text, with 0 where a call names no single sector or receiver.
    ''' </summary>
    Public WithEvents MyCom As New RS_485
    Dim MyComName As String = Nothing

    ''' <summary>
    ''' Optional dialer port. A name of "NONE" or "НЯМА" means no dialer. The text sent to it is TLR
    ''' and TLW for phone entries, AL with a sector's room list, and SYS= with a status message.
    ''' </summary>
    Public WithEvents GSMcom As New GSM_RS
    Dim GSMComName As String = ""
    ''' <summary>
    ''' GSM settings dialog kept for the whole life of the form; its GetTel event asks this form to
    ''' fill it from Tel.
    ''' </summary>
    Public WithEvents MyForm5 As New GSMSettings
    Dim PortsAvailable() As String
    Dim ButtMsg As String
    ''' <summary>
    ''' Last accepted button code and the ticks left before that same code is accepted again.
    ''' </summary>
    Dim MemButtMsg As String
    Dim MemButtCount As UInt16
    Dim SystemState As UInt16 = 0
    Dim Index As UInt16 = 0
    Dim MemRcv As UInt16 = 0
    Dim Count As UInt16 = 0
    Dim retvalue As UInt16 = 0
    ''' <summary>
    ''' Code captured by CheckLog for the learn dialog; LearnButton writes it into a bed file name
    ''' and then clears it.
    ''' </summary>
    Dim NewButtonCode As String
    Dim MyWeekDay As String = Nothing
    Dim MyTime As Double
    ''' <summary>
    ''' Maximum number of lines kept in ListBox1; AddItem drops the oldest line above this.
    ''' </summary>
    Const ListItems As UInt16 = 20
    ''' <summary>
    ''' Walk time in minutes, as stored under WalkTime in SystemSet.txt.
    ''' </summary>
    Dim MyWT As UInt16 = 0
    ''' <summary>
    ''' Walk time in timer ticks. This initializer runs while MyWT is still 0, so the value is 0
    ''' until Form1_Load or Setting recomputes it from MyTimer.Interval.
    ''' </summary>
    Dim MyWalkTime As Integer = MyWT * 4 * 60
    ''' <summary>
    ''' Receiver count handed to MyCom when the port opens: the number of directories under
    ''' Receivers, or 1 when they have not been counted.
    ''' </summary>
    Dim MyNomberReceiver As UInt16 = 1
    Dim MyPassword As String = "1234"
    ''' <summary>
    ''' True while a LearnButton dialog is open; CheckLog then passes a code that matches no bed
    ''' file to the dialog instead of dropping it.
    ''' </summary>
    Dim Learn As Boolean = False
    Dim WorkFlag As Boolean = False ' when work is ON = True
    Dim MyComFlag As Boolean = False ' COM port is open

    ''' <summary>
    ''' Per sector, the rooms waiting, as a run of 3-character codes, one per room: "F12FF5" holds
    ''' rooms 12 and 5. Entries start as Nothing, which Len counts as length 0.
    ''' </summary>
    Dim MyLCD() As String
    ''' <summary>
    ''' Per sector, the ticks since its list became non-empty; 0 means the first tick of the call
    ''' has not run yet.
    ''' </summary>
    Dim TimeCouner() As UInt16
    ''' <summary>
    ''' Per sector at index sector minus 1, a digit sent after the comma of each display command as
    ''' Chr(value + 48), so 1 is sent as "1". Defaults to 1 and is saved as the SPP entry.
    ''' </summary>
    Dim SecPointPosition() As Byte

    ''' <summary>
    ''' All data lives under ProgramData: SystemSet.txt with the settings, EventLog.txt with the
    ''' log, Receivers with one directory per receiver named address_group, and ButtonCodes with one
    ''' directory per room named sector_room, sector padded to two digits, holding one file per bed
    ''' named bed_code.
    ''' </summary>
    Dim BolnicaPath As String = Environ("ProgramData") + "\BolnicaNew"
    Dim EventLogFile As String = BolnicaPath + "\EventLog.txt"
    Dim SystemSetFile As String = BolnicaPath + "\SystemSet.txt"
    Dim ReceiversDir As String = BolnicaPath + "\Receivers"
    Dim ButtonCodesDir As String = BolnicaPath + "\ButtonCodes"
    ''' <summary>
    ''' One phone entry of the GSM dialer with its four enable flags, filled from the dialer's
    ''' replies in NewTel and written back in GSMSettingsToolStripMenuItem_Click.
    ''' </summary>
    Structure OneTel
        Public TelNumber As String
        Public Dial_E As Boolean
        Public SMS_E As Boolean
        Public SysSMS_E As Boolean
        Public Rele_E As Boolean
    End Structure

    ''' <summary>
    ''' The bound of 10 gives slots 0 to 10, one more than the ten entries that are read and
    ''' written.
    ''' </summary>
    Private Tel(10) As OneTel ' tels 00-09 tel0 for system SMS send
    ''' <summary>
    ''' Set when the reply for entry 9 arrives; until then the GSM settings menu only shows a wait
    ''' message.
    ''' </summary>
    Dim TEL_READ As Boolean = False

    ''' <summary>
    ''' Values for GSMTextBoxUpdate, which applies them to the status box on the form's thread.
    ''' </summary>
    Dim GSMTextBoxColor As System.Drawing.Color
    Dim GSMTextBoxText As String = ""
    Dim GSMTextBoxVisible As Boolean = False

    ''' <summary>
    ''' Each allows one GSM system message per problem: RcvProblemSent is cleared by a "Connected"
    ''' report in PrepareText, ComProblemSent whenever the RS-485 port opens again.
    ''' </summary>
    Dim RcvProblemSent As Boolean = False
    Dim ComProblemSent As Boolean = False
    ''' <summary>
    ''' True sends the GSM alarm on a sector's first tick, False sends it when the walk time is
    ''' reached; saved as GSMCALL.
    ''' </summary>
    Dim MyGSMCALL As Boolean = True

    ''' <summary>
    ''' Startup order matters: settings are read first because the menus, Redrow and the port
    ''' opening use MyLang, MyComName and GSMComName; Redrow runs before the RS-485 port opens so
    ''' B_R exists when codes arrive, and MyTimer starts only once that port is open.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Nine digits, one per sector 1 to 9, defaulting to 1 until an SPP entry overrides them.
        ReDim SecPointPosition(8)
        For i = 0 To 8
            SecPointPosition(i) = 1
        Next
        ' ListBox2 collects outgoing RS-485 text through DoUpdate but stays hidden.
        ListBox2.Visible = False

        If Directory.Exists(BolnicaPath) Then
            If File.Exists(SystemSetFile) Then
                Dim MyFileString As String = ""
                ' Each entry is found as key=value ending at the next comma, with keys matched
                ' regardless of case. For "WalkTime=3," at the start of the file InStr gives 1,
                ' Pp1 becomes 10, the comma is at 11, and Mid takes one character, "3".
                MyFileString = My.Computer.FileSystem.ReadAllText(SystemSetFile)
                Try
                    Dim Pp1, Pp2 As Int16
                    Pp1 = InStr(1, MyFileString, "WalkTime=", CompareMethod.Text)
                    If Pp1 > 0 Then
                        Pp1 += 9
                        ' A key with no comma after it makes Pp2 0, so Mid gets a negative length
                        ' and throws; the Catch sets Tag to 0 and the settings dialog opens.
                        Pp2 = InStr(Pp1, MyFileString, ",", CompareMethod.Text)
                        MyWT = Mid(MyFileString, Pp1, Pp2 - Pp1)
                        ' Minutes to ticks: with MyWT 3 and an interval of 250 ms this is 3 * 4 *
                        ' 60 = 720 ticks.
                        MyWalkTime = MyWT * ((1000) / MyTimer.Interval) * 60
                    End If

                    Pp1 = InStr(1, MyFileString, "PassWord=", CompareMethod.Text)
                    If Pp1 > 0 Then
                        Pp1 += 9
                        Pp2 = InStr(Pp1, MyFileString, ",", CompareMethod.Text)
                        MyPassword = Mid(MyFileString, Pp1, Pp2 - Pp1)
                    End If

                    Pp1 = InStr(1, MyFileString, "ComName=", CompareMethod.Text)
                    If Pp1 > 0 Then
                        Pp1 += 8
                        Pp2 = InStr(Pp1, MyFileString, ",", CompareMethod.Text)
                        MyComName = Mid(MyFileString, Pp1, Pp2 - Pp1)
                    End If

                    Pp1 = InStr(1, MyFileString, "GSMName=", CompareMethod.Text)
                    If Pp1 > 0 Then
                        Pp1 += 8
                        Pp2 = InStr(Pp1, MyFileString, ",", CompareMethod.Text)
                        GSMComName = Mid(MyFileString, Pp1, Pp2 - Pp1)
                    End If

                    Pp1 = InStr(1, MyFileString, "GSMCALL=", CompareMethod.Text)
                    If Pp1 > 0 Then
                        ' Chars is zero-based while InStr is one-based, so adding 7 to the
                        ' one-based start of the 8-character key lands on the first character
                        ' after "=". A value other than 1 or 0 leaves MyGSMCALL as it was.
                        Pp1 += 7
                        Select Case MyFileString.Chars(Pp1)
                            Case "1"
                                MyGSMCALL = True
                            Case "0"
                                MyGSMCALL = False
                        End Select
                    End If


                    Pp1 = InStr(1, MyFileString, "Lang=", CompareMethod.Text)
                    If Pp1 > 0 Then
                        Pp1 += 5
                        Pp2 = InStr(Pp1, MyFileString, ",", CompareMethod.Text)
                        MyLang = Mid(MyFileString, Pp1, Pp2 - Pp1)
                    End If

                    Pp1 = InStr(1, MyFileString, "SPP=", CompareMethod.Text)
                    If Pp1 > 0 Then
                        ' Adding 3 to the one-based position gives the zero-based index of the
                        ' first digit after "SPP=", and digit i is read at Pp1 + i. Only that
                        ' first character is tested for a comma, so "SPP=," keeps every default.
                        Pp1 += 3
                        For i = 0 To 8

                            If MyFileString.Chars(Pp1) <> "," Then
                                SecPointPosition(i) = Val(MyFileString.Chars(Pp1 + i))
                            End If
                        Next
                    End If

                    ' Tag becomes 1 only for a complete setup: walk time above 0, a password and
                    ' an RS-485 name. Otherwise Tag stays unset, which compares equal to 0 below,
                    ' so the settings dialog opens; the default file has an empty ComName and
                    ' leads there.
                    If MyWT > 0 And Len(MyPassword) > 0 And Len(MyComName) > 0 Then
                        Me.Tag = 1
                    End If
                Catch ex As Exception
                    Me.Tag = 0
                End Try
            Else
                ' Writes the default settings without parsing them, so the field defaults stay in
                ' force and Tag stays unset.
                Dim MyFileString As String = "WalkTime=3, PassWord=1234, ComName=, Lang=1, GSMName=, GSMCALL=1,"
                MyFileString += vbNewLine
                My.Computer.FileSystem.WriteAllText(SystemSetFile, MyFileString, False)
            End If
        Else
            Try
                ' Only BolnicaPath is created here; Receivers is created below, and ButtonCodes
                ' only when the first room is added, so Redrow reports no rooms until then.
                Directory.CreateDirectory(BolnicaPath)
                Dim MyFileString As String = "WalkTime=3, PassWord=1234, ComName=, Lang=1, GSMName=, GSMCALL=1,"
                MyFileString += vbNewLine
                My.Computer.FileSystem.WriteAllText(SystemSetFile, MyFileString, False)
            Catch ex As Exception
                MessageBox.Show("Program can't Read/Write to disk!" + ex.ToString)
                ' Without a writable data folder nothing can be logged or saved, so the program
                ' ends; End stops the whole process at once.
                Me.Events.Dispose()
                Me.Dispose()
                End
            End Try
        End If

        If MyLang = 1 Then
            ' Code 3 draws the line red in ListBox1; sector 0 is used for events that belong to no
            ' sector.
            AddLog(" - Системата Включена ", 3, 0)
        Else
            AddLog(" - System Started     ", 3, 0)
        End If

        ' Sized 0 to MaxSector so a sector number indexes them directly.
        ReDim MyLCD(MaxSector)
        ReDim TimeCouner(MaxSector)
        Try
            Dim MyReceiversDir As New DirectoryInfo(ReceiversDir)
            If Directory.Exists(ReceiversDir) Then
                ' One directory per receiver, so their count is the receiver count given to MyCom.
                MyNomberReceiver = MyReceiversDir.GetDirectories.Count

            Else
                MyReceiversDir.Create()
            End If


        Catch ex As Exception
            MessageBox.Show("System Receivers not found" + ex.ToString)
        End Try


        ' Unset or 0 means the settings are incomplete; Setting keeps its dialog up until a port
        ' opens or it is cancelled.
        If Me.Tag = 0 Then
            Call Setting()
        End If

        If MyLang = 1 Then
            Me.Text = "Болнична система"
            ToolsToolStripMenuItem.Text = "Инструменти"
            LoginToolStripMenuItem.Text = "Вход"
            LogoffToolStripMenuItem.Text = "Изход"
            VievToolStripMenuItem.Text = "Справки"
            EditButtonToolStripMenuItem.Text = "Стаи и приемници"
            AddRoomToolStripMenuItem.Text = "Добави стая"
            RemoveRoomToolStripMenuItem.Text = "Изтрий стая"
            EditReceiverToolStripMenuItem.Text = "Редактиране групите на приемниците"
            ResetReceiversToolStripMenuItem.Text = "Нулиране адресите на приемниците"
            SystemSetingsToolStripMenuItem.Text = "Системни настройки"
            GSMSettingsToolStripMenuItem.Text = "GSM настройки"
        Else
            Me.Text = "Nurce system"
            ToolsToolStripMenuItem.Text = "Tools"
            LoginToolStripMenuItem.Text = "Login"
            LogoffToolStripMenuItem.Text = "Logout"
            VievToolStripMenuItem.Text = "View events"
            EditButtonToolStripMenuItem.Text = "Rooms & Receivers"
            AddRoomToolStripMenuItem.Text = "Add Room"
            RemoveRoomToolStripMenuItem.Text = "Remove Room"
            EditReceiverToolStripMenuItem.Text = "Edit Receiver's Groups"
            ResetReceiversToolStripMenuItem.Text = "Reset Receivers"
            SystemSetingsToolStripMenuItem.Text = "System Settings"
            GSMSettingsToolStripMenuItem.Text = "GSM Settings"
        End If

        ' Any GSM name other than the two none markers shows the GSM status box and the GSM menu.
        If GSMComName <> "NONE" AndAlso GSMComName <> "НЯМА" Then
            GSMToolStripTextBox.Visible = True
            GSMToolStripTextBox.Text = "GSM OK!"
            GSMSettingsToolStripMenuItem.Visible = True
        Else
            GSMSettingsToolStripMenuItem.Visible = False
            GSMToolStripTextBox.Visible = False
        End If

        ' Rooms are built before the ports open, so B_R is ready when the first code arrives.
        Call Redrow()

        If Not MyCom.MySerialPort.IsOpen Then

            Try
                MyCom.Debug_Enabled = False
                ' 19200 baud for the receiver bus. A successful open starts MyTimer, and
                ' ComProblemSent is cleared so a later failure sends a new GSM message.
                MyCom.PortOpen(MyComName, 19200)
                MyComFlag = True
                MyCom.NomberReceivers = MyNomberReceiver
                MyCom.Group = 0
                MyTimer.Start()
                ComProblemSent = False
            Catch ex As Exception
                ' On failure the settings dialog opens so another port can be chosen.
                If MessageBox.Show("Can't open port " + MyComName) = DialogResult.OK Then
                    Call Setting()
                End If
            End Try
        End If

        If MyCom.MySerialPort.IsOpen Then
            ' Sector 0 and address 0 get the idle commands used elsewhere: "PY00" as when a sector
            ' clears and "LC1FFF" as the blank display.
            MyCom.PostWrite(0, 0, "PY00")
            MyCom.PostWrite(0, 0, "LC1FFF")
        End If

        My.Computer.Audio.Stop()
        If Not GSMcom.MySerialPort.IsOpen Then
            If GSMComName <> "NONE" AndAlso GSMComName <> "НЯМА" Then
                Try
                    GSMcom.Debug_Enabled = False
                    ' 9600 baud for the dialer.
                    GSMcom.PortOpen(GSMComName, 9600)
                Catch ex As Exception
                    MessageBox.Show("Can't open GSM port ")
                    Call Setting()
                End Try
            End If
        End If

        If GSMcom.MySerialPort.IsOpen Then
            GSMToolStripTextBox.BackColor = Color.Lime
            ' Requests the ten phone entries 0 to 9; NewTel parses each reply, and the one for
            ' entry 9 sets TEL_READ.
            GSMcom.PostWrite("TLR0")
            GSMcom.PostWrite("TLR1")
            GSMcom.PostWrite("TLR2")
            GSMcom.PostWrite("TLR3")
            GSMcom.PostWrite("TLR4")
            GSMcom.PostWrite("TLR5")
            GSMcom.PostWrite("TLR6")
            GSMcom.PostWrite("TLR7")
            GSMcom.PostWrite("TLR8")
            GSMcom.PostWrite("TLR9")
        End If

        ' Owner drawing lets listBox1_DrawItem colour each line by the event code AddItem stored
        ' at its end.
        ListBox1.DrawMode = DrawMode.OwnerDrawFixed
        Me.Controls.Add(ListBox1)

    End Sub

    ''' <summary>
    ''' Parses one dialer reply of the form n=number:flags. For "3=123:1010", num is 3, InStr finds
    ''' the colon at one-based 6, and pos becomes 5, which is both the colon's zero-based index and
    ''' the one-based end of the number; Mid(GSMData, 3, 3) gives "123", and indexes 6 to 9 give
    ''' dial on, SMS off, system SMS on and relay off.
    ''' </summary>
    Private Sub NewTel(ByVal GSMData As String) Handles GSMcom.NewDataReceived
        ' Replies that do not start with a digit followed by "=" leave Tel unchanged.
        If IsNumeric(GSMData(0)) Then
            Dim num As UInt16 = Val(GSMData(0))
            ' Entry 9 is the last one requested at startup, so its arrival marks the table as
            ' read.
            If num = 9 Then TEL_READ = True
            If GSMData(1) = "=" Then
                Dim pos As Integer = InStr(GSMData, ":", CompareMethod.Text)
                If pos > 1 Then pos -= 1
                With Tel(num)

                    .TelNumber = Mid(GSMData, 3, pos - 2)
                    ' Each flag is enabled only by the character 1; any other character disables
                    ' it.
                    If GSMData(pos + 1) = "1" Then
                        .Dial_E = True
                    Else
                        .Dial_E = False
                    End If
                    If GSMData(pos + 2) = "1" Then
                        .SMS_E = True
                    Else
                        .SMS_E = False
                    End If
                    If GSMData(pos + 3) = "1" Then
                        .SysSMS_E = True
                    Else
                        .SysSMS_E = False
                    End If
                    If GSMData(pos + 4) = "1" Then
                        .Rele_E = True
                    Else
                        .Rele_E = False
                    End If

                End With
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs on every MyTimer tick for sectors 1 to MaxSector. A sector with waiting rooms shows one
    ''' room code per tick and rotates its list, gets PY40, the ringing sound and an optional GSM
    ''' alarm on its first tick, and PY10, the emergency sound, a log line and an optional alarm
    ''' when its counter reaches MyWalkTime. Any exception is logged with code 0 and ends the pass
    ''' for this tick.
    ''' </summary>
    Private Sub MyTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyTimer.Tick
        Try
            ' Counts down the repeat guard set in NewMsgReceived; at 0 the last code may be
            ' accepted again.
            If MemButtCount > 0 Then
                MemButtCount -= 1
                If MemButtCount = 0 Then MemButtMsg = Nothing
            End If
            Dim MyCounter As UInt16

            For MyCounter = 1 To MaxSector
                ' k is the list length in characters, three per waiting room.
                Dim k As UInt16 = Len(MyLCD(MyCounter))

                If k > 2 Then ' If LCD has code
                    Dim MyString As String = Mid(MyLCD(MyCounter), 1, 3)
                    ' Shows the first code with the sector's point digit, e.g. "LC1F12,1" for list
                    ' "F12FF5" and digit 1. With two or more codes the first then moves to the
                    ' end, so "F12FF5" becomes "FF5F12" and the next tick shows FF5.
                    MyCom.PostWrite(MyCounter, 0, "LC1" + MyString + "," + Chr(SecPointPosition(MyCounter - 1) + 48))
                    If k > 4 Then ' Something have to send to port
                        MyLCD(MyCounter) = Mid(MyLCD(MyCounter), 4, k) + MyString ' Rotate Code

                    End If
                    If TimeCouner(MyCounter) = 0 Then ' Starters               
                        ' First tick of a call in this sector. The sound loops until stopped; a
                        ' later Play for another sector replaces it.
                        MyCom.PostWrite(MyCounter, 0, "PY40")
                        My.Computer.Audio.Play(My.Resources.Windows_Ringin, AudioPlayMode.BackgroundLoop)
                        If MyGSMCALL = True Then
                            If GSMcom.MySerialPort.IsOpen Then
                                Dim CNT As UInt16 = 1
                                ' The alarm lists the sector's rooms with the F padding removed:
                                ' sector 2 with list "FF5F12" gives "AL2:5, 12, ". CNT steps 1, 4,
                                ' 7 and the loop stops once it reaches k.
                                Dim Tek_Str As String = String.Format("AL{0}:", MyCounter)
                                Do Until CNT >= k
                                    Tek_Str += (Mid(MyLCD(MyCounter), CNT, 3).Replace("F", "")) + ", "
                                    CNT += 3
                                Loop
                                GSMcom.PostWrite(Tek_Str)
                            End If
                        End If
                    End If

                    ' Fires once per call, because the counter stops growing at MyWalkTime + 10.
                    ' With MyWalkTime 0 this branch and the first-tick branch both run on the same
                    ' tick.
                    If TimeCouner(MyCounter) = MyWalkTime Then
                        MyCom.PostWrite(MyCounter, 0, "PY10")
                        My.Computer.Audio.Play(My.Resources.emergency022, AudioPlayMode.BackgroundLoop)
                        If MyLang = 1 Then
                            ' Logged with code 3, drawn red, and the sector number so the log
                            ' viewer can filter it.
                            AddLog(" - Просрочие Сектор " + MyCounter.ToString + " !", 3, MyCounter)
                        Else
                            AddLog(" - Duty Time Sector " + MyCounter.ToString + " !", 3, MyCounter)
                        End If
                        ' The GSM alarm is sent here only when it was not sent on the first tick.
                        If MyGSMCALL = False Then
                            If GSMcom.MySerialPort.IsOpen Then
                                Dim CNT As UInt16 = 1
                                Dim Tek_Str As String = String.Format("AL{0}:", MyCounter)
                                Do Until CNT >= k
                                    Tek_Str += (Mid(MyLCD(MyCounter), CNT, 3).Replace("F", "")) + ", "
                                    CNT += 3
                                Loop
                                GSMcom.PostWrite(Tek_Str)
                            End If
                        End If
                    End If

                    ' TimeCouner is UInt16, so a MyWalkTime above 65525 would make the increment
                    ' at 65535 overflow, and the Catch would log the exception.
                    If TimeCouner(MyCounter) < (MyWalkTime + 10) Then
                        TimeCouner(MyCounter) += 1
                    End If
                Else
                    ' A list of 2 characters or fewer means no room is waiting in the sector.
                    ' My.Computer.Audio plays one sound for the whole application, so it stops
                    ' only when no other sector has a room waiting either.
                    If TimeCouner(MyCounter) > 0 Then
                        TimeCouner(MyCounter) = 0
                        MyLCD(MyCounter) = ""
                        ' PY00 is the same idle command sent at startup.
                        MyCom.PostWrite(MyCounter, 0, "PY00")
                        If Not MyLCD.Any(Function(L) Len(L) > 2) Then My.Computer.Audio.Stop()
                    End If
                End If
            Next MyCounter
        Catch ex As Exception
            ' Code 0 draws the line black in ListBox1.
            AddLog(ex.ToString, 0, 0)
        End Try

    End Sub

    Private Sub NewMsgReceived(ByVal sender As String, ByVal part As UInt16) Handles MyCom.NewDataReceived
        ' The code is taken from MyCom.Part rather than from the event arguments.
        ButtMsg = MyCom.Part.Code

        ' A code equal to the last accepted one is dropped until MyTimer_Tick has counted
        ' MemButtCount down from 3, so a button that repeats its code within three ticks is
        ' handled once.
        If ButtMsg <> MemButtMsg Then
            MemButtMsg = ButtMsg
            MemButtCount = 3
            ' CheckLog recolours the room's buttons, so it runs through Invoke on the form's thread,
            ' like the other handlers of serial events.
            Me.Invoke(New Action(Of String, Char)(AddressOf CheckLog), ButtMsg, MyCom.Part.Zone)
        End If
    End Sub

    ''' <summary>
    ''' Raised by MyCom when its port fails; the work touches the form, so it goes through Invoke.
    ''' </summary>
    Private Sub Com_Died(ByVal sender As String) Handles MyCom.ComNotOpen
        Me.Invoke(New EventHandler(AddressOf Died_Procedure))
    End Sub

    ''' <summary>
    ''' Reports a failed RS-485 port and reopens settings. The GSM message goes out once until the
    ''' port opens again; the log line, sound and message box appear only while MyComFlag says the
    ''' port was open, so repeated failures show them once. Errors from PortClose are swallowed so
    ''' Setting still runs.
    ''' </summary>
    Private Sub Died_Procedure()
        SystemState = 1
        Index = 1
        If ComProblemSent = False Then
            GSMcom.PostWrite("SYS=RS-485 Com-port problem!")
            ComProblemSent = True
        End If

        If MyComFlag = True Then
            AddLog(" -  Port Problem!      ", 3, 0)
            MyComFlag = False

            My.Computer.Audio.Play(My.Resources.Windows_Print_complete, AudioPlayMode.BackgroundLoop)

            If MessageBox.Show("COM Port problem") = DialogResult.OK Then
                My.Computer.Audio.Stop()
            End If
        End If
        Try
            MyCom.PortClose()
        Catch ex As Exception

        End Try
        ' Setting keeps reopening its dialog until a port opens or the user cancels.
        Call Setting()
    End Sub

    ''' <summary>
    ''' Handles one button code and its zone character. Each bed file whose name ends with the code
    ''' is found under ButtonCodes; the zone is written into that file, the room is found in B_R by
    ''' its directory's sector and room numbers, and the bed number at the start of the file name
    ''' decides the action: beds 1 to 5 mark a call, bed 6 resets the room. A code that matches no
    ''' file goes to an open learn dialog.
    ''' </summary>
    Private Sub CheckLog(ByVal ButtonString As String, ByVal Zone As Char)

        Dim MyDir As New DirectoryInfo(ButtonCodesDir)
        Dim ButtonRoomsStruct As New ButtonRooms
        Try
            ' The pattern "*" + code matches file names ending with the code in every room
            ' directory, so one code can act on several beds.
            Dim cfiles = MyDir.EnumerateFiles("*" + ButtonString, SearchOption.AllDirectories)
            If Not cfiles Is Nothing AndAlso cfiles.Count > 0 Then
                For Each fi As FileInfo In cfiles
                    Dim B_R_Counter As UInt16 = Nothing ' Button Room Location
                    Dim RoomDir As String = fi.DirectoryName
                    ' Room directory "02_15" gives val1 2, the sector, and val2 15, the room.
                    Dim MyVal2 As String = RoomDir.Substring(RoomDir.LastIndexOf("\") + 1)
                    Dim MyIndex As MyVal = IndexE(MyVal2)
                    Try
                        ' The stored zone character sets the bed colours later: Redrow and the
                        ' reset branch show a bed yellow when its file holds "1" and green
                        ' otherwise.
                        My.Computer.FileSystem.WriteAllText(fi.FullName.ToString, Zone.ToString, False)

                    Catch ex As Exception
                        MessageBox.Show(ex.ToString)
                    End Try
                    ' Linear search of B_R. VB's And binds tighter than Or, so the loop ends on a
                    ' room-and-sector match or when the counter passes the count; after a match
                    ' B_R_Counter is one past the match, which the test below accepts.
                    Do
                        ButtonRoomsStruct = B_R(B_R_Counter)
                        B_R_Counter += 1
                    Loop Until ButtonRoomsStruct.Room = MyIndex.val2 And ButtonRoomsStruct.Sector = MyIndex.val1 Or B_R_Counter > B_R.Count
                    If B_R_Counter < B_R.Count + 1 Then
                        ' The sector number indexes MyLCD, which has slots 0 to MaxSector.
                        Dim MySectorNumber As UInt16 = MyIndex.val1
                        Dim MyBoredCode As String = Nothing

                        ' The room number is padded with F to three characters for the display and
                        ' the sector list: 5 gives "FF5", 42 gives "F42", 123 gives "123".
                        If MyIndex.val2 < 10 Then
                            MyBoredCode = "FF" + MyIndex.val2.ToString
                        ElseIf MyIndex.val2 < 100 Then
                            MyBoredCode = "F" + MyIndex.val2.ToString
                        Else
                            MyBoredCode = MyIndex.val2.ToString
                        End If

                        ' The file name starts with the bed number, so val1 now holds the bed, 1
                        ' to 6.
                        MyVal2 = fi.Name
                        MyIndex = IndexE(MyVal2)
                        If MyIndex.val1 = 1 Then
                            ' Bed call: the button turns red, the room code joins the sector list
                            ' only if it is not already there, and the event is logged with code
                            ' 2, drawn orange.
                            ButtonRoomsStruct.Butt1.BackColor = Color.Red
                            If LCDIndex(MyLCD(MySectorNumber), MyBoredCode) = 0 Then
                                MyLCD(MySectorNumber) += MyBoredCode
                            End If
                            If MyLang = 1 Then
                                AddLog(" - Сектор " + ButtonRoomsStruct.Sector.ToString + " Стая " + ButtonRoomsStruct.Room.ToString() + " Легло 1 ", 2, ButtonRoomsStruct.Sector)
                            Else
                                AddLog(" - Sector " + ButtonRoomsStruct.Sector.ToString + " Room " + ButtonRoomsStruct.Room.ToString() + " Bed 1 ", 2, ButtonRoomsStruct.Sector)

                            End If
                        End If

                        If MyIndex.val1 = 2 Then
                            ButtonRoomsStruct.Butt2.BackColor = Color.Red
                            If LCDIndex(MyLCD(MySectorNumber), MyBoredCode) = 0 Then
                                MyLCD(MySectorNumber) += MyBoredCode
                            End If
                            If MyLang = 1 Then
                                AddLog(" - Сектор " + ButtonRoomsStruct.Sector.ToString + " Стая " + ButtonRoomsStruct.Room.ToString() + " Легло 2 ", 2, ButtonRoomsStruct.Sector)
                            Else
                                AddLog(" - Sector " + ButtonRoomsStruct.Sector.ToString + " Room " + ButtonRoomsStruct.Room.ToString() + " Bed 2 ", 2, ButtonRoomsStruct.Sector)

                            End If
                        End If
                        If MyIndex.val1 = 3 Then
                            ButtonRoomsStruct.Butt3.BackColor = Color.Red
                            If LCDIndex(MyLCD(MySectorNumber), MyBoredCode) = 0 Then
                                MyLCD(MySectorNumber) += MyBoredCode
                            End If
                            If MyLang = 1 Then
                                AddLog(" - Сектор " + ButtonRoomsStruct.Sector.ToString + " Стая " + ButtonRoomsStruct.Room.ToString() + " Легло 3 ", 2, ButtonRoomsStruct.Sector)
                            Else
                                AddLog(" - Sector " + ButtonRoomsStruct.Sector.ToString + " Room " + ButtonRoomsStruct.Room.ToString() + " Bed 3 ", 2, ButtonRoomsStruct.Sector)

                            End If
                        End If
                        If MyIndex.val1 = 4 Then
                            ButtonRoomsStruct.Butt4.BackColor = Color.Red
                            If LCDIndex(MyLCD(MySectorNumber), MyBoredCode) = 0 Then
                                MyLCD(MySectorNumber) += MyBoredCode
                            End If
                            If MyLang = 1 Then
                                AddLog(" - Сектор " + ButtonRoomsStruct.Sector.ToString + " Стая " + ButtonRoomsStruct.Room.ToString() + " Легло 4 ", 2, ButtonRoomsStruct.Sector)
                            Else
                                AddLog(" - Sector " + ButtonRoomsStruct.Sector.ToString + " Room " + ButtonRoomsStruct.Room.ToString() + " Bed 4 ", 2, ButtonRoomsStruct.Sector)


                            End If
                        End If
                        If MyIndex.val1 = 5 Then
                            ButtonRoomsStruct.Butt5.BackColor = Color.Red
                            If LCDIndex(MyLCD(MySectorNumber), MyBoredCode) = 0 Then
                                MyLCD(MySectorNumber) += MyBoredCode
                            End If
                            If MyLang = 1 Then
                                AddLog(" - Сектор " + ButtonRoomsStruct.Sector.ToString + " Стая " + ButtonRoomsStruct.Room.ToString() + " Легло 5 ", 2, ButtonRoomsStruct.Sector)
                            Else
                                AddLog(" - Sector " + ButtonRoomsStruct.Sector.ToString + " Room " + ButtonRoomsStruct.Room.ToString() + " Bed 5 ", 2, ButtonRoomsStruct.Sector)

                            End If
                        End If
                        If MyIndex.val1 = 6 Then
                            ' Reset button: every bed of the room that has a file gets its colour
                            ' back from the file's stored zone, yellow for "1" and green
                            ' otherwise, which also clears the red left by earlier calls.
                            Dim MyStr As String
                            Dim T_MyDir As New DirectoryInfo(RoomDir)
                            For Each z As FileInfo In T_MyDir.GetFiles
                                MyStr = ""
                                If InStr(z.Name, "1_", CompareMethod.Text) > 0 Then


                                    Try
                                        MyStr = My.Computer.FileSystem.ReadAllText(z.FullName)
                                    Catch ex As Exception
                                        MessageBox.Show(ex.ToString)
                                    End Try
                                    If MyStr.Length > 0 AndAlso MyStr = "1" Then
                                        ButtonRoomsStruct.Butt1.BackColor = Color.Yellow
                                    Else
                                        ButtonRoomsStruct.Butt1.BackColor = Color.Green
                                    End If
                                End If
                                If InStr(z.Name, "2_", CompareMethod.Text) > 0 Then
                                    Try
                                        MyStr = My.Computer.FileSystem.ReadAllText(z.FullName)
                                    Catch ex As Exception
                                        MessageBox.Show(ex.ToString)
                                    End Try
                                    If MyStr.Length > 0 AndAlso MyStr = "1" Then
                                        ButtonRoomsStruct.Butt2.BackColor = Color.Yellow
                                    Else
                                        ButtonRoomsStruct.Butt2.BackColor = Color.Green
                                    End If
                                End If
                                If InStr(z.Name, "3_", CompareMethod.Text) > 0 Then
                                    Try
                                        MyStr = My.Computer.FileSystem.ReadAllText(z.FullName)
                                    Catch ex As Exception
                                        MessageBox.Show(ex.ToString)
                                    End Try
                                    If MyStr.Length > 0 AndAlso MyStr = "1" Then
                                        ButtonRoomsStruct.Butt3.BackColor = Color.Yellow
                                    Else
                                        ButtonRoomsStruct.Butt3.BackColor = Color.Green
                                    End If
                                End If
                                If InStr(z.Name, "4_", CompareMethod.Text) > 0 Then
                                    Try
                                        MyStr = My.Computer.FileSystem.ReadAllText(z.FullName)
                                    Catch ex As Exception
                                        MessageBox.Show(ex.ToString)
                                    End Try
                                    If MyStr.Length > 0 AndAlso MyStr = "1" Then
                                        ButtonRoomsStruct.Butt4.BackColor = Color.Yellow
                                    Else
                                        ButtonRoomsStruct.Butt4.BackColor = Color.Green
                                    End If
                                End If
                                If InStr(z.Name, "5_", CompareMethod.Text) > 0 Then
                                    Try
                                        MyStr = My.Computer.FileSystem.ReadAllText(z.FullName)
                                    Catch ex As Exception
                                        MessageBox.Show(ex.ToString)
                                    End Try
                                    If MyStr.Length > 0 AndAlso MyStr = "1" Then
                                        ButtonRoomsStruct.Butt5.BackColor = Color.Yellow
                                    Else
                                        ButtonRoomsStruct.Butt5.BackColor = Color.Green
                                    End If
                                End If
                                If InStr(z.Name, "6_", CompareMethod.Text) > 0 Then
                                    Try
                                        MyStr = My.Computer.FileSystem.ReadAllText(z.FullName)
                                    Catch ex As Exception
                                        MessageBox.Show(ex.ToString)
                                    End Try
                                    If MyStr.Length > 0 AndAlso MyStr = "1" Then
                                        ButtonRoomsStruct.Butt6.BackColor = Color.Yellow
                                    Else
                                        ButtonRoomsStruct.Butt6.BackColor = Color.Green
                                    End If
                                End If
                            Next
                            ' reset LCD
                            Dim CodePlace As Integer = LCDIndex(MyLCD(MySectorNumber), MyBoredCode)
                            ' The code is removed only when present, so a reset with no waiting
                            ' call just recolours the beds and logs.
                            If CodePlace > 0 Then
                                ' Remove deletes the code. When the list becomes empty the blank
                                ' display is sent at once, and the next tick then clears the
                                ' sector's counter and sound.
                                MyLCD(MySectorNumber) = MyLCD(MySectorNumber).Remove(CodePlace - 1, 3)
                                If Len(MyLCD(MySectorNumber)) = 0 Then
                                    ' Blank display for the sector with its point digit;
                                    ' SecPointPosition is indexed by sector minus 1.
                                    MyCom.PostWrite(MySectorNumber, 0, "LC1FFF," + Chr(SecPointPosition(MySectorNumber - 1) + 48))
                                End If

                            End If
                            If MyLang = 1 Then
                                ' Logged with code 1, drawn blue.
                                AddLog(" - Сектор " + ButtonRoomsStruct.Sector.ToString + " Стая " + ButtonRoomsStruct.Room.ToString + " посетена ", 1, ButtonRoomsStruct.Sector)
                            Else
                                AddLog(" - Sector " + ButtonRoomsStruct.Sector.ToString + " Room " + ButtonRoomsStruct.Room.ToString + " reset ", 1, ButtonRoomsStruct.Sector)
                            End If
                            ' While an unassigned bed-6 button is being learned, a reset code that
                            ' is already in use is also handed to the dialog, once.
                            If LearnResetButton = True And Learn = True Then
                                LearnResetButton = False
                                NewButtonCode = ButtonString
                                MyForm3.OutString = NewButtonCode
                            End If
                        End If
                    End If
                Next
            Else
                ' A code matching no bed file reaches the dialog only while Learn is set;
                ' otherwise it is dropped.
                If Learn = True Then
                    NewButtonCode = ButtonString
                    MyForm3.OutString = NewButtonCode
                End If
            End If
        Catch ex As Exception
            ' Any failure in the lookup or the file work ends the handling of this code with a
            ' message.
            MessageBox.Show(ex.ToString, "Data Problem!")

        End Try

    End Sub

    Sub AddLog(ByVal Content As String, ByVal Code As UInt16, ByVal ESector As UInt16)
        ' Add to the log file and the ListBox

        Dim MyString As String
        ' Two-digit day, month, year, hour and minute, separated by commas.
        MyString = Format(Now(), "dd,MM,yy,HH,mm")


        Try
            ' One tab-separated line per event, time, text, code and sector, appended to
            ' EventLog.txt.
            Dim FullEvent As String = MyString + vbTab + Content + vbTab + Code.ToString + vbTab + ESector.ToString + vbNewLine
            My.Computer.FileSystem.WriteAllText(EventLogFile, FullEvent, True)
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Log Problem")
        End Try
        ' The list line is the time plus text; AddItem appends the code after a bar.
        LBContent = MyString + Content
        LBCode = Code
        ' Invoke runs AddItem on the form's thread and waits, so AddLog can be called from the
        ' timer, the serial handlers and the form alike.
        Me.Invoke(New EventHandler(AddressOf AddItem))
    End Sub

    ''' <summary>
    ''' Colours each line by the code AddItem put after its last bar: 1 blue, 2 orange, 3 red,
    ''' anything else black.
    ''' </summary>
    Private Sub listBox1_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles ListBox1.DrawItem
        Dim MyColor As Brush = Brushes.Black

        ListBox1.DrawMode = DrawMode.OwnerDrawFixed

        e.DrawBackground()

        ' Reversing puts the code first, and Val stops at the bar: a line ending "|2" reversed
        ' starts "2|", giving 2. The codes logged here are the single digits 0 to 3, so the
        ' reversal leaves them unchanged.
        Dim MyTextCode = Val(StrReverse(ListBox1.Items(e.Index)))

        If MyTextCode = 1 Then MyColor = Brushes.Blue
        If MyTextCode = 2 Then MyColor = Brushes.Orange
        If MyTextCode = 3 Then MyColor = Brushes.Red

        e.Graphics.DrawString(ListBox1.Items(e.Index), e.Font, MyColor, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))

        ' If the ListBox has focus, draw a focus rectangle around the selected item.
        e.DrawFocusRectangle()
    End Sub

    ''' <summary>
    ''' The Login form is given the stored password; on OK the admin menus open, and MyCom may add
    ''' receivers through ADD_RCV_ENABLE until logout.
    ''' </summary>
    Private Sub LoginToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoginToolStripMenuItem.Click
        Dim MyForm2 As New Login
        MyForm2.SetPassword = MyPassword
        If MyLang = 1 Then
            MyForm2.Text = "Вход"
            MyForm2.Label1.Text = "Въведете парола:"
        Else
            MyForm2.Text = "Login"
            MyForm2.Label1.Text = "Enter Password:"
        End If
        If MyForm2.ShowDialog = Windows.Forms.DialogResult.OK Then
            VievToolStripMenuItem.Enabled = True
            EditButtonToolStripMenuItem.Enabled = True
            SystemSetingsToolStripMenuItem.Enabled = True
            GSMSettingsToolStripMenuItem.Enabled = True
            If MyLang = 1 Then
                Label1.Text = "Не забравяйте да излезете!"
            Else
                Label1.Text = "Don't forget to logout!"
            End If

            MyCom.ADD_RCV_ENABLE = True

        End If

    End Sub

    ''' <summary>
    ''' Undoes everything a successful login enabled.
    ''' </summary>
    Private Sub LogoffToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogoffToolStripMenuItem.Click
        VievToolStripMenuItem.Enabled = False
        EditButtonToolStripMenuItem.Enabled = False
        SystemSetingsToolStripMenuItem.Enabled = False
        GSMSettingsToolStripMenuItem.Enabled = False
        Label1.Text = ""
        MyCom.ADD_RCV_ENABLE = False
    End Sub

    ''' <summary>
    ''' Opens the log viewer with a sector filter: "All" plus each distinct sector number found in
    ''' the room directory names.
    ''' </summary>
    Private Sub VievToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VievToolStripMenuItem.Click
        Dim MyForm4 As New VievEventLog
        If MyLang = 1 Then
            MyForm4.ComboBox2.Items.Add("Всички")
        Else
            MyForm4.ComboBox2.Items.Add("All")
        End If
        MyForm4.LogPath = BolnicaPath
        Try
            Dim Di As New DirectoryInfo(ButtonCodesDir)
            Dim ButtonCodesDirs() As DirectoryInfo = Di.GetDirectories
            Dim MyIndex As MyVal
            For Each sdi As DirectoryInfo In ButtonCodesDirs
                MyIndex = IndexE(sdi.Name)
                ' The items hold UInt16 values, so Contains finds a sector that was already added.
                If Not MyForm4.ComboBox2.Items.Contains(MyIndex.val1) Then
                    MyForm4.ComboBox2.Items.Add(MyIndex.val1)
                End If

            Next
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Data Problem")
        End Try
        MyForm4.Show()
    End Sub

    ''' <summary>
    ''' Walks every receiver directory, named address_group. Each receiver shows its address and
    ''' gets PY40 while the dialog asks for its group; on OK the directory is renamed by deleting
    ''' and recreating it. Either way the group is written to the receiver with two commands and the
    ''' receiver is set idle. The one dialog instance is shown for each receiver, since a form
    ''' closed after ShowDialog is hidden rather than disposed.
    ''' </summary>
    Private Sub EditReceiverToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditReceiverToolStripMenuItem.Click
        Dim MyForm2 As New AddRcvForm
        ' The idle commands go to sector 0 and address 0 first, as at startup.
        MyCom.PostWrite(0, 0, "PY00")
        MyCom.PostWrite(0, 0, "LC1FFF")
        Try

            Dim MyDirInfo As New DirectoryInfo(ReceiversDir)

            Dim ReceiversDirectories() As DirectoryInfo = MyDirInfo.GetDirectories
            Dim RcvAddress As UInt16
            Dim RcvGroup As UInt16
            Dim RcvNomber As String
            Dim MyRcvStucture As MyVal

            For Each sdi As DirectoryInfo In ReceiversDirectories
                RcvNomber = sdi.Name
                ' Directory "12_3" gives address 12 and group 3.
                MyRcvStucture = IndexE(RcvNomber)
                RcvAddress = MyRcvStucture.val1
                RcvGroup = MyRcvStucture.val2
                MyForm2.RcvNomber = RcvAddress
                MyForm2.MyGroup = RcvGroup
                MyCom.PostWrite(0, RcvAddress, "LC1" + RcvAddress.ToString)
                MyCom.PostWrite(0, RcvAddress, "PY40")
                If MyForm2.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Try
                        sdi.Delete(True)
                        RcvGroup = MyForm2.MyGroup
                        Directory.CreateDirectory(ReceiversDir + "\" + RcvAddress.ToString + "_" + RcvGroup.ToString)
                    Catch ex As Exception
                        MessageBox.Show("Receivers Data Error!" + ex.ToString)
                    End Try
                End If
                ' The group is sent as two hex digits: group 10 gives "WR3E0A".
                Dim MyString As String = String.Format("WR3E{0,2:X2}", RcvGroup)
                MyCom.PostWrite(0, RcvAddress, MyString)
                MyCom.PostWrite(0, RcvAddress, "PY00")
                MyString = String.Format("WRFE{0,2:X2}", RcvGroup)
                MyCom.PostWrite(0, RcvAddress, MyString)
                ' The group is used as a sector here, and 1 is subtracted to index
                ' SecPointPosition, so only groups 1 to 9 get it. A receiver left at group 0 keeps
                ' its address on the display.
                If RcvGroup > 0 Then MyCom.PostWrite(RcvGroup, RcvAddress, "LC1FFF," + Chr(SecPointPosition(RcvGroup - 1) + 48))
            Next

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Data Problem")
        End Try
        ' PY00 once more after the last receiver.
        MyCom.PostWrite(0, 0, "PY00")
    End Sub

    ''' <summary>
    ''' Handles MyCom's report of a new receiver: its directory starts in group 0, and the receiver
    ''' shows its address in hex, e.g. 12 gives "LC10C". A failure is reported on the form's thread
    ''' through Invoke.
    ''' </summary>
    Private Sub AddReceiver(ByVal NRcv As UInt16) Handles MyCom.NewRcvAdded
        Try
            Directory.CreateDirectory(ReceiversDir + "\" + NRcv.ToString + "_0")
            Dim LcdString As String = String.Format("LC1{0,2:X2}", NRcv)
            MyCom.PostWrite(0, NRcv, LcdString)

        Catch ex As Exception
            Me.Invoke(New EventHandler(AddressOf DataProblem))
        End Try

    End Sub

    Private Sub DataProblem()

        MessageBox.Show("Data Problem!")

    End Sub

    ''' <summary>
    ''' Deletes every receiver directory, leaves only receiver 1 in group 0, then sends "SS0" to
    ''' sector 0 and address 0.
    ''' </summary>
    Private Sub ResetReceiversToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetReceiversToolStripMenuItem.Click
        Try
            Dim MyDirInfo As New DirectoryInfo(ReceiversDir)

            Dim ReceiversDirectories() As DirectoryInfo = MyDirInfo.GetDirectories

            For Each sdi As DirectoryInfo In ReceiversDirectories

                sdi.Delete(True)

            Next
            Directory.CreateDirectory(ReceiversDir + "\" + "1_0")
            MyCom.PostWrite(0, 0, "SS0")

        Catch ex As Exception
            MessageBox.Show("Data Problem" + ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a room directory unless B_R already holds the same sector and room. The sector is
    ''' padded to two digits, e.g. sector 3 room 12 gives "03_12", the same form LearnButton and
    ''' RemoveRoom rebuild; CreateDirectory also creates ButtonCodes if it is missing. Redrow then
    ''' rebuilds every room control.
    ''' </summary>
    Private Sub AddRoomToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddRoomToolStripMenuItem.Click
        Dim MyForm3 As New AddRoom
        MyForm3.ComboBox1.Enabled = True
        If MyForm3.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each sdi As ButtonRooms In B_R
                ' Duplicates are checked against B_R, which reflects the directories read at the
                ' last Redrow.
                If MyForm3.GetRoom = sdi.Room And MyForm3.GetSector = sdi.Sector Then
                    If MyLang = 1 Then
                        MessageBox.Show("Стая Сектор " + MyForm3.GetSector.ToString + " номер " + MyForm3.GetRoom.ToString + " вече съществува!")
                    Else
                        MessageBox.Show("Room Sector " + MyForm3.GetSector.ToString + " Nomber" + MyForm3.GetRoom.ToString + " already exist!")
                    End If
                    Exit Sub
                End If
            Next
            Try
                Dim MySector As String
                If MyForm3.GetSector < 10 Then
                    MySector = "0" + MyForm3.GetSector.ToString
                Else
                    MySector = MyForm3.GetSector.ToString
                End If
                Directory.CreateDirectory(ButtonCodesDir + "\" + MySector + "_" + MyForm3.GetRoom.ToString)
                Call Redrow()
            Catch ex As Exception
                MessageBox.Show("DataBase problem " + ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Lists the rooms as text, then rebuilds the directory name from the chosen text. "Sector
    ''' 3,Room 12" holds no backslash, so LastIndexOf gives -1, Substring(0) keeps the whole text,
    ''' and IndexE reads 3 and 12, giving "03_12". The room directory is deleted with its bed files
    ''' and the rooms are redrawn.
    ''' </summary>
    Private Sub RemoveRoomToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveRoomToolStripMenuItem.Click
        Dim MyForm3 As New RemoveRoom
        Try
            Dim di As New List(Of String)(Directory.EnumerateDirectories(ButtonCodesDir))
            For Each Sd As String In di
                ' Directory names such as "03_12" give sector and room.
                Dim MyVal1 As String = Sd.Substring(Sd.LastIndexOf("\") + 1)
                Dim MyIndex = IndexE(MyVal1)
                If MyLang = 1 Then
                    MyForm3.ComboBox1.Items.Add("Сектор " + MyIndex.val1.ToString + ",Стая " + MyIndex.val2.ToString)
                Else
                    MyForm3.ComboBox1.Items.Add("Sector " + MyIndex.val1.ToString + ",Room " + MyIndex.val2.ToString)
                End If


            Next
            If MyForm3.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim MyDirectory As String = MyForm3.ComboBox1.SelectedItem
                Try
                    Dim MyVal2 = MyDirectory.Substring(MyDirectory.LastIndexOf("\") + 1)
                    Dim MyIndex As MyVal
                    Dim MySector As String

                    MyIndex = IndexE(MyVal2)
                    If MyIndex.val1 < 10 Then
                        MySector = "0" + MyIndex.val1.ToString
                    Else
                        MySector = MyIndex.val1.ToString
                    End If
                    Dim MyInfo As New DirectoryInfo(ButtonCodesDir + "\" + MySector + "_" + MyIndex.val2.ToString)
                    If MyInfo.Exists Then
                        MyInfo.Delete(True)
                        Call Redrow()

                    End If
                Catch ex As Exception
                    MessageBox.Show("Data Problem." + ex.ToString)
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show("DataBase Problem" + ex.ToString)
        End Try
    End Sub

    Private Sub SystemSetingsToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SystemSetingsToolStripMenuItem.Click
        Call Setting()
    End Sub

    ''' <summary>
    ''' The GSMcom handlers set the status fields and let GSMTextBoxUpdate apply them on the form's
    ''' thread.
    ''' </summary>
    Private Sub MyGSMDied() Handles GSMcom.ComNotOpen
        GSMTextBoxColor = Color.Red
        GSMTextBoxText = "GSM COM PROBLEM!"
        GSMTextBoxVisible = True
        Me.Invoke(New EventHandler(AddressOf GSMTextBoxUpdate))
    End Sub

    ''' <summary>
    ''' NOSIM True shows a red SIM warning, False a green OK.
    ''' </summary>
    Private Sub MyGSMNOSIM(ByVal NOSIM As Boolean) Handles GSMcom.NoSIM
        If NOSIM = True Then
            GSMTextBoxColor = Color.Red
            GSMTextBoxText = "GSM SIM PROBLEM!"
            GSMTextBoxVisible = True
            Me.Invoke(New EventHandler(AddressOf GSMTextBoxUpdate))
        Else
            GSMTextBoxColor = Color.Lime
            GSMTextBoxText = "GSM OK!"
            GSMTextBoxVisible = True
            Me.Invoke(New EventHandler(AddressOf GSMTextBoxUpdate))
        End If
    End Sub


    ''' <summary>
    ''' Edits one phone entry. Until the dialer's entries have been read (TEL_READ) only a wait
    ''' message shows. On OK the entry is compared with the dialog, and only a changed entry is
    ''' stored and sent to the dialer.
    ''' </summary>
    Private Sub GSMSettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GSMSettingsToolStripMenuItem.Click

        MyForm5.Lang = MyLang
        If TEL_READ = True Then
            If MyForm5.ShowDialog = DialogResult.OK Then
                Dim TelNum As UInt16 = MyForm5.Sector
                If Tel(TelNum).TelNumber <> MyForm5.TelString Or Tel(TelNum).Dial_E <> MyForm5.DialE Or Tel(TelNum).SMS_E <> MyForm5.SMS_E Or Tel(TelNum).SysSMS_E <> MyForm5.SysSMS_E Or Tel(TelNum).Rele_E <> MyForm5.Rele_E Then
                    Tel(TelNum).TelNumber = MyForm5.TelString
                    Tel(TelNum).Dial_E = MyForm5.DialE
                    Tel(TelNum).SMS_E = MyForm5.SMS_E
                    Tel(TelNum).SysSMS_E = MyForm5.SysSMS_E
                    Tel(TelNum).Rele_E = MyForm5.Rele_E
                    ' Builds TLW{entry}={number}:{four flags}. VB converts True to -1, so -Val
                    ' gives 1, and False gives 0: entry 2 with dial and system SMS on gives
                    ' "TLW2=" + number + ":1010".
                    Dim MyString As String = String.Format("TLW{0}=" & Tel(TelNum).TelNumber & ":{1}{2}{3}{4}", TelNum, -Val(Tel(TelNum).Dial_E), -Val(Tel(TelNum).SMS_E), -Val(Tel(TelNum).SysSMS_E), -Val(Tel(TelNum).Rele_E))
                    GSMcom.PostWrite(MyString)
                End If
            End If
        Else
            If MyLang = 1 Then
                MessageBox.Show("Изчакайте да се заредят телефоните от GSM дайлера")
            Else
                MessageBox.Show("Wait to read tel numbers from GSM dialer")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the GSM dialog with the number and flags of entry Sector when the dialog raises
    ''' GetTel.
    ''' </summary>
    Private Sub GetTel(ByVal Sector As UInt16) Handles MyForm5.GetTel
        With MyForm5
            If Tel(Sector).Dial_E = True Then
                .DialE = True
            Else
                .DialE = False
            End If
            If Tel(Sector).SMS_E = True Then
                .SMS_E = True
            Else
                .SMS_E = False
            End If
            If Tel(Sector).SysSMS_E = True Then
                .SysSMS_E = True
            Else
                .SysSMS_E = False
            End If
            If Tel(Sector).Rele_E = True Then
                .Rele_E = True
            Else
                .Rele_E = False
            End If
            .TelString = Tel(Sector).TelNumber
        End With

    End Sub

    ''' <summary>
    ''' Reads the first two runs of decimal digits in a name, skipping other characters before each.
    ''' "02_15" gives 2 and 15; "3_A1B2" gives 3 and 1, since the second run stops at B. A first run
    ''' above 65535 makes the UInt16 assignment throw OverflowException. The string is taken ByRef
    ''' but never changed.
    ''' </summary>
    Public Function IndexE(ByRef myString As String) As MyVal
        Dim Mytemp As MyVal
        Mytemp.val1 = 0
        Mytemp.val2 = 0
        Dim CharIndex As UInt16 = 0

        Do While CharIndex < myString.Length AndAlso Not IsNumeric(myString.Chars(CharIndex))
            CharIndex += 1
        Loop

        Do While CharIndex < myString.Length AndAlso IsNumeric(myString.Chars(CharIndex))
            ' Asc minus 48 is the digit's value: "7" has code 55, giving 7.
            Mytemp.val1 = Mytemp.val1 * 10 + (Asc(myString.Chars(CharIndex)) - 48)
            CharIndex += 1
        Loop
        ' while not digit

        Do While CharIndex < myString.Length AndAlso Not IsNumeric(myString.Chars(CharIndex))
            CharIndex += 1
        Loop

        Do While CharIndex < myString.Length AndAlso IsNumeric(myString.Chars(CharIndex))
            Mytemp.val2 = Mytemp.val2 * 10 + Asc(myString.Chars(CharIndex)) - 48

            CharIndex += 1
        Loop
        ' Return the two numbers. If there were problems,
        ' one or both of the numbers could be 0.
        Return Mytemp
    End Function

    ''' <summary>
    ''' The one-based place of a room's 3-character code in a sector list, counting whole codes only,
    ''' or 0. InStr would also find a code across the join of two others, e.g. "212" in "121232".
    ''' </summary>
    Private Function LCDIndex(ByVal List As String, ByVal Code As String) As Integer
        ' Steps through whole 3-character slots: in "F12FF5" the code "FF5" is found at P = 4, and
        ' CheckLog's Remove(3, 3) then leaves "F12".
        For P As Integer = 1 To Len(List) Step 3
            If Mid(List, P, 3) = Code Then Return P
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Runs when a bed button of a room control is clicked, and only while logged in, when the
    ''' rooms menu is enabled. It opens a fresh learn dialog with Learn set, so CheckLog feeds the
    ''' next suitable code into it; on OK the bed's old files are deleted and, unless Remove was
    ''' chosen, a new file bed_code is written. Redrow then rebuilds the rooms and Learn is cleared.
    ''' </summary>
    Private Sub LearnButton(ByVal SectorSender As UInt16, ByVal RoomSender As UInt16, ByVal ButtonSender As UInt16)
        If EditButtonToolStripMenuItem.Enabled = True Then

            Dim MySector As String

            MyForm3 = New LearnButton
            Learn = True
            MyForm3.Tag = "Button"
            MyForm3.Label2.Text = ""
            If MyLang = 1 Then
                MyForm3.Text = "Сектор: " + SectorSender.ToString + ",Стая: " + RoomSender.ToString
                MyForm3.Label1.Text = "Бутон " + ButtonSender.ToString
            Else
                MyForm3.Text = "Sector: " + SectorSender.ToString + ",Room: " + RoomSender.ToString
                MyForm3.Label1.Text = "Button " + ButtonSender.ToString
            End If
            MyForm3.ComboBox1.Items.Clear()
            MyForm3.ComboBox1.Text = ""
            ' A Silver button is treated as having no stored code and gets only the add choice;
            ' any other colour offers remove and replace.
            If GetButton(SectorSender, RoomSender, ButtonSender).BackColor = Color.Silver Then
                If MyLang = 1 Then
                    MyForm3.ComboBox1.Items.Add("Добави бутон")
                    MyForm3.ComboBox1.Text = "Добави бутон"
                Else
                    MyForm3.ComboBox1.Items.Add("Add Button")
                    MyForm3.ComboBox1.Text = "Add Button"
                End If

                If ButtonSender = 6 Then
                    ' Learning an unassigned reset button lets CheckLog also pass on a code
                    ' already used as a reset in a room.
                    LearnResetButton = True
                End If

            Else
                If MyLang = 1 Then
                    MyForm3.ComboBox1.Items.Add("Изтрий")
                    MyForm3.ComboBox1.Items.Add("Смени")
                Else
                    MyForm3.ComboBox1.Items.Add("Remove")
                    MyForm3.ComboBox1.Items.Add("Replace")
                End If

            End If
            MyForm3.TextBox1.Text = ""
            If MyLang <> 0 Then
                MyForm3.Button1.Text = "Запиши"
            Else
                MyForm3.Button1.Text = "Write"
            End If


            MyForm3.Button1.Enabled = False
            If SectorSender < 10 Then
                MySector = "0" + SectorSender.ToString
            Else
                MySector = SectorSender.ToString
            End If
            Try
                Dim di As New DirectoryInfo(ButtonCodesDir + "\" + MySector + "_" + RoomSender.ToString)
                ' EnumerateFiles is lazy, so the bed's files are listed when they are counted
                ' after the dialog closes, not now.
                Dim Bfiles = di.EnumerateFiles(ButtonSender.ToString + "_*", SearchOption.TopDirectoryOnly)

                If MyForm3.ShowDialog = Windows.Forms.DialogResult.OK Then
                    If Not Bfiles Is Nothing Then
                        If Bfiles.Count > 0 Then
                            For Each fi As FileInfo In Bfiles
                                Dim mydel As New DoDelete(AddressOf FileDelete)
                                ' The bed's existing files are removed on OK whatever choice was
                                ' made, so remove just skips the write below.
                                Me.Invoke(mydel, fi.FullName)

                            Next
                        End If
                    End If
                    ' These comparisons ignore case under Option Compare Text. With no code
                    ' captured NewButtonCode is Nothing or empty, which VB compares equal to "",
                    ' so nothing is written. The new file holds a single space, not "1", so the
                    ' bed shows green until a press stores its zone.
                    If Not (MyForm3.ComboBox1.SelectedItem = "Remove" Or MyForm3.ComboBox1.SelectedItem = "Изтрий") AndAlso NewButtonCode <> "" Then
                        File.WriteAllText(ButtonCodesDir + "\" + MySector + "_" + RoomSender.ToString + "\" + ButtonSender.ToString + "_" + NewButtonCode, " ")
                        NewButtonCode = ""

                    End If
                End If

            Catch ex As Exception
                MessageBox.Show("DataBase Problem" + ex.ToString)
            End Try
            Call Redrow()
            Learn = False
        End If

    End Sub

    Delegate Sub DoDelete(ByVal myFile As String)
    ''' <summary>
    ''' Called through the DoDelete delegate; a failed delete shows a retry message and leaves the
    ''' file in place.
    ''' </summary>
    Private Sub FileDelete(ByVal myFile As String)
        Try
            My.Computer.FileSystem.DeleteFile(myFile)
        Catch ex As Exception
            MessageBox.Show("Wait a while and try again!")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the settings dialog until the ports work or it is cancelled. On OK the values are
    ''' taken, saved to SystemSet.txt and Tag set to 1; then the RS-485 port is reopened if its name
    ''' changed or it is closed, and the GSM port likewise. A port that fails to open shows a
    ''' message and the dialog comes back. Cancel leaves all settings and ports as they were.
    ''' </summary>
    Private Sub Setting()
        Do
            SystemState = 1
            Dim MyForm4 As New SysSettings
            MyForm4.ComName = MyComName
            MyForm4.WalkTime = MyWT
            MyForm4.Password = MyPassword
            MyForm4.Lang = MyLang
            MyForm4.GSMName = GSMComName
            MyForm4.GSMCALL = MyGSMCALL

            ' The language choice is offered only while setup is incomplete, Tag unset or 0;
            ' afterwards MyLang is kept.
            If Me.Tag = 0 Then
                MyForm4.RadioButton1.Visible = True
                MyForm4.RadioButton2.Visible = True
            Else
                MyForm4.RadioButton1.Visible = False
                MyForm4.RadioButton2.Visible = False
            End If
            MyForm4.DecPoint = SecPointPosition
            If MyForm4.ShowDialog = Windows.Forms.DialogResult.OK Then

                MyComName = MyForm4.ComName
                GSMComName = MyForm4.GSMName
                MyGSMCALL = MyForm4.GSMCALL
                MyWT = MyForm4.WalkTime
                ' Recomputed here so counters already running compare against the new walk time on
                ' the next tick.
                MyWalkTime = MyWT * ((1000) / MyTimer.Interval) * 60
                MyPassword = MyForm4.Password
                MyGSMCALL = MyForm4.GSMCALL
                SecPointPosition = MyForm4.DecPoint
                If Me.Tag = 0 Then
                    MyLang = MyForm4.Lang
                End If
                Try

                    Dim MyFileString As String = ""
                    If MyGSMCALL = True Then
                        MyFileString = "1"
                    Else
                        MyFileString = "0"
                    End If
                    ' The same key=value, comma format Form1_Load parses, ending with SPP and nine
                    ' digits, e.g. ",SPP=111111111,", each written as Chr(digit + 48).
                    Dim MyString As String = "WalkTime=" + MyWT.ToString + ", PassWord=" + MyPassword + ", ComName=" + MyComName + ", Lang=" + MyLang.ToString + ", GSMName=" + GSMComName + ",GSMCALL=" + MyFileString + ",SPP="
                    For i = 0 To 8
                        MyString += Chr(SecPointPosition(i) + 48)
                    Next
                    MyString += ","
                    MyString += vbNewLine
                    My.Computer.FileSystem.WriteAllText(SystemSetFile, MyString, False)
                    Me.Tag = 1
                Catch ex As Exception
                    MessageBox.Show("Data not updated!")
                End Try


                ' Closing first when the name changed lets the open below use the new name.
                If MyCom.MyPortName <> MyComName And MyCom.MySerialPort.IsOpen Then
                    MyCom.PortClose()
                End If
                If Not MyCom.MySerialPort.IsOpen Then

                    Try
                        MyCom.Debug_Enabled = False
                        MyCom.PortOpen(MyComName, 19200)
                        MyComFlag = True
                        MyCom.NomberReceivers = MyNomberReceiver
                        MyCom.Group = 0
                        ' As in Form1_Load, opening starts the timer and clears ComProblemSent.
                        MyTimer.Start()
                        ComProblemSent = False
                    Catch ex As Exception
                        MessageBox.Show("Can't open port " + MyComName)
                        ' Back to the dialog so another port can be chosen.
                        Continue Do
                    End Try
                End If
                If GSMcom.MyPortName <> GSMComName And GSMcom.MySerialPort.IsOpen Then
                    GSMcom.PortClose()
                End If

                If GSMComName <> "NONE" AndAlso GSMComName <> "НЯМА" Then
                    GSMTextBoxColor = Color.Lime
                    GSMTextBoxText = "GSM OK!"
                    GSMTextBoxVisible = True
                    GSMToolStripTextBox.Visible = True
                    GSMSettingsToolStripMenuItem.Visible = True
                Else
                    GSMSettingsToolStripMenuItem.Visible = False
                    GSMTextBoxVisible = False
                End If
                ' Invoke from the form's own thread runs GSMTextBoxUpdate at once.
                Me.Invoke(New EventHandler(AddressOf GSMTextBoxUpdate))
                If Not GSMcom.MySerialPort.IsOpen Then
                    If GSMComName <> "NONE" AndAlso GSMComName <> "НЯМА" Then

                        Try
                            GSMcom.Debug_Enabled = False
                            GSMcom.PortOpen(GSMComName, 9600)

                            ' A freshly opened dialer is asked for all ten entries again.
                            GSMcom.PostWrite("TLR0")
                            GSMcom.PostWrite("TLR1")
                            GSMcom.PostWrite("TLR2")
                            GSMcom.PostWrite("TLR3")
                            GSMcom.PostWrite("TLR4")
                            GSMcom.PostWrite("TLR5")
                            GSMcom.PostWrite("TLR6")
                            GSMcom.PostWrite("TLR7")
                            GSMcom.PostWrite("TLR8")
                            GSMcom.PostWrite("TLR9")
                        Catch ex As Exception
                            MessageBox.Show("Can't open GSM port ")
                            Continue Do
                        End Try
                    End If
                End If
                Exit Do
            Else
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Rebuilds all room controls from the ButtonCodes directories: old room controls are disposed,
    ''' B_R is cleared and refilled in the same order as the new controls, and the form is resized
    ''' to fit. Each room's bed buttons are coloured from their files. Any exception, such as a
    ''' missing ButtonCodes folder, shows "No Rooms defined" and sets RoomsCount to 0.
    ''' </summary>
    Private Sub Redrow()
        Try
            Dim Di As New List(Of String)(Directory.EnumerateDirectories(ButtonCodesDir))
            RoomsCount = Di.Count
            If RoomsCount > 0 Then
                ' Rooms per row from the width left beside ListBox1 at 64 pixels per room: a
                ' 1920-pixel screen and a 400-pixel list give 1495 \ 64 = 23.
                MyRooms2Row = (My.Computer.Screen.Bounds.Width - ListBox1.Width - 25) \ 64
                For Each ctrl As Control In Me.Controls.OfType(Of Control)().ToArray()
                    ' Room controls carry a RoomDesript Tag, and every control with a Tag is
                    ' disposed, so other controls on the form must keep Tag empty.
                    If ctrl.Tag IsNot Nothing Then
                        ctrl.Dispose()
                    End If
                Next
                B_R.Clear()
                ' More rooms than one row holds: full screen width and 218 pixels per row plus 68,
                ' so 30 rooms at 23 per row make 2 rows and a height of 504.
                If RoomsCount > MyRooms2Row Then
                    Me.Width = My.Computer.Screen.Bounds.Width
                    Me.Height = ((RoomsCount - 1) \ MyRooms2Row + 1) * 218 + 68
                Else
                    Me.Width = ((RoomsCount) * 64) + 25 + ListBox1.Width + 25
                    Me.Height = 295
                End If
                ListBox1.Height = Me.Height - 70
                For i As UInt16 = 0 To RoomsCount - 1

                    Dim MyRoom As New Room_N
                    Dim MyRoom_Directory As String = Di(i)
                    Dim Tek_Row As UInt16
                    Dim Tek_y As UInt16
                    ' Row and column follow from i: with 23 per row, room index 25 sits in row 1,
                    ' column 2. Tek_y only matters from row 1 on, since row 0 multiplies it by 0.
                    If i >= MyRooms2Row Then
                        Tek_Row = i \ MyRooms2Row
                        Tek_y = 3
                    Else
                        Tek_Row = 0
                        Tek_y = 28
                    End If


                    With MyRoom
                        Dim RDESC As New RoomDesript
                        Dim Line As String = MyRoom_Directory
                        Dim MyVal2 = Line.Substring(Line.LastIndexOf("\") + 1)
                        Dim MyIndex As MyVal = IndexE(MyVal2)

                        .Name = "Room" + MyIndex.val2.ToString
                        .Top = 28 + ((.Height + Tek_y) * Tek_Row)

                        .Left = ((i - (Tek_Row * MyRooms2Row)) * (3 + MyRoom.Width)) + ListBox1.Width + 25
                        RDESC.RSector = MyIndex.val1
                        RDESC.RNomber = MyIndex.val2
                        .Tag = RDESC
                        If MyLang = 1 Then
                            .Label1.Text = "Сектор " + MyIndex.val1.ToString
                            .Label2.Text = "Стая " + MyIndex.val2.ToString
                        Else
                            .Label1.Text = "Sector " + MyIndex.val1.ToString
                            .Label2.Text = "Room " + MyIndex.val2.ToString
                        End If

                        Dim MyStr As String
                        Dim T_MyDir As New DirectoryInfo(Line)
                        ' Same colouring rule as the reset in CheckLog: a bed with a file shows
                        ' yellow when the file holds "1", green otherwise; a bed without a file
                        ' keeps the control's own colour.
                        For Each z As FileInfo In T_MyDir.GetFiles
                            MyStr = ""
                            If InStr(z.Name, "1_", CompareMethod.Text) > 0 Then

                                Try
                                    MyStr = My.Computer.FileSystem.ReadAllText(z.FullName)
                                Catch ex As Exception
                                    MessageBox.Show(ex.ToString)
                                End Try
                                If MyStr.Length > 0 AndAlso MyStr = "1" Then
                                    .Button1.BackColor = Color.Yellow
                                Else
                                    .Button1.BackColor = Color.Green
                                End If
                            End If
                            If InStr(z.Name, "2_", CompareMethod.Text) > 0 Then
                                Try
                                    MyStr = My.Computer.FileSystem.ReadAllText(z.FullName)
                                Catch ex As Exception
                                    MessageBox.Show(ex.ToString)
                                End Try
                                If MyStr.Length > 0 AndAlso MyStr = "1" Then
                                    .Button2.BackColor = Color.Yellow
                                Else
                                    .Button2.BackColor = Color.Green
                                End If
                            End If
                            If InStr(z.Name, "3_", CompareMethod.Text) > 0 Then
                                Try
                                    MyStr = My.Computer.FileSystem.ReadAllText(z.FullName)
                                Catch ex As Exception
                                    MessageBox.Show(ex.ToString)
                                End Try
                                If MyStr.Length > 0 AndAlso MyStr = "1" Then
                                    .Button3.BackColor = Color.Yellow
                                Else
                                    .Button3.BackColor = Color.Green
                                End If
                            End If
                            If InStr(z.Name, "4_", CompareMethod.Text) > 0 Then
                                Try
                                    MyStr = My.Computer.FileSystem.ReadAllText(z.FullName)
                                Catch ex As Exception
                                    MessageBox.Show(ex.ToString)
                                End Try
                                If MyStr.Length > 0 AndAlso MyStr = "1" Then
                                    .Button4.BackColor = Color.Yellow
                                Else
                                    .Button4.BackColor = Color.Green
                                End If
                            End If
                            If InStr(z.Name, "5_", CompareMethod.Text) > 0 Then
                                Try
                                    MyStr = My.Computer.FileSystem.ReadAllText(z.FullName)
                                Catch ex As Exception
                                    MessageBox.Show(ex.ToString)
                                End Try
                                If MyStr.Length > 0 AndAlso MyStr = "1" Then
                                    .Button5.BackColor = Color.Yellow
                                Else
                                    .Button5.BackColor = Color.Green
                                End If
                            End If
                            If InStr(z.Name, "6_", CompareMethod.Text) > 0 Then
                                Try
                                    MyStr = My.Computer.FileSystem.ReadAllText(z.FullName)
                                Catch ex As Exception
                                    MessageBox.Show(ex.ToString)
                                End Try
                                If MyStr.Length > 0 AndAlso MyStr = "1" Then
                                    .Button6.BackColor = Color.Yellow
                                Else
                                    .Button6.BackColor = Color.Green
                                End If
                            End If
                        Next
                        Dim Rooms As New ButtonRooms
                        Rooms.Sector = MyIndex.val1
                        Rooms.Room = MyIndex.val2
                        Rooms.Butt1 = MyRoom.Button1
                        Rooms.Butt2 = MyRoom.Button2
                        Rooms.Butt3 = MyRoom.Button3
                        Rooms.Butt4 = MyRoom.Button4
                        Rooms.Butt5 = MyRoom.Button5
                        Rooms.Butt6 = MyRoom.Button6


                        ' Added in directory order, so entry i of B_R belongs to control i.
                        B_R.Add(Rooms)
                    End With


                    ListBox1.Height = ListBox1.Height
                    Me.Controls.Add(MyRoom)
                    ' Clicks on any bed button of the new control reach LearnButton with its
                    ' sector, room and bed.
                    AddHandler MyRoom.RoomButtonClick, AddressOf LearnButton
                    MyRoom.Show()
                    MyRoom.BringToFront()

                Next

            Else
                ' With no room directories the form shrinks to the list box alone.
                For Each ctrl As Control In Me.Controls.OfType(Of Control)().ToArray()
                    If ctrl.Tag IsNot Nothing Then
                        ctrl.Dispose()
                    End If
                Next
                B_R.Clear()
                Me.Width = 25 + ListBox1.Width + 25
                Me.Height = 295
                ListBox1.Height = Me.Height - 70

            End If
        Catch ex As Exception
            MessageBox.Show("No Rooms defined")
            RoomsCount = 0
        End Try
    End Sub

    ''' <summary>
    ''' Finds a room's bed button by a linear search of B_R. The room has to be in B_R, as it is for
    ''' the room control whose click calls this; bed numbers outside 1 to 6 return the bed-6 button.
    ''' </summary>
    Private Function GetButton(ByVal SSector As UInt16, ByVal SRoom As UInt16, ByVal SButton As UInt16) As Button
        Dim mycounter As UInt16 = 0

        Do Until B_R(mycounter).Sector = SSector And B_R(mycounter).Room = SRoom
            mycounter += 1
        Loop

        Select Case SButton
            Case 1
                Return B_R(mycounter).Butt1
            Case 2
                Return B_R(mycounter).Butt2
            Case 3
                Return B_R(mycounter).Butt3
            Case 4
                Return B_R(mycounter).Butt4
            Case 5
                Return B_R(mycounter).Butt5
            Case 6
                Return B_R(mycounter).Butt6
            Case Else
                Return B_R(mycounter).Butt6
        End Select
    End Function
    Private Sub GSMTextBoxUpdate()
        GSMToolStripTextBox.Visible = GSMTextBoxVisible
        GSMToolStripTextBox.BackColor = GSMTextBoxColor
        GSMToolStripTextBox.Text = GSMTextBoxText
    End Sub

    ''' <summary>
    ''' Copies each outgoing RS-485 line to the hidden ListBox2 on the form's thread and selects the
    ''' newest line.
    ''' </summary>
    Private Sub NewRS(ByVal MyString As String) Handles MyCom.NewRSSend
        ListString = MyString
        Me.Invoke(New EventHandler(AddressOf DoUpdate))
    End Sub

    Private Sub DoUpdate()
        ListBox2.Items.Add(ListString)
        ListBox2.SetSelected(ListBox2.Items.Count - 1, True)
    End Sub

    ''' <summary>
    ''' The line ends with padding spaces, a bar and the code, which listBox1_DrawItem reads back
    ''' for the colour. The newest line is selected, and past ListItems the oldest is removed, so at
    ''' most 20 lines stay.
    ''' </summary>
    Private Sub AddItem()
        ListBox1.Items.Add(LBContent + "          |" + LBCode.ToString)
        ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
        If ListBox1.Items.Count > ListItems Then
            ListBox1.Items.RemoveAt(0)
        End If
    End Sub

    ''' <summary>
    ''' A ReceiverMissed report with RC above 0 shows that receiver as missed and sends one GSM
    ''' system message; RC 0 shows "Connected" and allows the next message. The text reaches
    ''' ToolStripTextBox1 through TextInfo on the form's thread.
    ''' </summary>
    Private Sub PrepareText(ByVal PO As String, ByVal RC As UInt16) Handles MyCom.ReceiverMissed
        If RC > 0 Then
            ToolStripTextBox1Text = "Receiver " + RC.ToString + " missed!"
            If RcvProblemSent = False Then
                RcvProblemSent = True
                GSMcom.PostWrite("SYS=Receiver " + RC.ToString + " missed!")
            End If
        Else
            ToolStripTextBox1Text = "Connected"
            RcvProblemSent = False
        End If
        Me.Invoke(New EventHandler(AddressOf TextInfo))
    End Sub

    Private Sub TextInfo()
        ToolStripTextBox1.Text = ToolStripTextBox1Text
    End Sub

    ''' <summary>
    ''' Logs the stop with code 3, closes the RS-485 port while ignoring any error, and then End
    ''' terminates the whole process immediately.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If MyLang = 1 Then
            AddLog(" - Системата Спряня   ", 3, 0)
        Else
            AddLog(" - System Stopped     ", 3, 0)

        End If


        Try
            MyCom.PortClose()
        Catch ex As Exception

        End Try
        End
    End Sub

End Class

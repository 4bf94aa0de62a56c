' Drives a polled serial line in which queued command posts, a time-sync round over the receivers
' and a query for a new receiver are all sent from one timer-driven state machine, while a receive
' handler splits incoming text into lines and sets flags that the next tick reads. PortOpen
' configures and opens the port, empties the post queue and starts the timer, PostWrite queues
' posts from any caller, and PortClose stops the timer. Each tick sends at most one line and reads
' the reply to it on the following tick, so MyAnswer and ADR_RCV carry results from the receive
' thread to the timer thread. Callers learn of outcomes only through the events.
Option Compare Text

Public Class RS_485
    ''' <summary>
    ''' The events are raised on the timer's Elapsed thread or on the serial port's receive thread,
    ''' so handlers run there and not on the thread that called PortOpen.
    ''' </summary>
    Public Delegate Sub NewDataReceivedEventHandler(ByVal PortN As String, PartN As UShort)
    Public Event NewDataReceived As NewDataReceivedEventHandler
    Public Delegate Sub NewRSSendEventHandler(ByVal SendString As String)
    Public Event NewRSSend As NewRSSendEventHandler
    Public Delegate Sub ComNotOpenEventHandler(ByVal Com As String)
    Public Event ComNotOpen As ComNotOpenEventHandler
    Public Delegate Sub ReceiverMissedEventHandler(ByVal PortN As String, Receiver0 As UShort)
    Public Event ReceiverMissed As ReceiverMissedEventHandler
    Public Delegate Sub NewRcvAddedEventHandler(ByVal NRcv As UShort)
    Public Event NewRcvAdded As NewRcvAddedEventHandler
    ''' <summary>
    ''' Dim members of a Structure are Public, so all six fields can be read and written from
    ''' outside. Partition is a value type, so each Part property hands out a copy.
    ''' </summary>
    Structure Partition
        Dim IC_F As Boolean
        Dim NEW_KB As Boolean
        Public Address As UShort
        Dim Code As String
        Dim Command As Char
        Dim Zone As Char
    End Structure

    Public WithEvents MySerialPort As New IO.Ports.SerialPort
    Dim WithEvents MyTimer As New Timers.Timer
    Private Debug As Boolean = False
    ''' <summary>
    ''' LenCode is both the minimum line length, trailing NUL included, for a code to be taken and
    ''' the length of that code. Its half, 8, is the 1-based position where the code starts.
    ''' </summary>
    Private Const LenCode As UShort = 16
    Private LongTime As Byte = 3

    Private MyName As String
    Private MyInMsg As String
    Private RSInMsg As String

    ''' <summary>
    ''' Post is a 1-based queue: slots 1 to 100 hold posts and slot 0 is unused. postw counts posts
    ''' written and postr counts posts already consumed, and both are rewound to 0 when the queue
    ''' empties.
    ''' </summary>
    Private Post() As String
    Private postw As UShort = 0
    Private postr As UShort = 0
    ''' <summary>
    ''' MyIndex is the 1-based receiver addressed in the time-sync round. MyAnswer is set to 1 by
    ''' the receive handler on any OK line and is cleared before each send.
    ''' </summary>
    Private MyIndex As UShort
    Private MyGroup As UShort
    Private SuccessTS As UShort = 0
    Private MyNomberReceivers As UShort = 0
    ''' <summary>
    ''' Tau is the tick interval in milliseconds and is copied to the timer only in PortOpen, so
    ''' setting it later has no effect until the port is reopened. A value of 0 lets PortOpen choose
    ''' it from the baud rate.
    ''' </summary>
    Private MyTau As UShort = 100
    Private MyAnswer As UShort = 0
    Private MyTime As DateTime
    Private OldMinute As UShort = 0
    Private NoResponceCount As UShort = 0
    Private F1Streamer As Byte
    ''' <summary>
    ''' RCV_NF marks a round in which some receiver did not answer, and ADR_RCV is set when a
    ''' "$0FEAD" reply arrives. ADE_RCV, set through ADD_RCV_ENABLE, makes every completed round end
    ''' with an address query.
    ''' </summary>
    Private RCV_NF As Boolean = False
    Private ADR_RCV As Boolean = False
    Private ADE_RCV As Boolean = False

    Private DevAddress As UShort
    Private NewCode As String = Nothing
    Private NewCommand As Char
    Private NewZone As Char
    Private MyCommonPart As Partition
    Private MyPart1 As Partition
    Private MyPart2 As Partition
    Private MyPart12 As Partition
    Private RCV_NF_Nomber As UShort

    ''' <summary>
    ''' TxState holds RSState values and is moved with += 1 and -= 1, so the enum order is part of
    ''' the logic.
    ''' </summary>
    Private TxState As UShort = 0
    Private Enum RSState As Integer
        BEGIN_CHECK = 0
        WAIT_RESPONCE
        SEND_TS
        WAIT_TS
        SEND_AD
        WAIT_AD
    End Enum


    Property Group() As UShort
        Set(value As UShort)
            MyGroup = value
        End Set
        Get
            Return MyGroup
        End Get
    End Property

    Property Debug_Enabled() As Boolean
        Set(value As Boolean)
            Debug = value
        End Set
        Get
            Return Debug
        End Get
    End Property

    Property RSStreamer() As Byte
        Set(value As Byte)
            F1Streamer = value
        End Set
        Get
            Return F1Streamer
        End Get
    End Property

    Property NomberReceivers() As UShort
        Set(value As UShort)
            MyNomberReceivers = value
        End Set
        Get
            Return MyNomberReceivers
        End Get
    End Property

    Property Tau() As Integer
        Set(value As Integer)
            MyTau = value
        End Set
        Get
            Return MyTau
        End Get
    End Property


    ReadOnly Property InString() As String
        Get
            Return MyInMsg
        End Get
    End Property


    Property MyPortName() As String
        Set(value As String)
            MyName = value
        End Set
        Get
            Return MyName
        End Get
    End Property

    Property ADD_RCV_ENABLE As Boolean
        Set(value As Boolean)
            ADE_RCV = value
        End Set
        Get
            Return ADE_RCV
        End Get
    End Property


    ReadOnly Property RcvNotFoundNomber() As UShort
        Get
            Return RCV_NF_Nomber
        End Get
    End Property

    Property Part() As Partition
        Set(value As Partition)
            MyCommonPart = value
        End Set
        Get
            Return MyCommonPart
        End Get
    End Property

    Property Part1() As Partition
        Set(value As Partition)
            MyPart1 = value
        End Set
        Get
            Return MyPart1
        End Get
    End Property

    Property Part2() As Partition
        Set(value As Partition)
            MyPart2 = value
        End Set
        Get
            Return MyPart2
        End Get
    End Property

    Property Part12() As Partition
        Set(value As Partition)
            MyPart12 = value
        End Set
        Get
            Return MyPart12
        End Get
    End Property

    Sub PortOpen(ByVal Name As String, ByVal BRset As Integer)
        MyPortName = Name

        Try
            With MySerialPort
                .PortName = Name
                .BaudRate = BRset.ToString
                .Parity = IO.Ports.Parity.None
                .DataBits = 8
                .StopBits = IO.Ports.StopBits.One
                .Handshake = IO.Ports.Handshake.None
                .RtsEnable = False
            End With
            ' If Open throws, the exception leaves here and the queue reset and timer start below
            ' are skipped.
            MySerialPort.Open()
        Catch ex As Exception
            Throw ex
        End Try
        postw = 0
        postr = 0
        ' ReDim Post(100) gives indices 0 to 100, which matches the 1-based queue.
        ReDim Post(100)
        MyTimer.AutoReset = True
        ' For example, with Tau set to 0, a BRset of 9600 gives 200 ms and 19200 gives 100 ms.
        ' Debug overrides either value with 1000 ms.
        If (MyTau = 0) Then
            If (BRset = 9600) Then
                MyTau = 200
            Else
                MyTau = 100
            End If
        End If
        If Debug = True Then
            MyTau = 1000
        End If
        TxState = RSState.BEGIN_CHECK
        postr = 0
        postw = 0
        MyTimer.Interval = MyTau
        MyTimer.Start()
    End Sub

    ''' <summary>
    ''' The MyGroup parameter hides the field of that name, so the group comes from the caller and
    ''' not from the Group property.
    ''' </summary>
    Sub PostWrite(ByVal MyGroup As UShort, ByVal MyAddress As UShort, ByVal MyMessage As String)
        Dim PostBuf As String

        Try
            ' For example, group 1, address 10 and message "XY" give "$10AXY", so characters 3 and
            ' 4 of each post hold the address in hex, which the tick tests.
            PostBuf = String.Format("${0,1:X1}{1,2:X2}" & MyMessage, MyGroup, MyAddress)
            ' The slot is filled before postw moves, so with all 100 slots taken the post is
            ' dropped and postw stays on the last one. The lock keeps the timer's rewind from
            ' running between.
            SyncLock Me
                Post(postw + 1) = PostBuf
                postw += 1
            End SyncLock
        Catch ex As Exception

        End Try
    End Sub

    Sub PortClose()
        MyTimer.Stop()
        Try
            MySerialPort.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    Private Sub MyTimer_Tick(sender As Object, e As EventArgs) Handles MyTimer.Elapsed
        Dim temp As String

        ' While no receiver is counted, any state before SEND_AD is replaced by SEND_AD. Ticks
        ' then alternate between the address query and its wait, and neither posts nor time sync
        ' go out until a reply adds a receiver.
        If ((MyNomberReceivers = 0) And (TxState < RSState.SEND_AD)) Then
            TxState = RSState.SEND_AD
        End If
        ' The timer is stopped for the length of the tick so that a slow write cannot overlap the
        ' next Elapsed, and it is restarted at the end.
        MyTimer.Stop()

        Select Case TxState
            Case RSState.BEGIN_CHECK
                If ((postr < postw)) Then
                    If MySerialPort.IsOpen = True Then
                        Post(0) = Nothing
                        temp = Post(postr + 1)
                        ' Posts to address 00 get no reply wait: they are consumed at once and the
                        ' next tick sends the following one. Posts to any other address move to
                        ' WAIT_RESPONCE and stay queued until an OK arrives. A "000SS0" post sets
                        ' the receiver count to 1.
                        If (InStr(3, temp, "00") = 3) Then
                            If InStr(temp, "000SS0") > 0 Then
                                MyNomberReceivers = 1
                            End If
                            SyncLock Me
                                postr += 1
                                If (postr >= postw) Then
                                    postr = 0
                                    postw = 0
                                    TxState = RSState.SEND_TS
                                    MyIndex = 1
                                End If
                            End SyncLock
                        Else
                            TxState += 1
                        End If
                        ' MyAnswer is cleared just before the write, so only an OK handled after
                        ' this point counts as the reply.
                        MyAnswer = 0
                        Try
                            MySerialPort.Write(temp & vbCrLf)

                        Catch ex As Exception
                            RaiseEvent ComNotOpen(MySerialPort.PortName)
                        End Try
                        If Debug = True Then
                            RaiseEvent NewRSSend("Send: " & temp)
                        End If
                    Else
                        RaiseEvent ComNotOpen(MySerialPort.PortName)
                    End If
                Else
                    TxState = RSState.SEND_TS
                    MyIndex = 1
                End If
            Case RSState.WAIT_RESPONCE
                ' Without an OK the post stays at postr and control goes to SEND_TS. Once the
                ' round ends and the tick is back at BEGIN_CHECK, the same post is sent again, so
                ' an unanswered post is retried after each round.
                If (MyAnswer = 1) Then
                    SyncLock Me
                        postr += 1
                        If (postr >= postw) Then
                            postr = 0
                            postw = 0
                            TxState += 1
                            MyIndex = 1
                        Else
                            TxState -= 1
                        End If
                    End SyncLock
                Else
                    TxState += 1
                    MyIndex = 1
                End If
            Case RSState.SEND_TS
                If (MySerialPort.IsOpen = True) Then
                    ' The time is taken once per round at receiver 1, so every receiver in a round
                    ' gets the same minute.
                    If (MyIndex = 1) Then
                        MyTime = Now
                        RCV_NF_Nomber = 0
                    End If
                    ' The full form appends a two-digit year, month, day, hour and minute.
                    ' OldMinute is updated only when the last receiver is sent, so each receiver
                    ' gets the full time once in each new minute and the bare "TS" otherwise.
                    If (MyTime.Minute <> OldMinute) Then
                        temp = String.Format("${0,1:X1}{1,2:X2}TS{2,2:D2}{3,2:D2}{4,2:D2}{5,2:D2}{6,2:D2}" & vbCrLf, MyGroup, MyIndex, MyTime.Year - 2000, MyTime.Month, MyTime.Day, MyTime.Hour, MyTime.Minute)
                        If (MyIndex = MyNomberReceivers) Then
                            OldMinute = MyTime.Minute
                        End If
                    Else
                        temp = String.Format("${0,1:X1}{1,2:X2}TS" & vbCrLf, MyGroup, MyIndex)
                    End If
                    Try
                        MySerialPort.Write(temp)
                    Catch ex As Exception
                        RaiseEvent ComNotOpen(MySerialPort.PortName)
                    End Try
                    If Debug = True Then
                        RaiseEvent NewRSSend("Send: " & temp)
                    End If
                    MyAnswer = 0
                    TxState += 1
                Else
                    RaiseEvent ComNotOpen(MySerialPort.PortName)
                End If
            Case RSState.WAIT_TS
                ' A receiver is sent TS up to four times in a row, and on the fourth tick without
                ' an answer it is reported through ReceiverMissed and skipped. For example, with a
                ' count of 2 and receiver 2 silent, receiver 1 answers and receiver 2 misses four
                ' times, giving ReceiverMissed(port, 2). The index then becomes 3 and SuccessTS is
                ' 1, so RCV_NF is set and the round goes on to SEND_AD.
                If (MyAnswer = 0) Then
                    NoResponceCount += 1
                    If (NoResponceCount >= 4) Then
                        NoResponceCount = 0
                        RCV_NF_Nomber = MyIndex
                        RaiseEvent ReceiverMissed(MySerialPort.PortName, MyIndex)
                        MyIndex += 1
                    End If
                Else
                    NoResponceCount = 0
                    SuccessTS += 1
                    MyIndex += 1
                End If
                If ((MyIndex) > NomberReceivers) Then
                    ' After a round with a miss, the first round in which every receiver answers
                    ' clears RCV_NF and raises ReceiverMissed with 0 once, as the all-clear.
                    If (SuccessTS = MyNomberReceivers) Then
                        If (RCV_NF = True) Then
                            RCV_NF = False
                            RaiseEvent ReceiverMissed(MySerialPort.PortName, 0)
                        End If
                    Else
                        RCV_NF = True
                    End If
                    SuccessTS = 0
                    ' An address query follows the round when ADE_RCV is set or a receiver was
                    ' missed. Otherwise the queue is checked again.
                    If ((ADE_RCV = True) Or (RCV_NF = True)) Then
                        TxState += 1
                    Else
                        TxState = RSState.BEGIN_CHECK
                    End If
                Else
                    TxState -= 1
                End If


            Case RSState.SEND_AD
                If (MySerialPort.IsOpen = True) Then
                    Try
                        MySerialPort.Write("$000AD?" & vbCrLf)
                    Catch ex As Exception
                        RaiseEvent ComNotOpen(MySerialPort.PortName)
                    End Try
                    If Debug = True Then
                        RaiseEvent NewRSSend("Send $000AD?")
                    End If
                    TxState += 1
                Else
                    RaiseEvent ComNotOpen(MySerialPort.PortName)
                End If
            Case RSState.WAIT_AD
                If (ADR_RCV = True) Then
                    ADR_RCV = False
                    ' A "$0FEAD" reply adds a receiver only after a round with no miss, and either
                    ' way a new round starts at receiver 1. Without a reply, control returns to
                    ' the queue.
                    If (RCV_NF = False) Then
                        MyNomberReceivers += 1
                        RaiseEvent NewRcvAdded(MyNomberReceivers)

                    End If
                    TxState = RSState.SEND_TS
                    MyIndex = 1
                Else
                    TxState = RSState.BEGIN_CHECK
                End If
        End Select
        ' A port closed while this tick ran, as after a port problem, stays without ticks until
        ' PortOpen starts them again.
        If MySerialPort.IsOpen = True Then MyTimer.Start()
    End Sub

    Private Sub MySerialPortDataReceived(sender As Object, e As IO.Ports.SerialDataReceivedEventArgs) Handles MySerialPort.DataReceived
        Dim TempString As String
        Dim Temp As UShort

        Try
            ' ReadExisting appends whatever has arrived, which may be part of a line, several
            ' lines or both. A read failure raises ComNotOpen, and the text already buffered is
            ' still parsed.
            RSInMsg += MySerialPort.ReadExisting()
        Catch ex As Exception
            RaiseEvent ComNotOpen(MySerialPort.PortName)
        End Try
        ' Input is collected until a CRLF arrives. Each complete line is handled in turn, and the
        ' start of a next line waits for its end. The CRLF becomes a NUL, and anything before the
        ' first "$" is dropped.
        Do While (InStr(RSInMsg, vbCrLf) <> 0)
            ' InStr is 1-based, so adding 1 gives a 0-based length that includes both CRLF
            ' characters. For example, "$101OK" plus CRLF has the CRLF at 7 and a length of 8,
            ' which is the whole line.
            Dim LineLength As Integer = InStr(RSInMsg, vbCrLf) + 1
            TempString = RSInMsg.Substring(0, LineLength).Replace(vbCrLf, vbNullChar)
            RSInMsg = RSInMsg.Substring(LineLength)
            If (InStr(TempString, "$") > 1) Then
                TempString = Mid(TempString, InStr(TempString, "$"))
            End If
            MyInMsg = TempString
            If Debug = True Then
                RaiseEvent NewRSSend("Got: " & MyInMsg)
            End If

            ' A "$0FEAD" line only sets ADR_RCV for WAIT_AD and does not count as an answer.
            If InStr(TempString, "$0FEAD") = 1 Then
                ADR_RCV = True
                Continue Do
            End If

            ' Option Compare Text makes these InStr tests case-insensitive. NOK is tested first
            ' because every NOK line also contains OK.
            If (InStr(TempString, "NOK") > 1) Then
                ' NewDataReceived gets 0 as its second argument both here and for R lines, so a
                ' handler can only tell them apart through InString or Part.
                RaiseEvent NewDataReceived(MySerialPort.PortName, 0)
            Else
                If (InStr(TempString, "OK") > 1) Then
                    Try
                        ' Characters 2 to 4, the group and address, are read as one hex number:
                        ' "$10AOK" gives 0x10A = 266. A line whose characters there are not hex is
                        ' dropped without setting MyAnswer.
                        DevAddress = Convert.ToUInt16(Mid(TempString, 2, 3), 16)
                    Catch ex As Exception
                        TempString = ""
                        Continue Do
                    End Try
                    MyAnswer = 1
                    NewCommand = vbNullChar
                    ' The length counts the trailing NUL, so index Temp-1 is that NUL, the zone is
                    ' the last visible character and the command is the third from last. The code
                    ' is the 16 characters from position 8. Lines of 16 characters or fewer, NUL
                    ' included, still count as an answer but carry no code.
                    Temp = Len(TempString)
                    If (Temp > LenCode) Then
                        NewCode = Mid(TempString, LenCode \ 2, LenCode)
                        NewCommand = TempString(Temp - 4)
                        NewZone = TempString(Temp - 2)
                        ' Only command R fills MyCommonPart and raises the event. NEW_KB is set
                        ' here and never cleared in this class.
                        If (NewCommand = "R") Then
                            MyCommonPart.NEW_KB = True
                            MyCommonPart.Address = DevAddress
                            MyCommonPart.Code = NewCode
                            MyCommonPart.Command = NewCommand
                            MyCommonPart.Zone = NewZone
                            RaiseEvent NewDataReceived(MySerialPort.PortName, 0)
                        End If
                    End If
                End If
            End If
        Loop
    End Sub

End Class

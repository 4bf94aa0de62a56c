Option Compare Text

Imports System.IO.Ports
Imports System.Threading
Imports System.Timers

''' <summary>
''' Drives one serial link to a GSM modem from two threads. Timer ticks send queued lines and "TS"
''' checks, and DataReceived stores the modem's answer in MyAnswer for the next tick to act on.
''' </summary>
Public Class GSM_RS
    ''' <summary>
    ''' Transitions use TxState += 1 and -= 1, so these values must stay consecutive and in this
    ''' order.
    ''' </summary>
    Private Enum RSState
        BEGIN_CHECK = 0
        WAIT_RESPONCE = 1
        SEND_TS = 2
        WAIT_TS = 3
    End Enum
    ''' <summary>
    ''' New Buffer Message
    ''' </summary>
    ''' <param name="GSMData">String with Incomming Message</param>
    ''' <remarks></remarks>
    Public Event NewDataReceived(GSMData As String)

    ''' <summary>
    ''' GSM Wants to send Message
    ''' Only for information or Debuging
    ''' </summary>
    ''' <param name="SendString">String with what GSM send</param>
    ''' <remarks></remarks>
    Public Event NewRSSend(SendString As String)

    ''' <summary>
    ''' GSM can't open COM Port
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ComNotOpen()

    ''' <summary>
    ''' GSM not registred to SIM
    ''' </summary>
    ''' <param name="SIM_OK">Current state GSM and SIM</param>
    ''' <remarks></remarks>
    Public Event NoSIM(SIM_OK As Boolean)

    Public WithEvents MySerialPort As New SerialPort

    Private WithEvents MyTimer As New Timers.Timer

    Private Debug As Boolean = False
    Private Const LenCode As UShort = 16
    Private LongTime As Byte = 3

    Private MyName As String
    Private MyInMsg As String, RSInMsg As String
    Private Post() As String

    Private postw As UShort = 0, postr As UShort = 0
    Private MyTau As UShort = 100
    Private MyAnswer As Short = 0
    Private NoResponceCount As Short = 0
    Private F1Streamer As Byte
    Private PostEnabled As Boolean = True
    Private TxState As UShort = 0

    ''' <summary>
    ''' Debuging Information Enabled (slove connnection and prevent reset)
    ''' </summary>
    ''' <value>Debuging Stste</value>
    ''' <returns>Current Debuging Stste</returns>
    ''' <remarks></remarks>
    Public Property Debug_Enabled() As Boolean
        Get
            Return Debug
        End Get
        Set(value As Boolean)
            ' Only PortOpen reads this to choose the 10-second interval, so set it before opening.
            ' Afterwards it only switches the NewRSSend traces.
            Debug = value
        End Set
    End Property

    Public Property RSStreamer() As Byte
        Get
            Return F1Streamer
        End Get
        Set(value As Byte)
            F1Streamer = value
        End Set
    End Property

    Public Property Tau() As Integer
        Get
            Return MyTau
        End Get
        Set(value As Integer)
            ' Accepts 1 to 65535. Larger values overflow the UShort field, and zero is refused by
            ' Timer.Interval when the next tick ends. PortOpen, PostWrite and the idle state also
            ' overwrite it.
            MyTau = value
        End Set
    End Property

    Public ReadOnly Property InString() As String
        Get
            ' Last complete reply with each CRLF turned into a null character, not trimmed.
            InString = MyInMsg
        End Get
    End Property

    Public Property MyPortName() As String
        Get
            Return MyName
        End Get
        Set(value As String)
            ' Only records the name; PortOpen is what applies it to the port.
            MyName = value
        End Set
    End Property

    ''' <summary>
    ''' Prepare GSM for connecting to Modem
    ''' Set Bud rate
    ''' Prepare post oostart comunications.
    ''' </summary>
    ''' <param name="Name">String (Pourt name)</param>
    ''' <param name="BRset">Integer (not used)</param>
    ''' <remarks></remarks>
    Public Sub PortOpen(ByVal Name As String, ByVal BRset As Integer)
        MyPortName = Name

        Try
            With MySerialPort
                .PortName = Name
                .BaudRate = 9600        ' Low Speed GSM Modem
                .Parity = Parity.None
                .DataBits = 8
                .StopBits = StopBits.One
                .Handshake = Handshake.None
                .RtsEnable = False ' This property need to be disabled.
            End With
            ' Open the port.
            MySerialPort.Open()
        Catch ex As Exception
            ' If opening fails nothing below runs, so the queue stays unallocated and the timer
            ' never starts.
            Throw ex
        End Try
        ' Post:
        postw = 0
        postr = 0
        ' Messages use slots 1 to 100; PostWrite never fills slot 0. At most 100 lines fit between
        ' resets, and a reset happens only once all are answered.
        ReDim Post(100)

        ' Timer:
        MyTimer.AutoReset = True
        ' In debug mode each tick waits 10 seconds instead, which also slows the silent-check
        ' count toward ComNotOpen.
        MyTau = 1000    ' One second idle stage
        If Debug = True Then
            MyTau = 10000
        End If
        TxState = RSState.BEGIN_CHECK

        postr = 0
        postw = 0
        MyTimer.Interval = MyTau
        MyTimer.Start()

    End Sub

    ''' <summary>
    ''' Add new string in to buffer - FIFO
    ''' When possible string will be sends to GSM
    ''' </summary>
    ''' <param name="MyMessage">String what will be set to GSM prior CR LF</param>
    ''' <remarks></remarks>
    Public Sub PostWrite(ByVal MyMessage As String)
        Try
            ' While disabled by no SIM or repeated silence, new messages are dropped, not queued.
            If PostEnabled Then
                ' Messages live at 1..postw, and postr counts those already answered. The slot is
                ' filled before postw moves, so with all 100 slots taken the message is dropped and
                ' postw stays on the last one. The lock keeps the timer's rewind from running between.
                SyncLock Me
                    Post(postw + 1) = MyMessage
                    postw += 1
                End SyncLock
                ' Ticks every 200 ms while the queue is worked. This applies when the current tick
                ' restarts the timer.
                MyTau = 200
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prepare GSM for colse Modem connection
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PortClose()
        ' Stopping first keeps further ticks from writing to the port while it closes.
        MyTimer.Stop()
        Try
            MySerialPort.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Main Timer Procedure working when:
    ''' Port is opened and after posting a command - check if there is responce on port.
    ''' There is possible situatations:
    ''' No Responce - "NOT READY", "NOK", "NO SIM"...
    '''     NO SIM: GSM modem can't register to SIM card - it could be the point:
    '''         No SIM card or No PIN.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MyTimer_Tick(sender As Object, e As System.EventArgs) Handles MyTimer.Elapsed
        Dim MessageToSend As String
        ' AutoReset would fire again while this tick runs. Stopping prevents overlapping ticks,
        ' and the restart below applies any new MyTau.
        MyTimer.Stop()      ' Disable Timer
        Select Case TxState
            Case RSState.BEGIN_CHECK    ' postw != postr Start trasmit to GSM
                If postr < postw Then
                    If MySerialPort.IsOpen() Then
                        Post(0) = Nothing
                        ' postr + 1 because the first message sits in slot 1.
                        MessageToSend = Post(postr + 1)
                        TxState += 1
                        ' Cleared before writing so that only a reply arriving after this send
                        ' counts.
                        MyAnswer = 0
                        Try
                            MySerialPort.Write(MessageToSend & vbCrLf) ' Send
                        Catch ex As Exception
                            RaiseEvent ComNotOpen()
                        End Try
                        If Debug = True Then
                            RaiseEvent NewRSSend("Send: " & MessageToSend)
                        End If
                    Else
                        RaiseEvent ComNotOpen()
                    End If
                Else
                    ' Empty queue: do a TS link check after one second.
                    TxState = RSState.SEND_TS    ' Finish
                    MyTau = 1000            ' Wait one second
                End If
            Case RSState.WAIT_RESPONCE
                ' Answer 1 means OK or any unrecognised line, so any data reply acknowledges the
                ' message.
                If MyAnswer = 1 Then
                    SyncLock Me
                        postr += 1      ' Send complette
                        If postr >= postw Then
                            ' Everything answered: rewind both indices so the next PostWrite starts
                            ' again at slot 1.
                            postr = 0
                            postw = 0
                            TxState += 1 ' Finish
                        Else
                            TxState -= 1
                        End If
                    End SyncLock
                Else
                    ' On silence, NOT READY, NOK or NO SIM, postr is not advanced. The same
                    ' message is sent again after a good TS check.
                    TxState += 1    ' Error
                End If
            Case RSState.SEND_TS
                ' Begin Check serial GSM communication
                If MySerialPort.IsOpen() Then
                    MessageToSend = "TS" & vbCrLf
                    Try
                        MySerialPort.Write(MessageToSend) ' Send
                    Catch ex As Exception
                        RaiseEvent ComNotOpen()
                    End Try
                    If Debug = True Then
                        RaiseEvent NewRSSend("Send: " & MessageToSend)
                    End If
                    MyAnswer = 0
                    TxState += 1
                Else
                    RaiseEvent ComNotOpen()
                End If
            Case RSState.WAIT_TS
                If MyAnswer = 0 Then    ' No responce
                    NoResponceCount += 1
                    If NoResponceCount >= 4 Then
                        ' On the fourth silent check in a row, ComNotOpen fires and posting stops.
                        ' With -60 the next report needs 64 more silent checks (-60 up to 4).
                        NoResponceCount = -60
                        PostEnabled = False
                        RaiseEvent ComNotOpen()
                        TxState -= 1
                    Else
                        TxState -= 1    ' Continue
                    End If
                ElseIf MyAnswer = -1 Then   ' Not Ready
                    ' Not ready: keep sending TS without touching the count or the queue.
                    TxState = RSState.SEND_TS
                ElseIf MyAnswer = -2 Then   ' No SIM
                    ' The guard makes NoSIM(True) fire only while posting was still enabled, not
                    ' on every repeat.
                    If PostEnabled Then
                        PostEnabled = False
                        RaiseEvent NoSIM(True)
                    End If
                    ' Swith to same state
                    TxState = RSState.SEND_TS
                Else
                    TxState = RSState.BEGIN_CHECK
                    NoResponceCount = 0
                    ' Recovery from either no SIM or silence re-enables posting and reports
                    ' NoSIM(False).
                    If PostEnabled = False Then
                        PostEnabled = True
                        RaiseEvent NoSIM(False)
                    End If
                    ' Normal oostart
                End If
        End Select
        MyTimer.Interval = MyTau
        ' A port closed while this tick ran stays without ticks until PortOpen starts them again.
        If MySerialPort.IsOpen() Then MyTimer.Start()
    End Sub

    Private Sub MySerialPortDataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles MySerialPort.DataReceived
        Dim InMsg As String
        Dim N As Short

        ' Get the data
        Try
            ' Chunks accumulate across events until a CRLF arrives.
            RSInMsg &= MySerialPort.ReadExisting()
        Catch ex As Exception
            RaiseEvent ComNotOpen()
        End Try

        ' Check if message is full received from Modem
        Do While InStr(RSInMsg, vbCrLf)
            ' Each complete line is handled in turn, and the start of a next line waits for its
            ' end. "OK" & vbCrLf becomes "OK" plus a null, which Trim reduces to "OK".
            Dim LineLength As Integer = InStr(RSInMsg, vbCrLf) + 1
            InMsg = RSInMsg.Substring(0, LineLength).Replace(vbCrLf, ControlChars.NullChar)
            RSInMsg = RSInMsg.Substring(LineLength)
            MyInMsg = InMsg
            If Debug = True Then
                RaiseEvent NewRSSend("Got: " & MyInMsg)
            End If
            N = 0
            Dim Reply As String = MyInMsg.Trim(ControlChars.NullChar)
            ' Text comparison, so "ok" matches as well.
            If StrComp(Reply, "OK", vbTextCompare) = 0 Then
                N = 1
            ElseIf StrComp(Reply, "NOT READY", vbTextCompare) = 0 Then
                N = -1
            ElseIf StrComp(Reply, "NOK", vbTextCompare) = 0 Then
                N = -1
            ElseIf StrComp(Reply, "NO SIM", vbTextCompare) = 0 Then
                N = -2
            Else
                ' Any other line is passed on and also counts as a positive answer.
                RaiseEvent NewDataReceived(MyInMsg)
                N = 1
            End If
            ' Read by the timer thread on its next tick.
            MyAnswer = N
        Loop
    End Sub

    Public Sub New()

    End Sub

End Class

' Serial bridge, a stand-in for what Mono lacks and not part of the program: it runs the program's own
' start (My.MyApplication) in this process and raises SerialPort.DataReceived for Form1's RS-485 and GSM
' ports whenever bytes wait, which Mono never does. Like Windows, it raises the event off the UI thread, each
' port on its own thread, so a failing port or a handler that waits never holds the other.

Public Module Bridge
    Private ReadOnly RaiseDataReceived As MethodInfo = GetType(SerialPort).GetMethod("OnDataReceived", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(SerialDataReceivedEventArgs)}, Nothing)
    Private ReadOnly CharsReceived As Object = Activator.CreateInstance(GetType(SerialDataReceivedEventArgs), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {SerialData.Chars}, Nothing)
    Private Pumps As Thread()

    ''' <summary>
    ''' Runs the program on the calling thread, which must be an STA thread, until its main form closes.
    ''' </summary>
    Public Sub Run(ByVal Args() As String)
        If Pumps Is Nothing Then
            Pumps = {New Thread(Sub() PumpPort(Function(Program) Program.MyCom.MySerialPort)), New Thread(Sub() PumpPort(Function(Program) Program.GSMcom.MySerialPort))}
            For Each Pump As Thread In Pumps
                Pump.IsBackground = True
                Pump.Start()
            Next
        End If
        GetType(WindowsApplication1.Form1).Assembly.EntryPoint.Invoke(Nothing, {Args})
    End Sub

    ''' <summary>Raises DataReceived for the port that PortOf picks in each open Form1, whenever bytes wait.</summary>
    Private Sub PumpPort(ByVal PortOf As Func(Of WindowsApplication1.Form1, SerialPort))
        Do
            Thread.Sleep(10)
            Try
                For Each Program As WindowsApplication1.Form1 In System.Windows.Forms.Application.OpenForms.OfType(Of WindowsApplication1.Form1).ToArray()
                    Dim Port As SerialPort = PortOf(Program)
                    If Port.IsOpen AndAlso Port.BytesToRead > 0 Then RaiseDataReceived.Invoke(Port, {CharsReceived})
                Next
            Catch ex As Exception
                ' A form or port that opens, closes or fails while it is read is tried again next round.
            End Try
        Loop
    End Sub
End Module

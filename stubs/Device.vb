' Base of the two device stand-ins, not part of the program: a serial port on the far end of one of the
' program's ptys that answers each line the program sends.
Public MustInherit Class Device
    Private ReadOnly Lines As New List(Of String)
    Protected ReadOnly Out As TextWriter
    Private ReadOnly Port As New SerialPort

    Protected Sub New(ByVal PortName As String, ByVal BaudRate As Integer, ByVal Out As TextWriter)
        Me.Out = Out
        Port.PortName = PortName
        Port.BaudRate = BaudRate
        Port.NewLine = vbCrLf
    End Sub

    ''' <summary>Opens the port and starts answering; called once the device's state is set up.</summary>
    Protected Sub Open()
        Port.Open()
        Dim Reader As New Thread(AddressOf Listen) With {.IsBackground = True}
        Reader.Start()
    End Sub

    ''' <summary>Every line the program sent so far, in order: a copy, as the reader thread goes on adding.</summary>
    Public ReadOnly Property Heard As String()
        Get
            SyncLock Me
                Return Lines.ToArray()
            End SyncLock
        End Get
    End Property

    Public Sub Close()
        Port.Close()
    End Sub

    ''' <summary>The answer to one line, or Nothing for none.</summary>
    Protected MustOverride Function Answer_To(ByVal Line As String) As String

    Private Sub Listen()
        Do
            Dim Line As String
            Try
                Line = Port.ReadLine()
            Catch ex As Exception
                Exit Sub
            End Try
            Dim Answer As String
            SyncLock Me
                Lines.Add(Line)
                Answer = Answer_To(Line)
            End SyncLock
            If Answer IsNot Nothing Then Port.Write(Answer + vbCrLf)
        Loop
    End Sub
End Class

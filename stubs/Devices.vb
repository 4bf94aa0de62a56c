' The stand-ins' program, not part of the nurse-call program:
'   Stubs.exe program           runs the program through the serial bridge (Bridge.vb);
'   Stubs.exe devices BUS GSM   plays the RS-485 bus and the GSM dialer on the far ends of the two ptys,
'                               driven by the commands typed on its console (see Help).
Public Module Devices
    Private Const Help As String =
        "Commands: receiver <address> <group> | plug | press <address> <16-char code> [zone] | silence <address> | revive <address>" + vbNewLine +
        "          nosim | sim | state | quit"

    <STAThread>
    Public Sub Main(ByVal Args() As String)
        If Args.Length > 0 AndAlso Args(0) = "program" Then
            Bridge.Run(Args.Skip(1).ToArray())
            Return
        End If
        Dim RS485 As New Bus(Args(1), Console.Out)
        Dim GSM As New Dialer(Args(2), Console.Out)
        Console.WriteLine(Help)
        Do
            Dim Words() As String = (If(Console.ReadLine(), "quit") + " ").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            If Words.Length = 0 Then Continue Do
            Try
                Select Case Words(0)
                    Case "receiver"
                        RS485.Add(Words(1), Words(2))
                    Case "plug"
                        RS485.Add(0, 0)
                    Case "press"
                        RS485.Press(Words(1), Words(2), If(Words.Length > 3, Words(3), "0"))
                    Case "silence", "revive"
                        RS485.Receivers.First(Function(R) R.Address = Val(Words(1))).Silent = (Words(0) = "silence")
                    Case "nosim", "sim"
                        GSM.NoSim = (Words(0) = "nosim")
                    Case "state"
                        RS485.PrintState()
                        GSM.PrintState()
                    Case "quit"
                        Exit Do
                    Case Else
                        Console.WriteLine(Help)
                End Select
            Catch ex As Exception
                Console.WriteLine(Help)
            End Try
        Loop
        RS485.Close()
        GSM.Close()
    End Sub
End Module

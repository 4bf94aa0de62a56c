' GSM dialer stand-in, not part of the program: a phone book of slots 0 to 9 on the far end of the
' program's GSM pty. It answers as the program's GSM protocol says and prints, for each alarm and system
' message, the slots it would call or text by their flags.
Public Class Dialer
    Inherits Device

    Public ReadOnly Numbers(9) As String
    ''' <summary>Four flags a slot, "0" or "1": dial, alarm SMS, system SMS, relay.</summary>
    Public ReadOnly Flags(9) As String
    Public NoSim As Boolean

    Public Sub New(ByVal PortName As String, ByVal Out As TextWriter)
        MyBase.New(PortName, 9600, Out)
        For n = 0 To 9
            Numbers(n) = ""
            Flags(n) = "0000"
        Next
        Open()
    End Sub

    Public Sub PrintState()
        SyncLock Me
            Out.WriteLine(If(NoSim, "SIM out", "SIM in"))
            For n = 0 To 9
                Out.WriteLine("Slot {0}: {1}:{2}", n, Numbers(n), Flags(n))
            Next
        End SyncLock
    End Sub

    Protected Overrides Function Answer_To(ByVal Line As String) As String
        If NoSim Then Return "NO SIM"
        If Line = "TS" Then Return "OK"
        If Line.StartsWith("TLR") Then
            Dim n As Integer = Val(Line.Substring(3))
            Return String.Format("{0}={1}:{2}", n, Numbers(n), Flags(n))
        End If
        If Line.StartsWith("TLW") Then
            ' TLW<n>=<number>:<flags>
            Dim n As Integer = Val(Line.Substring(3))
            Dim Colon As Integer = Line.LastIndexOf(":")
            Numbers(n) = Line.Substring(Line.IndexOf("=") + 1, Colon - Line.IndexOf("=") - 1)
            Flags(n) = Line.Substring(Colon + 1)
            Out.WriteLine("Slot {0} stored: {1}:{2}", n, Numbers(n), Flags(n))
            Return "OK"
        End If
        If Line.StartsWith("AL") Then
            ' AL<sector>:<rooms>, for the slot of that sector.
            Dim n As Integer = Val(Line.Substring(2))
            Out.WriteLine("Alarm sector {0}, rooms {1}{2}", n, Line.Substring(Line.IndexOf(":") + 1), Sent(n, 0, "ring") + Sent(n, 1, "SMS"))
            Return "OK"
        End If
        If Line.StartsWith("SYS=") Then
            Out.WriteLine("System message: {0}{1}", Line.Substring(4), String.Concat(Enumerable.Range(0, 10).Select(Function(n) Sent(n, 2, "SMS"))))
            Return "OK"
        End If
        Return "NOK"
    End Function

    Private Function Sent(ByVal Slot As Integer, ByVal Flag As Integer, ByVal Way As String) As String
        If Flags(Slot)(Flag) <> "1" OrElse Numbers(Slot) = "" Then Return ""
        Return " - " + Way + " " + Numbers(Slot)
    End Function
End Class

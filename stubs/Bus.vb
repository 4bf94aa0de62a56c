' RS-485 bus stand-in, not part of the program: the ward's receivers with their bed buttons, sector
' displays and buzzers, on the far end of the program's RS-485 pty. It answers as the program's RS-485
' protocol says and prints each display text and buzzer state as it changes.
Public Class Bus
    Inherits Device

    Public Class Receiver
        ''' <summary>0 until the receiver has an address.</summary>
        Public Address As Integer
        Public Group As Integer
        Public Silent As Boolean
        ''' <summary>",&lt;code&gt;,R,&lt;zone&gt;" of a pressed button, sent with the next poll answer.</summary>
        Public Press As String = ""
    End Class

    Public ReadOnly Receivers As New List(Of Receiver)
    Private ReadOnly Shown As New Dictionary(Of String, String)

    Public Sub New(ByVal PortName As String, ByVal Out As TextWriter)
        MyBase.New(PortName, 19200, Out)
        Open()
    End Sub

    Public Function Add(ByVal Address As Integer, ByVal Group As Integer) As Receiver
        Dim Rcv As New Receiver With {.Address = Address, .Group = Group}
        SyncLock Me
            Receivers.Add(Rcv)
        End SyncLock
        Return Rcv
    End Function

    Public Sub Press(ByVal Address As Integer, ByVal Code As String, ByVal Zone As String)
        SyncLock Me
            Receivers.First(Function(R) R.Address = Address).Press = "," + Code + ",R," + Zone
        End SyncLock
    End Sub

    Public Sub PrintState()
        SyncLock Me
            For Each Rcv As Receiver In Receivers
                Out.WriteLine("Receiver {0}: group {1}{2}", If(Rcv.Address = 0, "(no address)", Rcv.Address.ToString), Rcv.Group, If(Rcv.Silent, ", silent", ""))
            Next
            For Each Item In Shown
                Out.WriteLine("{0}: {1}", Item.Key, Item.Value)
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' "$" + group (1 hex digit) + address (2 hex digits) + body. Address 00 is a broadcast and gets no
    ''' answer; a receiver answers its own address with "$&lt;g&gt;&lt;aa&gt;OK".
    ''' </summary>
    Protected Overrides Function Answer_To(ByVal Line As String) As String
        Dim Start As Integer = Line.IndexOf("$")
        If Start < 0 OrElse Line.Length < Start + 4 Then Return Nothing
        Dim Group As Integer = Convert.ToInt32(Line.Substring(Start + 1, 1), 16)
        Dim Address As Integer = Convert.ToInt32(Line.Substring(Start + 2, 2), 16)
        Dim Body As String = Line.Substring(Start + 4)
        If Address = 0 Then
            If Body = "SS0" Then
                Receivers.ForEach(Sub(R) R.Address = 0)
            ElseIf Body = "AD?" Then
                ' One receiver without an address answers and takes the next address, the one the
                ' program counts it as.
                Dim NewOne As Receiver = Receivers.FirstOrDefault(Function(R) R.Address = 0 AndAlso Not R.Silent)
                If NewOne IsNot Nothing Then
                    NewOne.Address = Receivers.Max(Function(R) R.Address) + 1
                    Return "$0FEAD"
                End If
            Else
                Show(If(Group = 0, "all groups", "group " + Group.ToString), Body)
            End If
            Return Nothing
        End If
        Dim Rcv As Receiver = Receivers.FirstOrDefault(Function(R) R.Address = Address AndAlso Not R.Silent)
        If Rcv Is Nothing Then Return Nothing
        Dim Answer As String = String.Format("${0:X1}{1:X2}OK", Rcv.Group, Address)
        If Body.StartsWith("TS") Then
            Answer += Rcv.Press
            Rcv.Press = ""
        ElseIf Body.StartsWith("WR3E") Or Body.StartsWith("WRFE") Then
            Rcv.Group = Convert.ToInt32(Body.Substring(4), 16)
        Else
            Show("receiver " + Address.ToString, Body)
        End If
        Return Answer
    End Function

    ''' <summary>LC1 sets a display's text, PY40 / PY10 / PY00 its buzzer to call / overdue / off.</summary>
    Private Sub Show(ByVal Target As String, ByVal Body As String)
        Dim Key As String
        Dim State As String
        If Body.StartsWith("LC1") Then
            Key = "Display " + Target
            State = Body.Substring(3)
        ElseIf Body.StartsWith("PY") Then
            Key = "Buzzer " + Target
            State = If(Body = "PY40", "call", If(Body = "PY10", "overdue", "off"))
        Else
            Return
        End If
        If Not Shown.ContainsKey(Key) OrElse Shown(Key) <> State Then
            Shown(Key) = State
            Out.WriteLine("{0}: {1}", Key, State)
        End If
    End Sub
End Class

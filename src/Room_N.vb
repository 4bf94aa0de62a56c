Public Class Room_N
    ''' <summary>
    ''' Raised when a bed button is clicked. The sector and room come from the RoomDesript that
    ''' Form1.Redrow puts into Tag; bed 6 is the room's reset button.
    ''' </summary>
    Public Event RoomButtonClick(ByVal Sector As UInt16, ByVal Room As UInt16, ByVal Bed As UInt16)

    Private Sub Bed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click, Button2.Click, Button3.Click, Button4.Click, Button5.Click, Button6.Click
        Dim RDESC As Form1.RoomDesript = Me.Tag
        Dim Bed As UInt16 = Array.IndexOf({Button1, Button2, Button3, Button4, Button5, Button6}, sender) + 1
        RaiseEvent RoomButtonClick(RDESC.RSector, RDESC.RNomber, Bed)
    End Sub
End Class

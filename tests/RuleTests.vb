Public Class RuleTests
    ''' <summary>IndexE reads the first two runs of digits of room folders, receiver folders and the
    ''' Remove Room texts; a missing run is 0.</summary>
    <Fact>
    Public Sub IndexEReadsSectorAndNumber()
        Using Ward As New Ward()
            Ward.Start()
            For Each Named As String In {"03_12=3,12", "12_0=12,0", "Sector 3,Room 12=3,12", "Стая 7=7,0"}
                Dim Value As Form1.MyVal = Ward.Program.IndexE(Named.Split("="c)(0))
                Assert.Equal(Named.Split("="c)(1), Value.val1.ToString + "," + Value.val2.ToString)
            Next
        End Using
    End Sub
End Class

''' <summary>
''' Checks that SystemSet.txt and the System Settings dialog agree in both directions: what the file
''' says fills the dialog, and what the dialog saves is written back as one line. OpenSettings logs
''' in with the password the file holds, because the dialog opens from the menu only after a login.
''' Points puts the nine sector display points into the same digit string the file's SPP= field
''' uses, so dialog and file can be compared as text.
''' </summary>
Public Class SettingsTests
    Private Shared Function OpenSettings(ByVal Ward As Ward, ByVal Password As String) As SysSettings
        Ward.Login(Password)
        Ward.Click(Ward.Program.SystemSetingsToolStripMenuItem)
        Return Ward.Dialog(Of SysSettings)()
    End Function

    Private Shared Function Points(ByVal Settings As SysSettings) As String
        Return String.Concat({Settings.Sec1Point, Settings.Sec2Point, Settings.Sec3Point, Settings.Sec4Point, Settings.Sec5Point, Settings.Sec6Point, Settings.Sec7Point, Settings.Sec8Point, Settings.Sec9Point}.Select(Function(Box) Box.SelectedIndex))
    End Function

    ''' <summary>SystemSet.txt gives every setting: walk time, password, ports, language, GSM mode and
    ''' one display point a sector; without SPP= every sector keeps point 1.</summary>
    <Fact>
    Public Sub StartReadsEverySetting()
        ' The first pass gives each sector its own point. The second has no SPP= field, so every
        ' sector falls back to index 1.
        For Each Spp As String In {"SPP=012345670,", ""}
            Using Ward As New Ward("WalkTime=7, PassWord=Secret, ComName={0}/rs485, Lang=1, GSMName={0}/gsm,GSMCALL=0," + Spp)
                Ward.Start()
                ' Lang=1 shows the Cyrillic title.
                Assert.Equal("Болнична система", Ward.Program.Text)
                Dim Settings As SysSettings = OpenSettings(Ward, "Secret")
                Assert.Equal({"7", "Secret", Ward.Data + "/rs485", Ward.Data + "/gsm"}, {Settings.TextBox2.Text, Settings.TextBox4.Text, Settings.ComboBox1.Text, Settings.GSMBox.Text})
                Assert.True(Settings.RadioButton4.Checked)
                Assert.Equal(If(Spp = "", "111111111", "012345670"), Points(Settings))
                Ward.Cancel(Settings)
            End Using
        Next
    End Sub

    ''' <summary>Save refuses a walk time that is no number or too large, no COM port and no password, each with
    ''' its message; a good Save rewrites SystemSet.txt.</summary>
    <Fact>
    Public Sub SaveRefusesBadValuesAndRewritesTheFile()
        Using Ward As New Ward()
            Ward.Start()
            Dim Settings As SysSettings = OpenSettings(Ward, "1234")
            ' Each row gives the walk time, a port under the data folder (empty for none), the
            ' password and the expected message. 99999 is a number but is still refused.
            For Each Bad As String() In {({"x", "rs485", "1234", "Walk duration must be an integer"}), ({"99999", "rs485", "1234", "Walk duration must be an integer"}), ({"5", "", "1234", "No Com port selected"}), ({"5", "rs485", "", "Password missed"})}
                Ward.Program.BeginInvoke(New Action(Sub()
                                                        Settings.TextBox2.Text = Bad(0)
                                                        ' An empty name stays empty rather than becoming a
                                                        ' bare folder path, so the port check is reached.
                                                        Settings.ComboBox1.Text = If(Bad(1) = "", "", Ward.Data + "/" + Bad(1))
                                                        Settings.TextBox4.Text = Bad(2)
                                                        Settings.Button1.PerformClick()
                                                    End Sub))
                ' The dialog stays open after each refusal, so the next row reuses it.
                Assert.Equal(Bad(3), Ward.Message())
                Assert.True(Settings.Visible)
            Next
            Ward.On(Settings, Sub()
                                  Settings.TextBox4.Text = "Pw"
                                  Settings.RadioButton4.Checked = True
                                  Settings.Sec2Point.SelectedIndex = 3
                                  Settings.Button1.PerformClick()
                              End Sub)
            ' Waits for the file to change, reading it shared so the program can still write it.
            Ward.WaitFor(Function() String.Concat(Ward.Lines("SystemSet.txt")).StartsWith("WalkTime=5"))
            ' WalkTime=5 is left over from the last refused row, which the good Save does not
            ' change.
            Assert.Equal(String.Format("WalkTime=5, PassWord=Pw, ComName={0}/rs485, Lang=0, GSMName={0}/gsm,GSMCALL=0,SPP=131111111,", Ward.Data), Ward.Lines("SystemSet.txt")(0))
        End Using
    End Sub
End Class

''' <summary>
''' Test helper: the program started as the README starts it, through the serial bridge, on a fresh data
''' folder, with the device stand-ins on the far ends of its two pty pairs.
''' </summary>
Public Class Ward
    Implements IDisposable

    ' The data folder's path must hold no digit: under Mono IndexE reads the first digits of the whole path.
    ' The letters of a new Guid's bytes name a folder that no other run, and no run stopped before, holds.
    Public ReadOnly Data As String = "/tmp/ward" + New String(Guid.NewGuid().ToByteArray().Select(Function(B) ChrW(AscW("a") + B Mod 26)).ToArray())
    Public ReadOnly Folder As String = Data + "/BolnicaNew"
    Public ReadOnly Bus As Stubs.Bus
    Public ReadOnly Dialer As Stubs.Dialer
    Public Program As Form1
    Public ReadOnly Pairs As New List(Of Process)
    Private UI As Thread
    Public Const Settings As String = "WalkTime=1, PassWord=1234, ComName={0}/rs485, Lang=0, GSMName={0}/gsm,GSMCALL=1,SPP=111111111,"

    ''' <summary>
    ''' Settings is SystemSet.txt with {0} for the folder of the ports; Nothing leaves the data folder empty.
    ''' </summary>
    Public Sub New(Optional ByVal SystemSet As String = Settings)
        Directory.CreateDirectory(Data)
        Pair("rs485", "rs485-bus")
        Pair("gsm", "gsm-dialer")
        Bus = New Stubs.Bus(Data + "/rs485-bus", TextWriter.Null)
        Dialer = New Stubs.Dialer(Data + "/gsm-dialer", TextWriter.Null)
        If SystemSet Is Nothing Then Return
        Make("SystemSet.txt", String.Format(SystemSet, Data))
        ' Without this folder the program says "No Rooms defined" at each start.
        Make("ButtonCodes")
    End Sub

    Private Sub Pair(ByVal Name As String, ByVal FarEnd As String)
        Pairs.Add(Process.Start("socat", String.Format("pty,raw,echo=0,link={0}/{1} pty,raw,echo=0,link={0}/{2}", Data, Name, FarEnd)))
        WaitFor(Function() File.Exists(Data + "/" + Name) And File.Exists(Data + "/" + FarEnd))
    End Sub

    ''' <summary>A folder under the data folder, or a file where Content is given.</summary>
    Public Sub Make(ByVal Name As String, Optional ByVal Content As String = Nothing)
        If Content Is Nothing Then
            Directory.CreateDirectory(Folder + "/" + Name)
        Else
            Directory.CreateDirectory(Path.GetDirectoryName(Folder + "/" + Name))
            File.WriteAllText(Folder + "/" + Name, Content)
        End If
    End Sub

    ''' <summary>A receiver that the program knows from its folder and that answers on the bus.</summary>
    Public Function Receiver(ByVal Address As Integer, ByVal Group As Integer) As Stubs.Bus.Receiver
        Make("Receivers/" + Address.ToString + "_" + Group.ToString)
        Return Bus.Add(Address, Group)
    End Function

    ''' <summary>Starts the program on its own STA thread; with settings present, waits until its main window has loaded.</summary>
    Public Sub Start()
        Dim Before As List(Of Form1) = Application.OpenForms.OfType(Of Form1).ToList()
        Environment.SetEnvironmentVariable("ProgramData", Data)
        UI = New Thread(Sub() Stubs.Bridge.Run({})) With {.IsBackground = True}
        UI.SetApartmentState(ApartmentState.STA)
        UI.Start()
        If File.Exists(Folder + "/SystemSet.txt") Then
            WaitFor(Function() Application.OpenForms.OfType(Of Form1).Any(Function(F) Not Before.Contains(F) AndAlso Loaded(F)))
            Program = Application.OpenForms.OfType(Of Form1).First(Function(F) Not Before.Contains(F))
        End If
    End Sub

    Public Shared Sub WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 10)
        Dim Limit As Date = Now.AddSeconds(Seconds)
        Do Until Condition()
            If Now > Limit Then Throw New TimeoutException("waited " + Seconds.ToString + " s; open: " + String.Join(", ", Application.OpenForms.Cast(Of Form).Select(Function(F) F.GetType().Name + " " + F.Text + " " + CStr(F.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(F)))))
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>
    ''' Whether Form shows and its Load has ended: under Mono a form reads Visible before its Load has run, and
    ''' a call sent with Invoke can run while Load still goes. Mono's Form sets is_loaded once Load returns.
    ''' </summary>
    Private Shared Function Loaded(ByVal Form As Form) As Boolean
        Return Form.Visible AndAlso GetType(Form).GetField("is_loaded", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)
    End Function

    ''' <summary>The open dialog of type T, once it shows and has loaded.</summary>
    Public Function Dialog(Of T As Form)(Optional ByVal Seconds As Integer = 10) As T
        WaitFor(Function() Application.OpenForms.OfType(Of T).Any(Function(F) Loaded(F)), Seconds)
        Dim Found As T = Application.OpenForms.OfType(Of T).First(Function(F) Loaded(F))
        If Program Is Nothing AndAlso Application.OpenForms.OfType(Of Form1).Any() Then Program = Application.OpenForms.OfType(Of Form1).Last()
        Return Found
    End Function

    ''' <summary>Runs Action on the thread of Form, as a click or a keystroke there would.</summary>
    Public Shared Sub [On](ByVal Form As Control, ByVal Action As Action)
        Form.Invoke(Action)
    End Sub

    ''' <summary>Clicks a menu item of the main window without waiting for the dialog it opens.</summary>
    Public Sub Click(ByVal Item As ToolStripItem)
        Program.BeginInvoke(New Action(AddressOf Item.PerformClick))
    End Sub

    ''' <summary>The text of the message box that shows, which is then closed with OK.</summary>
    Public Function Message(Optional ByVal Seconds As Integer = 10) As String
        WaitFor(Function() Application.OpenForms.Cast(Of Form).Any(Function(F) F.GetType().Name = "MessageBoxForm" AndAlso F.Visible), Seconds)
        Dim Box As Form = Application.OpenForms.Cast(Of Form).First(Function(F) F.GetType().Name = "MessageBoxForm" AndAlso F.Visible)
        Dim Text As String = Box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Box)
        [On](Box, Sub() Box.DialogResult = DialogResult.OK)
        WaitFor(Function() Not Box.Visible)
        Return Text
    End Function

    ''' <summary>Logs in through Tools > Login.</summary>
    Public Sub Login(Optional ByVal Password As String = "1234")
        Click(Program.LoginToolStripMenuItem)
        Dim Box As Login = Dialog(Of Login)()
        [On](Box, Sub()
                      Box.TextBox1.Text = Password
                      Box.Button1.PerformClick()
                  End Sub)
        WaitFor(Function() Program.EditButtonToolStripMenuItem.Enabled)
    End Sub

    ''' <summary>The panel that Redrow drew for the room.</summary>
    Public Function Room(ByVal Sector As Integer, ByVal Number As Integer) As Room_N
        ' Read on the program's thread, so that a Redrow under way is never seen half done.
        Dim Found As Room_N = Nothing
        [On](Program, Sub() Found = Program.Controls.OfType(Of Room_N).Single(Function(R) R.Label1.Text.EndsWith(" " + Sector.ToString) AndAlso R.Label2.Text.EndsWith(" " + Number.ToString)))
        Return Found
    End Function

    ''' <summary>Writes First, then Rest, into the program's port from the far end FarEnd, so that they come as two reads.</summary>
    Public Sub Split(ByVal FarEnd As String, ByVal First As String, ByVal Rest As String)
        Using Line As New IO.Ports.SerialPort(Data + "/" + FarEnd)
            Line.Open()
            Line.Write(First)
            Thread.Sleep(100)
            Line.Write(Rest)
        End Using
    End Sub

    ''' <summary>The event log's lines.</summary>
    Public Function Log() As String()
        Return Lines("EventLog.txt")
    End Function

    ''' <summary>The lines of a file of the ward, read while letting the program write it: Mono refuses
    ''' a writer while File.ReadAllLines holds the file.</summary>
    Public Function Lines(ByVal Name As String) As String()
        Dim Read As New List(Of String)
        Using Reader As New StreamReader(New FileStream(Folder + "/" + Name, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete))
            Do Until Reader.EndOfStream
                Read.Add(Reader.ReadLine())
            Loop
        End Using
        Return Read.ToArray()
    End Function

    <DllImport("libX11.so.6")> Private Shared Function XOpenDisplay(ByVal Name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XInternAtom(ByVal Display As IntPtr, ByVal Name As String, ByVal OnlyIfExists As Boolean) As Long
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XSendEvent(ByVal Display As IntPtr, ByVal Window As Long, ByVal Propagate As Boolean, ByVal Mask As Long, ByVal [Event]() As Long) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XCloseDisplay(ByVal Display As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Asks the window titled Title to close as a window manager's close button does: Xvfb has no window
    ''' manager, so the WM_DELETE_WINDOW message goes straight to the window.
    ''' </summary>
    Public Shared Sub CloseWindow(ByVal Title As String)
        Dim Search As Process = Process.Start(New ProcessStartInfo("xdotool", "search --sync --name """ + Title + """") With {.RedirectStandardOutput = True, .UseShellExecute = False})
        Dim Window As Long = CLng(Search.StandardOutput.ReadLine())
        Dim Display As IntPtr = XOpenDisplay(IntPtr.Zero)
        Dim ClientMessage(23) As Long
        ClientMessage(0) = 33
        ClientMessage(4) = Window
        ClientMessage(5) = XInternAtom(Display, "WM_PROTOCOLS", False)
        ClientMessage(6) = 32
        ClientMessage(7) = XInternAtom(Display, "WM_DELETE_WINDOW", False)
        XSendEvent(Display, Window, False, 0, ClientMessage)
        XCloseDisplay(Display)
    End Sub

    ''' <summary>Closes a dialog as its window's close button does.</summary>
    Public Shared Sub Cancel(ByVal Dialog As Form)
        [On](Dialog, Sub() If Dialog.Modal Then Dialog.DialogResult = DialogResult.Cancel Else Dialog.Close())
        WaitFor(Function() Not Dialog.Visible)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim Main As Form1 = Program
        If Main IsNot Nothing AndAlso Not Main.IsDisposed Then
            ' Dialogs close one at a time, so that the code after each ShowDialog runs while the data is there.
            Do While Application.OpenForms.Count > 1
                Dim Open As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                Cancel(Open)
            Loop
            [On](Main, Sub()
                           Main.MyCom.PortClose()
                           Main.GSMcom.PortClose()
                           Main.MyTimer.Stop()
                           ' A looping alarm sound would keep Mono from ending after the last test.
                           WindowsApplication1.My.Computer.Audio.Stop()
                           ' The GSM dialog, which the program keeps, owns the message boxes it showed: left to Mono's
                           ' finalizer at exit, it lays itself out after its fonts are gone and the process fails.
                           Main.MyForm5.Dispose()
                           ' Closing Form1 ends the process (End): it closes here without its closing handler.
                           Dim Closing As MethodInfo = GetType(Form1).GetMethod("Form1_FormClosing", BindingFlags.NonPublic Or BindingFlags.Instance)
                           RemoveHandler Main.FormClosing, [Delegate].CreateDelegate(GetType(FormClosingEventHandler), Main, Closing)
                           Main.Close()
                       End Sub)
            ' A program left running would take the next one's X events.
            Assert.True(UI.Join(5000), "the program's thread did not end")
        End If
        Bus.Close()
        Dialer.Close()
        For Each Socat As Process In Pairs
            If Not Socat.HasExited Then Socat.Kill()
        Next
        Directory.Delete(Data, True)
    End Sub
End Class

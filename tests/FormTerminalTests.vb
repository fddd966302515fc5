' Runs FormTerminal as the program does, over the ComPort stand-in and the datalogger stand-in,
' each device a pseudo-terminal that socat links under /dev, and answers the form's dialogs.
Public Class FormTerminalTests
    Implements IDisposable

    Private ReadOnly Answers As New Queue(Of String)  ' "Yes", "No", "OK", "Cancel" or a file path.
    Private ReadOnly Seen As New List(Of String)      ' The messages shown, in order.
    Private ReadOnly Devices As New Dictionary(Of String, Process)
    ''' <summary>
    ''' A Windows Forms timer ticks only while this thread pumps messages, so dialogs are answered
    ''' inside Pump or inside a modal dialog's own message loop, which is what lets a blocking
    ''' PerformClick or Close return.
    ''' </summary>
    Private WithEvents Answerer As New System.Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
    Private ReadOnly Form As New FormTerminal

    Public Sub New()
        Form.Show()
        Pump(0.5)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        Answerer.Dispose()
        ' The keys are copied first because StopDevice removes entries, and changing a dictionary
        ' while enumerating it throws.
        For Each link As String In Devices.Keys.ToArray()
            StopDevice(link)
        Next
    End Sub

    ' Links a device at /dev/ttyUSB<n>: the datalogger stand-in holding log, or one that never answers.
    Private Function StartDevice(ByVal n As Integer, Optional ByVal log As Byte() = Nothing) As String
        ' Without a log the link runs sleep, which reads and writes nothing, so that device never
        ' replies.
        Dim link As String = "/dev/ttyUSB" & n, program As String = "sleep 600"
        If log IsNot Nothing Then
            Dim logFile As String = Path.GetTempFileName()
            File.WriteAllBytes(logFile, log)
            program = "mono " & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Datalogger.exe") & " " & logFile
        End If
        ' socat creates a raw, non-echoing pseudo-terminal, symlinks it at link and joins the
        ' program's standard input and output to it; the inner quotes keep the program and its
        ' arguments in one address.
        Devices(link) = Process.Start("socat", "PTY,link=" & link & ",raw,echo=0 ""EXEC:" & program & """")
        ' Each wait lasts up to 5 s and fails nothing by itself; a device that never appears
        ' surfaces in the test's later asserts.
        Pump(5, Function() File.Exists(link))
        Pump(5, Function() Form.ComboBoxDeviceName.Items.Contains(link))
        Return link
    End Function

    Private Sub StopDevice(ByVal link As String)
        ' Waiting for both kill and socat to exit ensures the link has gone before the caller
        ' checks the port list.
        Process.Start("kill", Devices(link).Id.ToString()).WaitForExit()  ' socat removes the link.
        Devices(link).WaitForExit()
        Devices.Remove(link)
    End Sub

    Private Sub Pump(ByVal seconds As Double, Optional ByVal done As Func(Of Boolean) = Nothing)
        Dim clock As Stopwatch = Stopwatch.StartNew()
        ' done is tested before each round, so a condition already true returns without pumping; a
        ' false one costs about one 10 ms round each time.
        Do While clock.Elapsed.TotalSeconds < seconds AndAlso Not (done IsNot Nothing AndAlso done())
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    Private Sub WaitFor(ByVal message As String, Optional ByVal seconds As Double = 15)
        Pump(seconds, Function() Seen.Contains(message))
        ' On a timeout this assert fails and reports the messages that were seen instead.
        Assert.Contains(message, Seen)
    End Sub

    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        ' Depth-first, each control before its children, so controls nested in panels are found
        ' too.
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ' Answers each open dialog with the next answer: a message box by its button, the save
    ' dialog with a file name or Cancel.
    Private Sub Answerer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Answerer.Tick
        ' The snapshot is needed because clicking a button closes its dialog and changes OpenForms
        ' during the loop.
        For Each dialog As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If dialog Is Form OrElse Not dialog.Visible OrElse Answers.Count = 0 Then Continue For
            Dim answer As String = Answers.Dequeue()
            Dim message = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' Only a form with this private field adds to Seen, so a save dialog takes an answer
            ' but records nothing.
            If message IsNot Nothing Then Seen.Add(CStr(message.GetValue(dialog)))
            If answer.StartsWith("/") Then
                ' The file-name box is the dialog's one editable combo box; First throws if there
                ' is none.
                AllControls(dialog).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = answer
                answer = "Save"
            End If
            ' Mnemonic markers such as "&Yes" are stripped before comparing; an answer with no
            ' matching button makes First throw.
            AllControls(dialog).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = answer).PerformClick()
        Next
    End Sub

    Private Function Read(ByVal ParamArray answers As String()) As String
        Dim csv As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".csv")
        ' Every "CSV" becomes one fresh, unique temp path; answers must be queued before the
        ' click, which blocks until its dialogs are answered.
        Array.ForEach(answers, Sub(a) Me.Answers.Enqueue(a.Replace("CSV", csv)))
        Form.btnRead.PerformClick()
        Return csv
    End Function

    ' Reads into a file name that a folder takes once the dialog has closed, so the save fails.
    Private Sub ReadIntoAFolder(ByVal ParamArray answers As String())
        Dim csv As String = Read(answers)
        ' The folder is created once Read has returned, after the save dialog closed.
        Directory.CreateDirectory(csv)
        WaitFor("Error Writing File:  Access to the path '" & csv & "' is denied.")
        Assert.False(Form.ComPort.Active)
    End Sub

    <Fact>
    Public Sub Start_ListsThePortsWithTheFirstSelected()
        Dim ports As String() = SerialPort.GetPortNames()
        Array.Sort(ports)
        Assert.Equal(ports, Form.ComboBoxDeviceName.Items.Cast(Of String))
        ' 0 when any port exists, -1 for an empty list.
        Assert.Equal(If(ports.Length > 0, 0, -1), Form.ComboBoxDeviceName.SelectedIndex)
        Assert.Equal("Read bytes: 0", Form.ToolStripStatusRead.Text)
        Assert.Equal("Write bytes: 0", Form.ToolStripStatusWrite.Text)
    End Sub

    <Fact>
    Public Sub ByteToAscii_NamesControlBytesAndKeepsLineEnds()
        ' 9 becomes <HT> while 13 and 10 pass through; 26 gives <SUB>, 127 <DEL>, and 0x80 and
        ' 0xE9 map to the characters of the same codes.
        Assert.Equal("<NUL><STX>A <HT>" & vbCr & vbLf & "<SUB><US>~<DEL>" & ChrW(&H80) & ChrW(&HE9),
            modByteConversions.ByteToAscii({0, 2, 65, 32, 9, 13, 10, 26, 31, 126, 127, &H80, &HE9}))
    End Sub

    <Fact>
    Public Sub ReadDataLog_SavesWhatCameAndClosesThePort()
        Dim log As Byte() = Text.Encoding.ASCII.GetBytes("time,temp" & vbCrLf & "12:00,21.5" & vbTab & vbCrLf)
        Form.ComboBoxDeviceName.SelectedItem = StartDevice(1, log)
        Read("Cancel")
        Assert.Equal("Write bytes: 0", Form.ToolStripStatusWrite.Text)
        Assert.False(Form.ComPort.Active)

        Dim csv As String = Read("CSV", "OK")
        Assert.False(Form.btnRead.Enabled Or Form.BtnClear.Enabled)
        ' 7 bytes is the request frame: STX, "C0098" and CR.
        Assert.Equal("Write bytes: 7", Form.ToolStripStatusWrite.Text)
        WaitFor("File Saved as:  " & csv)
        Assert.Equal(modByteConversions.ByteToAscii(log) & "<SUB>", File.ReadAllText(csv))
        ' The log is 9+2+10+1+2 = 24 bytes, plus the EOF byte (shown as <SUB> in the file), so 25.
        Assert.Equal("Read bytes: " & (log.Length + 1), Form.ToolStripStatusRead.Text)
        Assert.False(Form.ComPort.Active)
        ReadIntoAFolder("CSV", "OK")

        ' The setter strips "\\.\", leaving /dev/ttyUSB99, which no test links, so opening fails.
        Form.ComPort.DeviceName = "\\.\/dev/ttyUSB99"
        Read("CSV", "OK")
        Assert.Contains("Com Port Not Found", Seen)
    End Sub

    <Fact>
    Public Sub ReadTimeout_AsksWhetherToSave()
        Form.ComboBoxDeviceName.SelectedItem = StartDevice(2)
        Dim csv As String = Read("CSV", "Yes", "OK")
        WaitFor("File Saved as:  " & csv)
        ' A device that never answers times out; answering Yes saves an empty file.
        Assert.Equal("", File.ReadAllText(csv))
        Assert.False(Form.ComPort.Active)

        csv = Read("CSV", "No", "OK")
        WaitFor("File Not Saved.")
        Assert.False(File.Exists(csv))
        Assert.False(Form.ComPort.Active)
        ReadIntoAFolder("CSV", "Yes", "OK")
    End Sub

    <Fact>
    Public Sub ClearDataLog_ClearsOnlyWhenTheDeviceEchoes()
        Form.ComboBoxDeviceName.SelectedItem = StartDevice(3, {65, 66})
        Answers.Enqueue("OK")
        Form.BtnClear.PerformClick()
        ' The logger waits 2 s before anything it sends, so the wait is longer.
        WaitFor("Data log cleared!", 40)
        Assert.False(Form.ComPort.Active)
        Dim csv As String = Read("CSV", "OK")
        WaitFor("File Saved as:  " & csv)
        ' After the clear, the next read returns only the EOF byte.
        Assert.Equal("<SUB>", File.ReadAllText(csv))

        Form.ComboBoxDeviceName.SelectedItem = StartDevice(4)
        Answers.Enqueue("OK")
        Form.BtnClear.PerformClick()
        WaitFor("No Reply!  Data log was NOT cleared!")
        Assert.False(Form.ComPort.Active)
    End Sub

    <Fact>
    Public Sub Ports_AreFollowedAsTheyComeAndGo()
        Dim chosen As String = StartDevice(5)
        Form.ComboBoxDeviceName.SelectedItem = chosen
        Dim other As String = StartDevice(6)
        Assert.Equal(chosen, Form.ComboBoxDeviceName.Text)
        StopDevice(other)
        ' The port list is rechecked at most once a second, so the removal may take a moment to
        ' show.
        Pump(5, Function() Not Form.ComboBoxDeviceName.Items.Contains(other))
        Assert.DoesNotContain(other, Form.ComboBoxDeviceName.Items.Cast(Of String))
        Assert.Equal(chosen, Form.ComboBoxDeviceName.Text)

        Read("CSV", "OK")
        ' Removing the chosen device while the read waits must close the port and disable both
        ' buttons.
        StopDevice(chosen)
        WaitFor("Error:  Com Port in-use by this application was removed!")
        Assert.False(Form.ComPort.Active Or Form.btnRead.Enabled Or Form.BtnClear.Enabled)
    End Sub

    <Fact>
    Public Sub ComErrors_CountAnInputBufferOverflow()
        ' 20000 bytes at 11520 bytes a second take about 1.7 s after the logger's 2 s delay.
        Form.ComboBoxDeviceName.SelectedItem = StartDevice(7, Enumerable.Repeat(CByte(65), 20000).ToArray())
        Read("CSV", "No", "OK")
        Pump(1.8)
        ' While this thread sleeps, no tick drains the input buffer, so the reader overflows it;
        ' the flag is only OR-ed in and cleared per tick, hence one overflow.
        Thread.Sleep(3500)  ' The form's thread is busy while the log arrives.
        Pump(5, Function() Form.lblRxOverflow.Text <> "0")
        Assert.Equal("1", Form.lblRxOverflow.Text)
    End Sub

    <Fact>
    Public Sub Exit_AsksFirst()
        Answers.Enqueue("No")
        ' The first Close is refused with No, the second accepted with Yes; a closed modeless form
        ' is disposed.
        Form.Close()
        Assert.True(Form.Visible)
        Answers.Enqueue("Yes")
        Form.Close()
        Assert.Equal({"Are you sure to exit?", "Are you sure to exit?"}, Seen)
        Assert.True(Form.IsDisposed)
    End Sub
End Class

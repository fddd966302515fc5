' Runs FormTerminal as the program does, over the ComPort stand-in and the datalogger stand-in,
' each device a pseudo-terminal that socat links under /dev, and answers the form's dialogs.
Public Class FormTerminalTests
    Implements IDisposable

    Private ReadOnly Answers As New Queue(Of String)  ' "Yes", "No", "OK", "Cancel" or a file path.
    Private ReadOnly Seen As New List(Of String)      ' The messages shown, in order.
    Private ReadOnly Devices As New Dictionary(Of String, Process)
    Private WithEvents Answerer As New System.Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
    Private ReadOnly Form As New FormTerminal

    Public Sub New()
        Form.Show()
        Pump(0.5)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        Answerer.Dispose()
        For Each link As String In Devices.Keys.ToArray()
            StopDevice(link)
        Next
    End Sub

    ' Links a device at /dev/ttyUSB<n>: the datalogger stand-in holding log, or one that never answers.
    Private Function StartDevice(ByVal n As Integer, Optional ByVal log As Byte() = Nothing) As String
        Dim link As String = "/dev/ttyUSB" & n, program As String = "sleep 600"
        If log IsNot Nothing Then
            Dim logFile As String = Path.GetTempFileName()
            File.WriteAllBytes(logFile, log)
            program = "mono " & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Datalogger.exe") & " " & logFile
        End If
        Devices(link) = Process.Start("socat", "PTY,link=" & link & ",raw,echo=0 ""EXEC:" & program & """")
        Pump(5, Function() File.Exists(link))
        Pump(5, Function() Form.ComboBoxDeviceName.Items.Contains(link))
        Return link
    End Function

    Private Sub StopDevice(ByVal link As String)
        Devices(link).Kill()
        Devices(link).WaitForExit()
        Devices.Remove(link)
    End Sub

    Private Sub Pump(ByVal seconds As Double, Optional ByVal done As Func(Of Boolean) = Nothing)
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Do While clock.Elapsed.TotalSeconds < seconds AndAlso Not (done IsNot Nothing AndAlso done())
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    Private Sub WaitFor(ByVal message As String, Optional ByVal seconds As Double = 15)
        Pump(seconds, Function() Seen.Contains(message))
        Assert.Contains(message, Seen)
    End Sub

    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ' Answers each open dialog with the next answer: a message box by its button, the save
    ' dialog with a file name or Cancel.
    Private Sub Answerer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Answerer.Tick
        For Each dialog As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If dialog Is Form OrElse Not dialog.Visible OrElse Answers.Count = 0 Then Continue For
            Dim answer As String = Answers.Dequeue()
            Dim message = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If message IsNot Nothing Then Seen.Add(CStr(message.GetValue(dialog)))
            If answer.StartsWith("/") Then
                AllControls(dialog).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = answer
                answer = "Save"
            End If
            AllControls(dialog).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = answer).PerformClick()
        Next
    End Sub

    Private Function Read(ByVal ParamArray answers As String()) As String
        Dim csv As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".csv")
        Array.ForEach(answers, Sub(a) Me.Answers.Enqueue(a.Replace("CSV", csv)))
        Form.btnRead.PerformClick()
        Return csv
    End Function

    <Fact>
    Public Sub Start_ListsThePortsWithTheFirstSelected()
        Dim ports As String() = SerialPort.GetPortNames()
        Array.Sort(ports)
        Assert.Equal(ports, Form.ComboBoxDeviceName.Items.Cast(Of String))
        Assert.Equal(0, Form.ComboBoxDeviceName.SelectedIndex)
        Assert.Equal("Read bytes: 0", Form.ToolStripStatusRead.Text)
        Assert.Equal("Write bytes: 0", Form.ToolStripStatusWrite.Text)
    End Sub

    <Fact>
    Public Sub ByteToAscii_NamesControlBytesAndKeepsLineEnds()
        Assert.Equal("<NUL><STX>A <HT>" & vbCr & vbLf & "<SUB><US>~<DEL>" & ChrW(&H80) & ChrW(&HE9),
            modByteConversions.ByteToAscii({0, 2, 65, 32, 9, 13, 10, 26, 31, 126, 127, &H80, &HE9}))
    End Sub
End Class

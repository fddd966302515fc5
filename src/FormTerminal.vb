Option Explicit On

Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms
Imports System.Threading
Imports Winsoft.ComPort


Partial Public Class FormTerminal


    ''' <summary>
    ''' Values are the raw bit rates and are assigned directly to ComPort.BaudRate.
    ''' </summary>
    Enum Baud
        i110 = 110
        i300 = 300
        i1200 = 1200
        i2400 = 2400
        i4800 = 4800
        i9600 = 9600
        i19200 = 19200
        i38400 = 38400
        i57600 = 57600
        i115200 = 115200
        i230400 = 230400
        i460800 = 460800
        i921600 = 921600
    End Enum

    Private RxText As String
    Private RxByte() As Byte
    Private LastByte As Byte
    Private Path As String
    Dim sb As New System.Text.StringBuilder
    Dim ByteCount As Integer
    Private readCount As Integer   '-- Holds value of # bytes read from Com Port Buffer.
    Private writeCount As Integer  '-- Holds value of # bytes of read command sent to device.
    Private PreviousReadCount As Integer  '-- Holds the value of readCount obtained by the Timeout Timer to compare to Global Declared value of readCount.
    Private ComErr_Break As ULong
    Private ComErr_LptDeviceNotSelected As ULong
    Private ComErr_RxFrame As ULong
    Private ComErr_LptIOError As ULong
    Private ComErr_UnsupportedMode As ULong
    Private ComErr_LptOutOfPaper As ULong
    Private ComErr_RxOverrun As ULong
    Private ComErr_LptTimeOut As ULong
    Private ComErr_RxOverflow As ULong
    Private ComErr_RxParity As ULong
    Private ComErr_TxFull As ULong
    Private RxReceiveErr As ULong

    Private Sub ButtonRead_Click(sender As Object, e As EventArgs) _
        Handles btnRead.Click

        '-- Initialize counts before file selection to avoid setting counts if file selection is aborted.
        sb.Clear()
        readCount = 0
        PreviousReadCount = 0
        writeCount = 0
        ByteCount = 0
        ToolStripStatusRead.Text = "Read bytes: 0"
        ToolStripStatusWrite.Text = "Write bytes: 0"

        Path = GetFilePath() 'Ensure file path is properly set before starting transmission of read command

        ' An empty Path means the dialog was cancelled or failed, so the port is never opened.
        If Path <> "" Then 'Only start trasnmission if Path is properly set

            Try
                ' Opening raises ComPort.Opened, and UpdateInfo then disables Read and Clear until
                ' the port closes.
                ComPort.Active = True
            Catch ex As Exception
                MsgBox("Com Port Not Found", , "ZENRATRA Datalog Retriever")
                Exit Sub
            End Try

            ' Counters start from zero for each run.
            ClearComErrors()
            SetBaudRate(Baud.i9600)
            SendCommand("C0098")
            ' The command goes out at 9600 baud. TimerBaudChange (1500 ms) then moves the port to
            ' 115200 for the rest of the download.
            TimerBaudChange.Enabled = True
            TimerTimeout.Enabled = True
        End If

    End Sub

    Private Sub ButtonClear_Click(sender As Object, e As EventArgs) _
        Handles BtnClear.Click

        sb.Clear()
        readCount = 0
        PreviousReadCount = 0
        writeCount = 0
        ByteCount = 0
        ToolStripStatusRead.Text = "Read bytes: 0"
        ToolStripStatusWrite.Text = "Write bytes: 0"
        Try
            ComPort.Active = True
        Catch ex As Exception
            MsgBox("Com Port Not Found", , "ZENRATRA Datalog Retriever")
            Exit Sub
        End Try
        ClearComErrors()
        ' The reply must arrive within this timer's 500 ms interval, because the tick handler
        ' checks sb only once.
        TimerTimeoutClearDataLog.Enabled = True
        SetBaudRate(Baud.i9600)
        SendCommand("C0003")

    End Sub


    Private Sub ComboBoxDeviceName_SelectedIndexChanged(sender As Object, e As EventArgs) _
    Handles ComboBoxDeviceName.SelectedIndexChanged
        ' The \\.\ device namespace prefix lets Windows open ports numbered COM10 and above, as
        ' well as lower ones.
        ComPort.DeviceName = "\\.\" & ComboBoxDeviceName.Text
    End Sub


    ' Port Opened/Closed
    Private Sub ComPort_Opened(sender As Object, e As EventArgs) _
    Handles ComPort.Opened
        UpdateInfo()
    End Sub

    Private Sub ComPort_Closed(sender As Object, e As EventArgs) _
    Handles ComPort.Closed
        UpdateInfo()
    End Sub

    Private Sub UpdateInfo()
        ' Open button
        Dim Connected As Boolean = ComPort.Active
        If Connected Then
            ButtonOpen.Text = "Close"
        Else
            ButtonOpen.Text = "Open"
        End If
        ' Status.
        btnRead.Enabled = Not Connected
        BtnClear.Enabled = Not Connected

        ComboBoxDeviceName.Enabled = Not Connected

    End Sub

    ' Updates statistics.
    Private Sub AddReadBytes(ByVal value As Integer)
        readCount = readCount + value
        ToolStripStatusRead.Text = "Read bytes: " & readCount.ToString()
    End Sub

    Private Sub AddWriteBytes(ByVal value As Integer)
        writeCount = writeCount + value
        ToolStripStatusWrite.Text = "Write bytes: " & writeCount.ToString()
    End Sub

    Private Sub ComPort_Written(sender As Object, e As ReadWriteEventArgs) _
        Handles ComPort.Written

        AddWriteBytes(e.Value.Length)
    End Sub

    ' Receive events.
    Private Sub ComPort_RxChar(sender As Object, e As EventArgs) _
    Handles ComPort.RxChar

        ' RxChar can fire with only part of the reply buffered, so each event takes whatever is
        ' waiting and appends it to sb. The log is built across many events until the EOF byte
        ' shows up.
        RxByte = ComPort.ReadBytes(ComPort.InputCount)
        'Read bytes to RxByte array

        'Convert to Ascii and add to sb to be added to the file that is saved later once the 0x1A character is received.
        sb.Append(modByteConversions.ByteToAscii(RxByte))

        ' Bytes are counted before the EOF check, so the final chunk is included in the status
        ' total.
        AddReadBytes(RxByte.Length)
        Try
            If RxByte.Length >= 1 Then  'Check for at least 1 byte read.
                ' Only the final byte of each chunk is compared with ComPort.Characters.Eof, which
                ' is set to 0x1A on load and on device arrival.
                LastByte = RxByte(RxByte.Length - 1)       'Load the last byte to LastByte
                If LastByte = ComPort.Characters.Eof Then  'Check if last byte = EOF. (0x1A Hex)

                    TimerTimeout.Enabled = False        'If so then turn off timeout timer, retrieve the data and save to file.
                    Try
                        ' WriteAllText replaces any existing file at Path.
                        System.IO.File.WriteAllText(Path, sb.ToString)
                        ComPort.Active = False
                        MsgBox("File Saved as:  " & Path, , "ZENRATRA Datalog Retriever")
                    Catch ex As Exception
                        ComPort.Active = False
                        MsgBox("Error Writing File:  " & ex.Message, , "ZENRATRA Datalog Retriever")
                    End Try

                End If
            End If
        Catch ex As Exception
            ' Any exception while handling the end of the data is counted as a receive error
            ' rather than propagated out of the event.
            RxReceiveErr += 1
            UpdateErrorDisplay()
        End Try

    End Sub

    ' Change specified baud rate and write number of bytes depending on value.
    Private Sub TimerBaudChange_Tick(sender As Object, e As EventArgs) _
    Handles TimerBaudChange.Tick
        TimerBaudChange.Enabled = False
        SetBaudRate(Baud.i115200)
        ' Clears the port's line error state after the speed change; the ComErr counters are left
        ' as they are.
        ComPort.ClearLineErrors()
        ' Disabling and re-enabling restarts the 3000 ms interval, so the first idle check counts
        ' from the speed switch rather than from the button press.
        TimerTimeout.Enabled = False
        TimerTimeout.Enabled = True
    End Sub

    '-- Timeout Timer routine called every 3 seconds to assess if last value of readCount
    ' is equal to global readCount value, ie. are we still reading bytes or not.
    Private Sub TimerTimeout_Tick(sender As Object, e As EventArgs) _
        Handles TimerTimeout.Tick

        ' If readCount has not moved since the previous tick, no bytes arrived in the last 3000
        ' ms, and the read is treated as stalled.
        If (PreviousReadCount = readCount) Then
            ' The Else branch also closes the port, so a timeout always ends the session.
            TimerTimeout.Enabled = False    '-- Disable timer so MsgBox can pop up.
            If MsgBox("Com Timeout: End of File character not received." & _
                   "  Would you like to save the file anyway?", MsgBoxStyle.YesNo, "ZENRATRA Datalog Retriever") = MsgBoxResult.Yes Then
                Try
                    System.IO.File.WriteAllText(Path, sb.ToString)
                    ComPort.Active = False
                    MsgBox("File Saved as:  " & Path, , "ZENRATRA Datalog Retriever")
                Catch ex As Exception
                    ComPort.Active = False
                    MsgBox("Error Writing File:  " & ex.Message, , "ZENRATRA Datalog Retriever")
                End Try
            Else
                MsgBox("File Not Saved.", , "ZENRATRA Datalog Retriever")
                ComPort.Active = False
            End If
        End If

        ' Updated on every tick, so each comparison covers exactly one interval.
        PreviousReadCount = readCount

    End Sub


    Private Sub TimerTimeoutClearDataLog_Tick(sender As Object, e As EventArgs) _
        Handles TimerTimeoutClearDataLog.Tick

        Dim i As Integer
        TimerTimeoutClearDataLog.Enabled = False
        Dim ActualCmd As String
        ActualCmd = "<STX>C0003" & vbCr
        ' The received text, as converted by modByteConversions.ByteToAscii, must match this
        ' string exactly. Any extra or missing byte is treated as no reply.
        If sb.ToString = ActualCmd Then
            lblClearDataLog.Visible = True
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            ' Lets the label and bar paint before the loop blocks the UI thread for about 30
            ' seconds.
            Application.DoEvents()
            For i = 1 To ProgressBar1.Maximum
                ProgressBar1.Value += 1
                Thread.Sleep(1000)
            Next
            ProgressBar1.Visible = False
            lblClearDataLog.Visible = False
            MsgBox("Data log cleared!", , "ZENRATRA Datalog Retriever")
        Else
            MsgBox("No Reply!  Data log was NOT cleared!", MsgBoxStyle.Critical, "ZENRATRA Datalog Retriever")
        End If

        ComPort.Active = False

    End Sub


    Private Sub SetModemStatus()
        If ComPort.Active Then
            Dim CurrentModemStatus As Winsoft.ComPort.ModemSignalState = ComPort.ModemStatus
        End If
    End Sub

    Private Sub SetBaudRate(ByVal BaudRate As Baud)

        ' Updates baud and stop bits.
        If ComPort.BaudRate <> BaudRate Then
            ComPort.BaudRate = BaudRate
            ComPort.Parity = Winsoft.ComPort.Parity.None
            ComPort.DataBits = Winsoft.ComPort.DataBits.Eight
            ComPort.StopBits = Winsoft.ComPort.StopBits.One

        End If
    End Sub

    Public Sub SendCommand(ByVal Data As String)
        Dim mstream As New MemoryStream
        Dim buffer() As Byte = (New UTF8Encoding).GetBytes(Data)
        Try
            ' Frame is STX (0x02), the UTF-8 bytes of Data, then CR (0x0D). For example, "C0098"
            ' becomes 7 bytes: 02 43 30 30 39 38 0D, and those 7 are added to writeCount by
            ' ComPort_Written.
            mstream.WriteByte(2) ' Aka STX
            mstream.Write(buffer, 0, buffer.Length)
            mstream.WriteByte(13) 'Aka CR
            buffer = mstream.ToArray

            ' Writes data synchronously.
            Try
                ' Write failures are shown in a message box and are not rethrown, so callers
                ' continue as if the command was sent.
                ComPort.WriteBytes(buffer)
            Catch ex As ComException
                System.Windows.Forms.MessageBox.Show(ex.Message, Application.ProductName,
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch ex As Exception

            ' Error.
            MessageBox.Show(ex.Message, Application.ProductName,
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            mstream.Close()
        End Try
    End Sub

    Private Sub ComPort_DeviceArrival(sender As Object, e As DeviceArrivalEventArgs) _
    Handles ComPort.DeviceArrival

        Dim Device As String = ComboBoxDeviceName.Text  'Record current selected device before clearing devices already loaded into dropdown menu
        ComboBoxDeviceName.Items.Clear() 'Clearing the list of all devices
        'ComPort.EnumComDevicesFromRegistry will enumerate all available devices (those connected) - even if previously added to the list.
        ComboBoxDeviceName.Items.AddRange(ComPort.EnumComDevicesFromRegistry) 'Reloading all connected devices

        'Check if previously selected device is included in the current list of devices
        If ComboBoxDeviceName.Items.Contains(Device) Then
            'If so then pick this same one as the one reported in the selected device dropdown menu
            ComboBoxDeviceName.SelectedIndex = ComboBoxDeviceName.Items.IndexOf(Device)
        Else
            'If not then pick the first device and report this one in the selected device dropdown menu
            If ComboBoxDeviceName.Items.Count > 0 Then ComboBoxDeviceName.SelectedIndex = 0
        End If

        'Set the Tallarix device to communicate with if not already set
        ComPort.DeviceName = "\\.\" & ComboBoxDeviceName.Text

        ' The buttons are enabled only when a device is selected, no read is running
        ' (TimerTimeout off) and the port is closed.
        If ComboBoxDeviceName.SelectedIndex >= 0 And TimerTimeout.Enabled = False And Not ComPort.Active Then
            ButtonOpen.Enabled = True
            ButtonConfig.Enabled = True
            btnRead.Enabled = True
            BtnClear.Enabled = True
        Else
            ButtonOpen.Enabled = False
            ButtonConfig.Enabled = False
            btnRead.Enabled = False
            BtnClear.Enabled = False
        End If

        ' Adding zero only refreshes the status text without changing the counts.
        AddReadBytes(0)
        AddWriteBytes(0)

        SetModemStatus()

        ComPort.Characters.Eof = &H1A 'End of file character

    End Sub

    Private Sub ComPort_DeviceRemoved(sender As Object, e As DeviceRemovedEventArgs) _
        Handles ComPort.DeviceRemoved

        ' The port is closed on any removal, even when a different device was unplugged.
        ComPort.Active = False

        Dim Device As String = ComboBoxDeviceName.Text  'Record current selected device before clearing devices already loaded into dropdown menu
        ComboBoxDeviceName.Items.Clear() 'Clearing the list of all devices
        'ComPort.EnumComDevicesFromRegistry will enumerate all available devices (those connected) - even if previously added to the list.
        ComboBoxDeviceName.Items.AddRange(ComPort.EnumComDevicesFromRegistry) 'Reloading all connected devices

        'Check if previously selected device is included in the current list of devices
        If ComboBoxDeviceName.Items.Contains(Device) Then
            'If so then pick this same one as the one reported in the selected device dropdown menu
            ComboBoxDeviceName.SelectedIndex = ComboBoxDeviceName.Items.IndexOf(Device)
        Else
            'If not then pick the first device and report this one in the selected device dropdown menu
            If TimerTimeout.Enabled = True Then
                ' A read was in progress and its device is gone. Leaving the selection empty makes
                ' the check below disable the buttons.
                ComPort.Active = False
                MsgBox("Error:  Com Port in-use by this application was removed!", MsgBoxStyle.Critical)
            Else
                If ComboBoxDeviceName.Items.Count > 0 Then ComboBoxDeviceName.SelectedIndex = 0
            End If
        End If

        If ComboBoxDeviceName.SelectedIndex >= 0 And TimerTimeout.Enabled = False Then
            ButtonOpen.Enabled = True
            ButtonConfig.Enabled = True
            btnRead.Enabled = True
            BtnClear.Enabled = True
        Else
            ButtonOpen.Enabled = False
            ButtonConfig.Enabled = False
            btnRead.Enabled = False
            BtnClear.Enabled = False
        End If

    End Sub

    '  Added to eliminate Exceptions Thrown for No Comm Ports Installed
    Private Sub ComboBoxDeviceName_SelectedValueChanged(sender As Object, e As EventArgs) _
    Handles ComboBoxDeviceName.SelectedValueChanged
        ' SelectedIndex is -1 when the list is empty; the buttons are disabled then, so no command
        ' can target an empty device name.
        If ComboBoxDeviceName.SelectedIndex >= 0 Then
            ButtonOpen.Enabled = True
            ButtonConfig.Enabled = True
            btnRead.Enabled = True
            BtnClear.Enabled = True
            ComPort.DeviceName = "\\.\" & ComboBoxDeviceName.Text
        Else
            ButtonOpen.Enabled = False
            ButtonConfig.Enabled = False
            btnRead.Enabled = False
            BtnClear.Enabled = False
        End If
    End Sub

    Private Sub ClearComErrors()
        ComErr_Break = 0
        ComErr_LptDeviceNotSelected = 0
        ComErr_RxFrame = 0
        ComErr_LptIOError = 0
        ComErr_UnsupportedMode = 0
        ComErr_LptOutOfPaper = 0
        ComErr_RxOverrun = 0
        ComErr_LptTimeOut = 0
        ComErr_RxOverflow = 0
        ComErr_RxParity = 0
        ComErr_TxFull = 0
        RxReceiveErr = 0
        ComPort.ClearLineErrors()
    End Sub

    Private Sub UpdateErrorDisplay()
        lblBreak.Text = ComErr_Break.ToString()
        lblRxFrame.Text = ComErr_RxFrame.ToString()
        lblRxOverrun.Text = ComErr_RxOverrun.ToString()
        lblRxOverflow.Text = ComErr_RxOverflow.ToString()
        lblRxParity.Text = ComErr_RxParity.ToString()
        lblTxFull.Text = ComErr_TxFull.ToString()
    End Sub

    Private Sub ComPort_LineError(ByVal sender As Object, e As LineErrorEventArgs) _
        Handles ComPort.LineError

        ' LineErrors is a set of flags, so one event can increment several counters.
        If CBool(e.LineErrors And LineError.Break) Then
            ComErr_Break += 1
        End If
        If CBool(e.LineErrors And LineError.LptDeviceNotSelected) Then
            ComErr_LptDeviceNotSelected += 1
        End If
        If CBool(e.LineErrors And LineError.RxFrame) Then
            ComErr_RxFrame += 1
        End If
        If CBool(e.LineErrors And LineError.LptIOError) Then
            ComErr_LptIOError += 1
        End If
        If CBool(e.LineErrors And LineError.UnsupportedMode) Then
            ComErr_UnsupportedMode += 1
        End If
        If CBool(e.LineErrors And LineError.LptOutOfPaper) Then
            ComErr_LptOutOfPaper += 1
        End If
        If CBool(e.LineErrors And LineError.RxOverrun) Then
            ComErr_RxOverrun += 1
        End If
        If CBool(e.LineErrors And LineError.LptTimeOut) Then
            ComErr_LptTimeOut += 1
        End If
        If CBool(e.LineErrors And LineError.RxOverflow) Then
            ComErr_RxOverflow += 1
        End If
        If CBool(e.LineErrors And LineError.RxParity) Then
            ComErr_RxParity += 1
        End If
        If CBool(e.LineErrors And LineError.TxFull) Then
            ComErr_TxFull += 1
        End If

        UpdateErrorDisplay()

    End Sub

    Private Function GetFilePath() As String
        Dim Path As String = ""

        Dim SaveFileDlg As New SaveFileDialog
        Dim DefaultFilePath As String
        DefaultFilePath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Tallarix Log Files\"

        Try
            ' The last-used folder is tried first, then the Documents subfolder. If neither
            ' exists, the dialog uses its own default.
            If Directory.Exists(My.Settings.ReportsPath) Then
                SaveFileDlg.InitialDirectory = My.Settings.ReportsPath
            ElseIf Directory.Exists(DefaultFilePath) Then
                SaveFileDlg.InitialDirectory = DefaultFilePath
            End If


            SaveFileDlg.FileName = ""

            SaveFileDlg.Filter = "CSV file (*.csv)|*.csv"

            If SaveFileDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim PathFileName As String = SaveFileDlg.FileName
                ' Pos is the length up to and including the last backslash. For "C:\Logs\a.csv",
                ' Pos is 8 and ReportsPath becomes "C:\Logs\".
                Dim Pos As Integer = PathFileName.LastIndexOf("\") + 1
                My.Settings.ReportsPath = Mid(PathFileName, 1, Pos)
                Path = PathFileName
            End If

        Catch ex As Exception
            MsgBox("Illegal File Path:  " & ex.Message, MsgBoxStyle.Critical, "ZENRATRA Datalog Retriever")
        End Try

        ' Returns "" when the user cancels or an exception occurs.
        GetFilePath = Path

    End Function

    Private Sub FormTerminal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load

        ComboBoxDeviceName.Items.AddRange(ComPort.EnumComDevicesFromRegistry) 'Adds all available devices to the Dropdown menu
        If ComboBoxDeviceName.Items.Count > 0 Then
            ComboBoxDeviceName.SelectedIndex = 0 'If at least one exists in list then report it in the devices dropdown menu
        Else
            'Disabling buttons if no devices exist in the devices dropdown list
            ButtonOpen.Enabled = False
            ButtonConfig.Enabled = False
            btnRead.Enabled = False
            BtnClear.Enabled = False
        End If

        'Set the Tallarix device to communicate with if not already set
        ComPort.DeviceName = "\\.\" & ComboBoxDeviceName.Text

        AddReadBytes(0)
        AddWriteBytes(0)

        SetModemStatus()

        ComPort.Characters.Eof = &H1A 'End of file character

    End Sub


    Private Sub FormTerminal_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles MyBase.Closing

        ' Closing the port here runs before the form disposes the ComPort component.
        If MessageBox.Show("Are you sure to exit?", "Exit", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            ComPort.Active = False
            e.Cancel = False
        Else
            e.Cancel = True
        End If
    End Sub

End Class

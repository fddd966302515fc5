' Stand-in for the commercial Winsoft.ComPort serial-port component, which no registry serves.
' It holds only the members FormTerminal uses. It opens the machine's serial device file itself,
' sets its line with stty, and raises its events on the thread that created it (the form's).

<Flags()> Public Enum LineError
    RxOverflow = &H1
    RxOverrun = &H2
    RxParity = &H4
    RxFrame = &H8
    Break = &H10
    TxFull = &H100
    LptTimeOut = &H200
    LptIOError = &H400
    LptDeviceNotSelected = &H800
    LptOutOfPaper = &H1000
    UnsupportedMode = &H8000
End Enum

Public Enum Parity
    None
End Enum

Public Enum DataBits
    Eight = 8
End Enum

Public Enum StopBits
    One
End Enum

' A device file has no modem lines to read.
Public Enum ModemSignalState
    None
End Enum

' The form's Catch names ComException and imports System.Runtime.InteropServices, so the name
' binds to COMException there. This one derives from it, inside a module so the names don't clash.
Public Module Exceptions
    Public Class ComException
        Inherits System.Runtime.InteropServices.COMException

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class
End Module

Public Class ReadWriteEventArgs
    Inherits EventArgs

    Public ReadOnly Property Value As Byte()

    Public Sub New(ByVal value As Byte())
        Me.Value = value
    End Sub
End Class

Public Class LineErrorEventArgs
    Inherits EventArgs

    Public ReadOnly Property LineErrors As LineError

    Public Sub New(ByVal lineErrors As LineError)
        Me.LineErrors = lineErrors
    End Sub
End Class

Public Class DeviceArrivalEventArgs
    Inherits EventArgs
End Class

Public Class DeviceRemovedEventArgs
    Inherits EventArgs
End Class

Public Class BufferSizes
    Public Property Input As Integer = 4096
End Class

Public Class Characters
    Public Property Eof As Byte = &H1A
End Class

Public Class ComPort
    Inherits Component
    Implements ISupportInitialize

    Public Event Opened As EventHandler
    Public Event Closed As EventHandler
    Public Event RxChar As EventHandler
    Public Event Written As EventHandler(Of ReadWriteEventArgs)
    Public Event LineError As EventHandler(Of LineErrorEventArgs)
    Public Event DeviceArrival As EventHandler(Of DeviceArrivalEventArgs)
    Public Event DeviceRemoved As EventHandler(Of DeviceRemovedEventArgs)

    Public ReadOnly Property BufferSizes As New BufferSizes
    Public ReadOnly Property Characters As New Characters
    Public ReadOnly Property ModemStatus As ModemSignalState = ModemSignalState.None
    Public Property DeviceName As String = ""

    Private _BaudRate As Integer = 9600
    Private _Parity As Parity = Parity.None
    Private _DataBits As DataBits = DataBits.Eight
    Private _StopBits As StopBits = StopBits.One

    Private Device As FileStream
    Private ReadOnly Received As New List(Of Byte)  ' The input buffer, filled by ReadLoop.
    Private Arrived As Boolean                       ' Bytes came since the last RxChar.
    Private Errors As LineError                      ' Line errors not yet raised.
    Private Ports As String()
    Private LastPortCheck As Integer
    Private WithEvents Poll As New System.Windows.Forms.Timer With {.Interval = 20}

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    ' Starts watching the port list and the input buffer on the creating thread.
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        Ports = EnumComDevicesFromRegistry()
        Poll.Enabled = True
    End Sub

    Public Function EnumComDevicesFromRegistry() As String()
        Return SerialPort.GetPortNames()
    End Function

    Public Property Active As Boolean
        Get
            Return Device IsNot Nothing
        End Get
        Set(ByVal value As Boolean)
            If value = Active Then Return
            If value Then
                ' "\\.\" is Windows' device namespace; the device file is the rest of the name.
                Dim opened As New FileStream(DeviceName.Replace("\\.\", ""), FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
                Try
                    ApplySettings(opened.Name)
                Catch
                    opened.Close()
                    Throw
                End Try
                SyncLock Received
                    Received.Clear()
                    Errors = 0
                End SyncLock
                Device = opened
                Dim reader As New Thread(AddressOf ReadLoop) With {.IsBackground = True}
                reader.Start(opened)
                RaiseEvent Opened(Me, EventArgs.Empty)
            Else
                Dim closing As FileStream = Device
                Device = Nothing
                Try
                    closing.Close()
                Catch ex As IOException  ' The device has already gone.
                End Try
                RaiseEvent Closed(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    Public Property BaudRate As Integer
        Get
            Return _BaudRate
        End Get
        Set(ByVal value As Integer)
            _BaudRate = value
            If Active Then ApplySettings(Device.Name)
        End Set
    End Property

    Public Property Parity As Parity
        Get
            Return _Parity
        End Get
        Set(ByVal value As Parity)
            _Parity = value
            If Active Then ApplySettings(Device.Name)
        End Set
    End Property

    Public Property DataBits As DataBits
        Get
            Return _DataBits
        End Get
        Set(ByVal value As DataBits)
            _DataBits = value
            If Active Then ApplySettings(Device.Name)
        End Set
    End Property

    Public Property StopBits As StopBits
        Get
            Return _StopBits
        End Get
        Set(ByVal value As StopBits)
            _StopBits = value
            If Active Then ApplySettings(Device.Name)
        End Set
    End Property

    ' Sets the line; "min 0 time 1" makes a read return after 0.1 s without bytes, so the
    ' reader sees a close in time.
    Private Sub ApplySettings(ByVal path As String)
        Dim stty As Process = Process.Start(New ProcessStartInfo("stty", String.Format(
            "-F {0} {1} cs{2} {3}parenb {4}cstopb raw -echo min 0 time 1", path, _BaudRate,
            CInt(_DataBits), If(_Parity = Parity.None, "-", ""), If(_StopBits = StopBits.One, "-", ""))) With {.UseShellExecute = False})
        stty.WaitForExit()
        If stty.ExitCode <> 0 Then Throw New ComException("Cannot set the line of " & path, Nothing)
    End Sub

    Public Sub WriteBytes(ByVal data As Byte())
        Try
            Device.Write(data, 0, data.Length)
            Device.Flush()
        Catch ex As Exception
            Throw New ComException("Write failed: " & ex.Message, ex)
        End Try
        RaiseEvent Written(Me, New ReadWriteEventArgs(data))
    End Sub

    Public ReadOnly Property InputCount As Integer
        Get
            SyncLock Received
                Return Received.Count
            End SyncLock
        End Get
    End Property

    Public Function ReadBytes(ByVal count As Integer) As Byte()
        SyncLock Received
            count = Math.Min(count, Received.Count)
            Dim bytes As Byte() = Received.GetRange(0, count).ToArray()
            Received.RemoveRange(0, count)
            Return bytes
        End SyncLock
    End Function

    Public Sub ClearLineErrors()
        SyncLock Received
            Errors = 0
        End SyncLock
    End Sub

    ' Fills the input buffer until the port closes or the device goes; bytes that find it full
    ' are lost, as in a driver's buffer.
    Private Sub ReadLoop(ByVal state As Object)
        Dim opened As FileStream = CType(state, FileStream)
        Dim chunk(4095) As Byte
        Try
            Do While Device Is opened
                Dim n As Integer = opened.Read(chunk, 0, chunk.Length)
                If n = 0 Then Thread.Sleep(10)
                SyncLock Received
                    Dim room As Integer = Math.Min(n, BufferSizes.Input - Received.Count)
                    Received.AddRange(chunk.Take(room))
                    If room < n Then Errors = Errors Or Global.Winsoft.ComPort.LineError.RxOverflow
                    If room > 0 Then Arrived = True
                End SyncLock
            Loop
        Catch ex As Exception  ' Closed, or the device vanished.
        End Try
    End Sub

    Private Sub Poll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Poll.Tick
        Dim lineErrors As LineError, rx As Boolean
        SyncLock Received
            lineErrors = Errors
            rx = Arrived
            Errors = 0
            Arrived = False
        End SyncLock
        If lineErrors <> 0 Then RaiseEvent LineError(Me, New LineErrorEventArgs(lineErrors))
        If rx Then RaiseEvent RxChar(Me, EventArgs.Empty)

        If Environment.TickCount - LastPortCheck < 1000 Then Return
        LastPortCheck = Environment.TickCount
        Dim now As String() = EnumComDevicesFromRegistry()
        Dim added As Boolean = now.Except(Ports).Any(), removed As Boolean = Ports.Except(now).Any()
        Ports = now
        If added Then RaiseEvent DeviceArrival(Me, New DeviceArrivalEventArgs())
        If removed Then RaiseEvent DeviceRemoved(Me, New DeviceRemovedEventArgs())
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            Poll.Dispose()
            Active = False
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class

' Stand-in for the datalogger, the device at the other end of the serial line. It plays the
' logger's side of the protocol on its standard input and output, which socat links to a
' pseudo-terminal: Datalogger.exe LOGFILE
'   STX "C0098" CR  sends the log loaded from LOGFILE, then EOF (0x1A), 2 s after the frame,
'                   paced at 115200 baud;
'   STX "C0003" CR  echoes the frame at once and empties the log.
' Any other frame is ignored.
Module Datalogger

    Private Const BytesPerSecond As Integer = 11520  ' 115200 baud, 10 bits a byte.
    Private Const ChunkSize As Integer = 64

    Sub Main(ByVal args As String())
        Dim log As Byte() = File.ReadAllBytes(args(0))
        Dim input As Stream = Console.OpenStandardInput()
        Dim output As Stream = Console.OpenStandardOutput()
        Dim frame As New List(Of Byte)
        Do
            Dim b As Integer = input.ReadByte()
            If b < 0 Then Exit Do
            If b = 2 Then frame.Clear()
            frame.Add(CByte(b))
            If b <> 13 Then Continue Do
            Select Case Text.Encoding.ASCII.GetString(frame.ToArray())
                Case ChrW(2) & "C0098" & vbCr
                    Thread.Sleep(2000)
                    Send(output, log.Concat({CByte(&H1A)}).ToArray())
                Case ChrW(2) & "C0003" & vbCr
                    Send(output, frame.ToArray())
                    log = {}
            End Select
            frame.Clear()
        Loop
    End Sub

    ' Writes the bytes in small chunks, each when the line's rate lets it go.
    Private Sub Send(ByVal output As Stream, ByVal bytes As Byte())
        Dim clock As Stopwatch = Stopwatch.StartNew()
        For sent As Integer = 0 To bytes.Length - 1 Step ChunkSize
            Dim due As Long = CLng(sent) * 1000 \ BytesPerSecond
            If due > clock.ElapsedMilliseconds Then Thread.Sleep(CInt(due - clock.ElapsedMilliseconds))
            output.Write(bytes, sent, Math.Min(ChunkSize, bytes.Length - sent))
            output.Flush()
        Next
    End Sub

End Module

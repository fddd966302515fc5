Module modByteConversions

    ' ASCII mnemonics of the control bytes 0x00 to 0x1F.
    Private ReadOnly Mnemonics() As String = {"NUL", "SOH", "STX", "ETX", "EOT", "ENQ", "ACK", "BEL",
        "BS", "HT", "LF", "VT", "FF", "CR", "SO", "SI", "DLE", "DC1", "DC2", "DC3", "DC4", "NAK",
        "SYN", "ETB", "CAN", "EM", "SUB", "ESC", "FS", "GS", "RS", "US"}

    ' Printable ASCII, CR and LF stay as they are; other control bytes become "<mnemonic>", and
    ' bytes from 0x80 up become the character of that code.
    Public Function ByteToAscii(ByVal Bytes() As Byte) As String
        Dim sb As New System.Text.StringBuilder
        For Each b As Byte In Bytes
            If b = &H7F Then
                sb.Append("<DEL>")
            ElseIf b < &H20 And b <> 10 And b <> 13 Then
                sb.Append("<" & Mnemonics(b) & ">")
            Else
                sb.Append(ChrW(b))
            End If
        Next
        ByteToAscii = sb.ToString
    End Function

End Module

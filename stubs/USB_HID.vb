' Stand-in for the module's USB HID link: carries the request and reply frames over the pty "USB"
' in the working folder (made by stubs/serve.sh; HFW runs with LD_PRELOAD=ptyshim.so).
Public Class USB_HID
    Private Shared Port As IO.Ports.SerialPort

    ' Sends one request; 0 when the link can't be opened or written.
    Public Shared Function WriteReport(ByVal Data() As Byte) As Integer
        Try
            If Port Is Nothing Then
                Port = New IO.Ports.SerialPort("USB")
                Port.Open()
            End If
            Port.DiscardInBuffer()
            Port.Write(Data, 0, Data.Length)
            Return Data.Length
        Catch ex As Exception
            If Port IsNot Nothing Then Port.Dispose()
            Port = Nothing
            Return 0
        End Try
    End Function

    ' True once the whole reply (Data.Length bytes) has come, copied into Data; never waits.
    Public Shared Function ReadReport(ByVal Data() As Byte) As Boolean
        If Port Is Nothing OrElse Port.BytesToRead < Data.Length Then Return False
        Port.Read(Data, 0, Data.Length)
        Return True
    End Function
End Class

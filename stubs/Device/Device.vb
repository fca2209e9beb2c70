' Stand-in for the heater controller module: a Modbus RTU slave serving the serial link and the
' USB link on two pseudo-terminals, with one register/coil memory for both.
' Usage: mono Device.exe DATAFILE SERIALPTY USBPTY
' Data file: "R addr v1 v2 ..." sets registers addr, addr+1, ...; "C addr b1 b2 ..." sets coils
' (0/1); numbers decimal or &Hxx; text after # is a comment.
Module Device
    Dim Reg(65535) As UShort
    Dim Coil(65535) As Boolean
    Dim Store As New Dictionary(Of UInteger, Byte) ' picture bytes by 32-bit address
    Dim Mem As New Object

    Sub Main(ByVal args() As String)
        For Each line As String In File.ReadAllLines(args(0))
            Dim f() As String = line.Split("#"c)(0).Split(New Char() {" "c, vbTab(0)}, StringSplitOptions.RemoveEmptyEntries)
            For k As Integer = 2 To f.Length - 1
                Dim a As Integer = (CInt(f(1)) + k - 2) And &HFFFF
                If f(0) = "R" Then Reg(a) = CUShort(f(k)) Else If f(0) = "C" Then Coil(a) = CInt(f(k)) <> 0
            Next
        Next
        Dim usb As New Thread(Sub() Serve(args(2), False))
        usb.IsBackground = True
        usb.Start()
        Serve(args(1), True)
    End Sub

    ' Reads frames from the pty; on the serial link only address 1 and 0 are answered, on the USB
    ' link any address, echoed.
    Sub Serve(ByVal path As String, ByVal serial As Boolean)
        Dim rd As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Dim wr As New FileStream(path, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Dim buf As New List(Of Byte), b(511) As Byte, last As Date = Now
        Do
            Dim n As Integer = rd.Read(b, 0, b.Length)
            If n <= 0 Then Thread.Sleep(100) : Continue Do
            If (Now - last).TotalMilliseconds > 100 Then buf.Clear() ' a gap starts a new frame
            last = Now
            For k As Integer = 0 To n - 1 : buf.Add(b(k)) : Next
            Do While buf.Count >= 2
                Dim need As Integer = FrameLen(buf)
                If need = 0 Then buf.RemoveAt(0) : Continue Do
                If buf.Count < need Then Exit Do
                Dim req() As Byte = buf.GetRange(0, need).ToArray()
                If Crc(req, need - 2) <> req(need - 2) + (CInt(req(need - 1)) << 8) Then buf.RemoveAt(0) : Continue Do
                buf.RemoveRange(0, need)
                If serial And req(0) <> 1 And req(0) <> 0 Then Continue Do
                Dim ans() As Byte
                SyncLock Mem
                    ans = Answer(req, IIf(serial, "COM1", "USB"))
                End SyncLock
                If ans IsNot Nothing Then wr.Write(ans, 0, ans.Length) : wr.Flush()
            Loop
        Loop
    End Sub

    ' Request length by function code: 7 means "wait for the byte count" of function 10.
    Function FrameLen(ByVal buf As List(Of Byte)) As Integer
        Select Case buf(1)
            Case 1, 3, 5, 6, 12 : Return 8
            Case 9 : Return 10
            Case 10 : If buf.Count < 7 Then Return 7 Else Return 9 + buf(6)
        End Select
        Return 0
    End Function

    Function Answer(ByVal q() As Byte, ByVal link As String) As Byte()
        Dim a As Integer = (CInt(q(2)) << 8) + q(3), v As Integer = (CInt(q(4)) << 8) + q(5)
        Dim r As New List(Of Byte)(New Byte() {q(0), q(1)})
        Select Case q(1)
            Case 1
                Console.WriteLine("{0} fun 1 read coils {1} count {2}", link, a, v)
                r.Add(CByte((v + 7) \ 8 And &HFF))
                For k As Integer = 0 To (v + 7) \ 8 - 1
                    Dim x As Integer = 0
                    For bit As Integer = 0 To 7
                        If k * 8 + bit < v AndAlso Coil((a + k * 8 + bit) And &HFFFF) Then x = x Or (1 << bit)
                    Next
                    r.Add(CByte(x))
                Next
            Case 3
                Console.WriteLine("{0} fun 3 read registers {1} count {2}", link, a, v)
                r.Add(CByte(v * 2 And &HFF))
                For k As Integer = 0 To v - 1
                    r.Add(CByte(Reg((a + k) And &HFFFF) >> 8)) : r.Add(CByte(Reg((a + k) And &HFFFF) And &HFF))
                Next
            Case 5
                Console.WriteLine("{0} fun 5 write coil {1} value {2:X4}", link, a, v)
                Coil(a) = (v = &HFF00)
                r.AddRange(New Byte() {q(2), q(3), q(4), q(5)})
            Case 6
                Console.WriteLine("{0} fun 6 write register {1} value {2}", link, a, v)
                Reg(a) = CUShort(v)
                r.AddRange(New Byte() {q(2), q(3), q(4), q(5)})
            Case 12
                If a <> &HFF Then Return Nothing
                Console.WriteLine("{0} fun 12 clear event log", link)
                Reg(10000) = 0 : Reg(10001) = 0
                r.AddRange(New Byte() {q(2), q(3), q(4), q(5)})
            Case 9
                Console.WriteLine("{0} fun 9 picture address {1:X8} count {2}", link, Addr32(q), (CInt(q(6)) << 8) + q(7))
                r.AddRange(New Byte() {q(2), q(3), q(4), q(5), q(6), q(7)})
            Case 10
                Dim p As UInteger = Addr32(q)
                Console.WriteLine("{0} fun 10 picture data address {1:X8} bytes {2}", link, p, q(6))
                r.AddRange(New Byte() {q(2), q(3), q(4), q(5), q(6)})
                For k As Integer = 0 To q(6) - 1
                    Store(p + CUInt(k)) = q(7 + k)
                    For Each c As Char In Store(p + CUInt(k)).ToString("X2") : r.Add(CByte(AscW(c))) : Next
                Next
        End Select
        Dim crcv As Integer = Crc(r.ToArray(), r.Count)
        r.Add(CByte(crcv And &HFF)) : r.Add(CByte(crcv >> 8))
        Return r.ToArray()
    End Function

    Function Addr32(ByVal q() As Byte) As UInteger
        Return (CUInt(q(2)) << 24) Or (CUInt(q(3)) << 16) Or (CUInt(q(4)) << 8) Or q(5)
    End Function

    ' Modbus CRC-16 (reflected polynomial &HA001, start &HFFFF) of the first n bytes.
    Function Crc(ByVal d() As Byte, ByVal n As Integer) As Integer
        Dim c As Integer = &HFFFF
        For k As Integer = 0 To n - 1
            c = c Xor d(k)
            For bit As Integer = 0 To 7
                c = IIf((c And 1) = 1, (c >> 1) Xor &HA001, c >> 1)
            Next
        Next
        Return c
    End Function
End Module

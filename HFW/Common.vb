' Drives a serial or USB HID link to a controller using Modbus-RTU-style frames, and turns the
' replies into application state and display text. OpenCom chooses the transport from
' InitValue(2). ReadWriteData builds each request and appends a CRC that Calc_CRC and ShiftR
' compute in the shared CRCH/CRCL bytes. It then waits up to one second on the Tmr_Rxd timeout,
' checks the reply CRC and unpacks registers into the shared InData array, which ReadModConfig,
' ReadModuleInfo and ReadEventlog then read. Com_Hold is set for the length of a transfer, while
' ComData_Err and Com_Err record the last transfer failure and port failure. The remaining code
' covers bit tests for LED and switch pictures, duration text, language-dependent strings,
' settings persistence and a size-capped log.
Imports System.Threading
Imports System.Math
Imports SmartGen
Imports System.Xml
Imports System.IO
Imports SmartGen.Common

Module Common
    ''' <summary>
    ''' debugFlag gates normal debugPrint output. debugLogFile also decides whether the log paths
    ''' are built. debugException sends messages flagged as exceptions to Error.txt.
    ''' </summary>
    Public debugFlag As Boolean = True
    Public debugLogFile As Boolean = True
    Public debugException As Boolean = True


    ''' <summary>
    ''' One-shot receive timeout. A Windows Forms timer raises Tick only while messages are being
    ''' pumped, which is why every wait loop calls Application.DoEvents.
    ''' </summary>
    Public WithEvents Tmr_Rxd As New System.Windows.Forms.Timer
    ''' <summary>
    ''' InitValue(2) holds either "USB" or a serial port name. An already-open port with the same
    ''' name is reused. If the port is closed and its last open failed under the same name, the call
    ''' returns False at once without another attempt, until Com_Err is cleared or the name changes.
    ''' </summary>
    Public Function OpenCom(Optional ByVal debug As String = "") As Boolean
        '调试可能因为现场干扰造成串口不正常，这里加入查错程序
        debugPrint("OpenCom() " & debug & "@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@", False)
        On Error GoTo OpenComError


        ' USB mode only closes the serial port and sets USB_Com; the HID device is not opened
        ' here.
        If InitValue(2) = "USB" Then
            If COM.IsOpen Then COM.Close()
            USB_Com = True
        Else
            USB_Com = False
            If COM.IsOpen Then
                If COM.PortName <> InitValue(2) Then
                    COM.Close()
                Else
                    Com_Err = False
                    Return True
                End If
            Else
                ' Com_Err stays set after a failed open, so this stops repeated error boxes for
                ' the same port.
                If Com_Err And COM.PortName = InitValue(2) Then Return False
            End If

            ' StopBits is forced to 1 on each open, replacing the value ReadInitValue loaded;
            ' SaveConfig will then store 1.
            StopBits = 1
            COM.StopBits = StopBits
            COM.PortName = InitValue(2)
            COM.Open()
        End If
        Com_Err = False
        Return True
' Any error while closing or opening lands here. The port is closed, the error text is shown, and
' Com_Err makes later calls for the same port fail fast.
OpenComError:
        COM.Close()
        MsgBox(Err.Description, vbExclamation + vbOKOnly, Info(ParaSet.info_Text.提示))
        Com_Err = True
        Return False
    End Function

    ''' <summary>
    ''' Reinterprets the 16-bit pattern as signed: 0x7FFF stays 32767, while 0xFFFF becomes 65535 -
    ''' 65536 = -1.
    ''' </summary>
    Public Function Cint16(ByVal Data As UInt16) As Int16
        If Data < &H8000 Then
            Return CInt(Data)
        End If
        Return CInt(Data) - &H10000
    End Function
    ''' <summary>
    ''' Inverse of Cint16: -1 becomes 65536 - 1 = 65535, and non-negative values pass through
    ''' unchanged.
    ''' </summary>
    Public Function Cuint16(ByVal Data As Int16) As UInt16
        If Data < 0 Then
            Return &H10000 + Data
        End If
        Return Data
    End Function

    ''' <summary>
    ''' Reads the configuration register blocks into InData. Each start address used here matches a
    ''' case in ReadWriteData's offset table, so while a ComCmd config flag is set each block lands
    ''' at its own offset in InData instead of at index 0. showBar drives the main progress bar, and
    ''' NowWrite selects lower bar values on the BQ3H path.
    ''' </summary>
    Public Function ReadModConfig(Optional ByVal showBar As Boolean = True, Optional ByVal NowWrite As Boolean = False) As Boolean
        ReadModConfig = False
        If Not OpenCom() Then Exit Function
        If ContrMonitorName = "BQ3H" Then
            If showBar Then FrmMain.ToolStripProgressBar1.Value = IIf(NowWrite, 10, 80)
            If ReadWriteData(ModAddr, &H3, HAT560_RConfig_InitAddr, 51) Then
                If showBar Then FrmMain.ToolStripProgressBar1.Value = IIf(NowWrite, 20, 90)
                ' The result of the second BQ3H block does not affect the return value; True is
                ' returned once the first 51-register read succeeds.
                If ReadWriteData(ModAddr, &H3, HAT560_RConfig_InitAddr + HAT560_WConfig_Addr2, 4) Then
                    If showBar Then FrmMain.ToolStripProgressBar1.Value = IIf(NowWrite, 30, 90)
                End If
                ReadModConfig = True
            End If
            Exit Function
        End If
        If showBar Then FrmMain.ToolStripProgressBar1.Value = 20
        ' Four reads run in order, at 1000 (&H3E8), 1100, 1500 and 1600. The first failure stops
        ' the sequence and returns False, leaving the earlier blocks already in InData.
        If ReadWriteData(ModAddr, &H3, &H3E8, 12) Then
            If showBar Then FrmMain.ToolStripProgressBar1.Value = 40
        Else
            ReadModConfig = False
            Exit Function
        End If
        If ReadWriteData(ModAddr, &H3, 1100, 23) Then
            If showBar Then FrmMain.ToolStripProgressBar1.Value = 70
        Else
            ReadModConfig = False
            Exit Function
        End If
        If ReadWriteData(ModAddr, &H3, 1500, 2) Then
            If showBar Then FrmMain.ToolStripProgressBar1.Value = 85
        Else
            ReadModConfig = False
            Exit Function
        End If
        If ReadWriteData(ModAddr, &H3, 1600, 4) Then
            If showBar Then FrmMain.ToolStripProgressBar1.Value = 95
        Else
            ReadModConfig = False
            Exit Function
        End If
        ReadModConfig = True
    End Function

    ''' <summary>
    ''' Sends one request frame the way ReadWriteData does, but without chunking, without a reply
    ''' CRC check and without storing anything in InData. The reply is read into a local buffer and
    ''' dropped. The function returns True once the send succeeded and the wait ended, whether the
    ''' reply arrived or the one-second timer fired.
    ''' </summary>
    Public Function ReadWriteDataNoVerify(ByVal Addr As Byte, ByVal FunNum As Byte, ByVal StartAddr As UInt16, ByVal DataLeng As UInt16, Optional ByVal ByteNum As UInt16 = 0) As Boolean
        Dim DataB() As Byte
        Dim n, DataN, DataNum, Max_Reg_Num, ChangeLeng As UInt16
        Dim i As UInt16 = 0
        n = 0
        ReadWriteDataNoVerify = False
        Dim validNum As Byte = 3
        Dim ContinueNum As Byte = 3
        Dim returnbyte As UInt16 = 0
        On Error GoTo ComError

        Com_Hold = True
        ' USB frames carry a rolling number from 1 to 255 in the address byte instead of Addr. USB
        ' also allows at most 93 registers per read, against 120 on serial.
        If USB_Com Then
            Max_Reg_Num = 93
            If YzCode = 255 Then YzCode = 0
            YzCode += 1
            Addr = YzCode
        Else
            Max_Reg_Num = 120
        End If
        ' Only function 3 is capped; here any excess beyond the cap is simply not requested.
        If DataLeng > Max_Reg_Num And FunNum = 3 Then
            DataN = Max_Reg_Num
        Else
            DataN = DataLeng
        End If

        ReadWriteDataNoVerify = False

        If Com_Err Then GoTo ComError

        ' Expected reply length when the caller gives none; the layout is the same as in
        ' ReadWriteData. Any function code not listed leaves ByteNum at 0, so nothing is awaited.
        If ByteNum = 0 Then
            If FunNum = 3 Or FunNum = 11 Or FunNum = 4 Then
                ByteNum = DataN * 2 + 5
                n = ByteNum - 5
                ContinueNum = 3
            ElseIf FunNum = 1 Then
                ByteNum = IIf((DataN Mod 8) = 0, DataN \ 8, DataN \ 8 + 1) + 5
                n = ByteNum - 5
                ContinueNum = 3
            ElseIf FunNum = 5 Then
                ByteNum = 8
                n = ByteNum - 6
                ContinueNum = 4
            ElseIf FunNum = 6 Then
                ByteNum = 8
                n = ByteNum - 6
                ContinueNum = 3
            End If
        Else
            If FunNum = &HC Then
                n = ByteNum - 5
                ContinueNum = 3
            Else
                n = ByteNum - 5
                ContinueNum = 3
            End If
        End If

        '串口通信命令===================================
        ReDim DataB(7)
        DataB(0) = Addr
        DataB(1) = FunNum
        DataB(2) = StartAddr >> 8
        DataB(3) = StartAddr And &HFF
        DataB(4) = DataN >> 8
        DataB(5) = DataN And &HFF

        ' The CRC registers are shared module state and must be reset to FF FF before the first
        ' Calc_CRC call; the result is stored low byte first.
        CRCH = &HFF
        CRCL = &HFF
        Calc_CRC(DataB(0))
        Calc_CRC(DataB(1))
        Calc_CRC(DataB(2))
        Calc_CRC(DataB(3))
        Calc_CRC(DataB(4))
        Calc_CRC(DataB(5))
        DataB(6) = CRCL
        DataB(7) = CRCH
        debugPrint(String.Concat(Format(Now(), "yyyy-MM-dd HH:mm:ss.fff"), "ReadWriteData", IIf(USB_Com, "USB", "COM"), "发送数据", vbTab, ByteArray2HexString(DataB)))

        If USB_Com Then
            If USB_HID.WriteReport(DataB) = 0 Then

                GoTo ComError
            End If
        Else
            COM.WriteTimeout = 1000
            COM.ReadTimeout = 1000
            COM.DiscardOutBuffer()
            COM.DiscardInBuffer()
            COM.Write(DataB, 0, 8)
        End If

        ' With no expected length the call ends here, returning False after sending.
        If ByteNum = 0 Then Exit Function
        ReDim Preserve DataB(ByteNum - 1)
        Tmr_Rxd_Flag = False
        Tmr_Rxd.Interval = 1000
        Tmr_Rxd.Enabled = True
        If USB_Com Then
            Do While Tmr_Rxd_Flag = False
                If USB_HID.ReadReport(DataB) Then Exit Do
                Application.DoEvents()
            Loop
            Tmr_Rxd.Enabled = False
        Else
            ' The serial wait ends only when exactly ByteNum bytes are buffered or the timer
            ' fires; the Read that follows is still bounded by ReadTimeout.
            Do While Tmr_Rxd_Flag = False
                If COM.BytesToRead = ByteNum Then Exit Do
                Application.DoEvents()
            Loop
            Tmr_Rxd.Enabled = False
            COM.Read(DataB, 0, ByteNum)
            COM.DiscardInBuffer()
        End If
        Com_Hold = False
        Return True
' Reached both by errors and by GoTo. ComData_Err mirrors the result and Com_Hold is released.
ComError:
        If Not ReadWriteDataNoVerify Then
            ComData_Err = True
        Else
            ComData_Err = False
        End If
        Com_Hold = False
    End Function
    ''' <summary>
    ''' Sends a read or write request and, for reads, copies the big-endian registers of the reply
    ''' into InData. Requests larger than the per-frame cap are split. For example, reading 200
    ''' registers with function 3 over serial sends 120 at StartAddr into InData(offset+0..119),
    ''' then 80 at StartAddr+120 into InData(offset+120..199). Returns True only if each chunk's
    ''' reply passed its CRC check, and sets ComData_Err to the opposite.
    ''' </summary>
    Public Function ReadWriteData(ByVal Addr As Byte, ByVal FunNum As Byte, ByVal StartAddr As UInt16, ByVal DataLeng As UInt16, Optional ByVal ByteNum As UInt16 = 0) As Boolean
        debugPrint("#############880 波特率" & COM.BaudRate, False)
        debugPrint(Format(Now(), "yyyy-MM-dd HH:mm:ss.fff") & "ReadWriteData功能码" & FunNum & "停止位" & COM.StopBits & "起始地址" & vbTab & StartAddr & "长度" & DataLeng, False)
        Dim DataB() As Byte
        Dim n, DataN, DataNum, Max_Reg_Num, ChangeLeng As UInt16
        Dim validNum As Byte = 3
        Dim ContinueNum As Byte = 3
        Dim returnbyte As UInt16 = 0

        Dim j As UInt16
        Dim i As UInt16 = 0
        n = 0

        On Error GoTo ComError

        ' Com_Hold stays True until the ComError block below, marking a transfer in progress.
        Com_Hold = True

        Do '小于接收长度继续读485
            If USB_Com Then
                Max_Reg_Num = 93
                If YzCode = 255 Then YzCode = 0
                ' On USB the address byte becomes a rolling number from 1 to 255 instead of Addr.
                ' It advances once per chunk; a retry jumps to Retry below and reuses the same
                ' number.
                YzCode += 1
                Addr = YzCode
            Else
                Max_Reg_Num = 120
            End If

            ' Only function 3 is split; every other code sends its full length in one frame.
            If DataLeng > Max_Reg_Num And FunNum = 3 Then
                DataN = Max_Reg_Num
            Else
                DataN = DataLeng
            End If

' Retry re-enters here, after the address byte and chunk length are set, so a retry resends the
' same chunk with the same address byte.
Retry:      ReadWriteData = False

            If Com_Err Then GoTo ComError

            ' ByteNum is the expected reply size, n the number of data bytes to copy, and
            ' ContinueNum the index of the first data byte. For functions 3, 4 and 11 the reply is
            ' address, function, byte count, data and two CRC bytes, so 12 registers give 12*2+5 =
            ' 29 bytes, n = 24, with data starting at index 3. Function 1 packs bits: 10 bits give
            ' (10\8+1)+5 = 7 bytes. Functions 5 and 6 expect an 8-byte echo with n = 2.
            If ByteNum = 0 Then
                If FunNum = 3 Or FunNum = 11 Or FunNum = 4 Then
                    ByteNum = DataN * 2 + 5
                    n = ByteNum - 5
                    ContinueNum = 3
                ElseIf FunNum = 1 Then
                    ByteNum = IIf((DataN Mod 8) = 0, DataN \ 8, DataN \ 8 + 1) + 5
                    n = ByteNum - 5
                    ContinueNum = 3
                ElseIf FunNum = 5 Then
                    ByteNum = 8
                    n = ByteNum - 6
                    ContinueNum = 4
                ElseIf FunNum = 6 Then
                    ByteNum = 8
                    n = ByteNum - 6
                    ContinueNum = 3
                End If
            Else
                ' A caller-supplied ByteNum applies to the first chunk only, because the loop
                ' resets it to 0 before the next chunk.
                If FunNum = &HC Then
                    n = ByteNum - 5
                    ContinueNum = 3
                Else
                    n = ByteNum - 5
                    ContinueNum = 3
                End If
            End If

            '串口通信命令===================================
            ReDim DataB(7)
            DataB(0) = Addr
            DataB(1) = FunNum
            ' i is the register offset of the current chunk, so later chunks ask for StartAddr
            ' plus the number of registers already read.
            DataB(2) = (StartAddr + i) >> 8
            DataB(3) = (StartAddr + i) And &HFF
            DataB(4) = DataN >> 8
            DataB(5) = DataN And &HFF

            CRCH = &HFF
            CRCL = &HFF
            Calc_CRC(DataB(0))
            Calc_CRC(DataB(1))
            Calc_CRC(DataB(2))
            Calc_CRC(DataB(3))
            Calc_CRC(DataB(4))
            Calc_CRC(DataB(5))
            DataB(6) = CRCL
            DataB(7) = CRCH
            debugPrint(String.Concat(Format(Now(), "yyyy-MM-dd HH:mm:ss.fff"), "ReadWriteData", IIf(USB_Com, "USB", "COM"), "发送数据", vbTab, ByteArray2HexString(DataB)))

            If USB_Com Then
                If USB_HID.WriteReport(DataB) = 0 Then

                    GoTo ComError
                End If
            Else
                COM.WriteTimeout = 1000
                COM.ReadTimeout = 1000
                COM.DiscardOutBuffer()
                COM.DiscardInBuffer()
                COM.Write(DataB, 0, 8)
            End If

            If ByteNum = 0 Then Exit Function
            ' ReDim without Preserve gives a zeroed buffer, so a short reply leaves trailing zeros
            ' rather than the request bytes.
            ReDim DataB(ByteNum - 1)
            Tmr_Rxd_Flag = False
            Tmr_Rxd.Interval = 1000
            Tmr_Rxd.Enabled = True
            If USB_Com Then
                Do While Tmr_Rxd_Flag = False
                    If USB_HID.ReadReport(DataB) Then Exit Do
                    Application.DoEvents()
                Loop
                Tmr_Rxd.Enabled = False
            Else
                Do While Tmr_Rxd_Flag = False
                    If COM.BytesToRead = ByteNum Then Exit Do
                    Application.DoEvents()
                Loop
                Tmr_Rxd.Enabled = False
                COM.Read(DataB, 0, ByteNum)
                COM.DiscardInBuffer()
            End If
            debugPrint(String.Concat(Format(Now(), "yyyy-MM-dd HH:mm:ss.fff"), "ReadWriteData收到数据" & vbTab & ByteArray2HexString(DataB)))

            ' The CRC runs over all but the last two bytes and is compared with those two, low
            ' byte first.
            CRCH = &HFF
            CRCL = &HFF
            For j = 0 To ByteNum - 3
                Calc_CRC(DataB(j))
                Application.DoEvents()
            Next

            ' InData is kept at least 55 entries long, and it grows further below when a block
            ' writes past its end.
            If InData Is Nothing OrElse InData.Length < 55 Then ReDim Preserve InData(54)
            ' While a config command is active, each block is written at an offset chosen by its
            ' start address, so the blocks read by ReadModConfig sit side by side in InData. Any
            ' other transfer writes from index 0.
            If ComCmd.RConfig Or ComCmd.RModeConfig Or ComCmd.WConfig Then
                Select Case StartAddr
                    Case HAT560_RConfig_InitAddr
                        ChangeLeng = 0
                    Case HAT560_RConfig_InitAddr + HAT560_WConfig_Addr2
                        ChangeLeng = 51
                    Case 1000
                        ChangeLeng = PY_Timers
                    Case 1100
                        ChangeLeng = PY_System
                    Case 1500
                        ChangeLeng = PY_Output
                    Case 1600
                        ChangeLeng = PY_Module
                End Select
            Else
                ChangeLeng = 0
            End If

            ' Holds the reply's function byte in the high half and the next byte in the low half.
            ' It is set before the CRC check, so it reflects invalid replies too.
            Return_FunNum = ((CUShort(DataB(1)) << 8) + DataB(2))

            If DataB(ByteNum - 2) = CRCL And DataB(ByteNum - 1) = CRCH Then  'CRC验证正确
                ' Each register is two bytes, high byte first: bytes 13 94 hex become 0x1394 =
                ' 5012, stored at index ChangeLeng + j\2 + i.
                For j = 0 To n - 1 Step 2  '因为一个寄存器占用2个字节所以循环加2
                    If ChangeLeng + j \ 2 + i > InData.GetLength(0) - 1 Then
                        ReDim Preserve InData(ChangeLeng + j \ 2 + i)
                    End If
                    InData(ChangeLeng + j \ 2 + i) = DataB(j + ContinueNum)
                    InData(ChangeLeng + j \ 2 + i) = (InData(ChangeLeng + j \ 2 + i) << 8) + DataB(j + ContinueNum + 1)
                Next
                ReadWriteData = True
            End If
            If Not ReadWriteData Then
                ' validNum is set once per call, so the three attempts are shared by every chunk
                ' of the request, not given to each chunk; after the last failure the call ends
                ' with False.
                validNum -= 1 '好像这就是重试3次功能,如果失败用3次尝试再失败放弃,有时这个功能用于连接试4次就可以了
                If validNum > 0 Then GoTo Retry '失败了从重试他validNum大于0连接
                GoTo ComError
            End If
            ' Loops again only while more registers remain than one frame carries and the code is
            ' not 1, 5 or 6. In that case i advances by the cap and the remaining length shrinks
            ' by the same amount.
            If Not (DataLeng > Max_Reg_Num And FunNum <> 1 And FunNum <> 5 And FunNum <> 6) Then Exit Do '超过可连接数量就循环读完
            i += Max_Reg_Num
            DataLeng = DataLeng - Max_Reg_Num
            ByteNum = 0
        Loop
' The normal exit after the loop also falls through here, so ComData_Err reflects the result and
' Com_Hold is cleared.
ComError:
        If Not ReadWriteData Then
            ComData_Err = True
        Else
            ComData_Err = False
        End If
        Com_Hold = False
    End Function

    ''' <summary>
    ''' Ends any wait loop that polls Tmr_Rxd_Flag, and stops the timer so it fires once per enable.
    ''' </summary>
    Public Sub Tmr_Rxd_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tmr_Rxd.Tick
        Tmr_Rxd_Flag = True
        Tmr_Rxd.Enabled = False
    End Sub

    ''' <summary>
    ''' Feeds one byte into the 16-bit CRC held in CRCH:CRCL. The byte is XORed into the low half.
    ''' Then, eight times, the pair is shifted right one bit and XORed with A001 hex whenever the
    ''' bit shifted out was 1. Callers preset both halves to FF and send CRCL first.
    ''' </summary>
    Public Sub Calc_CRC(ByVal Va As Byte)
        Dim Flg As Integer

        CRCL = CRCL Xor Va
        For Flg = 0 To 7
            If (CRCL And &H1) = &H1 Then
                ShiftR(CRCH, CRCL)
                CRCH = CRCH Xor &HA0
                CRCL = CRCL Xor &H1
            Else
                ShiftR(CRCH, CRCL)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Shifts the pair VH:VL right by one bit as a single 16-bit value, carrying VH's lowest bit
    ''' into VL's top bit: 03 00 becomes 01 80.
    ''' </summary>
    Public Sub ShiftR(ByRef VH As Byte, ByRef VL As Byte) '高地位右移一位

        VL = VL \ 2  '低位除2
        If (VH And &H1) = &H1 Then VL = VL Or &H80 '保存最低位，如果最低位是1
        VH = VH \ 2  '高位除2
    End Sub
    ''' <summary>
    ''' Sets or clears bit b of a. Only the low four bits of b count, so b = 19 acts as bit 3 and
    ''' BitSet(True, 1, 19) returns 9.
    ''' </summary>
    Public Function BitSet(ByVal Checked As Boolean, ByVal a As UInt16, ByVal b As UInt16) As UInt16
        Return IIf(Checked, a Or (1 << (b And &HF)), a And Not (1 << (b And &HF)))

    End Function
    ''' <summary>
    ''' Tests bit d1, taken mod 16, of the word BitData(D).
    ''' </summary>
    Public Function BitDataN(ByVal D As UInt16, ByVal d1 As UInt16) As Boolean
        Return ((BitData(D) >> (d1 And &HF)) And &H1) = &H1
    End Function
    ''' <summary>
    ''' Formats Sec*multiple as a compact duration, dropping zero parts. Traces: 45 gives "45s", 120
    ''' gives "2m ", 125 gives "2m 5s", 3605 gives "1h 5s", 3660 gives "1h 1m ", and 90061 gives "1d
    ''' 1h 1m 1s". A fractional multiple keeps the fraction in the seconds: 25 with 0.1 gives
    ''' "2.5s".
    ''' </summary>
    Public Function DisTime(ByVal Sec As UInt32, Optional ByVal multiple As Decimal = 1) As String
        Dim i As Decimal
        i = Sec * multiple
        If i < 60 Then
            Return CType(i, String) & "s"
        ElseIf i < 3600 Then
            If 0 = i Mod 60 Then
                Return Int(i) \ 60 & "m "
            Else
                Return CStr(Int(i) \ 60) + "m " & CType(i Mod 60, String) & "s"
            End If

        ElseIf i < 86400 Then
            If Int(i Mod 3600) \ 60 = 0 Then
                If 0 = (i Mod 3600) Mod 60 Then
                    Return Int(i) \ 3600 & "h "
                Else

                    Return Int(i) \ 3600 & "h " & CType((i Mod 3600) Mod 60, String) & "s"
                End If
            Else
                If 0 = (i Mod 3600) Mod 60 Then
                    Return Int(i) \ 3600 & "h " & Int(i Mod 3600) \ 60 & "m "
                Else
                    Return Int(i) \ 3600 & "h " & Int(i Mod 3600) \ 60 & "m " & CType((i Mod 3600) Mod 60, String) & "s"
                End If
            End If


        Else
            Return CStr(Int(i) \ 86400) & "d " & IIf(Int(i Mod 86400) \ 3600 = 0, "", Int(i Mod 86400) \ 3600 & "h ") & IIf(Int((i Mod 86400) Mod 3600) \ 60 = 0, "", Int((i Mod 86400) Mod 3600) \ 60 & "m ") & IIf((((i Mod 86400) Mod 3600) Mod 60) = 0, "", CType(((i Mod 86400) Mod 3600) Mod 60, String) & "s")
        End If
    End Function

    ''' <summary>
    ''' Applies the language to the form and to each of its MDI children; any failure is rethrown to
    ''' the caller.
    ''' </summary>
    Public Sub changeLanguage(ByVal languageName As String, ByVal frm As Form)
        Try
            LanguageHelper.SetLanguage(languageName, frm)
            For Each frmChild As Form In frm.MdiChildren
                LanguageHelper.SetLanguage(languageName, frmChild)
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Loads saved settings into InitValue: slot 0 the module name, slot 1 the language, slot 2 the
    ''' port name OpenCom uses, and slots 3 to 5 the values mirrored into OperatePW. Any exception
    ''' is swallowed, which leaves the later slots unset.
    ''' </summary>
    Public Sub ReadInitValue()
        Try
            InitValue(0) = My.Settings.ModName : InitValue(1) = My.Settings.Languange
            ' Language falls back to "0" when the setting is missing, while InitValue(1) keeps the
            ' raw value.
            Language = IIf((My.Settings.Languange) Is Nothing, "0", My.Settings.Languange) : InitValue(2) = My.Settings.COM
            InitValue(3) = My.Settings.Technician1
            InitValue(4) = My.Settings.Technician2
            InitValue(5) = My.Settings.Engineer
            StopBits = My.Settings.StopBits
            OperatePW(0, 0) = InitValue(3)
            OperatePW(0, 1) = InitValue(4)
            OperatePW(1, 0) = InitValue(5)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Copies OperatePW back into InitValue first, so edits made through OperatePW are what gets
    ''' saved.
    ''' </summary>
    Public Sub SaveConfig()
        InitValue(3) = OperatePW(0, 0)
        InitValue(4) = OperatePW(0, 1)
        InitValue(5) = OperatePW(1, 0)

        My.Settings.ModName = InitValue(0) : My.Settings.Languange = InitValue(1)
        My.Settings.COM = InitValue(2)
        My.Settings.Technician1 = InitValue(3)
        My.Settings.Technician2 = InitValue(4)
        My.Settings.Engineer = InitValue(5)
        My.Settings.StopBits = StopBits
        My.Settings.Save()
    End Sub

    Public Function DInItemStr(ByVal data As UInt16) As String
        Try
            Return ParaSet.Input_C(data)
        Catch ex As Exception
            Return ParaSet.Input_C(data)
        End Try

    End Function

    Public Function OutItemStr(ByVal data As UInt16) As String
        Return ParaSet.Output_C(data)

    End Function
    ''' <summary>
    ''' Tests bit D of Data. D is taken mod 16, so bit 17 reads bit 1.
    ''' </summary>
    Public Function BitState(ByVal Data As UInt16, ByVal D As UInt16) As Boolean
        Return ((Data >> (D Mod 16)) And &H1) = &H1
    End Function

    ''' <summary>
    ''' When the bit is on, shows the lit image and makes the picture visible. When it is off,
    ''' IsShow shows the unlit image without changing Visible; otherwise the picture is hidden.
    ''' </summary>
    Public Sub SetLed(ByVal N As UInt16, ByVal N1 As UInt16, ByRef Pic As PictureBox, Optional ByVal IsShow As Boolean = False)
        If BitState(BitData(N), N1) Then
            Pic.Visible = True
            Pic.Image = My.Resources.LED亮
        Else
            If IsShow Then
                Pic.Image = My.Resources.Green_Ulight
            Else
                Pic.Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as SetLed, but reads the word from RealTimeData instead of BitData.
    ''' </summary>
    Public Sub SetLed520(ByVal N As UInt16, ByVal N1 As UInt16, ByRef Pic As PictureBox, Optional ByVal IsShow As Boolean = False)
        If BitState(RealTimeData(N), N1) Then
            Pic.Visible = True
            Pic.Image = My.Resources.LED亮
        Else
            If IsShow Then
                Pic.Image = My.Resources.Green_Ulight
            Else
                Pic.Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the closed or open switch image for bit N1 of RealTimeData(N); SetInput below does the
    ''' same from BitData.
    ''' </summary>
    Public Sub SetInput530(ByVal N As UInt16, ByVal N1 As UInt16, ByRef Pic As PictureBox)
        If BitState(RealTimeData(N), N1) Then
            Pic.Image = My.Resources.开关_合
        Else
            Pic.Image = My.Resources.开关_断
        End If
    End Sub

    Public Sub SetInput(ByVal N As UInt16, ByVal N1 As UInt16, ByRef Pic As PictureBox)
        If BitState(BitData(N), N1) Then
            Pic.Image = My.Resources.开关_合
        Else
            Pic.Image = My.Resources.开关_断
        End If
    End Sub

    ''' <summary>
    ''' An InitValue(1) of 0 selects the info_Text_C table, and any other value selects info_Text_E.
    ''' CboAddItems and the event texts use the same test.
    ''' </summary>
    Public Function Info(ByVal inftxt As ParaSet.info_Text) As String
        If InitValue(1) = 0 Then
            Return ParaSet.info_Text_C(inftxt)
        Else
            Return ParaSet.info_Text_E(inftxt)
        End If
    End Function

    '2009.9.14 读取遥信组态
    ''' <summary>
    ''' Reads the header (count, index) at EventAddr, then each 18-word record into EventLog, at
    ''' most as many as EventCount words hold.
    ''' </summary>
    Public Function ReadEventlog() As Boolean
        ReadEventlog = False
        If Not ReadWriteData(ModAddr, 3, EventAddr, 2) Then Exit Function
        ' The event area holds a two-word header followed by 18-word records. So EventCount = 200
        ' allows at most (200-2)\18 = 11 records, whatever count the device reports.
        Dim Count As Integer = Min(InData(0), (EventCount - 2) \ 18)
        ' Clearing first means rows past the new count are blank instead of left over from an
        ' earlier read. A failed record read returns False with the earlier rows already filled.
        Array.Clear(EventLog, 0, EventLog.Length)
        For n As Integer = 0 To Count - 1
            If Not ReadWriteData(ModAddr, 3, EventAddr + 2 + n * 18, 18) Then Exit Function
            ReadEvent(n)
        Next
        ReadEventlog = True
    End Function
    ''' <summary>
    ''' Formats the 18 registers just read into InData as row Num of EventLog. The first three words
    ''' hold six time fields, one per byte, each printed as two hex digits, so byte 09 shows as "09"
    ''' and 1A as "1A". Words 12 and 13 are shown in tenths, so 503 becomes "50.3". Word 17 carries
    ''' two codes: its low byte goes to Event_U1_Type and its high byte to Event_U2_Type.
    ''' </summary>
    Private Sub ReadEvent(ByVal Num As Integer)
        EventLog(Num, 0) = "20" + Hex(InData(0) >> 8).PadLeft(2, "0") + "/" + Hex(InData(0) And &HFF).PadLeft(2, "0") + "/" + Hex(InData(1) >> 8).PadLeft(2, "0") + vbCrLf + Hex(InData(1) And &HFF).PadLeft(2, "0") + ":" + Hex(InData(2) >> 8).PadLeft(2, "0") + ":" + Hex(InData(2) And &HFF).PadLeft(2, "0")

        EventLog(Num, 1) = "UA1=" + CType(InData(3), String) + vbCrLf + "UB1=" + CType(InData(4), String) + vbCrLf + "UC1=" + CType(InData(5), String)
        EventLog(Num, 2) = "UA2=" + CType(InData(6), String) + vbCrLf + "UB2=" + CType(InData(7), String) + vbCrLf + "UC2=" + CType(InData(8), String)

        EventLog(Num, 3) = Format(InData(12) / 10, "0.0")
        EventLog(Num, 4) = Format(InData(13) / 10, "0.0")

        EventLog(Num, 5) = Event_Type(InData(16))
        EventLog(Num, 6) = Event_U1_Type(InData(17) And &HFF)
        EventLog(Num, 7) = Event_U2_Type((InData(17) >> 8))

    End Sub
    ''' <summary>
    ''' Picks one of two code tables from the controller software version. "V2.9" gives
    ''' Val("2.9")*10 = 29 and the newer table, in which codes 2 and 3 are open events and the later
    ''' codes shift up by two. A version that cannot be parsed counts as 0. Unknown codes give a
    ''' single space.
    ''' </summary>
    Public Function Event_Type(ByVal TypeNum As Byte) As String
        Dim version As Short
        Try
            version = (Val(ContrMonitorSofVersion.Replace("V", "").Replace("v", "")) * 10)
        Catch ex As Exception
            version = 0
        End Try

        Event_Type = ""
        If version >= 29 Then
            If (InitValue(1) = 0) Then
                Select Case TypeNum
                    Case 0
                        Event_Type = "A电源合闸"
                    Case 1
                        Event_Type = "B电源合闸"
                    Case 2
                        Event_Type = "A电源分闸"
                    Case 3
                        Event_Type = "B电源分闸"
                    Case 4
                        Event_Type = "A电源合闸失败"
                    Case 5
                        Event_Type = "B电源合闸失败"
                    Case 6
                        Event_Type = "A电源分闸失败"
                    Case 7
                        Event_Type = "B电源分闸失败"
                    Case 8
                        Event_Type = "开关脱扣报警"
                    Case 9
                        Event_Type = "过压警告"
                    Case 10
                        Event_Type = "强制分断"
                    Case Else
                        Event_Type = " "
                End Select
            Else
                Select Case TypeNum
                    Case 0
                        Event_Type = "A Power Close"
                    Case 1
                        Event_Type = "B Power Close"
                    Case 2
                        Event_Type = "A Power Open"
                    Case 3
                        Event_Type = "B Power Open"
                    Case 4
                        Event_Type = "A Power Failed to Close"
                    Case 5
                        Event_Type = "B Power Failed to Close"
                    Case 6
                        Event_Type = "A Power Failed to Open"
                    Case 7
                        Event_Type = "B Power Failed to Open"
                    Case 8
                        Event_Type = "Trip Alarm"
                    Case 9
                        Event_Type = "Over Volt Alarm"
                    Case 10
                        Event_Type = "Forced Open"
                    Case Else
                        Event_Type = " "
                End Select
            End If
        Else
            If (InitValue(1) = 0) Then
                Select Case TypeNum
                    Case 0
                        Event_Type = "A电源合闸"
                    Case 1
                        Event_Type = "B电源合闸"
                    Case 2
                        Event_Type = "A电源合闸失败"
                    Case 3
                        Event_Type = "B电源合闸失败"
                    Case 4
                        Event_Type = "A电源分闸失败"
                    Case 5
                        Event_Type = "B电源分闸失败"
                    Case 6
                        Event_Type = "开关脱扣报警"
                    Case 7
                        Event_Type = "过压警告"
                    Case 8
                        Event_Type = "强制分断"
                    Case Else
                        Event_Type = " "
                End Select
            Else
                Select Case TypeNum
                    Case 0
                        Event_Type = "A Power Close"
                    Case 1
                        Event_Type = "B Power Close"
                    Case 2
                        Event_Type = "A Power Failed to Close"
                    Case 3
                        Event_Type = "B Power Failed to Close"
                    Case 4
                        Event_Type = "A Power Failed to Open"
                    Case 5
                        Event_Type = "B Power Failed to Open"
                    Case 6
                        Event_Type = "Trip Alarm"
                    Case 7
                        Event_Type = "Over Volt Alarm"
                    Case 8
                        Event_Type = "Forced Open"
                    Case Else
                        Event_Type = " "
                End Select
            End If
        End If
        Return Event_Type
    End Function
    ''' <summary>
    ''' Codes 0 to 7 map to texts in the selected language. Any other code returns an empty string,
    ''' unlike Event_Type's single space.
    ''' </summary>
    Public Function Event_U1_Type(ByVal TypeNum As Byte) As String
        Event_U1_Type = ""

        If (InitValue(1) = 0) Then
            Select Case TypeNum
                Case 0
                    Event_U1_Type = "A电源过压"
                Case 1
                    Event_U1_Type = "A电源缺相"
                Case 2
                    Event_U1_Type = "A电源过频"
                Case 3
                    Event_U1_Type = "A电源欠频"
                Case 4
                    Event_U1_Type = "A电源欠压"
                Case 5
                    Event_U1_Type = "发电机开机"
                Case 6
                    Event_U1_Type = "A电源相序错"
                Case 7
                    Event_U1_Type = "A电源正常"
            End Select
        Else
            Select Case TypeNum
                Case 0
                    Event_U1_Type = "A Power Over Volt"
                Case 1
                    Event_U1_Type = "A Power Loss of Phase"
                Case 2
                    Event_U1_Type = "A Power Over Freq"
                Case 3
                    Event_U1_Type = "A Power Under Freq"
                Case 4
                    Event_U1_Type = "A Power Under Volt"
                Case 5
                    Event_U1_Type = "Gens Start"
                Case 6
                    Event_U1_Type = "A Power Phase Sequence Wrong"
                Case 7
                    Event_U1_Type = "A Power Normal"
            End Select
        End If
        Return Event_U1_Type
    End Function
    ''' <summary>
    ''' Same pattern as Event_U1_Type, applied to the high byte of the event's code word.
    ''' </summary>
    Public Function Event_U2_Type(ByVal TypeNum As Byte) As String
        Event_U2_Type = ""
        If (InitValue(1) = 0) Then
            Select Case TypeNum
                Case 0
                    Event_U2_Type = "B电源过压"
                Case 1
                    Event_U2_Type = "B电源缺相"
                Case 2
                    Event_U2_Type = "B电源过频"
                Case 3
                    Event_U2_Type = "B电源欠频"
                Case 4
                    Event_U2_Type = "B电源欠压"
                Case 5
                    Event_U2_Type = "负载过流"
                Case 6
                    Event_U2_Type = "B电源相序错"
                Case 7
                    Event_U2_Type = "B电源正常"
            End Select
        Else
            Select Case TypeNum
                Case 0
                    Event_U2_Type = "B Power Over Volt"
                Case 1
                    Event_U2_Type = "B Power Loss of Phase"
                Case 2
                    Event_U2_Type = "B Power Over Freq"
                Case 3
                    Event_U2_Type = "B Power Under Freq"
                Case 4
                    Event_U2_Type = "B Power Under Volt"
                Case 5
                    Event_U2_Type = "Over Current"
                Case 6
                    Event_U2_Type = "B Phase Sequence Wrong"
                Case 7
                    Event_U2_Type = "B Power Normal"
            End Select
        End If
        Return Event_U2_Type
    End Function


    ''' <summary>
    ''' Clears the combo box before adding, so repeated calls replace the list rather than append to
    ''' it.
    ''' </summary>
    Public Sub CboAddItems(ByVal cbo As ComboBox, ByVal Str_C() As String, ByVal Str_E() As String)
        cbo.Items.Clear()
        If InitValue(1) = 0 Then
            cbo.Items.AddRange(Str_C)
        Else
            cbo.Items.AddRange(Str_E)
        End If

    End Sub
    ''' <summary>
    ''' Sends data over the serial port only, in chunks of 1040\10 = 104. For function 9 each frame
    ''' is a 10-byte request with a 32-bit address. For function A, ByteNum is a hex string, DataN
    ''' counts its characters, and each frame carries DataN/2 bytes. Each reply is only CRC-checked,
    ''' and the three retries are shared by all chunks, as in ReadWriteData.
    ''' </summary>
    Public Function ReadWriteZiKu(ByVal Addr As Byte, ByVal FunNum As Byte, ByVal StartAddr As UInt64, ByVal DataLeng As UInt64, Optional ByVal ByteNum As String = "0") As Boolean
        Dim DataB() As Byte = New Byte() {0}
        Dim n, DataN, DataNum, Max_Reg_Num, ChangeLeng As UInt16
        Dim i As UInt16 = 0
        Dim iPosition As UInt16 = 0
        Dim j As UInt16
        Dim validNum As Byte = 3
        Dim ContinueNum As Byte = 3
        Dim returnbyte As UInt16 = 0
        Dim LeftDataLen As UInt64 = DataLeng

        On Error GoTo ComError

        Com_Hold = True
' NextChunk re-enters here with DataLeng already reduced by the chunks sent.
NextChunk: Max_Reg_Num = 1040 \ 10
        If DataLeng > Max_Reg_Num Then
            DataN = Max_Reg_Num
        Else
            DataN = DataLeng
        End If
        If ComCmd.WritePicture Then
            ' Each chunk adds 4 to the bar while it is below 96, so the bar stops short of 100.
            If FrmMain.ToolStripProgressBar1.Value < 96 Then FrmMain.ToolStripProgressBar1.Value += 4
        End If

Retry: ReadWriteZiKu = False

        If Com_Err Then GoTo ComError

        If FunNum = 9 Then
            ReDim DataB(9)
            DataB(0) = Addr
            DataB(1) = FunNum
            DataB(2) = StartAddr >> 24
            DataB(3) = (StartAddr >> 16) And &HFF
            DataB(4) = (StartAddr >> 8) And &HFF
            DataB(5) = StartAddr And &HFF
            DataB(6) = DataN >> 8
            DataB(7) = DataN And &HFF

            CRCH = &HFF
            CRCL = &HFF
            For j = 0 To 7
                Calc_CRC(DataB(j))
            Next
            DataB(8) = CRCL
            DataB(9) = CRCH
        ElseIf FunNum = &HA Then
            ' Frame layout: address, function, four address bytes, a byte count, DataN/2 data
            ' bytes and two CRC bytes. iPosition counts hex characters, so iPosition/2 is the byte
            ' offset added to StartAddr.
            ReDim DataB(7 + DataN / 2 + 1)
            DataB(0) = Addr
            DataB(1) = FunNum
            DataB(2) = (StartAddr + (iPosition / 2)) >> 24
            DataB(3) = ((StartAddr + (iPosition / 2)) >> 16) And &HFF
            DataB(4) = ((StartAddr + (iPosition / 2)) >> 8) And &HFF
            DataB(5) = (StartAddr + (iPosition / 2)) And &HFF
            DataB(6) = DataN / 2
            If DataN = 0 Then
                DataB(7) = CByte("&h" & (ByteNum.Substring(2 * (iPosition), 2)))
            ElseIf (DataN / 2) >= 1 Then
                ' Byte j of this chunk comes from the two characters at position 2*j + iPosition.
                For j = 0 To CUShort(DataN / 2 - 1)
                    DataB(7 + j) = CByte("&h" & (ByteNum.Substring(2 * j + iPosition, 2)))
                Next
            End If
            CRCH = &HFF
            CRCL = &HFF
            For j = 0 To CUShort(6 + DataN / 2)
                Calc_CRC(DataB(j))
            Next
            DataB(7 + DataN / 2) = CRCL
            DataB(8 + DataN / 2) = CRCH
        End If
        COM.WriteTimeout = 1000
        COM.ReadTimeout = 1000
        COM.DiscardOutBuffer()
        COM.DiscardInBuffer()
        COM.Write(DataB, 0, DataB.Length)

        ' Expected reply: 10 bytes, or DataN+9 bytes for function A, for example 113 for a full
        ' 104-character chunk.
        ReDim DataB(9)
        If FunNum = &HA Then ReDim DataB(7 + DataN + 1)

        Tmr_Rxd_Flag = False
        Tmr_Rxd.Interval = 1000
        Tmr_Rxd.Enabled = True
        Do While Tmr_Rxd_Flag = False
            If COM.BytesToRead = DataB.Length Then Exit Do
            Application.DoEvents()
        Loop
        Tmr_Rxd.Enabled = False
        COM.Read(DataB, 0, DataB.Length)
        COM.DiscardInBuffer()

        CRCH = &HFF
        CRCL = &HFF
        For j = 0 To DataB.Length - 3
            Calc_CRC(DataB(j))
            Application.DoEvents()
        Next

        If DataB(DataB.Length - 2) = CRCL And DataB(DataB.Length - 1) = CRCH Then
            ReadWriteZiKu = True
        End If
        If Not ReadWriteZiKu Then
            validNum -= 1 '好像这就是重试3次功能,如果失败用3次尝试再失败放弃,有时这个功能用于连接试4次就可以了
            If validNum > 0 Then GoTo Retry '失败了从重试他validNum大于0连接
            GoTo ComError
        End If


        ' For example, 250 characters go as chunks of 104, 104 and 42 at iPosition 0, 104 and 208,
        ' which means StartAddr, +52 and +104.
        If DataLeng > Max_Reg_Num Then
            iPosition += Max_Reg_Num
            DataLeng = DataLeng - Max_Reg_Num
            GoTo NextChunk
        End If
        ReadWriteZiKu = True
' The success path sets the result and falls through, so ComData_Err and Com_Hold are updated once
' the chunks complete.
ComError:
        If Not ReadWriteZiKu Then
            ComData_Err = True
        Else
            ComData_Err = False
        End If
        Com_Hold = False
    End Function
    ''' <summary>
    ''' Returns the trimmed configuration name from the XML file's first ConName element. If the
    ''' file does not load as XML or lacks that element, it is read again as delimited text, and the
    ''' part after '=' of the first field starting with "CON" (in any case) is returned. If neither
    ''' yields a name, the result is Nothing.
    ''' </summary>
    Public Function LoadConfigsName(ByVal FileName As String) As String '获取用户编辑的配置文件更改的文件名 
        Dim XmlDoc As XmlDocument
        Dim Node As XmlNode
        Dim LineData As String

        Dim FNum As Integer
        Dim InputStr As String = ""
        Dim KeyStr As String = ""
        XmlDoc = New XmlDocument
        ' With no resolver, DTDs and external entities referenced by the file are not fetched.
        XmlDoc.XmlResolver = Nothing
        Try
            XmlDoc.Load(FileName)
            Node = XmlDoc.SelectSingleNode("//ConName")
            LineData = Trim(Node.InnerText)
            LoadConfigsName = LineData
            Exit Function
        Catch ex As Exception
        Finally
            XmlDoc = Nothing
        End Try

        Try
            FNum = FreeFile()
            FileOpen(FNum, FileName, OpenMode.Input)
            While Not EOF(FNum)
                Input(FNum, InputStr)
                ' A field shorter than three characters makes Substring throw, and the catch then
                ' ends the scan.
                If Trim(InputStr).Substring(0, 3).ToUpper = "CON" Then
                    KeyStr = InputStr.Substring(InputStr.IndexOf("=") + 1)
                    LoadConfigsName = KeyStr
                    Exit Function
                End If
            End While

        Catch ex As Exception
        Finally
            ' The Finally also runs after the Exit Function above, so the file is closed when a
            ' match returns.
            FileClose(FNum)
        End Try
    End Function

    '解身份码
    Public Function ReadModuleInfo() As Boolean
        ' Register 13 of the first 14 selects the model name; other values leave ContrMonitorName
        ' as it was.
        If Not ReadWriteData(ModAddr, 3, 0, 14) Then
            Return False '读取失败
        End If
        If InData(13) = 5012 Then
            ContrMonitorName = "HFW50-12V"
        ElseIf InData(13) = 5024 Then
            ContrMonitorName = "HFW50-24V"
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes to Log.txt and Error.txt under the all-users application data folder. Both files are
    ''' appended to only if they already exist: Log.txt is checked with File.Exists, and FileLen
    ''' throws for a missing Error.txt, which the catch absorbs. A file over 524288 bytes is copied
    ''' to its own name plus a timestamp and ".txt", then emptied before the append.
    ''' </summary>
    Public Sub debugPrint(ByVal msg As String, Optional ByVal exceptionFlag As Boolean = False)
        Dim logFile, errorLogFile As String
        Dim ErrorLen As Long
        logFile = ""
        errorLogFile = ""
        If exceptionFlag Or debugLogFile Then
            logFile = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData & "\Log.txt"
            errorLogFile = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData & "\Error.txt"
        End If
        ' Exception messages go to Error.txt and, if it exists, Log.txt, then return without the
        ' debugFlag check. With debugException off, they take the normal path below.
        If exceptionFlag And debugException Then
            Debug.Print(msg)
            Try
                ErrorLen = FileLen(errorLogFile)
                If 524288 < ErrorLen Then '最大个数相当于0.5MB,50000多行 
                    FileCopy(errorLogFile, errorLogFile & Format(Now(), "yyyyMMddHHmmss") & ".txt")
                    File.Create(errorLogFile).Close()
                End If
                File.AppendAllText(errorLogFile, msg & vbCrLf)
                If File.Exists(logFile) Then
                    ErrorLen = FileLen(logFile)
                    If 524288 < ErrorLen Then '最大个数相当于0.5MB,50000多行
                        FileCopy(logFile, logFile & Format(Now(), "yyyyMMddHHmmss") & ".txt")
                        File.Create(logFile).Close()
                    End If
                    File.AppendAllText(logFile, msg & vbCrLf)
                End If
            Catch ex As Exception

            End Try
            Return
        End If

        ' Normal messages need debugFlag for Debug.Print, and debugLogFile as well to reach the
        ' file.
        If Not debugFlag Then
            Return
        End If

        Debug.Print(msg)

        If Not debugLogFile Then
            Return
        End If

        Try
            If File.Exists(logFile) Then
                ErrorLen = FileLen(logFile)
                If 524288 < ErrorLen Then '最大个数相当于0.5MB,50000多行 
                    FileCopy(logFile, logFile & Format(Now(), "yyyyMMddHHmmss") & ".txt")
                    File.Create(logFile).Close()
                End If
                File.AppendAllText(logFile, msg & vbCrLf)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' byte到hex字符转换
    ''' </summary>
    Public Function ByteArray2HexString(data As Byte()) As String
        ' Each byte becomes a space followed by two uppercase hex digits, so {1, 160} gives " 01
        ' A0" with a leading space; an empty array gives "".
        Dim returnValue As String = ""
        Dim szNdxChar As String = ""
        Dim ab As Byte
        If Not data Is Nothing And data.Length > 0 Then
            For Each ab In data
                szNdxChar = Hex(ab)
                If szNdxChar.Length = 1 Then
                    szNdxChar = "0" + szNdxChar
                End If
                returnValue += " " + szNdxChar
            Next
        End If
        Return returnValue
    End Function
End Module

' HAT560_Main is a step machine: every call raises WorkNum by one and runs a single step, so
' repeated calls cycle through opening the port, reading module info and live data, then serving
' requests. Those requests are remote control, configuration read and write, event log read and
' clear, calibration read and write, and picture upload. Each request step does nothing unless its
' ComCmd flag is set, so idle passes only poll data. A failed transfer sets WorkNum to 0, so the
' next call lands on step 1 and reopens the port. Works prepares the serial port and enables
' FrmMain.TmrMain. ReadConfig and WriteConfig perform the block transfers; WriteConfig writes only
' the words of IndataConfig that differ from ModConfig.
Imports SmartGen.Common

Module MainF
    Sub HAT560_Main()
        Dim k As Integer = 0

        ' WorkNum is advanced before the Select, so a step that sets it to 0 restarts at 1 on the
        ' next call, and Case Else setting it to 1 resumes at 2 (e.g. 11 → 12 → Case Else → 1 →
        ' 2), skipping the port reopen.
        WorkNum = WorkNum + 1
        ' A pending calibration write jumps straight to step 10 from any step; the next call
        ' continues at 11 and the normal cycle.
        If ComCmd.WriteJZData > 0 Then
            WorkNum = 10

        End If

        Select Case WorkNum
            Case 1 'Loding

                ' Step 1 drops every pending request but sets RModeConfig, so step 3 reads the
                ' module configuration on this cycle.
                ComCmd.RConfig = False
                ComCmd.WConfig = False
                ComCmd.RData = 0
                ComCmd.RModeConfig = True
                ComCmd.WriteJZData = 0
                ComCmd.RemoteControl = 0
                ComCmd.WritePicture = False
                ' With Com_Err set, WorkNum goes to 0 and the step still falls through to hide the
                ' bar, so the next call retries step 1; a failed OpenCom exits before that.
                If Com_Err = False Then
                    If OpenCom("") = False Then
                        WorkNum = 0
                        Exit Sub
                    End If
                Else
                    WorkNum = 0
                End If
                FrmMain.ToolStripProgressBar1.Visible = False
            Case 2 'get info
                ' On failure the name is set to "XXX", which step 9 checks to skip calibration
                ' reads until a later info read succeeds.
                If ReadModuleInfo() = False Then
                    WorkNum = 0
                    ContrMonitorName = "XXX"
                    Exit Sub
                Else
                    If ContrMonitorName = "BQ3H" Then
                        ' BQ3H reads 20 words with function code 3 from JianKongAddr, then 64 bits
                        ' with function code 1 from address 0. Other controllers read 43 words
                        ' from address 0.
                        If ReadWriteData(ModAddr, 3, JianKongAddr, 20, 0) = False Then
                            WorkNum = 0
                            Exit Sub
                        Else
                            ReDim RealTimeData(19)
                            For k = 0 To 19 Step 1
                                RealTimeData(k) = InData(k)
                            Next
                        End If

                        If ReadWriteData(ModAddr, 1, 0, 64, 0) = False Then
                            WorkNum = 0
                            Exit Sub
                        Else
                            ReDim BitData(3)
                            For k = 0 To 3 Step 1
                                ' Swaps the two bytes of each of the four words returned for the
                                ' 64 bits, e.g. &H1234 becomes &H3412 (&H3400 + &H12).
                                BitData(k) = (((InData(k) And &HFF) << 8) + (InData(k) >> 8))
                            Next
                        End If
                    Else
                        If ReadWriteData(ModAddr, 3, 0, 43, 0) = False Then
                            WorkNum = 0
                            Exit Sub
                        Else
                            ReDim RealTimeData(42)
                            For k = 0 To 42 Step 1
                                RealTimeData(k) = InData(k)
                            Next
                        End If
                    End If
                End If
            Case 3  'Read Config 
                ' Step 3 runs only while RModeConfig is set; the copy takes ModConfig.Length
                ' words, so InData must hold at least that many after the read.
                If ComCmd.RModeConfig = False Then Exit Sub
                If ReadModConfig(False, False) = False Then
                    WorkNum = 0
                Else
                    Array.Copy(InData, ModConfig, ModConfig.Length)
                End If

                FrmMain.ToolStripProgressBar1.Visible = False
                ComCmd.RModeConfig = False
            Case 4        'Remote Control
                If ComCmd.RemoteControl = 0 Then Exit Sub

                ' Levels 0 and 3 get the password dialog; afterwards only levels 1, 2, 4 and 5
                ' send the coil, so the dialog must change OperatePower for the command to go out.
                If OperatePower = 0 Or OperatePower = 3 Then
                    InPW.ShowDialog()
                End If

                If OperatePower = 1 Or OperatePower = 2 Or OperatePower = 4 Or OperatePower = 5 Then
                    If RemoteControlFlag = 0 Then
                        ' RemoteControl holds the coil number plus one so that 0 means nothing
                        ' pending, e.g. 3 drives coil 2. The coil value is 0 or &HFF00 depending
                        ' on RemoteControlFlag.
                        If ReadWriteData(ModAddr, 5, ComCmd.RemoteControl - 1, 0, 0) = False Then
                            WorkNum = 0
                            Exit Sub
                        End If
                    Else
                        If ReadWriteData(ModAddr, 5, ComCmd.RemoteControl - 1, &HFF00, 0) = False Then
                            WorkNum = 0
                            Exit Sub
                        End If
                    End If
                End If
                ' Set and cleared even when the level check failed, so a denied request is
                ' dropped. Once set here, later commands take the &HFF00 branch unless other code
                ' clears the flag.
                RemoteControlFlag = 1
                ComCmd.RemoteControl = 0
            Case 5  'Read Config 
                ' Waits while RModeConfig is still set, so step 3 has filled ModConfig before the
                ' user copy is read.
                If ComCmd.RConfig = False Then Exit Sub
                If ComCmd.RModeConfig = True Then Exit Sub
                FrmMain.ToolStripProgressBar1.Value = 50
                ' The model chosen in InitValue(0) must match the connected controller name,
                ' otherwise the request is cancelled with a message and nothing is read.
                If ContrMonitorName <> InitValue(0) Then
                    ComCmd.RConfig = False
                    FrmMain.ToolStripProgressBar1.Visible = False
                    MsgBox(Info(info_Text.请选择正确的控制器型号), MsgBoxStyle.Information, Info(info_Text.提示))
                    Exit Sub
                End If

                If ReadConfig() = True Then
                    FrmMain.ToolStripProgressBar1.Value = 100
                    FrmMain.ToolStripProgressBar1.Visible = False
                    FrmMain.ToolStripProgressBar1.Value = 0
                    ' IndataConfig receives the copy the user edits, while ModConfig (filled in
                    ' step 3) keeps the device contents; WriteConfig later compares the two.
                    Array.Copy(InData, IndataConfig, IndataConfig.Length)
                    ReadWriteFlag = True
                    fr.Enabled = False
                    fr.Visible = False
                    fr.Visible = True
                    fr.Enabled = True

                    ' InitValue(1) = 1 selects the English text, any other value the Chinese text,
                    ' as in the Cancel caption below.
                    FrmMain.ToolStripLabel4.Text = IIf(InitValue(1) = 1, "Config File:", "配置文件：")
                    FrmMain.ToolStripLabel4.Visible = True
                    FrmMain.ToolStripTextBox4.Text = "BQ3H"
                    FrmMain.ToolStripTextBox4.Visible = True
                    MsgBox(Info(info_Text.读取配置完成), MsgBoxStyle.Information, Info(info_Text.提示))
                Else
                    MsgBox(Info(info_Text.读取数据失败), MsgBoxStyle.Information, Info(info_Text.提示))
                End If
                ComCmd.RConfig = False
            Case 6  'Write Config 
                If ComCmd.WConfig = False Then Exit Sub
                If OperatePower = 0 Or OperatePower = 3 Then
                    InPW.ShowDialog()
                End If
                If OperatePower = 1 Or OperatePower = 2 Or OperatePower = 4 Or OperatePower = 5 Then
                    FrmMain.ToolStripProgressBar1.Value = 0
                    FrmMain.ToolStripProgressBar1.Visible = True
                    FrmMain.Button1.Text = IIf(InitValue(1) = 1, "Cancel", "取消")
                    FrmMain.Button1.Visible = True

                    ' The device configuration is re-read into ModConfig just before writing, so
                    ' only words that really differ from the edited copy are sent.
                    If ReadModConfig(True, True) = False Then
                        WorkNum = 0
                        Exit Sub
                    Else
                        Array.Copy(InData, ModConfig, ModConfig.Length)
                    End If
                    ReadWriteFlag = False
                    fr.Enabled = False
                    fr.Enabled = True

                    ' The same unverified write of &H6666 to register 60001 precedes every
                    ' configuration, event-log clear and calibration write in this module; its
                    ' result is ignored.
                    ReadWriteDataNoVerify(ModAddr, 6, 60001, &H6666, 0)
                    If WriteConfig() = True Then
                        MsgBox(Info(info_Text.模块配置写入完成), MsgBoxStyle.Information, Info(info_Text.提示))
                    Else
                        MsgBox(Info(info_Text.写入数据失败), MsgBoxStyle.Information, Info(info_Text.提示))
                        FrmMain.Button1.Visible = False
                        FrmMain.ToolStripProgressBar1.Value = 0
                        FrmMain.ToolStripProgressBar1.Visible = False
                    End If

                Else
                    MsgBox(Info(info_Text.密码错误或无权操作), MsgBoxStyle.Information, Info(info_Text.提示))
                    FrmMain.ToolStripProgressBar1.Visible = False
                    FrmMain.Button1.Visible = False
                    FrmMain.ToolStripProgressBar1.Value = 0
                    FrmMain.ToolStripProgressBar1.Visible = False
                End If
                ' CancelFlag is restored to 1 after every write attempt, because WriteConfig stops
                ' as soon as it finds it at 0.
                CancelFlag = 1
                ComCmd.WConfig = False
            Case 7
                If ComCmd.ReadEventLog = False Then Exit Sub
                If ReadEventlog() = True Then
                    MsgBox(Info(info_Text.读历史记录成功))
                    Call New FrmEventLog().ShowDialog()
                Else
                    MsgBox(Info(info_Text.读历史记录失败))
                End If
                FrmMain.ToolStripProgressBar1.Visible = False
                FrmMain.ToolStripProgressBar1.Value = 0
                ' The flag is cleared whether the read succeeded or not, so a failed read must be
                ' requested again.
                ComCmd.ReadEventLog = False
            Case 8
                If ComCmd.ClrEventLog = False Then Exit Sub
                ' Only level 0 is prompted here; unlike the configuration and remote control
                ' steps, level 3 may clear the log.
                If OperatePower = 0 Then
                    InPW.ShowDialog()
                End If
                If OperatePower = 1 Or OperatePower = 2 Or OperatePower = 3 Or OperatePower = 4 Or OperatePower = 5 Then
                    ReadWriteDataNoVerify(ModAddr, 6, 60001, &H6666, 0)
                    If ReadWriteData(ModAddr, 12, &HFF, 0, 8) = False Then
                        MsgBox(Info(info_Text.清除历史记录失败), MsgBoxStyle.Information, Info(info_Text.提示))
                    Else
                        MsgBox(Info(info_Text.清除历史记录成功), MsgBoxStyle.Information, Info(info_Text.提示))
                    End If
                End If
                ComCmd.ClrEventLog = False
            Case 9
                ' ReadJZData is not cleared in this step, so the calibration words are re-read on
                ' every cycle while the flag stays set.
                If ComCmd.ReadJZData = False Then Exit Sub
                If ContrMonitorName = "XXX" Then Exit Sub
                If ContrMonitorName = "BQ3H" Then
                    ' BQ3H reads 20 words from HAT560_Adjust_Addr into ZJDataTime and 15 words
                    ' from CompanyJZAddr + 20 into JZSJData. Others read 14 words from register
                    ' 2000. JZSJData is not resized here, so it must already hold enough elements.
                    If ReadWriteData(ModAddr, 3, HAT560_Adjust_Addr, 20, 0) = False Then
                        WorkNum = 0
                        Exit Sub
                    Else
                        ReDim ZJDataTime(19)
                        For k = 0 To 19 Step 1
                            ZJDataTime(k) = InData(k)
                        Next

                    End If
                    If ReadWriteData(ModAddr, 3, CompanyJZAddr + 20, 15, 0) = False Then
                        WorkNum = 0
                        Exit Sub
                    Else
                        For k = 0 To 14 Step 1
                            JZSJData(k) = InData(k)
                        Next
                    End If
                Else
                    If ReadWriteData(ModAddr, 3, 2000, 14, 0) = False Then
                        WorkNum = 0
                        Exit Sub
                    Else
                        For k = 0 To 13 Step 1
                            JZSJData(k) = InData(k)
                        Next
                    End If
                End If

            Case 10
                ' WriteJZData packs the slave address in its upper 16 bits and the first register
                ' in its lower 16. For example &H00010BB8 writes to slave 1 starting at register
                ' 3000, with JZDataBuf(k) going to register 3000 + k.
                If ComCmd.WriteJZData = 0 Then Exit Sub
                ' Levels 0 and 2 are prompted; levels 1, 3, 4 and 5 may write calibration data.
                If OperatePower = 0 Or OperatePower = 2 Then
                    InPW.ShowDialog()
                End If
                If OperatePower = 1 Or OperatePower = 3 Or OperatePower = 4 Or OperatePower = 5 Then
                    ReadWriteDataNoVerify(ModAddr, 6, 60001, &H6666, 0)
                    For k = 0 To JZDataBuf.Length - 1 Step 1
                        ' Entries equal to 65535 are skipped and their registers are not written.
                        If JZDataBuf(k) <> 65535 Then
                            If ReadWriteData(ComCmd.WriteJZData >> 16, 6, (ComCmd.WriteJZData And &HFFFF) + k, JZDataBuf(k), 0) = False Then
                                WorkNum = 0
                                ComCmd.WriteJZData = 0
                                ControlTypeFlag = False
                                Exit Sub
                            End If
                        End If
                    Next
                End If
                ' Cleared even when the level check failed, so a denied write is dropped rather
                ' than retried.
                ComCmd.WriteJZData = 0
                ControlTypeFlag = False
            Case 11
                If ComCmd.WritePicture Then
                    If OperatePower = 0 Or OperatePower = 2 Then
                        InPW.ShowDialog()
                    End If
                    If OperatePower = 1 Or OperatePower = 3 Or OperatePower = 4 Or OperatePower = 5 Then
                        FrmMain.ToolStripProgressBar1.Visible = True
                        FrmMain.ToolStripProgressBar1.Value = 3
                        ' The upload runs in a fixed order: command 9 with 0, command 9 with 1,
                        ' command 10 carrying the data, then command 9 with 2. The bar moves
                        ' through 3, 5, 15, 98 and 100.
                        If ReadWriteZiKu(0, 9, AddrPic, 0, "0") = False Then  '写入0命令
                            WorkNum = 0
                            FrmMain.ToolStripProgressBar1.Visible = False
                            MsgBox(Info(info_Text.写入数据失败), MsgBoxStyle.Information, Info(info_Text.提示))
                            Exit Sub
                        End If
                        FrmMain.ToolStripProgressBar1.Value = 5
                        If ReadWriteZiKu(0, 9, AddrPic, 1, "0") = False Then  '写入1命令
                            WorkNum = 0
                            FrmMain.ToolStripProgressBar1.Visible = False
                            MsgBox(Info(info_Text.写入数据失败), MsgBoxStyle.Information, Info(info_Text.提示))
                            Exit Sub
                        End If
                        FrmMain.ToolStripProgressBar1.Value = 15
                        Dim sendStr As String = ""
                        For i As Integer = 0 To PicData.GetLength(0) - 1
                            For iJ As Integer = 0 To PicData.GetLength(1) - 1
                                ' Each PicData element becomes two hex digits, row by row, e.g. 10
                                ' → "0A" and 255 → "FF". The length sent is Len(sendStr), twice
                                ' the element count.
                                sendStr = sendStr & (Right("0" & Hex(PicData(i, iJ)), 2))
                            Next
                        Next
                        If ReadWriteZiKu(0, 10, AddrPic, Len(sendStr), sendStr) = False Then 'count命令
                            WorkNum = 0
                            FrmMain.ToolStripProgressBar1.Visible = False
                            MsgBox(Info(info_Text.写入数据失败), MsgBoxStyle.Information, Info(info_Text.提示))
                            Exit Sub
                        End If
                        FrmMain.ToolStripProgressBar1.Value = 98
                        If ReadWriteZiKu(0, 9, AddrPic, 2, "0") = False Then
                            WorkNum = 0
                            Exit Sub
                        End If
                        FrmMain.ToolStripProgressBar1.Value = 100
                        FrmMain.ToolStripProgressBar1.Visible = False
                    End If
                    ComCmd.WritePicture = False
                    MsgBox(Info(info_Text.模块配置写入完成), MsgBoxStyle.Information, Info(info_Text.提示))
                End If

            Case Else
                ' Reached when WorkNum passes 11 or holds any other value; the next call resumes
                ' at step 2.
                WorkNum = 1
        End Select

    End Sub
    Sub Works()
        ' Initial values load before the port is set to 9600 baud and 8 data bits with the stop
        ' bits from StopBits; the timer is enabled last, once the port is configured.
        ReadInitValue()
        COM.BaudRate = 9600
        COM.DataBits = 8
        COM.StopBits = StopBits
        FrmMain.TmrMain.Enabled = True

    End Sub
    Public Function ReadConfig() As Boolean
        ' While Com_Hold is set the function returns its default False without touching the port.
        If Com_Hold = True Then Exit Function
        ReadWriteFlag = False
        If ReadModConfig(True, False) = False Then
            MsgBox(Info(info_Text.读取数据失败), MsgBoxStyle.Critical)
        Else
            ReadConfig = True
        End If
    End Function


    Public Function WriteConfig() As Boolean
        Dim Add As Integer = 0
        Dim Addr As UShort = 0
        Dim cmdWrite As Boolean = False
        If Com_Hold = True Then Exit Function
        ' Walks every index of IndataConfig, so ModConfig must be at least as long. Only differing
        ' words are written, and cmdWrite stays False, so each of them is sent.
        For Add = 0 To CUShort(IndataConfig.GetLongLength(0) - 1)
            If ModConfig(Add) <> IndataConfig(Add) And CancelFlag <> 0 Then
                ' BQ3H maps indices 0–50 to HAT560_WConfig_Addr1 + index and 51–54 to
                ' HAT560_WConfig_Addr2 + index − 51, e.g. 52 → Addr2 + 1. Other controllers map
                ' the PY_* ranges onto blocks at &H3E8, &H44C, &H5DC and &H640, each offset from
                ' the start of its range.
                If ContrMonitorName = "BQ3H" Then
                    If Add < 51 Then
                        Addr = HAT560_WConfig_Addr1 + Add
                    End If
                    If Add >= 51 And Add < 55 Then
                        Addr = HAT560_WConfig_Addr2 + Add - 51
                    End If

                Else
                    If Add < PY_System Then
                        Addr = &H3E8 + Add
                    End If
                    If Add >= PY_System And Add < PY_Input Then
                        Addr = &H44C + (Add - PY_System)
                    End If
                    If Add >= PY_Output And Add < PY_Module Then
                        Addr = &H5DC + (Add - PY_Output)
                    End If
                    If Add >= PY_Module And Add < Config_Count Then
                        Addr = &H640 + (Add - PY_Module)
                    End If
                End If
                If cmdWrite = False Then
                    If ReadWriteData(0, 6, Addr, IndataConfig(Add), 0) = False Then
                        ' Retry steps Add back by one so the For increment repeats the same
                        ' word; Cancel jumps to RETURNPROC with the bar below 100, so the call
                        ' returns False.
                        If MsgBox(Info(info_Text.写入数据失败), MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation) = MsgBoxResult.Retry Then
                            Add = Add - 1
                        Else
                            GoTo RETURNPROC
                        End If

                    End If
                End If
            ElseIf CancelFlag = 0 Then
                ' With CancelFlag at 0 the first matching index returns False and hides the bar
                ' and button, leaving the remaining words unwritten.
                WriteConfig = False
                FrmMain.ToolStripProgressBar1.Visible = False
                FrmMain.Button1.Visible = False
                Exit Function
            End If

            ' Maps the index onto 70–100 with integer division. With 55 words, index 27 gives 70 +
            ' 810 \ 54 = 85, and the last index gives exactly 100.
            FrmMain.ToolStripProgressBar1.Value = CInt(70 + Add * 30 \ (IndataConfig.GetLongLength(0) - 1))
        Next

RETURNPROC:
        ' Success is judged by the bar reaching 100, which only happens when the loop ran through
        ' the last index.
        If FrmMain.ToolStripProgressBar1.Value = 100 Then
            WriteConfig = True
            FrmMain.ToolStripProgressBar1.Visible = False
            FrmMain.Button1.Visible = False
        End If

    End Function

End Module

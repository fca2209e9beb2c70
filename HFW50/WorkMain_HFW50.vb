' Runs a step-by-step Modbus polling cycle for one device. Each call to Main_BigCycle advances
' WorkNum and performs one step: clearing commands, reading live values, uploading configuration,
' downloading configuration behind a password prompt, sending a remote-control write, or writing a
' reference register. ComCmd flags decide which steps do work, and a step whose flag is clear
' returns at once. Any failed transaction sets WorkNum to 0, so the next call restarts at the
' reset step. Configuration transfers go through BigConfig_1000, and RestoreInitPassword follows
' each successful upload and download.
Imports System.Threading
Imports SmartGen.Common

Module WorkMain_HFW50
    Public interval As UShort = 20    'Mod总线同步时间,最好不要小于20MS
    Public Event ReadMoreOverEvent_Small()

    ''' <summary>
    ''' WorkNum is incremented before dispatch. After step 6 the next call reaches 7, Case Else sets
    ''' it to 1 and does nothing, and the call after that runs step 2. Step 1 therefore runs only
    ''' when WorkNum was 0, which happens at start or after a failure.
    ''' </summary>
    Public Sub Main_BigCycle()
        Dim IF_PasswordChange As Boolean = False
        Try
            WorkNum += 1
            ' Serial settings are re-applied before every step, so a changed _BaudRate or _Parity
            ' takes effect on the next transaction.
            If COM.BaudRate <> _BaudRate Then
                COM.BaudRate = _BaudRate
                debugPrint("切换了_BaudRate @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@", False)
            End If
            If COM.Parity <> _Parity Then
                COM.Parity = _Parity
                debugPrint("切换了_Parity @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@", False)
            End If
            Select Case WorkNum
                ''''''''起始部分    强制跳过********************************
                Case 1
                    ' Clearing every pending command here means a restart after a failure drops
                    ' any queued upload, download, remote or reference request.
                    ComCmd.AlreadyPwd = False
                    ComCmd.RConfig = False
                    ComCmd.WConfig = False
                    ComCmd.WriteJZData = 0
                    ComCmd.RemoteControl = 0

                    ComCmd.RData = 0
                    ComCmd.ReadJZData = False

                    ProgressBarShow(-1)
                    ExitButtonShow(False)
                    If Com_Err = False Then
                        Com_Refresh = True
                    End If
                    ''''''''常规查询
                Case 2
                    ' Function code 1 reads 32 points from Addr_JianKong. RealTimeByteData's
                    ' length limits how much of InData is copied.
                    If ReadWriteData(ModAddr, 1,
                           Mod_Enum_HFW50.Addr_JianKong, 32, 0) = False Then
                        WorkNum = 0
                        Exit Sub
                    End If
                    Array.Copy(InData, RealTimeByteData, RealTimeByteData.Length)
                    ' RMonitorConfig is not cleared in any step, so the monitor block is re-read
                    ' on every pass while it stays set.
                    If ComCmd.RMonitorConfig Then
                        If ReadWriteData(ModAddr, 3,
                           Mod_Enum_HFW50.Addr_Monitor, Monitor.总数, 0) = False Then
                            WorkNum = 0
                            Exit Sub
                        End If
                        Array.Copy(InData, RealTimeData, RealTimeData.Length)
                        ReadMonitorConfig()
                    End If
                    ' ReadJZData is cleared only in step 1. It keeps both the monitor block and
                    ' the Adjust block at Addr_Adjust_9000 refreshing each cycle until a failure
                    ' restarts the sequence.
                    If ComCmd.ReadJZData Then
                        ''基准数据处理
                        If ReadWriteData(ModAddr, 3, Mod_Enum_HFW50.Addr_Monitor, Monitor.总数, 0) = False Then
                            WorkNum = 0
                            Exit Sub
                        End If
                        Array.Copy(InData, RealTimeData, RealTimeData.Length)
                        If ReadWriteData(ModAddr, 3, Mod_Enum_HFW50.Addr_Adjust_9000, Adjust.总数, 0) = False Then
                            WorkNum = 0
                            Exit Sub
                        End If
                        Array.Copy(InData, JZSJData, JZSJData.Length)
                    End If
                    ''''上载配置数据
                Case 3
                    If ComCmd.RConfig Then
                        ' The flag is cleared before the read, so a failed upload is not retried.
                        ' It ends the cycle with WorkNum 0 instead.
                        ComCmd.RConfig = False
                        If ReadModConfig(False) Then
                            RestoreInitPassword()
                            If InitValue(0) <> ContrMonitorName Then
                                IF_PasswordChange = True
                            End If
                            SetTitleName(InitValue(0))
                            ProgressBarShow(100)
                            ' The 100% bar stays up for about 450 ms before being hidden a few
                            ' lines below.
                            Thread.Sleep(450)
                            ReadValueFlag = True
                            FormRefresh()
                            fr.Enabled = False 'ShowValue
                            fr.Enabled = True 'ShowValue
                            ProgressBarShow(-1)
                            MsgboxShow(Info(ParaSet_HFW50.info_Text.读取配置完成))
                        Else
                            WorkNum = 0
                            Exit Sub
                        End If

                    End If
                    ''''下载配置数据
                Case 4
                    If ComCmd.WConfig = False Then
                        Exit Sub
                    End If
                    ReadValueFlag = False
                    fr.Enabled = False
                    fr.Enabled = True 'ShowValue
                    ''''写入密码
                    If ComCmd.AlreadyPwd = False Then
                        Select Case (ReadModulePassword())
                            ' A communication failure here cancels the download but leaves WorkNum
                            ' unchanged, so polling continues without a restart.
                            Case WorkMain_HFW50.ReadPWResult.通讯失败
                                ComCmd.WConfig = False
                                MsgboxShow(Info(ParaSet_HFW50.info_Text.写入数据失败))
                                Exit Sub
                            ' A cancelled or rejected dialog cancels the download without a
                            ' message box.
                            Case WorkMain_HFW50.ReadPWResult.密码错误
                                ComCmd.WConfig = False
                                ProgressBar.Visible = False
                                Exit Sub
                            Case Else
                                ComCmd.AlreadyPwd = True
                        End Select
                    End If
                    ''''''''''''''''''''''''''''''''
                    If WriteConfig() = False Then
                        MsgboxShow(Info(ParaSet_HFW50.info_Text.写入数据失败))
                        WorkNum = 0
                        Exit Sub
                    End If
                    RestoreInitPassword()
                    ProgressBarShow(-1)
                    ComCmd.WConfig = False
                    MsgboxShow(Info(ParaSet_HFW50.info_Text.模块配置写入完成))
                    ProgressBarShow(-1)
                    ComCmd.WConfig = False
                    ''''遥控
                Case 5
                    If ComCmd.RemoteControl = 0 Then
                        Exit Sub
                    End If
                    If RemoteControlFlag = 0 Then
                        ' RemoteControl is 1-based. For example, command 3 addresses Addr_Fun_05 +
                        ' 2. Flag 0 writes 0 to the coil, -1 writes RemoteControlValue as a
                        ' register, and any other value writes &HFF00.
                        If ReadWriteData(ModAddr, 5, Mod_Enum_HFW50.Addr_Fun_05 + ComCmd.RemoteControl - 1, 0, 0) = False Then
                            WorkNum = 0
                            Exit Sub
                        End If
                    ElseIf RemoteControlFlag = -1 Then
                        ' With flag -1 the register address is RemoteControl - 1 itself, not an
                        ' offset from Addr_Fun_05. For example, command 4 writes register 3.
                        If (ReadWriteData(ModAddr, 6, ComCmd.RemoteControl - 1, RemoteControlValue, 0)) = False Then
                            WorkNum = 0
                            Exit Sub
                        End If
                    Else
                        If ReadWriteData(ModAddr, 5, Mod_Enum_HFW50.Addr_Fun_05 + ComCmd.RemoteControl - 1, &HFF00, 0) = False Then
                            WorkNum = 0
                            Exit Sub
                        End If
                    End If
                    ' Only commands 5 and 6 confirm success to the user.
                    If ComCmd.RemoteControl = 5 Or ComCmd.RemoteControl = 6 Then
                        MsgboxShow(Info(ParaSet_HFW50.info_Text.成功))
                    End If
                    ' The flag returns to 1, so the next command writes &HFF00 unless
                    ' RemoteControlFlag is set again first.
                    RemoteControlFlag = 1
                    ComCmd.RemoteControl = 0
                Case 6
                    If ComCmd.WriteJZData = 0 Then
                        Exit Sub
                    End If
                    ' WriteJZData is both the trigger and the register address. JZDataBuf(0) goes
                    ' to that address, and address 0 cannot be targeted because 0 means no
                    ' request.
                    If ReadWriteData(ModAddr, 6, ComCmd.WriteJZData, JZDataBuf(0), 0) = False Then
                        WorkNum = 0
                        Exit Sub
                    End If
                    ComCmd.WriteJZData = 0
                Case Else
                    WorkNum = 1    '返回第一步
            End Select

        Catch ex As Exception
            debugPrint(ex.ToString, False)
        End Try
    End Sub

    Sub SetProgressBarValue(ByVal value As Integer)
        ProgressBarShow(value)
    End Sub

    Public Event Ev_Set_fr_Form As De_Set_fr_Form
    Public Event Ev_ChangeTreeview As De_ChangeTreeview

    ''' <summary>
    ''' Progress moves to 5 and then, on success, to 20, or stays at 5 when WriteConfigNow is True.
    ''' On failure the bar and the exit button are hidden, while the exit button is shown at the
    ''' start only when WriteConfigNow is set.
    ''' </summary>
    Public Function ReadModConfig(Optional ByVal WriteConfigNow As Boolean = False) As Boolean
        ProgressBarShow(5)
        If WriteConfigNow = True Then ExitButtonShow(True)
        If BigConfig_1000.ReadConfig() Then
            If WriteConfigNow = True Then
                ProgressBarShow(5)
            Else
                ProgressBarShow(20)
            End If
        Else
            ProgressBarShow(-1)
            ExitButtonShow(False)
            Return False
        End If
        Return True
    End Function

    Public Function ReadMonitorConfig() As Boolean

        ' The result of ReadModValue is passed through unchanged.
        If BigConfig_1000.ReadModValue() = False Then
            Return False
        End If
        Return True
    End Function
    Public Function WriteConfig() As Boolean
        ' Current module values are read before writing. Either failing call makes the function
        ' return False, and the progress bar is left as it was.
        If BigConfig_1000.ReadModValue() Then
            ProgressBarShow(5)
        Else
            Return False
        End If
        If BigConfig_1000.WriteConfig(50, 20) Then
        Else
            Return False
        End If
        Return True
    End Function

    Public Function ReadModuleInfo() As Boolean

    End Function

    Public Sub RestoreInitPassword()
        ' IFWriteContrPassword is cleared together with the password entry.
        IFWriteContrPassword = False
        ' This runs after every upload and download, so an edited password never outlasts a single
        ' transfer.
        BigConfig_1000.ConfigList(Config_1000.密码).IndataValue = BigConfig_1000.ConfigList(Config_1000.密码).InitValue
    End Sub

    ''' <summary>
    ''' Step 4 treats 通讯失败 and 密码错误 as cancelling the download, while any other value is accepted.
    ''' </summary>
    Public Enum ReadPWResult : 通讯失败 : 密码正确 : 密码错误 : End Enum


    Public Function ReadModulePassword() As ReadPWResult
        ' Reads one register at Addr_Config_1000 offset by the 密码 index and stores it in
        ' ContrPassword before the dialog opens. Only a bus failure yields 通讯失败.
        If (ReadWriteData(ModAddr, 3, Mod_Enum_HFW50.Addr_Config_1000 + Config_1000.密码, 1, 0)) = False Then
            Return ReadPWResult.通讯失败
        End If
        ContrPassword = InData(0)
        Dim InPWFrom As New InPW()
        ' The outcome depends only on the InPW dialog returning OK. Any other dialog result counts
        ' as 密码错误.
        If InPWFrom.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Return ReadPWResult.密码正确
        Else
            Return ReadPWResult.密码错误
        End If
    End Function

End Module

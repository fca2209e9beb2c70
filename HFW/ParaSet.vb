''' <summary>
''' Message texts, value lists (_C Chinese, _TW Traditional Chinese, _E English) and config labels.
''' </summary>
Module ParaSet
    ''' <summary>
    ''' Each member's position indexes info_Text_C and info_Text_E, so the enum and both arrays must
    ''' keep the same order and length; adding a message means adding a text at the same position in
    ''' each array. MsgboxShow passes 提示 (position 0) to HFW.Common.Info for its caption.
    ''' </summary>
    Public Enum info_Text
        提示
        请选择正确的控制器型号
        读取配置完成
        读取数据失败
        模块配置写入完成
        写入数据失败
        密码错误或无权操作
        读历史记录成功
        读历史记录失败
        清除历史记录失败
        清除历史记录成功
        打印发生错误
        打印完毕
        成功
    End Enum

    ''' <summary>
    ''' Fourteen texts, one per info_Text member, in enum order.
    ''' </summary>
    Public info_Text_C() As String = {"提示", "请选择正确的控制器型号", "读取配置完成", "读取数据失败", "模块配置写入完成", "写入数据失败", "密码错误或无权操作",
                                      "读历史记录成功", "读历史记录失败", "清除历史记录失败", "清除历史记录成功", "打印发生错误", "打印完毕", "成功"}
    ''' <summary>
    ''' English counterpart of info_Text_C, with the same length and order.
    ''' </summary>
    Public info_Text_E() As String = {"Information", "Please select the right controller model", "Config read complete", "Read data failed", "Module config written", "Write data failed", "Wrong password or no permission",
                                      "Event log read", "Event log read failed", "Event log clear failed", "Event log cleared", "Print error", "Print complete", "Success"}

    ' Lists shared by the printout and the HFW50 config screen.
    Public Language_C() As String = {"中文", "English"}
    ''' <summary>
    ''' Each C/TW/E triple goes to GetDisplayStr or AddComboItem with one shared index, so the three
    ''' arrays must have equal length and matching positions. AddComboItem takes its item count from
    ''' the C array.
    ''' </summary>
    Public Language_TW() As String = {"中文", "English"}
    Public Language_E() As String = {"Chinese", "English"}
    ''' <summary>
    ''' A combo box filled from this triple has the item index equal to the array position: 0 is
    ''' 未使用, 1 is 远程开机, 2 is 远程停机.
    ''' </summary>
    Public Input_C() As String = {"未使用", "远程开机", "远程停机"}
    Public Input_TW() As String = {"未使用", "遠程開機", "遠程停機"}
    Public Input_E() As String = {"Not Used", "Remote Start", "Remote Stop"}
    Public Output_C() As String = {"未使用", "加热输出", "故障输出"}
    Public Output_TW() As String = {"未使用", "加熱輸出", "故障輸出"}
    Public Output_E() As String = {"Not Used", "Heating Output", "Fault Output"}

    ' HFW50 config screen.
    Public WorkMode_C() As String = {"模式0", "模式1", "模式2"}
    Public WorkMode_TW() As String = {"模式0", "模式1", "模式2"}
    Public WorkMode_E() As String = {"Mode 0", "Mode 1", "Mode 2"}
    Public SDMode_C() As String = {"停机", "自动"}
    Public SDMode_TW() As String = {"停機", "自動"}
    Public SDMode_E() As String = {"Stop", "Auto"}
    Public InputAV_C() As String = {"闭合有效", "断开有效"}
    Public InputAV_TW() As String = {"閉合有效", "斷開有效"}
    Public InputAV_E() As String = {"Close Active", "Open Active"}
    Public OutputAV_C() As String = {"闭合有效", "断开有效"}
    Public OutputAV_TW() As String = {"閉合有效", "斷開有效"}
    Public OutputAV_E() As String = {"Close Active", "Open Active"}

    ' Built-in models' printout.
    Public SystemSet_C() As String = {"A电源-B电源", "A电源-发电", "发电-发电"}
    ''' <summary>
    ''' From here on the lists come in C/E pairs with no _TW array, and each pair must keep equal
    ''' length and order.
    ''' </summary>
    Public SystemSet_E() As String = {"Mains-Mains", "Mains-Gen", "Gen-Gen"}
    Public BreakSet_C() As String = {"断路器", "接触器", "双位开关"}
    Public BreakSet_E() As String = {"Breaker", "Contactor", "Dual Switch"}
    Public ConnInput_C() As String = {"三相四线", "三相三线", "单相两线"}
    Public ConnInput_E() As String = {"3P4W", "3P3W", "1P2W"}
    Public ChangePri_C() As String = {"A电源优先", "B电源优先", "无优先"}
    Public ChangePri_E() As String = {"A Priority", "B Priority", "No Priority"}
    Public AutoHand_C() As String = {"自动", "手动", "自动不恢复"}
    Public AutoHand_E() As String = {"Auto", "Manual", "Auto No Return"}
    ''' <summary>
    ''' Same first two entries as SystemSet_C, without 发电-发电, so position 0 and 1 mean the same in
    ''' both lists.
    ''' </summary>
    Public SystemSet520_C() As String = {"A电源-B电源", "A电源-发电"}
    Public SystemSet520_E() As String = {"Mains-Mains", "Mains-Gen"}
    Public Enable_C() As String = {"禁止", "使能"}
    Public Enable_E() As String = {"Disable", "Enable"}
    Public Output530_C() As String = {"未使用", "公共报警"}
    Public Output530_E() As String = {"Not Used", "Common Alarm"}
    ''' <summary>
    ''' First two entries of BreakSet_C, in the same positions.
    ''' </summary>
    Public BreakSet530_C() As String = {"断路器", "接触器"}
    Public BreakSet530_E() As String = {"Breaker", "Contactor"}

    ' Config word labels by IndataConfig index; an empty label is a word with no name.
    Private ReadOnly Name_C() As String = {"A电源过压值", "A电源过压返回", "A电源欠压值", "A电源欠压返回", "B电源过压值", "B电源过压返回", "B电源欠压值", "B电源欠压返回",
        "A电源过频值", "A电源欠频值", "B电源过频值", "B电源欠频值", "A电源正常延时", "A电源异常延时", "B电源正常延时", "B电源异常延时", "合闸延时", "分闸延时",
        "开机延时", "停机延时", "合闸脉冲", "分闸脉冲", "切换间隔", "模块地址", "", "", "", "", "额定电压", "额定频率", "系统设置", "开关类型", "接线方式",
        "优先选择", "输出口", "", "", "", "", "输入口", "", "", "", "", "", "", "", "", "", "", "", "语言", "", "自动手动", ""}
    ''' <summary>
    ''' Like Name_C, this holds 55 labels (indices 0 to 54), one per IndataConfig word, and must
    ''' keep Name_C's positions. For example, index 51 is the language word and index 53 is
    ''' auto/manual.
    ''' </summary>
    Private ReadOnly Name_E() As String = {"A Over Volt", "A Over Volt Return", "A Under Volt", "A Under Volt Return", "B Over Volt", "B Over Volt Return", "B Under Volt", "B Under Volt Return",
        "A Over Freq", "A Under Freq", "B Over Freq", "B Under Freq", "A Normal Delay", "A Abnormal Delay", "B Normal Delay", "B Abnormal Delay", "Close Delay", "Open Delay",
        "Start Delay", "Stop Delay", "Close Pulse", "Open Pulse", "Transfer Rest", "Module Address", "", "", "", "", "Rated Volt", "Rated Freq", "System Type", "Breaker Type", "Connection",
        "Priority", "Output", "", "", "", "", "Input", "", "", "", "", "", "", "", "", "", "", "", "Language", "", "Auto/Manual", ""}
    ''' <summary>
    ''' Name520_C holds 41 labels (indices 0 to 40), the same number as Config_Count. Index 12
    ''' (PY_System) is 系统设置 and index 35 (PY_Output) is 输出口1.
    ''' </summary>
    Private ReadOnly Name520_C() As String = {"A电源正常延时", "A电源异常延时", "B电源正常延时", "B电源异常延时", "合闸延时", "分闸延时", "开机延时", "停机延时", "", "", "", "",
        "系统设置", "额定电压", "额定频率", "过压使能", "过压值", "过压返回值", "过压延时", "", "欠压值", "欠压返回值", "欠压延时", "欠压使能", "过频值", "过频返回值", "过频延时",
        "过频使能", "欠频值", "欠频返回值", "欠频延时", "缺相使能", "逆相序使能", "", "", "输出口1", "输出口2", "优先选择", "模块地址", "", "开关类型"}
    Private ReadOnly Name520_E() As String = {"A Normal Delay", "A Abnormal Delay", "B Normal Delay", "B Abnormal Delay", "Close Delay", "Open Delay", "Start Delay", "Stop Delay", "", "", "", "",
        "System Type", "Rated Volt", "Rated Freq", "Over Volt Enable", "Over Volt", "Over Volt Return", "Over Volt Delay", "", "Under Volt", "Under Volt Return", "Under Volt Delay", "Under Volt Enable", "Over Freq", "Over Freq Return", "Over Freq Delay",
        "Over Freq Enable", "Under Freq", "Under Freq Return", "Under Freq Delay", "Loss of Phase Enable", "Phase Sequence Enable", "", "", "Output 1", "Output 2", "Priority", "Module Address", "", "Breaker Type"}
    ''' <summary>
    ''' Starts as the BQ3H Chinese labels, so GetName already works before either init call runs.
    ''' The init subs swap only the array reference.
    ''' </summary>
    Private ConfigName() As String = Name_C

    ''' <summary>
    ''' Loads the BQ3H labels in the language of InitValue(1).
    ''' </summary>
    Public Sub Fun_Name_init()
        ' When InitValue(1) equals 0, the Chinese labels are used; any other value gives English.
        ' No traditional Chinese label set exists.
        ConfigName = IIf(InitValue(1) = 0, Name_C, Name_E)
    End Sub

    ''' <summary>
    ''' Loads the labels of the other built-in models in the language of InitValue(1).
    ''' </summary>
    Public Sub Fun_Name_init520()
        ' Same language choice as Fun_Name_init. After this call the valid GetName indices shrink
        ' from 0 to 54 down to 0 to 40.
        ConfigName = IIf(InitValue(1) = 0, Name520_C, Name520_E)
    End Sub

    ''' <summary>
    ''' Has no bounds check: an index past the loaded set throws IndexOutOfRangeException. A word
    ''' with no name returns an empty string, not Nothing.
    ''' </summary>
    Public Function GetName(ByVal i As Integer) As String
        Return ConfigName(i)
    End Function
End Module

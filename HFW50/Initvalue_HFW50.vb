''' <summary>
''' Fills in the default value of every Config_1000 setting, then wraps that table in BigConfig_1000
''' along with its base address, count and name.
''' </summary>
Module Initvalue_HFW50
    ''' <summary>
    ''' An upper bound of 总数 - 1 gives one slot per Config_1000 member, 13 in all.
    ''' </summary>
    Public InitValue_Config_1000(Config_1000.总数 - 1) As UShort

    Public Sub SetInitvalue()
        InitValue_Config_1000(Config_1000.语言) = 0
        InitValue_Config_1000(Config_1000.密码) = 318
        InitValue_Config_1000(Config_1000.断开温度) = 40
        InitValue_Config_1000(Config_1000.复位温度) = 25
        InitValue_Config_1000(Config_1000.工作温度) = 40
        InitValue_Config_1000(Config_1000.工作时间) = 90
        InitValue_Config_1000(Config_1000.工作模式) = 0
        InitValue_Config_1000(Config_1000.上电模式) = 0
        InitValue_Config_1000(Config_1000.模块地址) = 1
        InitValue_Config_1000(Config_1000.输入口输入类型) = 0
        InitValue_Config_1000(Config_1000.输入口有效类型) = 0
        InitValue_Config_1000(Config_1000.输出口输出类型) = 0
        InitValue_Config_1000(Config_1000.输出口有效类型) = 0

        ' Runs last, so the table it receives already holds every default.
        BigConfig_1000 = New BigConfig(InitValue_Config_1000, Addr_Config_1000, Config_1000.总数, "Config_1000")
    End Sub
End Module

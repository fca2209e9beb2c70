''' <summary>
''' Holds the register base addresses and the enums whose member positions name this device's data
''' items. Each enum that ends in 总数 uses that member as its count; SetInitvalue relies on this when
''' it sizes its table and builds BigConfig_1000 from Config_1000.
''' </summary>
Module Mod_Enum_HFW50
    ''' <summary>
    ''' The base addresses are Public fields, not constants, so other code can change them.
    ''' Addr_JianKong and Addr_Monitor share the value 0, and Addr_Config_1000 is passed to
    ''' BigConfig in SetInitvalue.
    ''' </summary>
    Public Addr_JianKong As UShort = 0
    Public Addr_Monitor As UShort = 0
    Public Addr_Config_1000 As UShort = 1000
    Public Addr_Adjust_9000 As UShort = 9000
    Public Addr_Fun_05 As UShort = 15000
    Public Addr_9900 As UShort = 9900

    Public Enum JianKong
        JianKong0
        JianKong1
        总数
    End Enum

    ''' <summary>
    ''' JianKong0 and JianKong1 each list 16 entries, at positions 0 to 15, before 总数. Each 保留n name
    ''' carries its own position n.
    ''' </summary>
    Public Enum JianKong0
        水温传感器开路
        水温传感器短路
        保留2
        保留3
        电机风机开路
        水泵开路
        电热塞开路
        保留7
        点火失败
        过热传感器开路
        过热传感器短路
        电源电压过高
        电源电压过低
        干烧保护
        点火尾气传感器开路
        点火尾气传感器短路
        总数
    End Enum

    Public Enum JianKong1
        保留0
        保留1
        保留2
        保留3
        保留4
        保留5
        保留6
        保留7
        停机
        自动
        加热
        泵油
        火焰熄灭
        保留13
        输入口
        输出口
        总数
    End Enum

    Public Enum Monitor
        当前温度
        电池电压
        断开温度
        复位温度
        泵油频率
        工作时间
        工作温度
        工作模式
        尾气温度
        工作阶段
        上电模式
        过热传感器温度
        累计油耗
        型号
        版本号
        累计运行时间
        总数
    End Enum

    Public Enum Adjust
        电池电压系数
        总数
    End Enum

    ''' <summary>
    ''' Unlike the other enums, Fun_05 has no 总数 member, so it gives no count.
    ''' </summary>
    Public Enum Fun_05
        自动
        停机
        加热
        手动泵油
        恢复出厂值
        恢复标准值
    End Enum

    Public Enum BaseInfo
        BootLoader版本
        BootLoader修订版本
        BootLoader发布年
        BootLoader发布月
        BootLoader发布日
        软件版本
        软件修订版本
        软件发布年
        软件发布月
        软件发布日
        硬件版本
        硬件修订版本
        硬件发布年
        硬件发布月
        硬件发布日
        产品名称
        产品型号
        模块ID低
        模块ID高
        保留19
        保留20
        保留21
        保留22
        总数
    End Enum

    ''' <summary>
    ''' The order here fixes each setting's slot in InitValue_Config_1000, and 总数 comes out as 13.
    ''' </summary>
    Public Enum Config_1000
        语言
        密码
        断开温度
        复位温度
        工作温度
        工作时间
        工作模式
        上电模式
        模块地址
        输入口输入类型
        输入口有效类型
        输出口输出类型
        输出口有效类型
        总数
    End Enum

End Module

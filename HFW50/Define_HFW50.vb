Imports NorleNix.Common

''' <summary>
''' Holds program-wide shared state: a real-time data buffer, calibration data, password fields, the
''' selected curve definition, event records and controller description text. BigConfig_1000 stays
''' Nothing until SetInitvalue builds it from the default array, so any code that uses it must run
''' after that call.
''' </summary>
Module Define_HFW50
    ''' <summary>
    ''' Upper bound 1, so this holds two words, at indices 0 and 1.
    ''' </summary>
    Public RealTimeByteData(1) As UShort

    Public InPWAlert As New InPW()

    ''' <summary>
    ''' Upper bound 0 gives a single element.
    ''' </summary>
    Public JZCSData(0) As UShort '校准数据的个数

    '曲线定义结构体
    Public Structure Curve
        Dim Points() As Point
    End Structure
    Public Curve_CommBox As ComboBox   '曲线所在组合框
    Public Curve_Mpa As Boolean  ' 显示压力单位为MPa
    Public ReadModdataCount As Integer
    Public BigConfig_1000 As BigConfig
    Public BigConfig_2000 As BigConfig

    ''' <summary>
    ''' Points starts as Nothing, so it must be assigned before it is indexed or counted.
    ''' </summary>
    Public DisCurve As Curve
    Public IFWriteContrPassword As Boolean

    Public ModPassword As UShort

    Public Enum _Curve_Type
        温度
        油压
        液位
    End Enum

    Public Enum _Curve_DefineName
        自定义电阻曲线
        自定义4_20mA
        自定义0_5V
        自定义电流电压曲线
    End Enum

    Public Structure _CurveDefine
        Dim Curve_Pro As Boolean
        Dim Curve_Pro_BaseX As Integer
        Dim Curve_Pro_BaseY As Integer
        Dim Curve_Type As _Curve_Type
        Dim Curve_User As Boolean '是否是用户曲线
        Dim Curve_DefineName As _Curve_DefineName
        ''' <summary>
        ''' As a Byte, the index can only range from 0 to 255.
        ''' </summary>
        Dim Curve_Index As Byte
        Dim Curve_Name As String  '曲线名称
        Dim Curve_Caption As String '曲线标题
    End Structure

    Public CurveDefine As _CurveDefine


    ''' <summary>
    ''' Inside Mod_Event, references to EventRecord resolve to that module's own member and
    ''' structure, not to these.
    ''' </summary>
    Public Structure _EventRecord
        Dim EventType As String
        Dim EventItem As String
        Dim EventDate As String
        Dim EventTime As String

        Dim 市电UAB As String
        Dim 市电UBC As String
        Dim 市电UCA As String
        Dim 市电频率 As String

        Dim 发电UAB As String
        Dim 发电UBC As String
        Dim 发电UCA As String
        Dim 发电频率 As String

        Dim A相电流 As String
        Dim B相电流 As String
        Dim C相电流 As String

        Dim 水温温度值 As String
        Dim 油压值 As String
        Dim 液位值 As String

        Dim 转速 As String
        Dim 电池电压 As String
        Dim 有功功率 As String
    End Structure

    ''' <summary>
    ''' Stays Nothing until resized; ReadEventlogF fills Mod_Event's own array, not this one.
    ''' </summary>
    Public EventRecord() As _EventRecord

    ' 记录电脑信息
    Public Structure _Config_string
        Dim 控制器描述1 As String
        Dim 控制器描述2 As String
    End Structure

    Public Config_string As _Config_string

End Module

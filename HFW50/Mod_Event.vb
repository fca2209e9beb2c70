' Reads the device's event log and turns it into display strings. ReadEventlogF fetches a two-word
' header at EventAddr and then one block of 13-word records. It decodes each record through the
' Event_Index offsets and the language tables into EventRecord, reorders the array and raises
' ReadOverEvent. ClearEvent writes zero to the two header words and raises Clear_Event. Both
' functions return False as soon as a ReadWriteData call fails.
Imports NorleNix.Common

Module Mod_Event
    ''' <summary>
    ''' Holds one decoded log entry. Every field is text, including the voltages, which take the
    ''' number's decimal form.
    ''' </summary>
    Public Structure _EventRecord
        Dim EventType As String
        Dim EventItem As String
        Dim EventTime As String

        Dim VA1 As String
        Dim VB1 As String
        Dim VC1 As String
        Dim VA2 As String
        Dim VB2 As String
        Dim VC2 As String
        Dim Frequency1 As String
        Dim Frequency2 As String
        Dim VoltStatus1 As String
        Dim VoltStatus2 As String
    End Structure

    ''' <summary>
    ''' Gives the word offsets inside one record. Its 13 members must match FanWei in ReadEventlogF,
    ''' and reordering them changes which word each field is read from.
    ''' </summary>
    Public Enum Event_Index
        事件
        年月
        日时
        分秒
        VA1
        VB1
        VC1
        VA2
        VB2
        VC2
        频率1
        频率2
        S1S2电压情况
    End Enum

    ''' <summary>
    ''' The header's two words sit at EventAddr and EventAddr + 1, and the records start at
    ''' EventAddr + 2.
    ''' </summary>
    Public Const EventAddr As UInt32 = 10000
    Public EventRecord() As _EventRecord

    Public Event ReadOverEvent()
    Public Event Clear_Event()

#Region "正则"

    ''' <summary>
    ''' Each group holds parallel tables of equal length in simplified Chinese, traditional Chinese
    ''' and English. A group is indexed by one byte of a record word, and GetDisplayStr receives all
    ''' three tables plus that index.
    ''' </summary>
    Public Event_Type_C() As String = {"动作事件", "警告事件", "故障事件", "操作事件"}
    Public Event_Type_TW() As String = {"動作事件", "警告事件", "故障事件", "操作事件"}
    Public Event_Type_E() As String = {"Action Event", "Warn Event", "Fault Event", "Operation Event"}

    Public 动作_Info_C() As String = {"A电源合闸输出", "B电源合闸输出", "分闸输出", "发电机组开机", "发电机组A开机", "发电机组B开机", "发电机组停机", _
                                                    "发电机组A停机", "发电机组B停机", "自动模式", "手动模式", _
                                                    "保留", "保留", "保留", "保留"}

    Public 动作_Info_TW() As String = {"A電源合閘輸出", "B電源合閘輸出", "分閘輸出", "發電機組開機", "發電機組A開機", "發電機組B開機", "發電機組停機", _
                                                     "發電機組A停機", "發電機組B停機", "自動模式", "手動模式", _
                                                     "保留", "保留", "保留", "保留"}

    Public 动作_Info_E() As String = {"Closing A", "Closing B", "Opening", "Genset Start", "Genset A Start", "Genset B Start", _
                                                      "Genset Stop", "Genset A Stop", "Genset B Stop", "Auto Mode", "Manual Mode", _
                                                              "Reserved", "Reserved", "Reserved", "Reserved"}


    Public 警告_Info_C() As String = {"强制分断警告报警"}

    Public 警告_Info_TW() As String = {"強制分斷警告報警"}

    Public 警告_Info_E() As String = {"Forced Open Warn"}

    Public 故障_Info_C() As String = {"A电源合闸失败", "A电源分闸失败", "B电源合闸失败", "B电源分闸失败", _
                                                "强制分断故障报警", "发电机组A故障", "发电机组B故障", "开关脱扣报警", "AB同时合闸故障", "保留"}

    Public 故障_Info_TW() As String = {"A電源合閘失敗", "A電源分閘失敗", "B電源合閘失敗", "B電源分閘失敗", _
                                               "強制分斷故障報警", "發電機組A故障", "發電機組B故障", "開關脫扣報警", "AB同時合閘故障", "保留"}

    Public 故障_Info_E() As String = {"A Failed to Close ", "A Failed to Open ", "B Failed to Close ", "B Failed to Open ", _
                                               "Forced Open Fault", "Genset A Fault", "Genset B Fault", "Switch Trip Alarm", "Simult. Dual Close", "Reserved"}

    ''' <summary>
    ''' The Volt_status1 tables are indexed by the low byte of the S1S2电压情况 word, and the
    ''' Volt_status2 tables by its high byte.
    ''' </summary>
    Public Volt_status1_C() As String = {"A电源正常鉴别", "A电源异常鉴别", "A电源电压正常", "A电源电压无", _
                                                  "A电源电压过高", "A电源电压过低", "A电源频率过高", "A电源频率过低", "A电源缺相", "A电源逆相序"}

    Public Volt_status1_TW() As String = {"A电源正常鑒別", "A电源異常鑒別", "A电源電壓正常", "A电源無電壓", _
                                                  "A电源電壓過高", "A电源電壓過低", "A电源頻率過高", "A电源頻率過低", "A电源欠相", "A电源逆相序"}

    Public Volt_status1_E() As String = {"A Available", "A Unavailable", "A Available", "A Blackout", _
                                                    "A Over Volt", "A Under Volt", "A Over Freq ", "A Under Freq", "A Loss Of Phase", "A Phase Seq Wrong"}

    Public Volt_status2_C() As String = {"B电源正常鉴别", "B电源异常鉴别", "B电源电压正常", "B电源电压无", _
                                                  "B电源电压过高", "B电源电压过低", "B电源频率过高", "B电源频率过低", "B电源缺相", "B电源逆相序"}

    Public Volt_status2_TW() As String = {"B电源正常鑒別", "B电源異常鑒別", "B电源電壓正常", "B电源無電壓", _
                                                  "B电源電壓過高", "B电源電壓過低", "B电源頻率過高", "B电源頻率過低", "B电源欠相", "B电源逆相序"}

    Public Volt_status2_E() As String = {"B Available", "B Unavailable", "B Available", "B Blackout", _
                                                    "B Over Volt", "B Under Volt", "B Over Freq ", "B Under Freq", "B Loss Of Phase", "B Phase Seq Wrong"}


#End Region

    Public Function ReadEventlogF() As Boolean
        ' Words per record, equal to the member count of Event_Index.
        Dim FanWei As Short = 13 '_eventRecord 除去事件公布

        ' 读取日志
        If Not ReadWriteData(ModAddr, 3, EventAddr, 2, 0) Then
            Return False
        End If

        ' Header word 0 is the number of stored records. Word 1, EventIndex, is used only by the
        ' reordering at the end.
        Dim EventTotalCount As Short = InData(0)
        Dim EventIndex As Short = InData(1)

        ' With no records, the array is reset to one default element whose fields are Nothing, and
        ' ReadOverEvent is not raised.
        If EventTotalCount = 0 Then
            ReDim EventRecord(0)
            Return True
        End If

        ReDim EventRecord(EventTotalCount - 1)

        ' All records arrive in one read of count × 13 words; for example, 49 records is 637
        ' words.
        If Not ReadWriteData(ModAddr, 3, EventAddr + 2, EventTotalCount * FanWei, 0) Then
            Return False
        End If

        Dim EventNumber As Short = 0

        ' i walks the block one record at a time (0, 13, 26, …) while EventNumber counts records,
        ' so i plus an Event_Index member addresses one field.
        For i As Short = 0 To EventTotalCount * FanWei - 1 Step FanWei
            ' 动作类型
            EventRecord(EventNumber).EventType = GetDisplayStr(Event_Type_C, Event_Type_TW, Event_Type_E, InData(i + Event_Index.事件) >> 8)

            ' 动作内容
            Select Case InData(i + Event_Index.事件) >> 8
                Case 0
                    EventRecord(EventNumber).EventItem = GetDisplayStr(动作_Info_C, 动作_Info_TW, 动作_Info_E, InData(i + Event_Index.事件) And &HFF)

                Case 1
                    EventRecord(EventNumber).EventItem = GetDisplayStr(警告_Info_C, 警告_Info_TW, 警告_Info_E, InData(i + Event_Index.事件) And &HFF)

                Case 2
                    EventRecord(EventNumber).EventItem = GetDisplayStr(故障_Info_C, 故障_Info_TW, 故障_Info_E, InData(i + Event_Index.事件) And &HFF)

            End Select

            ' 事件日期
            EventRecord(EventNumber).EventTime = "20" + Right(Format(InData(i + Event_Index.年月) And &HFF, "00"), 2) + "-" + Right(Format(InData(i + Event_Index.年月) >> 8, "00"), 2) + "-" + Right(Format(InData(i + Event_Index.日时) And &HFF, "00"), 2) + " " + Right(Format(InData(i + Event_Index.日时) >> 8, "00"), 2) + ":" + Right(Format(InData(i + Event_Index.分秒) And &HFF, "00"), 2) + ":" + Right(Format(InData(i + Event_Index.分秒) >> 8, "00"), 2)

            ' Assigning a number to a String field stores its decimal text.
            EventRecord(EventNumber).VA1 = InData(i + Event_Index.VA1)
            EventRecord(EventNumber).VB1 = InData(i + Event_Index.VB1)
            EventRecord(EventNumber).VC1 = InData(i + Event_Index.VC1)

            EventRecord(EventNumber).VA2 = InData(i + Event_Index.VA2)
            EventRecord(EventNumber).VB2 = InData(i + Event_Index.VB2)
            EventRecord(EventNumber).VC2 = InData(i + Event_Index.VC2)

            ' Frequency words hold tenths, so 500 becomes "50.0".
            EventRecord(EventNumber).Frequency1 = Format(InData(i + Event_Index.频率1) / 10, "0.0")
            EventRecord(EventNumber).Frequency2 = Format(InData(i + Event_Index.频率2) / 10, "0.0")

            EventRecord(EventNumber).VoltStatus1 = GetDisplayStr(Volt_status1_C, Volt_status1_TW, Volt_status1_E, InData(i + Event_Index.S1S2电压情况) And &HFF)
            EventRecord(EventNumber).VoltStatus2 = GetDisplayStr(Volt_status2_C, Volt_status2_TW, Volt_status2_E, InData(i + Event_Index.S1S2电压情况) >> 8)

            EventNumber += 1
        Next

        ' With fewer than 49 records, or an index of 0, the whole array is reversed. Otherwise the
        ' first EventIndex entries and the rest are reversed separately, each staying in place.
        ' For example, with 50 records and index 10, positions 0–9 hold records 9..0 and positions
        ' 10–49 hold records 49..10.
        If EventTotalCount < 49 Then
            Array.Reverse(EventRecord)
        Else
            If EventIndex = 0 Then
                Array.Reverse(EventRecord)
            Else
                Array.Reverse(EventRecord, 0, EventIndex)
                Array.Reverse(EventRecord, EventIndex, EventTotalCount - EventIndex)
            End If
        End If
        RaiseEvent ReadOverEvent()
        Return True

    End Function
    ''' <summary>
    ''' Writes zero to both header words with argument 6 and station 0. The second write runs only
    ''' if the first succeeds, and Clear_Event fires only when both do.
    ''' </summary>
    Public Function ClearEvent() As Boolean

        '清空事件1-16
        If Not ReadWriteData(0, 6, EventAddr, 0, 0) Then
            Return False
        End If

        '清空事件16-32
        If Not ReadWriteData(0, 6, EventAddr + 1, 0, 0) Then
            Return False
        End If

        RaiseEvent Clear_Event()
        Return True
    End Function


End Module

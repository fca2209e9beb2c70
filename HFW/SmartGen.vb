Namespace Global.SmartGen

    ''' <summary>
    ''' The frame: base class of a controller module (HFW50 inherits it) and the state that the
    ''' program and its modules share.
    ''' </summary>
    Public Class Common

        ''' <summary>
        ''' GetDisplayStr maps SimpChinese to the C array and TradChinese to the TW array; English
        ''' and any other value fall to the E array.
        ''' </summary>
        Public Enum _Language
            SimpChinese = 0
            English = 1
            TradChinese = 2
        End Enum

        ''' <summary>
        ''' Request flags shared between the forms and the communication cycle. Frm_Adjust sets
        ''' ReadJZData and WriteJZData, and Frm_Monitor sets RMonitorConfig and RemoteControl. The
        ''' Integer members carry a value instead of on/off: RemoteControl holds a button index plus
        ''' one, and WriteJZData a register address.
        ''' </summary>
        Public Structure _ComCmd
            Dim RConfig As Boolean
            Dim WConfig As Boolean
            Dim RModeConfig As Boolean
            Dim ReadEventLog As Boolean
            Dim ClrEventLog As Boolean
            Dim ReadJZData As Boolean
            Dim WritePicture As Boolean
            Dim AlreadyPwd As Boolean
            Dim RMonitorConfig As Boolean
            Dim RData As Integer
            Dim RemoteControl As Integer
            Dim WriteJZData As Integer
        End Structure

        Public Delegate Sub De_Set_fr_Form(ByVal frm As Form)
        Public Delegate Sub De_ChangeTreeview(ByVal name As String)

        ' Register layout: config blocks read at 1000, 1100, 1500 and 1600 land at these offsets.
        Public Const PY_Timers As UShort = 0
        Public Const PY_System As UShort = 12
        Public Const PY_Input As UShort = 35
        ''' <summary>
        ''' PY_Input and PY_Output share offset 35.
        ''' </summary>
        Public Const PY_Output As UShort = 35
        Public Const PY_Module As UShort = 37
        ''' <summary>
        ''' Equals the number of labels in Name520_C and Name520_E.
        ''' </summary>
        Public Const Config_Count As UShort = 41
        Public Const HAT560_RConfig_InitAddr As UShort = 0
        Public Const HAT560_WConfig_Addr1 As UShort = 0
        Public Const HAT560_WConfig_Addr2 As UShort = 51
        Public Const JianKongAddr As UShort = 200
        Public Const HAT560_Adjust_Addr As UShort = 300
        Public Const CompanyJZAddr As UShort = 400
        Public Const AddrPic As UInteger = &H10000

        ''' <summary>
        ''' &amp;H2710 is 10000, the same address as Mod_Event.EventAddr.
        ''' </summary>
        Public Const EventAddr As UInt32 = &H2710
        Public Const EventCount As UShort = 398

        ''' <summary>
        ''' Read on every GetDisplayStr call. Forms only re-label when they run their Linguister,
        ''' for example on EnabledChanged, so text already shown stays in the old language until
        ''' then.
        ''' </summary>
        Public Shared Language As _Language
        Public Shared ReadValueFlag As Boolean
        Public Shared fr As Form
        Public Shared Frm_MDI As Form
        Public Shared TopLabel As Label
        Public Shared ProgressBar As ToolStripProgressBar
        Public Shared ComCmd As _ComCmd
        Public Shared WorkNum As Integer
        ''' <summary>
        ''' One serial port shared by the whole program. Its defaults are set by the next fields:
        ''' 9600 baud, no parity and one stop bit.
        ''' </summary>
        Public Shared COM As New IO.Ports.SerialPort
        Public Shared _BaudRate As Integer = 9600
        Public Shared _Parity As IO.Ports.Parity = IO.Ports.Parity.None
        Public Shared Com_Err, Com_Hold, ComData_Err, Com_Refresh, USB_Com As Boolean
        Public Shared YzCode, CRCH, CRCL As Byte
        Public Shared StopBits As Integer = 1
        Public Shared InitValue(5) As String
        Public Shared OperatePW(1, 1) As String
        Public Shared OperatePower As Integer
        Public Shared RemoteControlFlag As Integer
        Public Shared RemoteControlValue As UShort
        Public Shared ReadWriteFlag As Boolean
        Public Shared CancelFlag As Integer = 1
        Public Shared ControlTypeFlag As Boolean
        ''' <summary>
        ''' Slave address that BigConfig passes to every ReadWriteData call; it defaults to 1.
        ''' </summary>
        Public Shared ModAddr As Byte = 1
        Public Shared ContrMonitorName As String = ""
        Public Shared ContrMonitorSofVersion As String = ""
        Public Shared Return_FunNum As UShort
        Public Shared BitData(3) As UShort
        Public Shared ModConfig(54) As UShort
        ''' <summary>
        ''' IndataConfig and ModConfig each hold 55 words (0 to 54), matching the length of Name_C
        ''' and Name_E.
        ''' </summary>
        Public Shared IndataConfig(54) As UShort
        Public Shared ZJDataTime(19) As UShort
        Public Shared PicData(,) As Byte
        ''' <summary>
        ''' A 22 by 8 table of strings, indices 0 to 21 and 0 to 7.
        ''' </summary>
        Public Shared EventLog(21, 7) As String

        ''' <summary>
        ''' Shared read buffer that each ReadWriteData call refills, so callers must copy out what they
        ''' need before the next read.
        ''' </summary>
        Public Shared InData() As UShort
        ''' <summary>
        ''' Sixteen words; Frm_Monitor reads index i for each Monitor entry and Frm_Adjust reads the
        ''' Monitor.电池电压 entry.
        ''' </summary>
        Public Shared RealTimeData(15) As UShort
        ''' <summary>
        ''' Fifteen words; Frm_Adjust shows the Adjust.电池电压系数 entry.
        ''' </summary>
        Public Shared JZSJData(14) As UShort
        ''' <summary>
        ''' Frm_Adjust puts the new ratio in element 0 before it sets ComCmd.WriteJZData.
        ''' </summary>
        Public Shared JZDataBuf(0) As Long ' 校准数据缓冲区
        Public Shared Tmr_Rxd_Flag As Boolean '定时器接收数据标志
        ''' <summary>
        ''' Same value as the 密码 default in SetInitvalue.
        ''' </summary>
        Public Shared ContrPassword As UShort = 318

        ''' <summary>
        ''' These Overridable hooks do nothing, and the Functions return False, unless a module
        ''' class overrides them. Callers of the base versions therefore always see a failure.
        ''' </summary>
        Public Overridable Sub LoadTree(ByRef TV As TreeView)
        End Sub

        Public Overridable Sub TreeViewEvents(ByVal e As TreeViewEventArgs)
        End Sub

        Public Overridable Function SaveFile(ByVal FileName As String) As Boolean
            Return False
        End Function

        Public Overridable Function LoadFile(ByVal FileName As String) As Boolean
            Return False
        End Function

        Public Overridable Function ConvertConfigFile(ByVal Filename As String, ByVal tempStr As String) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Opens the port when the cycle asks for it through Com_Refresh.
        ''' </summary>
        Public Overridable Sub Main_Cycle()
            If Com_Refresh Then
                ' The flag is cleared before OpenCom runs, so each request opens the port only
                ' once, even if OpenCom fails.
                Com_Refresh = False
                HFW.Common.OpenCom()
            End If
        End Sub

        ''' <summary>
        ''' Only the array chosen by Language is indexed, so the other two may be shorter. The index
        ''' must be valid for the chosen one; for example, with English and index 2, E(2) is
        ''' returned.
        ''' </summary>
        Public Shared Function GetDisplayStr(ByVal C() As String, ByVal TW() As String, ByVal E() As String, ByVal index As Integer) As String
            Select Case Language
                Case _Language.SimpChinese
                    Return C(index)
                Case _Language.TradChinese
                    Return TW(index)
                Case Else
                    Return E(index)
            End Select
        End Function

        ''' <summary>
        ''' A value below 0 hides the bar.
        ''' </summary>
        Public Shared Sub ProgressBarShow(ByVal value As Integer)
            ' A value of 0 or more must also lie within the bar's Minimum and Maximum, because
            ' ToolStripProgressBar.Value throws ArgumentOutOfRangeException outside them.
            ProgressBar.Visible = value >= 0
            If value >= 0 Then ProgressBar.Value = value
        End Sub

        Public Shared Sub ExitButtonShow(ByVal show As Boolean)
            ' Frm_MDI must be an HFW.FrmMain, or CType throws InvalidCastException.
            CType(Frm_MDI, HFW.FrmMain).Button1.Visible = show
        End Sub

        Public Shared Sub MsgboxShow(ByVal text As String)
            MsgBox(text, MsgBoxStyle.Information, HFW.Common.Info(HFW.ParaSet.info_Text.提示))
        End Sub

        Public Shared Sub SetTitleName(ByVal name As String)
            Frm_MDI.Text = "HFW - " & name
        End Sub

        Public Shared Sub FormRefresh()
            ' fr may be Nothing before a child form is assigned, and then nothing is refreshed.
            If fr IsNot Nothing Then fr.Refresh()
        End Sub
    End Class

    Public Class SharedFun
        ''' <summary>
        ''' Clears the list first, so calling it again after a language change replaces the items
        ''' instead of duplicating them. The selected language's array must have at least as many
        ''' entries as C.
        ''' </summary>
        Public Shared Sub AddComboItem(ByVal cbo As ComboBox, ByVal C() As String, ByVal TW() As String, ByVal E() As String)
            cbo.Items.Clear()
            For i As Integer = 0 To C.Length - 1
                cbo.Items.Add(Common.GetDisplayStr(C, TW, E, i))
            Next
        End Sub
    End Class
End Namespace

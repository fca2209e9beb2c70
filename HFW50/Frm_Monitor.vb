''' <summary>
''' Module monitoring: the 16 Monitor values and the named status bits (the 保留 bits are left
''' out), refreshed every 500 ms while the cycle reads them (RMonitorConfig); one button per
''' remote command (Fun_05).
''' </summary>
Public Class Frm_Monitor
    Inherits Form

    ''' <summary>
    ''' Sixteen English labels in Monitor enum order, indexed by the same i as RealTimeData. They
    ''' are used only when Language is English.
    ''' </summary>
    Private ReadOnly Monitor_E() As String = {"Current Temp", "Battery Volt", "Break Temp", "Reset Temp", "Pump Freq", "Work Time",
        "Work Temp", "Work Mode", "Exhaust Temp", "Work Stage", "Poweron Mode", "Overheat Temp", "Fuel Used", "Model", "Version", "Total Run Time"}
    ''' <summary>
    ''' Thirty-two English labels indexed by status bit number k, not by list row.
    ''' </summary>
    Private ReadOnly JianKong_E() As String = {"Water Temp Sensor Open", "Water Temp Sensor Short", "", "", "Fan Motor Open", "Water Pump Open",
        "Glow Plug Open", "", "Ignition Failed", "Overheat Sensor Open", "Overheat Sensor Short", "Supply Volt High", "Supply Volt Low",
        "Dry Burn", "Exhaust Sensor Open", "Exhaust Sensor Short",
        "", "", "", "", "", "", "", "", "Stop", "Auto", "Heating", "Pumping", "Flame Out", "", "Input", "Output"}
    ''' <summary>
    ''' English labels in Fun_05 enum order, one per button.
    ''' </summary>
    Private ReadOnly Fun_05_E() As String = {"Auto", "Stop", "Heat", "Manual Pump", "Factory Reset", "Restore Standard"}

    Private ListView1 As New ListView
    Private ListView2 As New ListView
    Private WithEvents Timer1 As New System.Windows.Forms.Timer
    ''' <summary>
    ''' The Chinese labels are the Monitor and JianKong enum member names, filled in New.
    ''' </summary>
    Private Monitor_C(Monitor.总数 - 1) As String
    Private JianKong_C(31) As String
    ''' <summary>
    ''' The button count comes from the number of Fun_05 names, so Fun_05_E needs at least that many
    ''' entries when English is selected.
    ''' </summary>
    Private Fun_05_C() As String = [Enum].GetNames(GetType(Fun_05))
    Private Bits As New List(Of Integer)   '显示的监控位, 保留位除外
    Private Buttons As New List(Of Button)

    Public Sub New()
        For i As Integer = 0 To Monitor.总数 - 1
            Monitor_C(i) = [Enum].GetName(GetType(Monitor), i)
        Next
        For k As Integer = 0 To 31
            ' Bits 0 to 15 are named from JianKong0 and bits 16 to 31 from JianKong1 at k - 16.
            ' For example, bit 20 is JianKong1 member 4.
            JianKong_C(k) = IIf(k < 16, [Enum].GetName(GetType(JianKong0), k), [Enum].GetName(GetType(JianKong1), k - 16))
            ' Bits holds the shown bit numbers in ascending order, and row n of ListView2 shows
            ' bit Bits(n).
            If Not JianKong_C(k).StartsWith("保留") Then Bits.Add(k)
        Next

        For Each lv As ListView In New ListView() {ListView1, ListView2}
            lv.View = View.Details
            lv.FullRowSelect = True
            lv.GridLines = True
            lv.Columns.Add("", 170)
            lv.Columns.Add("", 80)
            Controls.Add(lv)
        Next
        ListView1.SetBounds(12, 12, 275, 330)
        ListView2.SetBounds(300, 12, 275, 400)
        For i As Integer = 0 To Monitor.总数 - 1
            ' Each row gets one empty subitem, so SubItems(1) exists when SetText runs.
            ListView1.Items.Add("").SubItems.Add("")
        Next
        For Each k As Integer In Bits
            ListView2.Items.Add("").SubItems.Add("")
        Next
        ' The buttons sit 115 apart from x 12. With six names, the last starts at 587 and ends at
        ' 697, inside the 710-wide client area.
        For i As Integer = 0 To Fun_05_C.Length - 1
            Dim btn As New Button
            btn.SetBounds(12 + i * 115, 425, 110, 28)
            btn.Tag = i
            AddHandler btn.Click, AddressOf Cmd_Click
            Buttons.Add(btn)
            Controls.Add(btn)
        Next
        ClientSize = New Size(710, 465)
        Linguister()
    End Sub

    Private Sub Frm_Monitor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ComCmd.RMonitorConfig = True
        ShowValue()
        Timer1.Interval = 500
        Timer1.Enabled = True
    End Sub

    Private Sub Frm_Monitor_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Timer1.Enabled = False
        ComCmd.RMonitorConfig = False
    End Sub

    Private Sub Frm_Monitor_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        Linguister()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ShowValue()
    End Sub

    ''' <summary>
    ''' Remote command index + 1 for the cycle's step 5; flag 1 sends &amp;HFF00 to the coil.
    ''' </summary>
    Private Sub Cmd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RemoteControlFlag = 1
        ' Tag holds the button index, so the first button sends 1 and the sixth sends 6.
        ComCmd.RemoteControl = CType(sender, Button).Tag + 1
    End Sub

    Private Sub ShowValue()
        For i As Integer = 0 To Monitor.总数 - 1
            SetText(ListView1.Items(i), CStr(RealTimeData(i)), False)
        Next
        For n As Integer = 0 To Bits.Count - 1
            ' Coil k sits in coil byte k \ 8, bit k mod 8; a word holds two coil bytes high byte
            ' first, so the bytes are swapped before bit k mod 16 is tested.
            Dim k As Integer = Bits(n)
            Dim w As Integer = RealTimeByteData(k \ 16)
            ' Swaps the bytes of the word: &H1234 becomes &H3412. For bit 20 the word is
            ' RealTimeByteData(1).
            w = ((w And &HFF) << 8) + (w >> 8)
            Dim isOn As Boolean = BitState(w, k)
            ' A set bit shows a filled dot in red; a clear bit shows a hollow dot in black.
            SetText(ListView2.Items(n), IIf(isOn, "●", "○"), isOn)
        Next
    End Sub

    ''' <summary>
    ''' Changes the item only when its text changed, so the list does not flicker.
    ''' </summary>
    Private Sub SetText(ByVal item As ListViewItem, ByVal text As String, ByVal isOn As Boolean)
        ' Color changes happen only together with a text change, which is enough because the text
        ' itself encodes the on/off state.
        If item.SubItems(1).Text = text Then Exit Sub
        item.SubItems(1).Text = text
        item.ForeColor = IIf(isOn, Color.Red, Color.Black)
    End Sub

    Private Sub Linguister()
        ListView1.Columns(0).Text = GetDisplayStr({"名称"}, {"名稱"}, {"Name"}, 0)
        ListView1.Columns(1).Text = GetDisplayStr({"数值"}, {"數值"}, {"Value"}, 0)
        ListView2.Columns(0).Text = GetDisplayStr({"监控"}, {"監控"}, {"Status"}, 0)
        ListView2.Columns(1).Text = GetDisplayStr({"状态"}, {"狀態"}, {"State"}, 0)
        For i As Integer = 0 To Monitor.总数 - 1
            ' The Chinese names also fill the TW slot, so traditional Chinese shows the simplified
            ' enum names.
            ListView1.Items(i).Text = GetDisplayStr(Monitor_C, Monitor_C, Monitor_E, i)
        Next
        For n As Integer = 0 To Bits.Count - 1
            ' The label is looked up by bit number Bits(n), while the row is n, because the 保留
            ' bits have no row.
            ListView2.Items(n).Text = GetDisplayStr(JianKong_C, JianKong_C, JianKong_E, Bits(n))
        Next
        For i As Integer = 0 To Buttons.Count - 1
            Buttons(i).Text = GetDisplayStr(Fun_05_C, Fun_05_C, Fun_05_E, i)
        Next
    End Sub
End Class

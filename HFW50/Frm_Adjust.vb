''' <summary>
''' Module calibration: shows 电池电压 and 电池电压系数 while the cycle reads them (ReadJZData) and
''' writes a new 电池电压系数 through the cycle's step 6.
''' </summary>
Public Class Frm_Adjust
    Inherits Form

    Private Label1 As New Label   '电池电压
    Private Label2 As New Label
    Private Label3 As New Label   '电池电压系数
    Private Label4 As New Label
    Private Label5 As New Label   '新系数
    Private NumericUpDown1 As New NumericUpDown
    Private WithEvents Button1 As New Button
    Private WithEvents Timer1 As New System.Windows.Forms.Timer

    Public Sub New()
        Dim y As Integer = 20
        ' There are three rows, with controls 120 wide placed at x 20 + i*130 and rows 36 apart.
        ' Starting at 20, y ends at 128, so the client height becomes 138.
        For Each row As Control() In {New Control() {Label1, Label2}, New Control() {Label3, Label4}, New Control() {Label5, NumericUpDown1, Button1}}
            For i As Integer = 0 To row.Length - 1
                row(i).SetBounds(20 + i * 130, y, 120, 24)
                If TypeOf row(i) Is Label Then CType(row(i), Label).TextAlign = ContentAlignment.MiddleLeft
                Controls.Add(row(i))
            Next
            y += 36
        Next
        ' Caps the new ratio at 65535, the largest value one 16-bit register word can hold.
        NumericUpDown1.Maximum = 65535
        ClientSize = New Size(420, y + 10)
        Linguister()
    End Sub

    Private Sub Frm_Adjust_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The read is requested before the first ShowValue, which shows whatever the shared
        ' buffers hold at that moment.
        ComCmd.ReadJZData = True
        ShowValue()
        Timer1.Interval = 500
        Timer1.Enabled = True
    End Sub

    Private Sub Frm_Adjust_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The timer stops first so it cannot set ReadJZData again after the flag is cleared, and
        ' the cycle stops the calibration reads.
        Timer1.Enabled = False
        ComCmd.ReadJZData = False
    End Sub

    ''' <summary>
    ''' Re-applies the labels for the current Language whenever the form is enabled or disabled.
    ''' </summary>
    Private Sub Frm_Adjust_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        Linguister()
    End Sub

    ''' <summary>
    ''' The cycle's step 1 clears ReadJZData after a communication failure, so it is set again on
    ''' each tick while the form is open.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ComCmd.ReadJZData = True
        ShowValue()
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The value goes into JZDataBuf(0) before WriteJZData is set, so it is already in place
        ' when the cycle sees the address.
        JZDataBuf(0) = NumericUpDown1.Value
        ComCmd.WriteJZData = Addr_Adjust_9000 + Adjust.电池电压系数
    End Sub

    Private Sub ShowValue()
        Label2.Text = CStr(RealTimeData(Monitor.电池电压))
        Label4.Text = CStr(JZSJData(Adjust.电池电压系数))
    End Sub

    Private Sub Linguister()
        Label1.Text = GetDisplayStr({"电池电压"}, {"電池電壓"}, {"Battery Volt"}, 0)
        Label3.Text = GetDisplayStr({"电池电压系数"}, {"電池電壓係數"}, {"Battery Volt Ratio"}, 0)
        Label5.Text = GetDisplayStr({"新系数"}, {"新係數"}, {"New Ratio"}, 0)
        Button1.Text = GetDisplayStr({"写入"}, {"寫入"}, {"Write"}, 0)
    End Sub
End Class

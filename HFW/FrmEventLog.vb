''' <summary>
''' The event log that MainF step 7 read: one row per filled record of EventLog, its eight texts in
''' ReadEvent's order.
''' </summary>
Public Class FrmEventLog

    Private Sub FrmEventLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cn As Boolean = InitValue(1) = 0
        Text = IIf(cn, "历史记录", "Event Log")
        Dim headers() As String = IIf(cn, New String() {"时间", "A电源", "B电源", "A频率", "B频率", "事件", "A电源状态", "B电源状态"},
                                      New String() {"Time", "Source A", "Source B", "Freq A", "Freq B", "Event", "A Status", "B Status"})
        For c As Integer = 0 To 7
            DataGridView1.Columns.Add("Column" & c, headers(c))
        Next
        Dim log(,) As String = SmartGen.Common.EventLog
        For n As Integer = 0 To log.GetLength(0) - 1
            If log(n, 0) Is Nothing Then Exit For
            Dim i As Integer = DataGridView1.Rows.Add()
            For c As Integer = 0 To 7
                DataGridView1.Rows(i).Cells(c).Value = log(n, c)
            Next
        Next
    End Sub
End Class

''' <summary>
''' Config screen of the built-in models: one row per named IndataConfig word, and beside it the
''' words the cycle last read. MainF toggles Enabled after a read (ReadWriteFlag True: show
''' IndataConfig); an edit goes into IndataConfig as it is made.
''' </summary>
Public Class FrmConfig

    Private Sub FrmConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadNames()
        Dim count As Integer = IIf(InitValue(0) = "BQ3H", IndataConfig.Length, Config_Count)
        For i As Integer = 0 To count - 1
            If GetName(i) <> "" Then DataGridView1.Rows(DataGridView1.Rows.Add(GetName(i), IndataConfig(i))).Tag = i
        Next
        Linguister()
    End Sub

    Private Sub FrmConfig_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        Linguister()
        DataGridView1.EndEdit()
        If ReadWriteFlag Then
            For Each row As DataGridViewRow In DataGridView1.Rows
                row.Cells(1).Value = IndataConfig(row.Tag)
            Next
        End If
    End Sub

    ''' <summary>
    ''' An edit goes into its word at once, so that what a dialog's Enabled toggle shows back is the
    ''' edit. A cell without a number keeps the word as it was.
    ''' </summary>
    Private Sub DataGridView1_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        Dim row As DataGridViewRow = DataGridView1.Rows(e.RowIndex)
        If e.ColumnIndex = 1 AndAlso row.Tag IsNot Nothing AndAlso IsNumeric(row.Cells(1).Value) Then IndataConfig(row.Tag) = row.Cells(1).Value
    End Sub

    ''' <summary>
    ''' Mono shows a close button on a maximized MDI child even without a control box; the
    ''' cycles need this screen for as long as the main window is open.
    ''' </summary>
    Private Sub FrmConfig_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' The words the cycle last read, by register: the live words, the BQ3H coils that are on and,
    ''' while calibration is read, the calibration words.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim bq3h As Boolean = InitValue(0) = "BQ3H"
        Dim rows As New List(Of Object())
        AddWords(rows, IIf(bq3h, JianKongAddr, 0), RealTimeData, RealTimeData.Length)
        If bq3h Then
            Dim coils As New List(Of Integer)
            For k As Integer = 0 To 63
                If BitDataN(k \ 16, k Mod 16) Then coils.Add(k)
            Next
            rows.Add({IIf(InitValue(1) = 0, "线圈 0-63", "Coils 0-63"), String.Join(", ", coils)})
        End If
        If ComCmd.ReadJZData Then
            If bq3h Then
                AddWords(rows, HAT560_Adjust_Addr, ZJDataTime, 20)
                AddWords(rows, CompanyJZAddr + 20, JZSJData, 15)
            Else
                AddWords(rows, 2000, JZSJData, 14)
            End If
        End If
        DataGridView2.RowCount = rows.Count
        For i As Integer = 0 To rows.Count - 1
            DataGridView2.Rows(i).SetValues(rows(i))
        Next
    End Sub

    Private Sub AddWords(ByVal rows As List(Of Object()), ByVal addr As Integer, ByVal words() As UShort, ByVal count As Integer)
        For k As Integer = 0 To count - 1
            rows.Add({addr + k, words(k)})
        Next
    End Sub

    Private Sub LoadNames()
        If InitValue(0) = "BQ3H" Then
            Fun_Name_init()
        Else
            Fun_Name_init520()
        End If
    End Sub

    Private Sub Linguister()
        LoadNames()
        Dim cn As Boolean = InitValue(1) = 0
        Text = IIf(cn, "模块配置", "Module Config")
        Column1.HeaderText = IIf(cn, "名称", "Name")
        Column2.HeaderText = IIf(cn, "数值", "Value")
        Column3.HeaderText = IIf(cn, "寄存器", "Register")
        Column4.HeaderText = Column2.HeaderText
        For Each row As DataGridViewRow In DataGridView1.Rows
            row.Cells(0).Value = GetName(row.Tag)
        Next
    End Sub
End Class

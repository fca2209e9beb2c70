' Writes the current configuration to a temporary text file as one "name=value" line per setting,
' then shows a maximized print preview that reads that file back. CmdPrintClick must finish and
' close the file before the print handlers run. The preview document drives pd_BeginPrint, then
' pd_PrintPage once per page, then pd_EndPrint. These share the module-level reader, font and page
' counter, so lines on each page continue from where the previous page stopped.
Imports System.IO.StreamReader
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports SmartGen

Module PrintConfig
	Dim PrintPreviewDialog1 As New System.Windows.Forms.PrintPreviewDialog
	Dim printFont As Font
	''' <summary>
	''' Opened in pd_BeginPrint and closed in pd_EndPrint; it stays open between pages, so each
	''' PrintPage call resumes at the next unread line.
	''' </summary>
	Dim streamToPrint As System.IO.StreamReader
	''' <summary>
	''' Reset in pd_BeginPrint, so every rendering pass (the preview, then a print started from it)
	''' numbers its pages from 1.
	''' </summary>
	Dim PageNum As Integer
	Public Sub CmdPrintClick()
		Dim I As Integer
		Dim FileName As String
		Dim OutFile As System.IO.StreamWriter
		' The same path is reopened by pd_BeginPrint, so the two must stay identical.
		FileName = Application.StartupPath & "\PrintConfigTemp.hgm"
		Try
			' Passing False overwrites any earlier file instead of appending, so only this run's
			' settings are printed.
			OutFile = My.Computer.FileSystem.OpenTextFileWriter(FileName, False)
			' Branches on InitValue(0): "BQ3H" writes one fixed set of indices, and any other
			' value writes the PY_System/PY_Module-relative layout.
			If InitValue(0) = "BQ3H" Then
				Call Fun_Name_init()
				For I = 0 To 14
					OutFile.WriteLine(GetName(I) & "=" & IndataConfig(I))
				Next
				' Indices 24 to 27 are not written; after 15 to 23 the output jumps to 28 and 29.
				For I = 15 To 23
					OutFile.WriteLine(GetName(I) & "=" & IndataConfig(I))
				Next
				OutFile.WriteLine(GetName(28) & "=" & IndataConfig(28))
				OutFile.WriteLine(GetName(29) & "=" & IndataConfig(29))

				' Each setting in this group is written through one of two lookup tables, *_C when
				' InitValue(1) is 0 and *_E otherwise. This is the same test pd_PrintPage uses to
				' choose between the Chinese and English titles.
				If InitValue(1) = 0 Then
					OutFile.WriteLine(GetName(30) & "=" & SystemSet_C(IndataConfig(30)))
					OutFile.WriteLine(GetName(31) & "=" & BreakSet_C(IndataConfig(31)))
					OutFile.WriteLine(GetName(32) & "=" & ConnInput_C(IndataConfig(32)))
					OutFile.WriteLine(GetName(33) & "=" & ChangePri_C(IndataConfig(33)))
					OutFile.WriteLine(GetName(34) & "=" & Output_C(IndataConfig(34)))
					OutFile.WriteLine(GetName(39) & "=" & Input_C(IndataConfig(39)))
					OutFile.WriteLine(GetName(51) & "=" & Language_C(IndataConfig(51)))
					OutFile.WriteLine(GetName(53) & "=" & AutoHand_C(IndataConfig(53)))
				Else
					OutFile.WriteLine(GetName(30) & "=" & SystemSet_E(IndataConfig(30)))
					OutFile.WriteLine(GetName(31) & "=" & BreakSet_E(IndataConfig(31)))
					OutFile.WriteLine(GetName(32) & "=" & ConnInput_E(IndataConfig(32)))
					OutFile.WriteLine(GetName(33) & "=" & ChangePri_E(IndataConfig(33)))
					OutFile.WriteLine(GetName(34) & "=" & Output_E(IndataConfig(34)))
					OutFile.WriteLine(GetName(39) & "=" & Input_E(IndataConfig(39)))
					OutFile.WriteLine(GetName(51) & "=" & Language_E(IndataConfig(51)))
					OutFile.WriteLine(GetName(53) & "=" & AutoHand_E(IndataConfig(53)))
				End If
			Else
				' Called before any GetName lookup in this branch, as Fun_Name_init is in the
				' other one.
				Call Fun_Name_init520()
				OutFile.WriteLine(GetName(0) & "=" & IndataConfig(0))
				OutFile.WriteLine(GetName(1) & "=" & IndataConfig(1))
				OutFile.WriteLine(GetName(2) & "=" & IndataConfig(2))
				OutFile.WriteLine(GetName(3) & "=" & IndataConfig(3))
				OutFile.WriteLine(GetName(4) & "=" & IndataConfig(4))
				' Indices 5 and 7 are written only for "HAT530N"; other models get 0, 1, 2, 3, 4,
				' 6.
				If InitValue(0) = "HAT530N" Then OutFile.WriteLine(GetName(5) & "=" & IndataConfig(5))
				OutFile.WriteLine(GetName(6) & "=" & IndataConfig(6))
				If InitValue(0) = "HAT530N" Then OutFile.WriteLine(GetName(7) & "=" & IndataConfig(7))

				If InitValue(1) = 0 Then
					OutFile.WriteLine(GetName(PY_System + 0) & "=" & SystemSet520_C(IndataConfig(PY_System + 0)))
				Else
					OutFile.WriteLine(GetName(PY_System + 0) & "=" & SystemSet520_E(IndataConfig(PY_System + 0)))
				End If
				OutFile.WriteLine(GetName(PY_System + 1) & "=" & IndataConfig(PY_System + 1))
				OutFile.WriteLine(GetName(PY_System + 2) & "=" & IndataConfig(PY_System + 2))

				If InitValue(1) = 0 Then
					OutFile.WriteLine(GetName(PY_System + 3) & "=" & Enable_C(IndataConfig(PY_System + 3)))
				Else
					OutFile.WriteLine(GetName(PY_System + 3) & "=" & Enable_E(IndataConfig(PY_System + 3)))
				End If
				OutFile.WriteLine(GetName(PY_System + 4) & "=" & IndataConfig(PY_System + 4))
				OutFile.WriteLine(GetName(PY_System + 5) & "=" & IndataConfig(PY_System + 5))
				OutFile.WriteLine(GetName(PY_System + 6) & "=" & IndataConfig(PY_System + 6))

				' PY_System + 7 is not written; the sequence resumes at + 8.
				OutFile.WriteLine(GetName(PY_System + 8) & "=" & IndataConfig(PY_System + 8))
				OutFile.WriteLine(GetName(PY_System + 9) & "=" & IndataConfig(PY_System + 9))
				OutFile.WriteLine(GetName(PY_System + 10) & "=" & IndataConfig(PY_System + 10))
				If InitValue(1) = 0 Then
					OutFile.WriteLine(GetName(PY_System + 11) & "=" & Enable_C(IndataConfig(PY_System + 11)))
				Else
					OutFile.WriteLine(GetName(PY_System + 11) & "=" & Enable_E(IndataConfig(PY_System + 11)))
				End If
				OutFile.WriteLine(GetName(PY_System + 12) & "=" & IndataConfig(PY_System + 12))
				OutFile.WriteLine(GetName(PY_System + 13) & "=" & IndataConfig(PY_System + 13))
				OutFile.WriteLine(GetName(PY_System + 14) & "=" & IndataConfig(PY_System + 14))
				If InitValue(1) = 0 Then
					OutFile.WriteLine(GetName(PY_System + 15) & "=" & Enable_C(IndataConfig(PY_System + 15)))
				Else
					OutFile.WriteLine(GetName(PY_System + 15) & "=" & Enable_E(IndataConfig(PY_System + 15)))
				End If
				OutFile.WriteLine(GetName(PY_System + 16) & "=" & IndataConfig(PY_System + 16))
				OutFile.WriteLine(GetName(PY_System + 17) & "=" & IndataConfig(PY_System + 17))
				OutFile.WriteLine(GetName(PY_System + 18) & "=" & IndataConfig(PY_System + 18))
				If InitValue(1) = 0 Then
					OutFile.WriteLine(GetName(PY_System + 19) & "=" & Enable_C(IndataConfig(PY_System + 19)))
					OutFile.WriteLine(GetName(PY_System + 20) & "=" & Enable_C(IndataConfig(PY_System + 20)))
				Else
					OutFile.WriteLine(GetName(PY_System + 19) & "=" & Enable_E(IndataConfig(PY_System + 19)))
					OutFile.WriteLine(GetName(PY_System + 20) & "=" & Enable_E(IndataConfig(PY_System + 20)))
				End If

				' The two PY_Output entries exist only in the "HAT530N" listing.
				If InitValue(0) = "HAT530N" Then
					If InitValue(1) = 0 Then
						OutFile.WriteLine(GetName(PY_Output + 0) & "=" & Output530_C(IndataConfig(PY_Output + 0)))
						OutFile.WriteLine(GetName(PY_Output + 1) & "=" & Output530_C(IndataConfig(PY_Output + 1)))
					Else
						OutFile.WriteLine(GetName(PY_Output + 0) & "=" & Output530_E(IndataConfig(PY_Output + 0)))
						OutFile.WriteLine(GetName(PY_Output + 1) & "=" & Output530_E(IndataConfig(PY_Output + 1)))
					End If
				End If

				If InitValue(1) = 0 Then
					OutFile.WriteLine(GetName(PY_Module + 0) & "=" & ChangePri_C(IndataConfig(PY_Module + 0)))
				Else
					OutFile.WriteLine(GetName(PY_Module + 0) & "=" & ChangePri_E(IndataConfig(PY_Module + 0)))
				End If
				OutFile.WriteLine(GetName(PY_Module + 1) & "=" & IndataConfig(PY_Module + 1))
				' PY_Module + 2 is never written; + 3 is written only for "HAT530N".
				If InitValue(0) = "HAT530N" Then
					If InitValue(1) = 0 Then
						OutFile.WriteLine(GetName(PY_Module + 3) & "=" & BreakSet530_C(IndataConfig(PY_Module + 3)))
					Else
						OutFile.WriteLine(GetName(PY_Module + 3) & "=" & BreakSet530_E(IndataConfig(PY_Module + 3)))
					End If
				End If
			End If

		Catch ex As Exception
			MsgBox(Info(info_Text.打印发生错误))
			' Exit Sub still runs the Finally block, so the writer is closed before returning, and
			' no preview is shown for a half-written file.
			Exit Sub
		Finally
			' OutFile stays Nothing if OpenTextFileWriter itself failed, hence the check.
			If OutFile IsNot Nothing Then OutFile.Close()
		End Try

		'打印配置表
		Try
			' No reader is opened here; the stream is created only when the preview raises
			' BeginPrint.
			Dim pd As New System.Drawing.Printing.PrintDocument()
			printFont = New Font("Arial", 10)
			AddHandler pd.BeginPrint, AddressOf pd_BeginPrint '一些打印相关的初始化
			AddHandler pd.EndPrint, AddressOf pd_EndPrint '关闭资源，提示打印完毕
			AddHandler pd.PrintPage, AddressOf pd_PrintPage '打印的过程控制
			PrintPreviewDialog1.Document = pd
			PrintPreviewDialog1.PrintPreviewControl.Zoom = 1
			PrintPreviewDialog1.WindowState = FormWindowState.Maximized
			PrintPreviewDialog1.ShowDialog()
		Catch ex As Exception
			' Closes the reader in case BeginPrint opened it before the failure and EndPrint never
			' ran.
			If streamToPrint IsNot Nothing Then streamToPrint.Close()
			MsgBox(Info(info_Text.打印发生错误))
		End Try

	End Sub
	Private Sub pd_BeginPrint(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintEventArgs)
		PageNum = 0
		streamToPrint = New System.IO.StreamReader(Application.StartupPath & "\PrintConfigTemp.hgm")
	End Sub

	Private Sub pd_EndPrint(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintEventArgs)
		streamToPrint.Close()
		' The preview also raises EndPrint with PrintToPreview, so the completion message appears
		' only for a real, uncancelled print to a printer.
		If ev.PrintAction = Printing.PrintAction.PrintToPrinter Then
			If Not ev.Cancel Then
				MsgBox(Info(info_Text.打印完毕), vbInformation, Info(info_Text.提示))
			End If
		End If
	End Sub

	Private Sub pd_PrintPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
		Dim lineCount As Single
		Dim line As String
		Dim x As Single
		Dim y As Single
		Dim count As Integer
		Dim Num As Integer = 0
		Dim titleFont As New Font("Arial", 14)
		Dim drawFormat As New StringFormat()

		count = 0
		x = ev.MarginBounds.Left - 50
		y = ev.MarginBounds.Top - 50
		line = Nothing

		' Num is the page capacity across two columns. Each column holds the margin height in
		' lines plus 7. For example, a 900-unit margin with a 15.7-unit font gives 900 / 15.7 =
		' 57.3, CInt makes that 57, adding 7 gives 64, so Num = 128 lines.
		Num = 2 * (CInt(ev.MarginBounds.Height / printFont.GetHeight(ev.Graphics)) + 7)

		PageNum = PageNum + 1  '页码加一
		If InitValue(1) = 0 Then
			' The title and page number are drawn at fixed y positions 10 and 30, above the body
			' text that starts at MarginBounds.Top - 50.
			ev.Graphics.DrawString("BQ3H配置", titleFont, Brushes.Black, x, 10, drawFormat)
			ev.Graphics.DrawString("页:" & PageNum, printFont, Brushes.Black, ev.MarginBounds.Width - 50, 30, drawFormat)
		Else
			ev.Graphics.DrawString("BQ3H Config", titleFont, Brushes.Black, x, 10, drawFormat)
			ev.Graphics.DrawString("Page:" & PageNum, printFont, Brushes.Black, ev.MarginBounds.Width - 50, 30, drawFormat)
		End If

		While count < Num
			line = streamToPrint.ReadLine()
			' A Nothing line means the file is exhausted, so drawing stops early on the last page.
			If line Is Nothing Then
				Exit While
			End If
			If count < (Num / 2) Then
				lineCount = y + count * printFont.GetHeight(ev.Graphics)
				ev.Graphics.DrawString(line, printFont, Brushes.Black, x, lineCount, drawFormat)
			Else
				lineCount = y + (count - (Num / 2)) * printFont.GetHeight(ev.Graphics)
				ev.Graphics.DrawString(line, printFont, Brushes.Black, x + 350, lineCount, drawFormat)
			End If

			count = count + 1
		End While

		' Ending at EndOfStream rather than on a full page keeps a final page from being emitted
		' empty when the previous page used the last line exactly.
		If Not streamToPrint.EndOfStream Then
			ev.HasMorePages = True
		Else
			ev.HasMorePages = False
		End If
		titleFont.Dispose()
		drawFormat.Dispose()

	End Sub
End Module

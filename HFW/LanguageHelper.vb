''' <summary>
''' Switches the UI culture and has a form apply its texts again: its EnabledChanged handler
''' (Enabled off and on) relabels it.
''' </summary>
Module LanguageHelper
    Public Sub SetLanguage(ByVal languageName As String, ByVal frm As Form)
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(languageName)
        frm.Enabled = False
        frm.Enabled = True
    End Sub
End Module

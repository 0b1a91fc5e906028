''' <summary>
''' Builds a four-line error text (number, description, line, routine) and shows it in a modal
''' frmErrorKBDialog with the product name, build and a knowledge-base page, disposing the form
''' afterwards. KB_422 is one such page address for callers to pass; errors inside the routine are
''' cleared and it exits quietly.
''' </summary>
Public Module mErrorKBDialog
   Public Const KB_422 As String = "https://kb.vendor.example/kb/the-microsoft-ace-oledb-12-0-provider-is-not-registered-on-the-local-machine-4-2/"

   Public Sub ShowErrorPeldeNorKBSite(strKBURL As String, strErrorDescription As String, intErrorNumber As Long, intErrorLine As Integer, strSubRoutine As String)
10:
20:   On Error GoTo L1
30:   Dim strMessage As String = "Exception Number: " & intErrorNumber & vbCrLf
40:   strMessage = strMessage & "Exception Description: " & strErrorDescription & vbCrLf
50:   strMessage = strMessage & "Line: " & intErrorLine & vbCrLf
60:   strMessage = strMessage & "Function: " & strSubRoutine
70:   Dim frm As New frmErrorKBDialog
80:   With frm
90:      .lblApplication.Text = "Database Exporter for SharePoint"
100:     .lblBuild.Text = "Build " & fncAppVersion
110:     .txtSuggestion.Text = strMessage
120:     .KB_URL = strKBURL
130:     .HTMLFromString(strKBURL)
140:     .ShowDialog()
150:  End With
155:  frm.Dispose()
L0:
160:  Exit Sub
L1:
170:  Err.Clear()
180:  Resume L0
   End Sub
End Module

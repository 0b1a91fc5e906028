Imports System.Drawing
Imports System.Reflection.Assembly
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates


Friend Module mGenericFunctions

   Public Const ROW_SEPARATOR As String = ":"
   Public Const COLUMN_SEPARATOR As String = ";"
   Public Const HELP_MANUAL_FILE As String = "OLAPStatisticsSP.pdf"
   Public Const strCalculatedTAG As String = "CALCULATED"
   Public Const strCompositeTAG As String = "COMPOSITE"

   ''' <summary>
   ''' Removes only one trailing / or \, so "a//" gives "a/".
   ''' </summary>
   Public Function fncClearEndSlash(strPath As String) As String
10:      On Error Resume Next
20:      If Right(strPath, 1) = "/" Or Right(strPath, 1) = "\" Then
30:         fncClearEndSlash = Left(strPath, Len(strPath) - 1)
40:      Else
50:         fncClearEndSlash = strPath
60:      End If
70:      Err.Clear()
   End Function

   '
   Public Function GetRandom(Lowerbound As Long, Upperbound As Long) As Object
      Randomize() 'Initialize the random-number generator
      ' Rnd is always below 1, so Upperbound itself is never returned: GetRandom(1, 6) yields 1
      ' to 5.
      GetRandom = Int((Upperbound - Lowerbound) * Rnd() + Lowerbound)
   End Function
   '
   Public Sub subExecute(strURL As String)
      On Error Resume Next

      Process.Start(strURL)

      ' Any failure to start, whatever the file type, leads to the PDF reader prompt.
      If Err.Number <> 0 Then

         If MsgBox("No Application is associated with this file format (PDF)!" & vbCrLf & "Do you want to download and install the FREE Adobe Reader?", vbYesNo + vbCritical, "Database Exporter for SharePoint") = vbYes Then
            Process.Start("http://get.adobe.com/reader/")
         End If
      End If

      Err.Clear()
   End Sub

   ''' <summary>
   ''' Runs &lt;application folder&gt;\strApp.exe with strCommand as its arguments. The folder
   ''' path ends with a backslash, which is removed before one is added.
   ''' </summary>
   Public Sub subExecute(strApp As String, strCommand As String)
10:      On Error GoTo L0
20:      Dim strPath As String = GetAppFolderPath()
30:      Dim strApplication As String = fncClearEndSlash(strPath) & "\" & strApp & ".exe"
40:      Process.Start(strApplication, strCommand)
50:      Exit Sub
L0:
60:      subGlobalErrorHandler(Err.Description & vbCrLf & "App=" & strApplication, Err.Number, Erl(), "FileModule.subExecute")
   End Sub
   '
   Public Function GetAppFolderPath() As String
10:      On Error GoTo L0
20:      Dim strPath As String = GetExecutingAssembly().CodeBase
30:      strPath = Replace(strPath, "file:///", "")
40:      strPath = Replace(strPath, "/", "\")
50:      strPath = fncGetFolderPath(strPath)
60:      Return strPath
L0:
80:      subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetAppFolderPath")
   End Function
   '
   ' It takes the strFilePath parameter and returns a substring from beginning to the 
   ' last "\" in the path. The substring returted by the function represents
   ' the folder of the file selected.
   '
   Public Function fncGetFolderPath(strFilePath As String) As String
10:
20:      On Error Resume Next
      ' The result keeps the last backslash: "C:\app\x.exe" gives "C:\app\".
      Dim pos As Integer
30:      For pos = Len(strFilePath) To 0 Step -1
40:         If Mid(strFilePath, pos, 1) = "\" Then
50:            Exit For
60:         End If
70:      Next
80:      Err.Clear()
90:      fncGetFolderPath = Left(strFilePath, pos)
   End Function
   '
   Public Sub ShowPopUpMenuButton(mnu As ContextMenuStrip, btn As Button)

10:      On Error GoTo L0
20:      mnu.Show(btn.PointToScreen(System.Drawing.Point.Empty + New Size(0, btn.Height)))
30:      Exit Sub
L0:
40:      subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SettingsData.ShowPopUpMenuButton")
   End Sub

End Module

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

   ' The main window's layout, read at start (ApplicationEvents) and saved when fMain closes.
   Public objUISettings As cUISettings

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

      ' Mono's shell execute opens no document or URL on Linux: there the system's opener does it.
      If Environment.OSVersion.Platform = PlatformID.Unix Then
         Process.Start("xdg-open", """" & strURL & """")
      Else
         Process.Start(strURL)
      End If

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
   ''' <summary>
   ''' Opens the manual (HELP_MANUAL_FILE), which ships in the program's folder.
   ''' </summary>
   Public Sub OpenHelpPDFFile()
10:      On Error GoTo L0
20:      subExecute(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetExecutingAssembly().Location), HELP_MANUAL_FILE))
30:      Exit Sub
L0:
40:      subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.OpenHelpPDFFile")
   End Sub
   '
   Public Sub ShowAbout()
10:      On Error GoTo L0
20:      MsgBox("PeldeNor Database Exporter for SharePoint" & vbCrLf & "Version " & fncAppVersion() & " (" & GetBitness() & ")", MsgBoxStyle.Information, "About Database Exporter for SharePoint")
30:      Exit Sub
L0:
40:      subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.ShowAbout")
   End Sub
   '
   ''' <summary>
   ''' Nothing, DBNull or "" give objDefault; any other value comes back as it is, or as a Boolean
   ''' for VariantType.Boolean (the grid's include box text), e.g. fNZ("True", VariantType.Boolean, False)
   ''' gives True.
   ''' </summary>
   Public Function fNZ(objValue As Object, intType As VariantType, objDefault As Object) As Object
10:      On Error GoTo L0
20:      If objValue Is Nothing OrElse IsDBNull(objValue) OrElse (TypeOf objValue Is String AndAlso objValue = "") Then Return objDefault
30:      If intType = VariantType.Boolean Then Return CBool(objValue)
40:      Return objValue
L0:
50:      subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.fNZ")
   End Function
   '
   ''' <summary>
   ''' Closes every open form (the main window saves its layout as it closes) and ends the program.
   ''' </summary>
   Public Sub subEnd()
10:      On Error Resume Next
20:      For intForm As Integer = Application.OpenForms.Count - 1 To 0 Step -1
30:         Application.OpenForms(intForm).Close()
40:      Next
50:      End
   End Sub
   '
   Public Sub ShowPopUpMenuButton(mnu As ContextMenuStrip, btn As Button)

10:      On Error GoTo L0
20:      mnu.Show(btn.PointToScreen(System.Drawing.Point.Empty + New Size(0, btn.Height)))
30:      Exit Sub
L0:
40:      subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SettingsData.ShowPopUpMenuButton")
   End Sub

End Module

Imports System.Reflection
Imports System.Threading
Imports Microsoft.Win32

''' <summary>
''' Runs the program's windows on one UI thread for the whole test run, starts the SharePoint
''' server stand-in on the sample site and points the stand-ins' settings at scratch folders.
''' Every test goes through Ui(...), which also answers the modal dialogs the test expects.
''' </summary>
Public Module TestHost

    Public ReadOnly Port As Integer = 18300 + Process.GetCurrentProcess().Id Mod 500
    Public ReadOnly SiteUrl As String = "http://localhost:" & Port & "/sites/demo"
    Public ReadOnly ScratchFolder As String = Path.Combine(Path.GetTempPath(), "dbes-tests-" & Process.GetCurrentProcess().Id)

    ''' <summary>Each line is a file or URL the program asked the system's opener to open.</summary>
    Public ReadOnly OpenedListFile As String = Path.Combine(ScratchFolder, "opened.txt")

    Private objUiThread As Thread
    Private objMarshal As Control
    Private ReadOnly objLock As New Object

    ''' <summary>Starts the UI thread and the server once.</summary>
    Private Sub EnsureStarted()
        SyncLock objLock
            If objMarshal IsNot Nothing Then Return
            Directory.CreateDirectory(ScratchFolder)
            Environment.SetEnvironmentVariable("SP_TOKEN_SERVICE_URL", "http://localhost:" & Port & "/_token")
            Environment.SetEnvironmentVariable("OLEDB_SERVERS_ROOT", Path.Combine(ScratchFolder, "servers"))
            Environment.SetEnvironmentVariable("OUTLOOK_DRAFTS_DIR", Path.Combine(ScratchFolder, "drafts"))
            ' The system's opener is replaced by one that only notes what it was asked to open.
            Directory.CreateDirectory(Path.Combine(ScratchFolder, "bin"))
            File.WriteAllText(Path.Combine(ScratchFolder, "bin", "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & OpenedListFile & """" & vbLf)
            Process.Start("chmod", "+x """ & Path.Combine(ScratchFolder, "bin", "xdg-open") & """").WaitForExit()
            Environment.SetEnvironmentVariable("PATH", Path.Combine(ScratchFolder, "bin") & ":" & Environment.GetEnvironmentVariable("PATH"))
            StartServer()
            Dim objReady As New ManualResetEvent(False)
            objUiThread = New Thread(Sub()
                                         objMarshal = New Control()
                                         objMarshal.CreateControl()
                                         objReady.Set()
                                         Application.Run()
                                     End Sub)
            objUiThread.IsBackground = True
            objUiThread.SetApartmentState(ApartmentState.STA)
            objUiThread.Start()
            objReady.WaitOne()
        End SyncLock
    End Sub

    ''' <summary>Runs the server stand-in inside the test process, so that it ends with the run.</summary>
    Private Sub StartServer()
        Dim strRoot = RepositoryRoot()
        Dim strExe = Path.Combine(strRoot, "stubs", "SharePointServer", "bin", "Debug", "net48", "SharePointServer.exe")
        Dim strSite = Path.Combine(strRoot, "stubs", "SharePointServer", "SampleSite.xml")
        Dim objServer As New Thread(Sub() Reflection.Assembly.LoadFrom(strExe).EntryPoint.Invoke(Nothing, {New String() {strSite, "http://localhost:" & Port & "/"}}))
        objServer.IsBackground = True
        objServer.Start()
        For intTry = 1 To 100
            Try
                Using objClient As New Net.Sockets.TcpClient("localhost", Port)
                    Return
                End Using
            Catch
                Thread.Sleep(100)
            End Try
        Next
        Throw New Exception("The SharePoint server stand-in did not start")
    End Sub

    Public Function RepositoryRoot() As String
        Dim strDir = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(strDir, ".gitignore")) AndAlso Directory.Exists(Path.Combine(strDir, "stubs"))
            strDir = Path.GetDirectoryName(strDir.TrimEnd("/"c))
        Loop
        Return strDir
    End Function

    ''' <summary>
    ''' Runs body on the UI thread with the program's registry settings reset, answering each modal
    ''' dialog with the first of the given answers whose text it contains; a dialog nothing expects
    ''' is closed and fails the test with its text. Forms left open by the body are closed.
    ''' </summary>
    Public Sub Ui(ByVal body As Action, ParamArray answers() As Answer)
        EnsureStarted()
        Dim objError As Exception = Nothing
        Dim lstUnexpected As New List(Of String)
        objMarshal.Invoke(Sub()
                              Dim objAnswerer As New DialogAnswerer(answers, lstUnexpected)
                              Try
                                  body()
                              Catch ex As Exception
                                  objError = ex
                              Finally
                                  objAnswerer.Stop()
                                  For Each objForm In Application.OpenForms.Cast(Of Form).ToList()
                                      objForm.Dispose()
                                  Next
                              End Try
                          End Sub)
        If objError IsNot Nothing Then Throw New Exception(objError.Message, objError)
        Assert.True(lstUnexpected.Count = 0, "Unexpected dialog: " & String.Join(" | ", lstUnexpected))
        For Each objAnswer In answers
            Assert.True(objAnswer.Times > 0 OrElse objAnswer.Optional, "Expected dialog never shown: " & objAnswer.Text)
        Next
    End Sub

    ''' <summary>Clears everything the program keeps in the registry.</summary>
    Public Sub ResetRegistry()
        ' Mono keeps opened keys in a cache, even keys whose folders are gone, and keeps the ones
        ' whose names hold "/" (the per-site ones) after the delete.
        Dim objCache = GetType(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler").GetField("dir_to_handler", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        objCache.Clear()
        Registry.CurrentUser.DeleteSubKeyTree("Software\PeldeNor\DBES", False)
        objCache.Clear()
    End Sub

    ''' <summary>Lets the UI thread handle pending messages while a test waits for a form.</summary>
    Public Sub Pump()
        For intI = 1 To 5
            Application.DoEvents()
            Thread.Sleep(20)
        Next
    End Sub

    ''' <summary>Calls a private member of the program (an event handler) as the control would.</summary>
    Public Function CallPrivate(ByVal objTarget As Object, ByVal strName As String, ParamArray args() As Object) As Object
        Return objTarget.GetType().GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static).Invoke(objTarget, args)
    End Function

End Module

''' <summary>What a test expects of one dialog: text it contains and how the user answers it.</summary>
Public Class Answer
    Public Text As String
    Public Result As DialogResult
    Public Act As Action(Of Form)
    Public Times As Integer
    Public [Optional] As Boolean
    ''' <summary>The full texts of the dialogs this answer handled.</summary>
    Public Seen As New List(Of String)

    Public Sub New(ByVal strText As String, Optional ByVal enResult As DialogResult = DialogResult.OK, Optional ByVal objAct As Action(Of Form) = Nothing)
        Text = strText
        Result = enResult
        Act = objAct
    End Sub
End Class

''' <summary>
''' Polls the open forms from a UI timer (it fires inside modal loops too) and answers each new
''' modal dialog once.
''' </summary>
Friend Class DialogAnswerer
    Private ReadOnly objTimer As New System.Windows.Forms.Timer With {.Interval = 150}
    Private ReadOnly lstHandled As New List(Of Form)

    Public Sub New(ByVal answers() As Answer, ByVal lstUnexpected As List(Of String))
        AddHandler objTimer.Tick, Sub()
                                      ' A dialog shown again after it was hidden is answered again.
                                      lstHandled.RemoveAll(Function(f) f.IsDisposed OrElse Not f.Visible)
                                      For Each objForm In Application.OpenForms.Cast(Of Form).ToList()
                                          If Not objForm.Modal OrElse Not objForm.Visible OrElse lstHandled.Contains(objForm) Then Continue For
                                          lstHandled.Add(objForm)
                                          Dim strText = DialogText(objForm)
                                          Dim objAnswer = answers.FirstOrDefault(Function(a) strText.Contains(a.Text))
                                          If objAnswer Is Nothing Then
                                              lstUnexpected.Add(strText)
                                              ' As the user pressing Esc: the dialog's own Cancel runs.
                                              If objForm.CancelButton IsNot Nothing Then objForm.CancelButton.PerformClick()
                                              If objForm.Visible Then objForm.DialogResult = DialogResult.Cancel
                                          Else
                                              objAnswer.Times += 1
                                              objAnswer.Seen.Add(strText)
                                              If objAnswer.Act IsNot Nothing Then objAnswer.Act(objForm)
                                              If objForm.Visible Then objForm.DialogResult = objAnswer.Result
                                          End If
                                      Next
                                  End Sub
        objTimer.Start()
    End Sub

    Public Sub [Stop]()
        objTimer.Stop()
        objTimer.Dispose()
    End Sub

    ''' <summary>The title, message box text and the texts of the dialog's labels and boxes.</summary>
    Public Shared Function DialogText(ByVal objForm As Form) As String
        Dim strText = objForm.Text
        Dim objField = objForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If objField IsNot Nothing Then strText &= " " & CStr(objField.GetValue(objForm))
        Dim stack As New Stack(Of Control)(objForm.Controls.Cast(Of Control))
        Do While stack.Count > 0
            Dim objControl = stack.Pop()
            If TypeOf objControl Is Label OrElse TypeOf objControl Is TextBoxBase Then strText &= " " & objControl.Text
            For Each objChild As Control In objControl.Controls
                stack.Push(objChild)
            Next
        Loop
        Return strText
    End Function
End Class

Imports System.Globalization
Imports Mono.Data.Sqlite

''' <summary>
''' Export to Access, SQL Server and Azure SQL through the toolbar button and frmSQL, the error
''' report of a failed export, and the rules they rest on: a new table in an existing
''' file with every item of a list over one page, CreateFields, table and file names. Results are
''' read back with SQLite, the engine behind the OleDb stand-in.
''' </summary>
Public Class ExportTests

    Private ReadOnly lstRetried As New List(Of String)

    ''' <summary>A clean registry, nothing kept for the site or its lists, the program started.</summary>
    Private Shared Function Fresh() As fMain
        ResetRegistry()
        For Each strName In {"UserName", "Password", "Domain", "AuthenticationMode", "LastChosenAuthenticationMode", "actk"}
            WriteSettingToRegistry(EncodeFolderPath(GetRootSiteURL(SiteUrl)), strName, "")
        Next
        WriteFieldsToRegistry(SiteUrl & "/Projects", "")
        WriteFieldsToRegistry(SiteUrl & "/Tasks", "")
        mSharePoint.objSharePointList = Nothing
        Return StartTests.StartProgram()
    End Function

    ''' <summary>Loads the sample site, clicks the list in the tree and ticks the fields' include boxes.</summary>
    Private Shared Function OpenList(ByVal strList As String, ParamArray strCaptions() As String) As fMain
        Dim frm = Fresh()
        frm.txtURL.Text = SiteUrl
        frm.cmdLoadURL.PerformClick()
        Pump()
        CallPrivate(frm, "NodeClick", frm.tvSites.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.StartsWith(strList & " (")))
        Pump()
        Tick(frm, strCaptions)
        Return frm
    End Function

    Private Shared Sub Tick(ByVal frm As fMain, ParamArray strCaptions() As String)
        Dim grid = CType(frm.fps.Controls(0), DataGridView)
        For Each strCaption In strCaptions
            Dim r = Enumerable.Range(0, frm.fps.ActiveSheet.RowCount).First(Function(i) frm.fps.ActiveSheet.GetText(i, 0) = strCaption)
            grid.CurrentCell = grid(3, r) : grid.BeginEdit(False) : CType(grid.CurrentCell, DataGridViewCheckBoxCell).EditingCellFormattedValue = True : grid.EndEdit()
        Next
    End Sub

    ''' <summary>
    ''' frmSQL as the user fills it: once the dialog is up, the steps of this showing run (so the
    ''' message boxes they open are answered too), then OK is clicked; if that does not end it, Cancel.
    ''' Shown again (a cancelled or failed export asks for a new table name), it is noted in
    ''' lstRetried and cancelled.
    ''' </summary>
    Private Function Target(ParamArray steps() As Action(Of frmSQL)) As Answer
        Dim intShown As Integer
        Return New Answer("Export to Database", DialogResult.None, Sub(f)
                                                                       Dim frmTarget = CType(f, frmSQL)
                                                                       Dim actStep = steps(Math.Min(intShown, steps.Length - 1))
                                                                       intShown += 1
                                                                       AddHandler frmTarget.VisibleChanged, Sub()
                                                                                                                If Not frmTarget.Visible Then Return
                                                                                                                lstRetried.Add(frmTarget.lblTableMessage.Text & "|" & frmTarget.txtTableExistingDB.Text)
                                                                                                                frmTarget.BeginInvoke(Sub() frmTarget.cmdCancel.PerformClick())
                                                                                                            End Sub
                                                                       frmTarget.BeginInvoke(Sub()
                                                                                                 Try
                                                                                                     actStep(frmTarget)
                                                                                                     frmTarget.cmdOK.PerformClick()
                                                                                                 Finally
                                                                                                     If frmTarget.DialogResult = DialogResult.None Then frmTarget.cmdCancel.PerformClick()
                                                                                                 End Try
                                                                                             End Sub)
                                                                   End Sub)
    End Function

    ''' <summary>The overwrite question, answered in turn with the given buttons.</summary>
    Private Shared Function Overwrite(ParamArray enResults() As DialogResult) As Answer
        Dim objAnswer As New Answer("already exists in the chosen database")
        objAnswer.Act = Sub(f) objAnswer.Result = enResults(objAnswer.Times - 1)
        Return objAnswer
    End Function

    ''' <summary>A new empty folder under the scratch folder.</summary>
    Private Shared Function Folder(ByVal strName As String) As String
        Dim strFolder = Path.Combine(ScratchFolder, "export", strName)
        Directory.CreateDirectory(strFolder)
        Return strFolder
    End Function

    ''' <summary>
    ''' The Access file as the program's own file calls see it: its "\" is a folder separator under
    ''' MONO_IOMAP=all, else part of the name (the stand-in reads it the same way).
    ''' </summary>
    Private Shared Function Resolve(ByVal strPath As String) As String
        Return If(File.Exists(strPath.Replace("\", "/")), strPath.Replace("\", "/"), strPath)
    End Function

    ''' <summary>The column names, then each row, as "a|b|c" (invariant culture; NULL is empty).</summary>
    Private Shared Function Query(ByVal strFile As String, ByVal strSQL As String) As String()
        Dim lstRows As New List(Of String)
        Using objConnection As New SqliteConnection("Data Source=" & strFile)
            objConnection.Open()
            Using objReader = New SqliteCommand(strSQL, objConnection).ExecuteReader()
                lstRows.Add(String.Join("|", Enumerable.Range(0, objReader.FieldCount).Select(Function(i) objReader.GetName(i))))
                Do While objReader.Read()
                    lstRows.Add(String.Join("|", Enumerable.Range(0, objReader.FieldCount).Select(Function(i) Convert.ToString(objReader.GetValue(i), CultureInfo.InvariantCulture))))
                Loop
            End Using
        End Using
        Return lstRows.ToArray()
    End Function

    Private Shared Function Fields(ParamArray objFields() As (Name As String, Type As Microsoft.SharePoint.Client.FieldType, Selected As Boolean)) As cSharePointFields
        Dim objResult As New cSharePointFields
        For Each objField In objFields
            objResult.dicList.Add(objField.Name, New cSharePointField With {.Name = objField.Name, .Caption = objField.Name, .FieldType = objField.Type, .IsSelected = objField.Selected})
        Next
        Return objResult
    End Function

    Private Shared ReadOnly TITLES As String() = {"Website relaunch", "Payroll upgrade", "Office move", "Security audit", "Newsletter"}

    <Fact>
    Public Sub AccessExportWritesEveryFieldKindAndAsksBeforeWritingTheTableAgain()
        Dim strFolder = Folder("access")
        Dim strFile As String = ""
        Dim lstAfter As New List(Of String())
        Dim objOverwrite = Overwrite(DialogResult.No, DialogResult.Yes, DialogResult.Cancel)
        Ui(Sub()
               Dim frm = OpenList("Projects")
               frm.btnExportToDatabase.PerformClick()
               Assert.Equal("You need to include a few fields to continue!", frm.lblWarning.Text)
               frm.chkAll.Checked = True
               frm.btnExportToDatabase.PerformClick()
               Assert.Equal("Export to Database Completed (" & strFolder & "\Projects.accdb)", frm.lblWarning.Text)
               strFile = Resolve(strFullAccessFilePath)
               lstAfter.Add(Query(strFile, "SELECT * FROM [Projects]"))
               ' Again into the same table: No, then Yes, then Cancel.
               For intI = 1 To 3
                   frm.btnExportToDatabase.PerformClick()
                   lstAfter.Add(Query(strFile, "SELECT [Title] FROM [Projects] ORDER BY [Row Number]").Skip(1).ToArray())
               Next
           End Sub, FieldsTests.SignIn(), Target(Sub(f) f.txtFolder.Text = strFolder), objOverwrite)
        ' One column per field, in the form its kind takes: lookup and user as their text, several
        ' choices joined with ";", a URL as its address; nothing as NULL.
        Assert.Equal({"Row Number|Active|Budget|Department|Description|Manager|Progress|StartDate|Status|Tags|Title|Website",
                      "1|True|12500.5|Marketing|New design & content|SP User|0.75|02/01/2024 09:00:00|Running|Web;Marketing|Website relaunch|https://www.contoso.example",
                      "2|True|48000|Finance|Move payroll to the new system|Contoso User|0.2|03/15/2024 00:00:00|Planned|Finance|Payroll upgrade|",
                      "3|False|7300.25|Operations||SP User|1|11/01/2023 00:00:00|Done||Office move|https://intranet.contoso.example/move",
                      "4|True|9900|Operations|Yearly audit||0.5|04/01/2024 00:00:00|Running|IT;Finance|Security audit|",
                      "5||||||||Planned||Newsletter|"}, lstAfter(0))
        Assert.Equal(TITLES.Concat(TITLES), lstAfter(1))
        Assert.Equal(TITLES, lstAfter(2))
        ' Cancel leaves the table as it was and shows the dialog again for another table.
        Assert.Equal(TITLES, lstAfter(3))
        Assert.Equal({"Specify a new table name|"}, lstRetried)
        Assert.Equal(3, objOverwrite.Times)
    End Sub

    <Fact>
    Public Sub SqlServerExportCreatesDatabaseAndTableThenAddsANewlyTickedColumn()
        Dim strServer = Path.Combine(ScratchFolder, "servers", "sql1")
        Directory.CreateDirectory(strServer)
        Dim lstChosen As New List(Of String)
        Dim lstListed As New List(Of String)
        Dim lstAfter As New List(Of String())
        Dim objTarget = Target(Sub(f)
                                   f.tcTarget.SelectedIndex = enReportTo.ReportToMSSQL
                                   f.cmdOK.PerformClick()
                                   f.txtServer.Text = "nosuch"
                                   f.cmdTestConnection.PerformClick()
                                   f.txtServer.Text = "sql1"
                                   f.cmdTestConnection.PerformClick()
                                   f.txtDatabase.Text = "Demo"
                               End Sub,
                               Sub(f)
                                   f.tcTarget.SelectedIndex = enReportTo.ReportToMSSQL
                                   f.txtServer.Text = "sql1"
                                   f.cmdBrowseDatabases.PerformClick()
                                   f.txtTableNameDBSQL.Text = ""
                                   f.cmdBrowseTables.PerformClick()
                                   lstChosen.Add(f.txtDatabase.Text & "|" & f.txtTableNameDBSQL.Text)
                               End Sub)
        Dim actChoose = Sub(objList As ListView, objChoose As Button)
                            lstListed.AddRange(objList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                            objList.Items(0).Selected = True
                            objChoose.PerformClick()
                        End Sub
        Ui(Sub()
               Dim frm = OpenList("Projects", "Title")
               frm.btnExportToDatabase.PerformClick()
               Assert.Equal("Export to Database Completed (sql1\Demo)", frm.lblWarning.Text)
               lstAfter.Add(Query(Path.Combine(strServer, "Demo.sqlite"), "SELECT * FROM [Projects]"))
               Tick(frm, "Budget", "Progress")
               frm.btnExportToDatabase.PerformClick()
               ' "+ 0" reads the number as stored, not through the column's declared type.
               lstAfter.Add(Query(Path.Combine(strServer, "Demo.sqlite"), "SELECT [Row Number], [Title], [Budget], [Progress] + 0 AS [Progress] FROM [Projects]"))
           End Sub, FieldsTests.SignIn(), objTarget, Overwrite(DialogResult.Yes),
           New Answer("Incomplete information"), New Answer("Test connection failed!"), New Answer("Test connection succeeded!"),
           New Answer("Choose from Existing Databases", DialogResult.OK, Sub(f) actChoose(CType(f, frmDatabases).lvDatabases, CType(f, frmDatabases).cmdChoose)),
           New Answer("Choose from Existing Tables", DialogResult.OK, Sub(f) actChoose(CType(f, frmTables).lvTables, CType(f, frmTables).cmdChoose)))
        Assert.Equal({"Row Number|Title"}.Concat(TITLES.Select(Function(s, i) i + 1 & "|" & s)), lstAfter(0))
        Assert.Equal({"Demo", "Projects"}, lstListed)
        Assert.Equal({"Demo|Projects"}, lstChosen)
        ' Yes empties the table and starts the numbering again; the new fields get their columns,
        ' a number in double precision (0.2, not 0.200000002980232).
        Assert.Equal({"Row Number|Title|Budget|Progress", "1|Website relaunch|12500.5|0.75", "2|Payroll upgrade|48000|0.2", "3|Office move|7300.25|1", "4|Security audit|9900|0.5", "5|Newsletter||"}, lstAfter(1))
    End Sub

    <Fact>
    Public Sub AzureExportWritesToTheServerOnDatabaseWindowsNet()
        Dim strServer = Path.Combine(ScratchFolder, "servers", "az1.database.windows.net")
        Directory.CreateDirectory(strServer)
        Dim strWarning As String = ""
        Ui(Sub()
               Dim frm = OpenList("Projects", "Title")
               frm.btnExportToDatabase.PerformClick()
               strWarning = frm.lblWarning.Text
           End Sub, FieldsTests.SignIn(), Target(Sub(f)
                                         f.tcTarget.SelectedIndex = enReportTo.ReportToAzure
                                         f.txtServerAzure.Text = "az1"
                                         f.txtUserNameAzure.Text = "admin"
                                         f.txtPasswordAzure.Text = "pw"
                                         f.txtDatabaseAzure.Text = "AzDb"
                                     End Sub))
        Assert.Equal("Export to Database Completed (az1.database.windows.net\AzDb)", strWarning)
        Assert.Equal({"Row Number|Title"}.Concat(TITLES.Select(Function(s, i) i + 1 & "|" & s)), Query(Path.Combine(strServer, "AzDb.sqlite"), "SELECT * FROM [Projects]"))
    End Sub

    ''' <summary>
    ''' A list over one page of items (5000) is written whole, into a new table of an existing .mdb
    ''' file whose other tables stay. The progress bar is one of no window, as drawing it for each
    ''' row only costs time.
    ''' </summary>
    <Fact>
    Public Sub ListOverOnePageGoesWholeIntoANewTableOfAnExistingFile()
        Dim strFolder = Folder("tasks")
        Dim strFile = strFolder & "\Tasks.mdb"
        File.WriteAllBytes(strFile, {})
        Query(Resolve(strFile), "CREATE TABLE [Old] ([A] TEXT)")
        Ui(Sub()
               Dim frm = OpenList("Tasks")
               SQLDatabaseInfo = New tDBChoice With {.SDO_DB_Choice = enReportTo.ReportToAccess, .SDO_MDBFolderPath = strFolder, .SDO_MDBName = "Tasks", .SDO_ACCDB = 0}
               Dim dicItems As Dictionary(Of String, cData) = CallPrivate(frm, "fncReturnAllDataFromList", New List(Of String) From {"Title"}, GetAllItemQueryCAML())
               Dim blnWritten As Boolean
               Assert.True(fncFillDataToDB(dicItems, Fields(("Title", Microsoft.SharePoint.Client.FieldType.Text, True)), New AMTWebEditNET.ProgBarPlus, New Label, "Tasks", blnWritten))
               Assert.True(blnWritten)
           End Sub, FieldsTests.SignIn())
        Assert.Equal({"name", "Old", "Tasks"}, Query(Resolve(strFile), "SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%' ORDER BY name"))
        Assert.Equal({"n|first|last|title", "5200|1|5200|Title 5200"}, Query(Resolve(strFile), "SELECT COUNT(*) AS n, MIN([Row Number]) AS first, MAX([Row Number]) AS last, (SELECT [Title] FROM [Tasks] WHERE [Row Number] = 5200) AS title FROM [Tasks]"))
    End Sub

    ''' <summary>
    ''' An Access export into a folder that can't be written fails in ExecuteCreateSQLs and
    ''' shows the error report; View Report toggles its text; closed with Cancel, or with Open
    ''' Email (which leaves a draft), it gives the main window back (Mono disables the windows
    ''' under a modal dialog until the dialog ends).
    ''' </summary>
    <Fact>
    Public Sub FailedExportShowsTheReportAndGivesTheMainWindowBack()
        Dim strDrafts = Path.Combine(ScratchFolder, "drafts")
        Directory.CreateDirectory(strDrafts)
        Dim strBefore = Directory.GetFiles(strDrafts)
        Dim lstSeen As New List(Of String)
        Dim objIsEnabled = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI").GetMethod("IsEnabled", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim frmShown As Form = Nothing
        For Each blnOpenEmail In {False, True}
            Dim objReport As New Answer("An unknown exception has occured", DialogResult.None,
                                        Sub(f)
                                            Dim frmReport As frmErrorReport = f
                                            frmShown = f
                                            lstSeen.Add(frmReport.txtReport.Text)
                                            frmReport.cmdViewReport.PerformClick()
                                            lstSeen.Add(frmReport.Height)
                                            frmReport.cmdViewReport.PerformClick()
                                            lstSeen.Add(frmReport.Height)
                                            If blnOpenEmail Then frmReport.cmdOpenEmail.PerformClick() Else frmReport.cmdCancel.PerformClick()
                                        End Sub)
            Ui(Sub()
                   ' A new start of the program: the report form is made anew, as it is then.
                   If frmShown IsNot Nothing Then frmShown.Dispose()
                   Dim frm = OpenList("Projects", "Title")
                   frm.btnExportToDatabase.PerformClick()
                   Pump()
                   lstSeen.Add("Takes clicks: " & objIsEnabled.Invoke(Nothing, {frm.Handle}))
               End Sub, FieldsTests.SignIn(), Target(Sub(f) f.txtFolder.Text = "/proc"), objReport)
        Next
        Assert.Contains("At Line: 110" & vbCrLf & "In Function: ExecuteCreateSQLs", lstSeen(0))
        Assert.Equal({"450", "225", "Takes clicks: True"}, lstSeen.Skip(1).Take(3))
        Assert.Equal(lstSeen.Take(4), lstSeen.Skip(4))
        Dim strDraft = File.ReadAllText(Directory.GetFiles(strDrafts).Except(strBefore).Single())
        Assert.Contains("To: error@vendor.example", strDraft)
        Assert.Contains(lstSeen(0), strDraft)
    End Sub

    ''' <summary>
    ''' The database refuses the rows (a NOT NULL column of an existing table and a list item
    ''' without that value): the report is shown and the export is not said to be completed.
    ''' </summary>
    <Fact>
    Public Sub WriteTheDatabaseRefusesIsNotReportedAsCompleted()
        Dim strFolder = Folder("refused")
        Query(Resolve(strFolder & "\Projects.accdb"), "CREATE TABLE [Projects] ([Row Number] INTEGER PRIMARY KEY AUTOINCREMENT, [Title] TEXT, [Budget] CURRENCY NOT NULL)")
        Dim strWarning As String = ""
        Dim objReport As New Answer("An unknown exception has occured", DialogResult.Cancel)
        Ui(Sub()
               Dim frm = OpenList("Projects", "Title", "Budget")
               frm.btnExportToDatabase.PerformClick()
               strWarning = frm.lblWarning.Text
           End Sub, FieldsTests.SignIn(), Target(Sub(f) f.txtFolder.Text = strFolder), Overwrite(DialogResult.Yes), objReport)
        Assert.Contains("In Function: DB.fncUpdateDataInDBTable", objReport.Seen.Single())
        Assert.DoesNotContain("Completed", strWarning)
    End Sub

    <Fact>
    Public Sub CreateFieldsAddsOnlyTheTickedFieldsAndRowNumberNotYetThere()
        Dim strFile = Path.Combine(Folder("fields"), "Fields.accdb")
        File.WriteAllBytes(strFile, {})
        Query(strFile, "CREATE TABLE [T] ([Title] TEXT (255))")
        Dim tblColumns As New DataTable
        tblColumns.Columns.Add("Title")
        Ui(Sub()
               strFullAccessFilePath = strFile
               Assert.True(CreateFields("T", tblColumns, Fields(("Title", Microsoft.SharePoint.Client.FieldType.Text, True), ("Budget", Microsoft.SharePoint.Client.FieldType.Currency, True),
                                                               ("Due.Date", Microsoft.SharePoint.Client.FieldType.DateTime, True), ("Progress", Microsoft.SharePoint.Client.FieldType.Number, False)), True))
               ' A command the database refuses (the table is there already) is no success.
               SQLDatabaseInfo = New tDBChoice With {.SDO_DB_Choice = enReportTo.ReportToAccess}
               Assert.False(CreateTable(Fields(("Title", Microsoft.SharePoint.Client.FieldType.Text, True)), "T"))
           End Sub, New Answer("already exists", DialogResult.Cancel))
        Assert.Equal({"Title|Budget|DueDate|Row Number"}, Query(strFile, "SELECT * FROM [T]"))
    End Sub

    <Theory>
    <InlineData("[Open]-(Tasks)!`""a:b,c/d\e%20Q1.v2", "OpenTasksabcde_Q1_v2")>
    <InlineData("A list name that goes on and on well past the sixty-four letters   x", "A list name that goes on and on well past the sixtyfour letters")>
    Public Sub TableNameDropsWhatSqlCannotTakeAndKeeps64Letters(ByVal strList As String, ByVal strTable As String)
        Assert.Equal(strTable, GetValidDatabaseTableName(strList))
    End Sub

    <Theory>
    <InlineData("Export", 1, "Export.accdb")>
    <InlineData("Export", 0, "Export.mdb")>
    <InlineData("Export.ACCDB", 1, "Export.ACCDB")>
    Public Sub FileNameGetsTheExtensionOfTheChosenType(ByVal strName As String, ByVal intType As Integer, ByVal strFile As String)
        Assert.Equal(strFile, GetDBCorrectFileName(strName, intType))
    End Sub

End Class

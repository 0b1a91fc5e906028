''' <summary>
''' Export target dialog: an Access file, a SQL Server database or an Azure SQL database. The tab
''' chosen is the target (its index is the enReportTo value). A good OK fills
''' mDBCode.SQLDatabaseInfo; the form is only hidden, so fMain can show it again after a failed
''' export.
''' </summary>
Public Class frmSQL

    Public strSiteUrl As String = ""
    Public strListName As String = ""

    ''' <summary>
    ''' Defaults: the database is named after the site, the file and the tables after the list, and
    ''' the folder is My Documents.
    ''' </summary>
    Public Sub LoadEmptyDBInfo()
10:     On Error GoTo L0

        Dim strTableName As String

20:     strTableName = GetValidDatabaseTableName(strListName)
30:     txtFolder.Text = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
40:     txtFileName.Text = strTableName
50:     txtTableExistingDB.Text = strTableName
60:     txtTableNameDBSQL.Text = strTableName
70:     txtTableNameDBSQLAzure.Text = strTableName
80:     txtDatabase.Text = GetSQLDatabaseNameFromSiteUrl(strSiteUrl)
90:     txtDatabaseAzure.Text = txtDatabase.Text
100:    lblTableMessage.Text = ""

110:    Exit Sub
L0:
120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSQL.LoadEmptyDBInfo")
    End Sub

    ''' <summary>
    ''' The target as entered on the chosen tab; the other targets' values are left empty.
    ''' </summary>
    Private Function GetDBInfoFromForm() As tDBChoice
10:     On Error GoTo L0

        Dim objDBInfo As New tDBChoice

20:     objDBInfo.SDO_DB_Choice = tcTarget.SelectedIndex
30:     Select Case objDBInfo.SDO_DB_Choice
            Case enReportTo.ReportToAccess
40:             objDBInfo.SDO_MDBFolderPath = Trim(txtFolder.Text)
50:             objDBInfo.SDO_MDBName = Trim(txtFileName.Text)
60:             objDBInfo.SDO_ACCDB = IIf(optACCDB.Checked, 1, 0)
70:             objDBInfo.SDO_TableName = Trim(txtTableExistingDB.Text)
80:         Case enReportTo.ReportToMSSQL
90:             objDBInfo.SDO_Server = Trim(txtServer.Text)
100:            objDBInfo.SDO_IntegratedSecurity = IIf(optWindowsLogin.Checked, 1, 0)
110:            objDBInfo.SDO_UserName = Trim(txtUserName.Text)
120:            objDBInfo.SDO_Password = txtPassword.Text
130:            objDBInfo.SDO_Database = Trim(txtDatabase.Text)
140:            objDBInfo.SDO_TableName = Trim(txtTableNameDBSQL.Text)
150:        Case enReportTo.ReportToAzure
160:            objDBInfo.SDO_Server = Trim(txtServerAzure.Text)
170:            objDBInfo.SDO_UserName = Trim(txtUserNameAzure.Text)
180:            objDBInfo.SDO_Password = txtPasswordAzure.Text
190:            objDBInfo.SDO_Database = Trim(txtDatabaseAzure.Text)
200:            objDBInfo.SDO_TableName = Trim(txtTableNameDBSQLAzure.Text)
210:    End Select

220:    Return objDBInfo
L0:
230:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSQL.GetDBInfoFromForm")
    End Function

    ''' <summary>
    ''' The connection string of the target on the form, made by mDBCode.GetSQLConnection; the
    ''' global SQLDatabaseInfo is put back as it was.
    ''' </summary>
    Private Function GetFormSQLConnection(blnIncludeDBName As Boolean) As String
10:     On Error GoTo L0

        Dim objSavedDBInfo As tDBChoice

20:     objSavedDBInfo = SQLDatabaseInfo
30:     SQLDatabaseInfo = GetDBInfoFromForm()
40:     GetFormSQLConnection = GetSQLConnection(blnIncludeDBName)
50:     SQLDatabaseInfo = objSavedDBInfo

60:     Exit Function
L0:
70:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSQL.GetFormSQLConnection")
    End Function

    ''' <summary>
    ''' Every target needs its table name; Access a folder and a file name; SQL Server a server, a
    ''' database and, with SQL login, a user name; Azure a server, user name, password and database.
    ''' </summary>
    Private Function IsInformationComplete(objDBInfo As tDBChoice) As Boolean
10:     On Error GoTo L0

20:     Select Case objDBInfo.SDO_DB_Choice
            Case enReportTo.ReportToAccess
30:             Return objDBInfo.SDO_MDBFolderPath <> "" And objDBInfo.SDO_MDBName <> "" And objDBInfo.SDO_TableName <> ""
40:         Case enReportTo.ReportToMSSQL
50:             Return objDBInfo.SDO_Server <> "" And objDBInfo.SDO_Database <> "" And objDBInfo.SDO_TableName <> "" And (objDBInfo.SDO_IntegratedSecurity <> 0 Or objDBInfo.SDO_UserName <> "")
60:         Case Else
70:             Return objDBInfo.SDO_Server <> "" And objDBInfo.SDO_UserName <> "" And objDBInfo.SDO_Password <> "" And objDBInfo.SDO_Database <> "" And objDBInfo.SDO_TableName <> ""
80:     End Select
L0:
90:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSQL.IsInformationComplete")
    End Function

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
10:     On Error GoTo L0

        Dim objDBInfo As tDBChoice

20:     objDBInfo = GetDBInfoFromForm()
30:     If Not IsInformationComplete(objDBInfo) Then
40:         MsgBox(CONST_EXPORT_INCOMPLETE_INFORMATION, MsgBoxStyle.Exclamation)
50:         Exit Sub
60:     End If

70:     If objDBInfo.SDO_DB_Choice = enReportTo.ReportToAccess Then
80:         If Not My.Computer.FileSystem.DirectoryExists(objDBInfo.SDO_MDBFolderPath) Then
90:             MsgBox(CONST_INVALID_FOLDER, MsgBoxStyle.Exclamation)
100:            Exit Sub
110:        End If
120:    End If

130:    SQLDatabaseInfo = objDBInfo
140:    Me.DialogResult = DialogResult.OK

150:    Exit Sub
L0:
160:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSQL.cmdOK_Click")
    End Sub

    Private Sub cmdBrowseFolder_Click(sender As Object, e As EventArgs) Handles cmdBrowseFolder.Click
10:     On Error GoTo L0

20:     fbd.Description = CONST_SELECT_FOLDER_TO_SAVE_MDB
30:     fbd.SelectedPath = txtFolder.Text
40:     If fbd.ShowDialog(Me) = DialogResult.OK Then
50:         txtFolder.Text = fbd.SelectedPath
60:     End If

70:     Exit Sub
L0:
80:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSQL.cmdBrowseFolder_Click")
    End Sub

    Private Sub optWindowsLogin_CheckedChanged(sender As Object, e As EventArgs) Handles optWindowsLogin.CheckedChanged
10:     On Error GoTo L0

20:     txtUserName.Enabled = Not optWindowsLogin.Checked
30:     txtPassword.Enabled = Not optWindowsLogin.Checked

40:     Exit Sub
L0:
50:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSQL.optWindowsLogin_CheckedChanged")
    End Sub

    ''' <summary>
    ''' Connects to the server alone (no database), as the export does before it creates the
    ''' database.
    ''' </summary>
    Private Sub cmdTestConnection_Click(sender As Object, e As EventArgs) Handles cmdTestConnection.Click, cmdTestConnectionAzure.Click
10:     On Error GoTo L0

20:     If DatabaseExists(GetFormSQLConnection(False)) Then
30:         MsgBox(CONST_CONNECTION_SUCCEEDED, MsgBoxStyle.Information)
40:     Else
50:         MsgBox(CONST_CONNECTION_FAILED, MsgBoxStyle.Exclamation)
60:     End If

70:     Exit Sub
L0:
80:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSQL.cmdTestConnection_Click")
    End Sub

    ''' <summary>
    ''' Lists the server's databases (schema "Catalogs") in frmDatabases; the one chosen goes into
    ''' the database box.
    ''' </summary>
    Private Sub cmdBrowseDatabases_Click(sender As Object, e As EventArgs) Handles cmdBrowseDatabases.Click
10:     On Error GoTo L0

        Dim objConn As OleDb.OleDbConnection
        Dim tblCatalogs As DataTable
        Dim rowCatalog As DataRow
        Dim objDatabases As frmDatabases

20:     objConn = New OleDb.OleDbConnection
30:     objConn.ConnectionString = GetFormSQLConnection(False)
40:     On Error Resume Next
50:     objConn.Open()
60:     If Err.Number <> 0 Then
70:         MsgBox(CONST_CONNECTION_FAILED, MsgBoxStyle.Exclamation)
80:         Exit Sub
90:     End If
100:    On Error GoTo L0

110:    tblCatalogs = objConn.GetSchema("Catalogs")
120:    objConn.Close()

130:    objDatabases = New frmDatabases
140:    For Each rowCatalog In tblCatalogs.Rows
150:        objDatabases.lvDatabases.Items.Add(CStr(rowCatalog("CATALOG_NAME")), "db")
160:    Next
170:    If objDatabases.ShowDialog(Me) = DialogResult.OK And objDatabases.ChosenDatabase <> "" Then
180:        txtDatabase.Text = objDatabases.ChosenDatabase
190:    End If
200:    objDatabases.Dispose()

210:    Exit Sub
L0:
220:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSQL.cmdBrowseDatabases_Click")
    End Sub

    ''' <summary>
    ''' Lists the tables of the database in the database box (schema "Tables", type TABLE) in
    ''' frmTables; the one chosen goes into the table box.
    ''' </summary>
    Private Sub cmdBrowseTables_Click(sender As Object, e As EventArgs) Handles cmdBrowseTables.Click
10:     On Error GoTo L0

        Dim objConn As OleDb.OleDbConnection
        Dim tblTables As DataTable
        Dim rowTable As DataRow
        Dim objTables As frmTables
        ' Restrictions: catalog, schema, table name, table type.
        Dim arrRestrictions(3) As String

20:     objConn = New OleDb.OleDbConnection
30:     objConn.ConnectionString = GetFormSQLConnection(True)
40:     On Error Resume Next
50:     objConn.Open()
60:     If Err.Number <> 0 Then
70:         MsgBox(CONST_CONNECTION_FAILED, MsgBoxStyle.Exclamation)
80:         Exit Sub
90:     End If
100:    On Error GoTo L0

110:    arrRestrictions(3) = "TABLE"
120:    tblTables = objConn.GetSchema("Tables", arrRestrictions)
130:    objConn.Close()

140:    objTables = New frmTables
150:    For Each rowTable In tblTables.Rows
160:        objTables.lvTables.Items.Add(CStr(rowTable("TABLE_NAME")), "table")
170:    Next
180:    If objTables.ShowDialog(Me) = DialogResult.OK And objTables.ChosenTable <> "" Then
190:        txtTableNameDBSQL.Text = objTables.ChosenTable
200:    End If
210:    objTables.Dispose()

220:    Exit Sub
L0:
230:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSQL.cmdBrowseTables_Click")
    End Sub

End Class

' Exports SharePoint list items into a table in an Access file, a SQL Server database or an Azure
' SQL database, depending on SQLDatabaseInfo. fncFillDataToDB first calls CheckDBTableExistant,
' which probes the target through DatabaseExists and then creates the database, the table or the
' missing columns as DDL text run by ExecuteCreateSQLs. It then opens the shared adcConnection
' through fncReturnDBRecordset, adds one DataRow per item and saves them all in one batch with
' fncUpdateDataInDBTable. For Access, strFullAccessFilePath must be set by CheckDBTableExistant or
' CreateDatabase before fncGetConnection can connect. Column types go from the SharePoint field
' type to DBDataType, then to an Access or SQL Server type name.
Imports AMTWebEditNET

Public Module mDBCode

    ''' <summary>
    ''' Target kind plus server, database, credentials and Access file settings; every
    ''' connection-string and DDL builder below reads it, and copies taken from it are value copies
    ''' because tDBChoice is a Structure.
    ''' </summary>
    Public SQLDatabaseInfo As tDBChoice
    ''' <summary>
    ''' Shared connection used by fncReturnDBRecordset's adapter; subSetupConnection always replaces
    ''' it and subCloseConnection releases it, so the adapter returned for a table depends on it
    ''' staying open until the update.
    ''' </summary>
    Public adcConnection As OleDb.OleDbConnection
    ''' <summary>
    ''' Checked once per item in the fncFillDataToDB loop; rows added before it was set are still
    ''' saved by the batch update that follows the loop.
    ''' </summary>
    Public blnCancelProcessing As Boolean
    ''' <summary>
    ''' Full path of the Access file of the current export; set by CheckDBTableExistant.
    ''' </summary>
    Public strFullAccessFilePath As String = ""
    ''' <summary>
    ''' Name of the autonumber key column put first in every created table; CreateFields looks for
    ''' this exact name to decide whether the key must be added.
    ''' </summary>
    Public Const ROW_NUMBER = "Row Number"
    ''' <summary>
    ''' Compared against SQLDatabaseInfo.SDO_DB_Choice to choose the Access, SQL Server or Azure
    ''' branch in each builder.
    ''' </summary>
    Public Enum enReportTo
        ReportToAccess = 0
        ReportToMSSQL = 1
        ReportToAzure = 2
    End Enum
    Public Const DEFAULT_TABLE_NAME = "tblTable"
    ''' <summary>
    ''' Set by OnRowUpdated for each row that da.Update sends: the identity of an inserted row, or 0
    ''' for any other statement, so after a batch it reflects only the last row sent.
    ''' </summary>
    Public newReportedID As Integer = 0
    ''' <summary>
    ''' Neutral column kind between SharePoint field types and database type names; GetDBType
    ''' produces it and GetFieldDataTypeACCESS or GetFieldDataTypeMSSQL turn it into DDL, and
    ''' GetDBType never returns eLong.
    ''' </summary>
    Public Enum DBDataType
        eText = 0  'OK dbText Nvarchar(255)
        eMemo = 1
        eDate = 2  'dbDate   DATETIME
        eLong = 3  'dbLong/integer / int
        eDouble = 4
        eBoolean = 5  'dbBoolean   Bit
        eCurrency = 6  'dbCurrency    Money
        eUser = 7
        eLookup = 8  'dbText Nvarchar(255)
    End Enum

    ''' <summary>
    ''' Removes dots, e.g. "Item.Title" becomes "ItemTitle"; column names in DDL and the lookup of
    ''' existing columns in CreateFields both go through it, so they match.
    ''' </summary>
    Public Function GetSQLFriendlyField(strField As String) As String
        GetSQLFriendlyField = Replace(strField, ".", "")
    End Function


    ''' <summary>
    ''' Maps a SharePoint client field type to a DBDataType that later picks the column type in DDL.
    ''' </summary>
    Public Function GetDBType(SharePointDataType As Microsoft.SharePoint.Client.FieldType) As DBDataType
        Select Case SharePointDataType
            Case Microsoft.SharePoint.Client.FieldType.Lookup
                GetDBType = DBDataType.eLookup
            ' All numeric kinds, including Counter and Integer, become eDouble, so their columns
            ' are DOUBLE in Access and [float] in SQL Server.
            Case Microsoft.SharePoint.Client.FieldType.Number, Microsoft.SharePoint.Client.FieldType.Integer, Microsoft.SharePoint.Client.FieldType.Counter, Microsoft.SharePoint.Client.FieldType.ModStat, Microsoft.SharePoint.Client.FieldType.MaxItems
                GetDBType = DBDataType.eDouble
            Case Microsoft.SharePoint.Client.FieldType.Note
                GetDBType = DBDataType.eMemo
            Case Microsoft.SharePoint.Client.FieldType.Choice, Microsoft.SharePoint.Client.FieldType.URL, Microsoft.SharePoint.Client.FieldType.Threading
                GetDBType = DBDataType.eText
            Case Microsoft.SharePoint.Client.FieldType.Text, Microsoft.SharePoint.Client.FieldType.MultiChoice, Microsoft.SharePoint.Client.FieldType.GridChoice
                GetDBType = DBDataType.eText
            Case Microsoft.SharePoint.Client.FieldType.User
                GetDBType = DBDataType.eUser
            Case Microsoft.SharePoint.Client.FieldType.DateTime
                GetDBType = DBDataType.eDate
            Case Microsoft.SharePoint.Client.FieldType.Currency
                GetDBType = DBDataType.eCurrency
            ' Attachments and Recurrence are stored as yes/no flags alongside plain Boolean
            ' fields.
            Case Microsoft.SharePoint.Client.FieldType.Boolean, Microsoft.SharePoint.Client.FieldType.Attachments, Microsoft.SharePoint.Client.FieldType.Recurrence
                GetDBType = DBDataType.eBoolean
            ' Any type not listed (for example Computed) falls back to eText, which is a
            ' 255-character text column in both dialects.
            Case Else
                GetDBType = DBDataType.eText

        End Select
    End Function


    ''' <summary>
    ''' Saves the rows added to dbTable through the adapter from fncReturnDBRecordset. It returns
    ''' False without touching the database when the table has no rows. A command builder derives
    ''' INSERT/UPDATE/DELETE from the adapter's SELECT, OnRowUpdated records inserted identities,
    ''' and the adapter is disposed afterwards, so callers must not reuse da. intNewID changes only
    ''' when newReportedID is nonzero after the update.
    ''' </summary>
    Public Function fncUpdateDataInDBTable(ByRef dbTable As DataTable, ByRef da As OleDb.OleDbDataAdapter, Optional ByRef intNewID As Integer = 0) As Boolean
10:     On Error GoTo L0

20:     fncUpdateDataInDBTable = True
        ' Bracket quoting is set on the builder because column names such as "Row Number" contain
        ' spaces and would break the generated statements unquoted.
        Dim objCommandBuilder As OleDb.OleDbCommandBuilder

30:     If dbTable.Rows.Count = 0 Then Return False

40:     objCommandBuilder = New OleDb.OleDbCommandBuilder(da)
50:     objCommandBuilder.QuotePrefix = "["
60:     objCommandBuilder.QuoteSuffix = "]"
70:     AddHandler da.RowUpdated, AddressOf OnRowUpdated

90:     da.Update(dbTable)
100:    If Err.Number <> 0 Then
110:        fncUpdateDataInDBTable = False
120:    End If
130:    Err.Clear()

140:    da.Dispose()

150:    If newReportedID <> 0 Then
160:        intNewID = newReportedID
170:    End If

180:    Return fncUpdateDataInDBTable
' Any error from the builder, the handler hookup or da.Update lands here: the result becomes
' False, the adapter is disposed and the error is passed to the global handler.
L0:
190:    fncUpdateDataInDBTable = False
200:    da.Dispose()
210:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DB.fncUpdateDataInDBTable")
    End Function


    Private Sub OnRowUpdated(sender As Object, args As OleDb.OleDbRowUpdatedEventArgs)
        ' Built on args.Command.Connection rather than a new connection so that @@IDENTITY sees
        ' the insert just performed.
        Dim cmd As New OleDb.OleDbCommand("SELECT @@IDENTITY", args.Command.Connection)
        newReportedID = 0

        If args.StatementType = StatementType.Insert Then
            ' Retrieve the generated key value
            newReportedID = CType(cmd.ExecuteScalar(), Integer)
        End If
    End Sub

    ''' <summary>
    ''' Runs one export: CheckDBTableExistant prepares the database, table and columns (and may ask
    ''' the user), then a SELECT * on the table loads the current rows into a DataTable and returns
    ''' the adapter bound to the shared connection. Each non-Nothing item is written into a new row
    ''' by objItem.ToRS, and all rows are saved in one fncUpdateDataInDBTable call. blnExportSuccess
    ''' carries the save result, and the return value only says whether the table was ready. With an
    ''' empty dictionary, the table is still prepared but no rows are saved.
    ''' </summary>
    Public Function fncFillDataToDB(ByRef dicItems As Dictionary(Of String, cData), objSelectedFields As cSharePointFields, ByRef pb As ProgBarPlus, ByRef lblProgressMain As Windows.Forms.Label, strTableName As String, ByRef blnExportSuccess As Boolean) As Boolean
10:     Dim dbTableData As DataTable = Nothing
        ' Number of rows added so far; drives the progress bar, whose maximum is dicItems.Count,
        ' and Nothing items are skipped without counting.
        Dim iCount As Integer
        Dim objItem As cData

70:     Dim blnTableReady As Boolean = True


80:     Dim da As OleDb.OleDbDataAdapter = Nothing

90:     Dim dr As DataRow = Nothing

100:    On Error GoTo L0

110:    blnTableReady = CheckDBTableExistant(objSelectedFields, strTableName)

120:    If blnTableReady = True Then
130:        If dicItems.Count > 0 Then
140:            dbTableData = fncReturnDBRecordset("Select * from [" & GetValidDatabaseTableName(strTableName) & "]", da)

150:            If Not dbTableData Is Nothing Then

160:                Windows.Forms.Application.DoEvents()
170:                pb.Value = 0
180:                pb.Max = dicItems.Count
190:                pb.Min = 0
200:                pb.Visible = True
210:                lblProgressMain.Text = "Generating table and database file..."

220:                For Each objItem In dicItems.Values
230:                    Windows.Forms.Application.DoEvents()

240:                    If blnCancelProcessing = True Then Exit For

250:                    If Not objItem Is Nothing Then
260:                        With dbTableData
270:                            dr = dbTableData.Rows.Add()
280:                            objItem.ToRS(dr, objSelectedFields)
290:                            iCount += 1
300:                            pb.Value = iCount
310:                        End With
                        End If

320:                Next
330:                blnExportSuccess = fncUpdateDataInDBTable(dbTableData, da)
340:                dbTableData.Clear()
350:            End If

360:            subCloseConnection()
370:        End If
380:    End If

390:    dbTableData = Nothing
400:    objItem = Nothing

        ' Returns True whenever the table was prepared, even if the user cancelled in the loop or
        ' the save failed; callers must read blnExportSuccess for the outcome of the save.
        Return blnTableReady
' Any error ends with False and leaves blnExportSuccess as it was; the adapter and the shared
' connection are released.
L0:
405:    If Not da Is Nothing Then da.Dispose()
410:    subCloseConnection()
420:    Return False
    End Function

    ''' <summary>
    ''' Prepares the target table and returns whether data can be loaded. The name is cleaned first.
    ''' For Access, the file path is built and stored in strFullAccessFilePath; the database counts
    ''' as existing when that file exists, and DatabaseExists is used only for the table check. For
    ''' SQL targets, a failed open with the catalog counts as no database. No database leads to
    ''' CreateDatabase; no table leads to CreateTable; an existing table prompts Yes (clear rows),
    ''' No (keep rows) or Cancel (return False). In both Yes and No cases, CreateFields then adds
    ''' any missing columns.
    ''' </summary>
    Public Function CheckDBTableExistant(objSelectedFields As cSharePointFields, Optional strTableName As String = "") As Boolean
10:     On Error GoTo L1


        Dim blnDatabaseExists As Boolean = False
        Dim strSQLConn As String = ""
        ' Filled ByRef by DatabaseExists; tblCols is passed as a non-Nothing table so
        ' DatabaseExists fills it with the existing table's columns for CreateFields to compare
        ' against.
        Dim blnTableExists As Boolean = False
60:     Dim tblCols As DataTable = New DataTable
        Dim FunctionResult As Boolean
        ' True selects the Access dialect (DELETE, unqualified ALTER TABLE); False selects the SQL
        ' Server one (TRUNCATE, [dbo] schema).
        Dim blnAccess As Boolean

80:     strTableName = GetValidDatabaseTableName(strTableName)

90:     If SQLDatabaseInfo.SDO_DB_Choice = enReportTo.ReportToAccess Then
100:        blnAccess = True

110:        strFullAccessFilePath = fncClearEndSlash(SQLDatabaseInfo.SDO_MDBFolderPath) & "\" & GetDBCorrectFileName(SQLDatabaseInfo.SDO_MDBName, SQLDatabaseInfo.SDO_ACCDB)

120:        blnDatabaseExists = My.Computer.FileSystem.FileExists(strFullAccessFilePath)

430:        strSQLConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFullAccessFilePath
140:        DatabaseExists(strSQLConn, blnTableExists, strTableName, tblCols)
150:    Else
160:        blnAccess = False
170:        strSQLConn = GetSQLConnection(True)
180:        blnDatabaseExists = DatabaseExists(strSQLConn, blnTableExists, strTableName, tblCols)
190:    End If


200:    If blnDatabaseExists = False Then
210:        FunctionResult = CreateDatabase(objSelectedFields, strTableName)
220:    Else
230:        If blnTableExists = False Then
240:            FunctionResult = CreateTable(objSelectedFields, strTableName)
250:        Else
260:            Dim answer As MsgBoxResult = MsgBox("The table '" & strTableName & "' already exists in the chosen database and may contain existing records." & vbCrLf & vbCrLf & "Do you want to delete existing records and overwrite with new data?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, "Database Exporter for SharePoint")
270:            If answer = MsgBoxResult.Cancel Then
                    ' Cancel leaves the existing table untouched and makes fncFillDataToDB skip
                    ' loading rows.
                    FunctionResult = False
                    ' Skips CreateFields and goes straight to the shared cleanup and return.
                    GoTo L0
280:            ElseIf answer = MsgBoxResult.Yes Then
290:                ClearAllRecordsFromTableDB(strTableName, blnAccess)
300:            End If
310:            FunctionResult = CreateFields(strTableName, tblCols, objSelectedFields, blnAccess)
320:        End If
330:    End If
' Shared exit that releases the temporary column table before returning FunctionResult.
L0:
340:    tblCols.Clear()
350:    tblCols = Nothing
360:    Return FunctionResult
' On an unexpected error the function reports it and returns the default False.
L1:
380:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Main.CheckDBTableExistant")
    End Function


    ''' <summary>
    ''' Empties the existing table before new rows are loaded. Access gets DELETE FROM, using the
    ''' file path stored by CheckDBTableExistant; SQL Server and Azure get TRUNCATE TABLE, which
    ''' also restarts the IDENTITY key so Row Number begins again at 1. The statement runs on its
    ''' own connection through ExecuteCreateSQLs.
    ''' </summary>
    Private Function ClearAllRecordsFromTableDB(strtableName As String, blnAccessFormat As Boolean) As Boolean
10:     On Error GoTo L0
        Dim strSQL As String
        Dim strSQLConn As String
        ' Stays True when no statement is run because a string is empty.
        Dim FunctionResult As Boolean = True

30:     strSQL = ""
40:     strSQLConn = ""

50:     If blnAccessFormat = True Then
60:         strSQL = "DELETE FROM [" & strtableName & "]"
100:        strSQLConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFullAccessFilePath
120:    Else
130:        strSQL = "TRUNCATE TABLE [" & strtableName & "]"
140:        strSQLConn = GetSQLConnection(True)
150:    End If

160:    If strSQLConn <> "" And strSQL <> "" Then
170:        FunctionResult = ExecuteCreateSQLs(strSQL, strSQLConn)
180:    End If

190:    Return FunctionResult
' Errors are reported and the function returns the default False.
L0:
210:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Main.ClearAllRecordsFromTableDB")
    End Function


    ''' <summary>
    ''' Adds columns that the existing table lacks. Each selected field's dot-free name is looked up
    ''' in TableColumns (filled by DatabaseExists from a one-row SELECT), and the Row Number key is
    ''' checked as well. All missing definitions go into one ALTER TABLE ... ADD statement. Example:
    ''' the table has Title and Row Number, and the selected fields are Title and Due Date, so
    ''' Access gets "ALTER TABLE [t] ADD [Due Date] DATETIME". Existing columns are never retyped or
    ''' dropped, and when nothing is missing it returns True without running SQL.
    ''' </summary>
    Public Function CreateFields(strTableName As String, TableColumns As DataTable, objSelectedFields As cSharePointFields, blnAccessFormat As Boolean) As Boolean
10:     On Error GoTo L0

        Dim strSQL As String
        ' Comma-joined column definitions from GetSQLFieldsFromList, appended after ADD.
        Dim strSQLFields As String
        Dim intSearchResult As Integer
        Dim objField As cSharePointField
        ' Only assigned inside the block that runs when columns are missing, and used only there.
        Dim strConnString As String
        Dim FunctionResult As Boolean
20:     strSQL = ""
30:     strSQLFields = ""
90:     FunctionResult = True

        ' One "[name] type" definition per missing column, in dictionary order, with the key
        ' column last if it is needed.
        Dim listNewFields As List(Of String)
80:     listNewFields = New List(Of String)

100:    If objSelectedFields.dicList.Count > 0 Then
110:        For Each objField In objSelectedFields.dicList.Values
120:            If objField.IsSelected = True Then
130:                intSearchResult = TableColumns.Columns.IndexOf(GetSQLFriendlyField(objField.Name))
140:                If intSearchResult = -1 Then
150:                    listNewFields.Add(getSQLFieldUnFormatted(objField, blnAccessFormat))
160:                End If
170:            End If
180:        Next
190:    End If

200:    intSearchResult = TableColumns.Columns.IndexOf(ROW_NUMBER)
210:    If intSearchResult = -1 Then
220:        listNewFields.Add(getSQLRowNumber(blnAccessFormat))
230:    End If

240:    If listNewFields.Count > 0 Then
250:        strSQLFields = GetSQLFieldsFromList(listNewFields)

260:        If blnAccessFormat = False Then
270:            strSQL = "ALTER TABLE [dbo].[" & strTableName & "] ADD " & vbCrLf
280:            strSQL = strSQL & strSQLFields
290:            strConnString = GetSQLConnection(True)
300:        Else
310:            strSQL = "ALTER TABLE [" & strTableName & "] ADD " & vbCrLf
320:            strSQL = strSQL & strSQLFields

360:            strConnString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFullAccessFilePath
380:        End If

390:        If strConnString <> "" And strSQL <> "" Then
400:            FunctionResult = ExecuteCreateSQLs(strSQL, strConnString)
410:        End If
420:    End If

430:    Return FunctionResult
' Errors are reported and the function returns the default False.
L0:
450:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Export.CreateFields")
    End Function

    ''' <summary>
    ''' Definition of the key column when it is added to an existing table: IDENTITY(1,1) NOT NULL
    ''' for SQL Server, or an Access Counter that is also made the primary key.
    ''' </summary>
    Private Function getSQLRowNumber(blnAccessFormat As Boolean) As String
        getSQLRowNumber = ""

        If blnAccessFormat = False Then
            getSQLRowNumber = "[" & ROW_NUMBER & "] [int] IDENTITY (1, 1) NOT NULL"
        Else
            getSQLRowNumber = "[" & ROW_NUMBER & "] Counter PRIMARY KEY"
        End If

    End Function

    ''' <summary>
    ''' Creates the table in a database that already exists. For SQL Server, the script starts with
    ''' a USE batch, ended by the SPLIT marker that ExecuteCreateSQLs cuts on; Azure relies on the
    ''' catalog in its connection string. Columns are Row Number first, then the selected fields in
    ''' dictionary order. SQL targets also get a clustered primary key named PK_&lt;cleaned
    ''' name&gt;_ID, e.g. table "Open Tasks EU" gets PK_OpenTasksEU_ID. With an empty field
    ''' dictionary it exits returning False.
    ''' </summary>
    Public Function CreateTable(objSelectedFields As cSharePointFields, strTableName As String) As Boolean
        ' Used only in the SQL Server USE statement, with "]" doubled so the bracketed name stays
        ' intact.
        Dim strDatabaseName As String
        Dim strSQLConn As String
        Dim objField As cSharePointField
        ' Picks Access or SQL Server type names for every column definition.
        Dim blnAccessFormat As Boolean

        Dim listNewFields As List(Of String)
80:     listNewFields = New List(Of String)

        Dim strSQLFields As String = ""
        Dim strSQL As String = ""
        ' Cleaned form of the table name used inside the constraint name, since constraint names
        ' here drop spaces and punctuation.
        Dim strPKConstraintName As String = ""

100:    On Error GoTo L0

110:    If objSelectedFields.dicList.Count = 0 Then Exit Function

120:    strDatabaseName = SQLDatabaseInfo.SDO_Database

        'MS SQL
130:    If SQLDatabaseInfo.SDO_DB_Choice = enReportTo.ReportToMSSQL Or SQLDatabaseInfo.SDO_DB_Choice = enReportTo.ReportToAzure Then
140:        blnAccessFormat = False

            'db selection only for ms sql non azure (for azure there is no USE statement allowed)
150:        If SQLDatabaseInfo.SDO_DB_Choice = enReportTo.ReportToMSSQL Then
160:            strSQL = "use [" & Replace(strDatabaseName, "]", "]]") & "]" & vbCrLf
170:            strSQL = strSQL & "SPLIT" & vbCrLf & vbCrLf
180:        End If

190:        strSQL = strSQL & "CREATE TABLE [dbo].[" & strTableName & "] (" & vbCrLf
200:        strSQL = strSQL & "[" & ROW_NUMBER & "] [int] IDENTITY (1, 1) NOT NULL ," & vbCrLf
210:        strSQLConn = GetSQLConnection(True)

            'MS Access format SQL
220:    Else
230:        blnAccessFormat = True

240:        strSQL = "CREATE TABLE [" & strTableName & "] (" & vbCrLf
250:        strSQL = strSQL & "[" & ROW_NUMBER & "] Counter PRIMARY KEY ," & vbCrLf
290:        strSQLConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFullAccessFilePath
310:    End If

320:    If objSelectedFields.dicList.Count > 0 Then
330:        For Each objField In objSelectedFields.dicList.Values
340:            If objField.IsSelected = True Then
350:                listNewFields.Add(getSQLFieldUnFormatted(objField, blnAccessFormat))
360:            End If
370:        Next
380:    End If

390:    If listNewFields.Count > 0 Then
400:        strSQLFields = GetSQLFieldsFromList(listNewFields)
410:    End If

        'CREATE PRIMARY KEY constraint

420:    strPKConstraintName = ""

430:    If blnAccessFormat = False Then
440:        strPKConstraintName = GetValidConstraintName(strTableName)
450:        strSQL = strSQL & strSQLFields & "," & vbCrLf

460:        strSQL = strSQL & "CONSTRAINT PK_" & strPKConstraintName & "_ID PRIMARY KEY CLUSTERED ([" & ROW_NUMBER & "])" & vbCrLf

470:        strSQL = strSQL & ") ON [PRIMARY]"
480:    Else
490:        strSQL = strSQL & strSQLFields & ")"
500:    End If

        'end of create constraint

510:    If strSQLConn <> "" And strSQL <> "" Then
520:        CreateTable = ExecuteCreateSQLs(strSQL, strSQLConn)
530:    End If

540:    Exit Function
' Any error returns False without calling the global handler.
L0:
560:    CreateTable = False
    End Function

    ''' <summary>
    ''' Builds the middle part of the primary key constraint name. It starts from
    ''' GetValidDatabaseTableName, then removes spaces and most punctuation (underscore included),
    ''' cuts to 64 characters and trims. Example: "Open Tasks (EU)" becomes "Open Tasks EU" after
    ''' table-name cleaning, then "OpenTasksEU".
    ''' </summary>
    Public Function GetValidConstraintName(strTable As String) As String
10:     On Error GoTo L0

        Dim strValue As String
20:     strValue = GetValidDatabaseTableName(strTable)

30:     strValue = Replace(strValue, " ", "")
40:     strValue = Replace(strValue, "\", "")
50:     strValue = Replace(strValue, "/", "")
60:     strValue = Replace(strValue, "%", "")
70:     strValue = Replace(strValue, "-", "")
80:     strValue = Replace(strValue, "~", "")
90:     strValue = Replace(strValue, "`", "")
100:    strValue = Replace(strValue, "!", "")
110:    strValue = Replace(strValue, "@", "")
120:    strValue = Replace(strValue, "#", "")
130:    strValue = Replace(strValue, "$", "")
140:    strValue = Replace(strValue, "^", "")
150:    strValue = Replace(strValue, "&", "")
160:    strValue = Replace(strValue, "*", "")
170:    strValue = Replace(strValue, "(", "")
180:    strValue = Replace(strValue, ")", "")
190:    strValue = Replace(strValue, "_", "")
200:    strValue = Replace(strValue, "+", "")
210:    strValue = Replace(strValue, "=", "")
220:    strValue = Replace(strValue, "|", "")
230:    strValue = Replace(strValue, "<", "")
240:    strValue = Replace(strValue, ">", "")
250:    strValue = Replace(strValue, ",", "")
260:    strValue = Replace(strValue, ".", "")
270:    strValue = Replace(strValue, "?", "")
280:    strValue = Replace(strValue, ":", "")
290:    strValue = Replace(strValue, "'", "")
300:    strValue = Replace(strValue, ";", "")
310:    strValue = Replace(strValue, "[", "")
320:    strValue = Replace(strValue, "]", "")
330:    strValue = Replace(strValue, "{", "")
340:    strValue = Replace(strValue, "}", "")

350:    If Len(strValue) > 64 Then
360:        strValue = Left(strValue, 64)
370:    End If

380:    Return Trim(strValue)
' On error it reports and returns Nothing, which VB string concatenation in the callers treats as
' an empty string.
L0:
400:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CommonDBCodes.GetValidConstraintName")
    End Function

    ''' <summary>
    ''' Creates the target database and its table when the database is missing. SQL Server: one
    ''' script, cut by SPLIT into create-database-if-absent, USE, and create-table-if-absent, run on
    ''' a connection without a catalog because the database may not exist yet. Access: deletes any
    ''' file at the path (failure shows a message and calls subEnd), writes the embedded database
    ''' bytes for the chosen format, then builds CREATE TABLE. Azure: runs CREATE DATABASE alone,
    ''' waits five seconds, then builds the table script for a connection that includes the catalog.
    ''' All paths then share the column list and key logic of CreateTable.
    ''' </summary>
    Public Function CreateDatabase(objSelectedFields As cSharePointFields, strTableName As String) As Boolean

        ' For Azure this changes from the catalog-less connection to one with the catalog between
        ' the two executions.
        Dim strSQLConn As String = ""
        Dim strDatabaseName As String = ""
        Dim objField As cSharePointField
        Dim strSQLFields As String = ""
        Dim strSQL As String = ""
        Dim strPKConstraintName As String = ""
        ' True only on the Access branch; it selects type names and whether the named clustered
        ' key constraint is appended.
        Dim blnAccessFormat As Boolean
        ' One "[name] type" definition per selected field.
        Dim listNewFields As List(Of String)
70:     listNewFields = New List(Of String)

100:    On Error GoTo L1

110:    If objSelectedFields.dicList.Count = 0 Then Exit Function

130:    strDatabaseName = SQLDatabaseInfo.SDO_Database

        'MS SQL
140:    If SQLDatabaseInfo.SDO_DB_Choice = enReportTo.ReportToMSSQL Then

150:        blnAccessFormat = False

160:        strSQL = "IF NOT EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = '" & Replace(strDatabaseName, "'", "''") & "')" & vbCrLf
170:        strSQL = strSQL & "CREATE DATABASE [" & Replace(strDatabaseName, "]", "]]") & "]" & vbCrLf

180:        strSQL = strSQL & "SPLIT" & vbCrLf & vbCrLf

200:        strSQL = strSQL & "USE [" & Replace(strDatabaseName, "]", "]]") & "]" & vbCrLf
210:        strSQL = strSQL & "SPLIT" & vbCrLf & vbCrLf

220:        strSQL = strSQL & "IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = '" & Replace(strTableName, "'", "''") & "' AND xtype='U')" & vbCrLf
240:        strSQL = strSQL & "CREATE TABLE [dbo].[" & strTableName & "] (" & vbCrLf
250:        strSQL = strSQL & "[" & ROW_NUMBER & "] [int] IDENTITY (1, 1) NOT NULL ," & vbCrLf

260:        strSQLConn = GetSQLConnection(False)
            'MS Access format SQL
270:    ElseIf SQLDatabaseInfo.SDO_DB_Choice = enReportTo.ReportToAccess Then

280:        blnAccessFormat = True

290:        strFullAccessFilePath = fncClearEndSlash(SQLDatabaseInfo.SDO_MDBFolderPath) & "\" & GetDBCorrectFileName(SQLDatabaseInfo.SDO_MDBName, SQLDatabaseInfo.SDO_ACCDB)
300:        If My.Computer.FileSystem.FileExists(strFullAccessFilePath) Then
310:            On Error Resume Next
320:            My.Computer.FileSystem.DeleteFile(strFullAccessFilePath)
330:            If Err.Number <> 0 Then
340:                MsgBox("Please try again later!")
350:                Err.Clear()
360:                subEnd()
370:            End If
380:        End If
390:        If ExtractFileFromResDBEO(strFullAccessFilePath, SQLDatabaseInfo.SDO_ACCDB) Then
400:            strSQL = "CREATE TABLE [" & strTableName & "] (" & vbCrLf
410:            strSQL = strSQL & "[" & ROW_NUMBER & "] Counter PRIMARY KEY ," & vbCrLf
420:        End If

430:        strSQLConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFullAccessFilePath

            'AZURE
440:    ElseIf SQLDatabaseInfo.SDO_DB_Choice = enReportTo.ReportToAzure Then

450:        blnAccessFormat = False

            'create database SQL
460:        strSQL = "IF NOT EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = '" & Replace(strDatabaseName, "'", "''") & "')" & vbCrLf
470:        strSQL = strSQL & "CREATE DATABASE [" & Replace(strDatabaseName, "]", "]]") & "]" & vbCrLf

            'database connection string for azure database
480:        strSQLConn = GetSQLConnection(False)

            'create database
490:        If ExecuteCreateSQLs(strSQL, strSQLConn) Then

                'system delay for azure to create database
500:            System.Threading.Thread.Sleep(5000)

                'create table if not exists SQL
510:            strSQL = "IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = '" & Replace(strTableName, "'", "''") & "' AND xtype='U')" & vbCrLf
520:            strSQL = strSQL & "CREATE TABLE [dbo].[" & strTableName & "] (" & vbCrLf
530:            strSQL = strSQL & "[" & ROW_NUMBER & "] [int] IDENTITY (1, 1) NOT NULL ," & vbCrLf

                'connection string for azure database table
540:            strSQLConn = GetSQLConnection(True)
550:        End If

560:    End If

570:    If objSelectedFields.dicList.Count > 0 Then
580:        For Each objField In objSelectedFields.dicList.Values
590:            If objField.IsSelected = True Then
600:                listNewFields.Add(getSQLFieldUnFormatted(objField, blnAccessFormat))
610:            End If
620:        Next
630:    End If

640:    If listNewFields.Count > 0 Then
650:        strSQLFields = GetSQLFieldsFromList(listNewFields)
660:    End If

        'CREATE PRIMARY KEY constraint
670:    If blnAccessFormat = False Then
680:        strPKConstraintName = GetValidConstraintName(strTableName)
690:        strSQL = strSQL & strSQLFields & "," & vbCrLf

700:        strSQL = strSQL & "CONSTRAINT PK_" & strPKConstraintName & "_ID PRIMARY KEY CLUSTERED ([" & ROW_NUMBER & "])" & vbCrLf

710:        strSQL = strSQL & ") ON [PRIMARY]"
720:    Else
730:        strSQL = strSQL & strSQLFields & ")"
740:    End If

        'end of create constraint

760:    If strSQLConn <> "" And strSQL <> "" Then
770:        CreateDatabase = ExecuteCreateSQLs(strSQL, strSQLConn)
780:    End If

790:    Exit Function
' Errors are reported and the function returns the default False.
L1:
810:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Export.CreateDatabase")

    End Function

    ''' <summary>
    ''' Builds an OLE DB connection string for the SQL targets from SQLDatabaseInfo; an Access
    ''' choice gives "". For SQL Server, a nonzero SDO_IntegratedSecurity adds SSPI; otherwise the
    ''' password and user ID are used. Initial Catalog is added only when blnIncludeDBName is True
    ''' and the trimmed name is not blank; False is used before the database exists. Example: server
    ''' "srv01", database "Sales", integrated gives "Provider=SQLOLEDB.1;Persist Security
    ''' Info=True;Integrated Security=SSPI;Data Source=srv01;Initial Catalog=Sales".
    ''' </summary>
    Public Function GetSQLConnection(blnIncludeDBName As Boolean) As String
        ' Value copy of the settings structure taken once, so every piece comes from the same
        ' snapshot.
        Dim objSQLDB As tDBChoice
        Dim strDatabaseName As String = ""
        Dim strConnString As String = ""
30:     On Error GoTo L0

40:     objSQLDB = SQLDatabaseInfo

        'SQL SERVER NON Azure CONNECTION
50:     If objSQLDB.SDO_DB_Choice = enReportTo.ReportToMSSQL Then

60:         strConnString = "Provider=SQLOLEDB.1;Persist Security Info=True"

70:         If objSQLDB.SDO_IntegratedSecurity <> 0 Then
80:             strConnString = strConnString & ";Integrated Security=SSPI"
90:         Else
100:            strConnString = strConnString & ";Password=" & objSQLDB.SDO_Password & ";User ID=" & objSQLDB.SDO_UserName
110:        End If

120:        strConnString = strConnString & ";Data Source=" & objSQLDB.SDO_Server

130:        If blnIncludeDBName = True Then
140:            strDatabaseName = Trim(objSQLDB.SDO_Database)

150:            If strDatabaseName <> "" Then
160:                strConnString = strConnString & ";Initial Catalog=" & strDatabaseName
170:            End If
180:        End If

            'AZURE DATABASE CONNECTION
190:    ElseIf objSQLDB.SDO_DB_Choice = enReportTo.ReportToAzure Then

200:        strConnString = GetSQLConnectionAzure(blnIncludeDBName)

210:    End If

230:    Return strConnString
' Errors are reported and the function returns Nothing.
L0:
250:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmExportCases.GetSQLConnection")
    End Function


    ''' <summary>
    ''' Azure form of the connection string: always user and password, the SQLNCLI11 provider, and
    ''' the server written as tcp:&lt;SDO_Server&gt;.database.windows.net. SDO_Server must therefore
    ''' hold only the short server name, e.g. "myserver". The catalog rule is the same as in
    ''' GetSQLConnection.
    ''' </summary>
    Private Function GetSQLConnectionAzure(blnIncludeDBName As Boolean) As String
        Dim objSQLDB As tDBChoice
        Dim strDatabaseName As String = ""
        Dim strConnString As String = ""
30:     On Error GoTo L0

40:     objSQLDB = SQLDatabaseInfo

50:     strConnString = "Provider=SQLNCLI11"

90:     strConnString = strConnString & ";Password=" & objSQLDB.SDO_Password & ";User ID=" & objSQLDB.SDO_UserName

110:    strConnString = strConnString & ";Data Source=tcp:" & objSQLDB.SDO_Server & ".database.windows.net"

120:    If blnIncludeDBName = True Then
130:        strDatabaseName = Trim(objSQLDB.SDO_Database)

140:        If strDatabaseName <> "" Then
150:            strConnString = strConnString & ";Initial Catalog=" & strDatabaseName
160:        End If
170:    End If

190:    Return strConnString
' Errors are reported and the function returns Nothing.
L0:
210:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmExportCases.GetSQLConnection")
    End Function


    ''' <summary>
    ''' Reports whether a connection with strConnString opens, and optionally whether TableName
    ''' exists and what columns it has. The second On Error replaces the first, so a failed Open is
    ''' only recorded and yields False. After a successful open, errors go to L2.
    ''' GetSchema("Tables") filtered by table name decides TableExists; if it exists and TblColumns
    ''' is supplied, a one-row SELECT fills it so its Columns describe the table. TableExists is
    ''' left unchanged when TableName is empty.
    ''' </summary>
    Public Function DatabaseExists(strConnString As String, Optional ByRef TableExists As Boolean = False, Optional TableName As String = "", Optional ByRef TblColumns As DataTable = Nothing) As Boolean
1:      On Error GoTo L2
10:     On Error Resume Next
        Dim cn As OleDb.OleDbConnection

        ' Four restriction slots (catalog, schema, table name, table type); only the table name is
        ' set, and Nothing in the rest means no filter.
        Dim arrRestrictions(3) As String
        Dim tbl As DataTable

30:     cn = New OleDb.OleDbConnection

40:     With cn
50:         .ConnectionString = strConnString
60:         .Open()
70:     End With

        ' Under Resume Next, Err.Number still holds the result of Open, so nonzero means the
        ' database or server could not be reached.
        If Err.Number = 0 Then
80:         DatabaseExists = True

90:         On Error GoTo L2

100:        If TableName <> "" Then
120:            arrRestrictions(2) = TableName
130:            tbl = cn.GetSchema("Tables", arrRestrictions)

140:            If tbl.Rows.Count = 0 Then
150:                TableExists = False
160:            Else
170:                TableExists = True

180:                If Not TblColumns Is Nothing Then
190:                    Dim strSQL As String = "Select TOP 1 * from [" & TableName & "]"
200:                    Dim da As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(strSQL, cn)
210:                    da.Fill(TblColumns)
220:                End If
230:            End If
240:            tbl.Dispose()
250:        End If
260:    Else
270:        DatabaseExists = False
280:    End If

290:    cn.Close()

300:    Err.Clear()
' Common exit, reached directly or through Resume from L2.
L0:
310:    cn = Nothing
        Err.Clear()
320:    Exit Function
' Schema or fill failures close the connection, report, and resume at L0; the return value stays
' True because it was set before the failing step.
L2:
360:    cn.Close()
370:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DatabaseExists")
        Resume L0
    End Function


    ''' <summary>
    ''' Appends .mdb (intAccessType 0) or .accdb (any other value) unless the name already has that
    ''' extension, compared in lower case. Example: "Export" with 1 gives "Export.accdb";
    ''' "Export.ACCDB" with 1 stays as is; "Export.mdb" with 1 gives "Export.mdb.accdb".
    ''' </summary>
    Public Function GetDBCorrectFileName(strRawName As String, intAccessType As Integer) As String
        GetDBCorrectFileName = strRawName
        Dim strExtension As String = ""
        Dim strProvidedDatabaseExtension As String = ""

        If intAccessType = 0 Then
            strExtension = ".mdb"
        Else
            strExtension = ".accdb"
        End If

        strProvidedDatabaseExtension = "." & LCase(GetExtensionNameWithoutDotFromFileName(strRawName))

        If strProvidedDatabaseExtension <> strExtension Then
            GetDBCorrectFileName = GetDBCorrectFileName & strExtension
        End If
    End Function

    ''' <summary>
    ''' Reopens the shared connection, fills a new DataTable with strSource and hands back the
    ''' adapter through da, so the caller can later save changes with the same SELECT. It returns
    ''' Nothing when no connection could be made (e.g. the Access file is absent), when the
    ''' connection string is empty, or on error. The adapter stays bound to adcConnection, so that
    ''' connection must not be closed before the update.
    ''' </summary>
    Public Function fncReturnDBRecordset(strSource As String, Optional ByRef da As OleDb.OleDbDataAdapter = Nothing) As DataTable
10:     On Error GoTo L0

        Dim FunctionResult As DataTable
        Dim adcDBAdapter As OleDb.OleDbDataAdapter

20:     subSetupConnection()

30:     If adcConnection Is Nothing Then
40:         fncReturnDBRecordset = Nothing
50:         Exit Function
60:     End If

70:     If adcConnection.ConnectionString = "" Then
80:         fncReturnDBRecordset = Nothing
90:         Exit Function
100:    End If

110:    adcDBAdapter = New OleDb.OleDbDataAdapter(strSource, adcConnection)
120:    FunctionResult = New DataTable

130:    adcDBAdapter.Fill(FunctionResult)

150:    da = adcDBAdapter
140:    fncReturnDBRecordset = FunctionResult

160:    Exit Function
' The failing query text is added to the reported message before returning Nothing.
L0:
180:    subGlobalErrorHandler(Err.Description & vbCrLf & "Source Query = " & strSource, Err.Number, Erl, "DB.GetRecordset")
170:    fncReturnDBRecordset = Nothing
    End Function

    ''' <summary>
    ''' Always discards any current shared connection and opens a new one from fncGetConnection. An
    ''' empty connection string leaves adcConnection as Nothing and tells the user which target is
    ''' unreachable, via GetDatabaseName; the message is skipped when that name is blank.
    ''' </summary>
    Public Sub subSetupConnection()
        Dim strConnection As String
        Dim strDatabaseName As String = ""

20:     On Error GoTo L0

30:     If Not adcConnection Is Nothing Then
40:         adcConnection.Close()
            ' Clearing the reference makes the following check always take the open path.
            adcConnection = Nothing
50:     End If

60:     If adcConnection Is Nothing Then
70:         strConnection = fncGetConnection()

80:         If strConnection <> "" Then

90:             adcConnection = New OleDb.OleDbConnection

100:            adcConnection.ConnectionString = strConnection
110:            adcConnection.Open()
120:        Else
130:            adcConnection = Nothing
140:            strDatabaseName = GetDatabaseName()

150:            If strDatabaseName <> "" Then
160:                MsgBox("Live connection to the " & strDatabaseName & " not available in your network!")
170:            End If
180:        End If
190:    End If
200:    Exit Sub
' A message mentioning the ACE OLE DB provider gets a dedicated help page with the error details;
' all other errors go to the global handler.
L0:
210:    If InStr(Err.Description, "Microsoft.ACE.OLEDB.12.0") > 0 Then
220:        ShowErrorPeldeNorKBSite("https://www.vendor.example/kb/the-microsoft-ace-oledb-12-0-provider-is-not-registered-on-the-local-machine-4-2/", Err.Description, Err.Number, Erl, "Initialize")
230:        Err.Clear()
240:    Else
250:        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DB.Initialize")
260:    End If
    End Sub


    ''' <summary>
    ''' Builds a readable label such as "SQL Server database 'Sales'" for user messages. It returns
    ''' "" when the relevant path or database name is empty, which suppresses the message in
    ''' subSetupConnection.
    ''' </summary>
    Public Function GetDatabaseName() As String
10:     On Error Resume Next

20:     Dim strDatabaseName As String = ""
30:     Dim strAccessFilePath As String = ""

40:     If SQLDatabaseInfo.SDO_DB_Choice = enReportTo.ReportToAccess Then

50:         If SQLDatabaseInfo.SDO_MDBFolderPath <> "" Then
60:             strAccessFilePath = fncClearEndSlash(SQLDatabaseInfo.SDO_MDBFolderPath) & "\" & GetDBCorrectFileName(SQLDatabaseInfo.SDO_MDBName, SQLDatabaseInfo.SDO_ACCDB)
70:             strDatabaseName = "Access database '" & strAccessFilePath & "'"
80:         End If

90:     ElseIf SQLDatabaseInfo.SDO_DB_Choice = enReportTo.ReportToMSSQL Then

100:        If SQLDatabaseInfo.SDO_Database <> "" Then
110:            strDatabaseName = "SQL Server database '" & SQLDatabaseInfo.SDO_Database & "'"
120:        End If

130:    ElseIf SQLDatabaseInfo.SDO_DB_Choice = enReportTo.ReportToAzure Then
140:        If SQLDatabaseInfo.SDO_Database <> "" Then
150:            strDatabaseName = "Azure database '" & SQLDatabaseInfo.SDO_Database & "'"
160:        End If
170:    End If


180:    Return strDatabaseName
190:    Err.Clear()

    End Function

    ''' <summary>
    ''' Closes and drops the shared connection, ignoring close errors; calling it with no open
    ''' connection does nothing.
    ''' </summary>
    Public Sub subCloseConnection()
10:     On Error Resume Next
20:     If Not adcConnection Is Nothing Then
30:         adcConnection.Close()
40:         adcConnection = Nothing
50:     End If

60:     Err.Clear()
    End Sub

    ''' <summary>
    ''' Chooses the connection string for the shared connection. Access yields one only if the file
    ''' at strFullAccessFilePath exists, so that path must already be set by CheckDBTableExistant or
    ''' CreateDatabase; SQL Server and Azure always include the catalog.
    ''' </summary>
    Public Function fncGetConnection() As String
10:     On Error GoTo L0

        Dim strConnString As String
20:     strConnString = ""

30:     Select Case SQLDatabaseInfo.SDO_DB_Choice
            Case enReportTo.ReportToAccess
40:             If My.Computer.FileSystem.FileExists(strFullAccessFilePath) Then
80:                 strConnString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFullAccessFilePath
100:            Else
110:                strConnString = ""
120:            End If
130:        Case enReportTo.ReportToMSSQL
140:            strConnString = GetSQLConnection(True)

150:        Case enReportTo.ReportToAzure
160:            strConnString = GetSQLConnection(True)

170:    End Select
180:    Return strConnString
' Errors are reported and the function returns Nothing.
L0:
200:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DB.GetCONN")
    End Function


    ''' <summary>
    ''' Writes an embedded resource to strPath, picking the MDB resource for intAccessType 0 and the
    ''' ACCDB one otherwise, and overwrites any existing file. It returns False on any write error
    ''' without reporting it.
    ''' </summary>
    Public Function ExtractFileFromResDBEO(strPath As String, intAccessType As Integer) As Boolean
10:     On Error GoTo L0
20:     If intAccessType = 0 Then
30:         IO.File.WriteAllBytes(strPath, My.Resources.OLAP.MDB)
40:     Else
50:         IO.File.WriteAllBytes(strPath, My.Resources.OLAP.ACCDB)
60:     End If
70:     Return True
' Write failures are returned as False without calling the global handler.
L0:
90:     Return False
    End Function

    ''' <summary>
    ''' Access DDL type name for a DBDataType; user and lookup kinds become TEXT (255), and unknown
    ''' values become MEMO.
    ''' </summary>
    Public Function GetFieldDataTypeACCESS(intDataType As DBDataType) As String
        On Error Resume Next

10:     Dim strDataType As String = ""

20:     Select Case intDataType
            Case DBDataType.eDate
30:             strDataType = "DATETIME"
40:         Case DBDataType.eLong
50:             strDataType = "INTEGER"
60:         Case DBDataType.eText
70:             strDataType = "TEXT (255)"
80:         Case DBDataType.eMemo
90:             strDataType = "MEMO"
100:        Case DBDataType.eBoolean
110:            strDataType = "YESNO"
120:        Case DBDataType.eCurrency
130:            strDataType = "CURRENCY"
140:        Case DBDataType.eDouble
150:            strDataType = "DOUBLE"
160:        Case DBDataType.eUser
170:            strDataType = "TEXT (255)"
180:        Case DBDataType.eLookup
190:            strDataType = "TEXT (255)"
200:        Case Else
210:            strDataType = "MEMO"
220:    End Select

        Return strDataType
        Err.Clear()
    End Function

    ''' <summary>
    ''' One column definition, "[dot-free name] type". Example: a Number field "Due.Amount" gives
    ''' "[DueAmount] [float]" for SQL Server or "[DueAmount] DOUBLE" for Access.
    ''' </summary>
    Private Function getSQLFieldUnFormatted(objSelectedField As cSharePointField, blnAccessFormat As Boolean) As String
        getSQLFieldUnFormatted = "[" & GetSQLFriendlyField(objSelectedField.Name) & "] " & GetFieldDataTypeForDB(mDBCode.GetDBType(objSelectedField.FieldType), blnAccessFormat)
    End Function

    ''' <summary>
    ''' Dispatches on the dialect flag to the SQL Server or Access type table.
    ''' </summary>
    Public Function GetFieldDataTypeForDB(intDataType As DBDataType, blnAccessFormat As Boolean) As String
        If blnAccessFormat = False Then
            GetFieldDataTypeForDB = GetFieldDataTypeMSSQL(intDataType)
        Else
            GetFieldDataTypeForDB = GetFieldDataTypeACCESS(intDataType)
        End If
    End Function


    ''' <summary>
    ''' SQL Server DDL type name for a DBDataType; text-like kinds are nvarchar(255), memo and
    ''' unknown values are ntext, and numbers are float.
    ''' </summary>
    Public Function GetFieldDataTypeMSSQL(intDataType As DBDataType) As String
10:     On Error Resume Next

20:     Dim strDataType As String = ""

        'Microsoft SQL data type commands
30:     Select Case intDataType
            Case DBDataType.eDate
40:             strDataType = "[datetime]"
50:         Case DBDataType.eLong
60:             strDataType = "[int]"
70:         Case DBDataType.eText
80:             strDataType = "[nvarchar] (255)"
90:         Case DBDataType.eMemo
100:            strDataType = "[ntext]"
110:        Case DBDataType.eBoolean
120:            strDataType = "[bit]"
130:        Case DBDataType.eCurrency
140:            strDataType = "[money]"
150:        Case DBDataType.eDouble
160:            strDataType = "[float]"
170:        Case DBDataType.eUser
180:            strDataType = "[nvarchar] (255)"
190:        Case DBDataType.eLookup
200:            strDataType = "[nvarchar] (255)"
210:        Case Else
220:            strDataType = "[ntext]"
230:    End Select

        Return strDataType
240:    Err.Clear()
    End Function

    ''' <summary>
    ''' Joins column definitions with ", " in list order; an empty list gives "". Example: "[A]
    ''' [int]" and "[B] [bit]" give "[A] [int], [B] [bit]".
    ''' </summary>
    Public Function GetSQLFieldsFromList(ByVal listFields As List(Of String)) As String
10:     On Error GoTo L0
20:     GetSQLFieldsFromList = ""
        Dim strField As String = ""

40:     If listFields.Count > 0 Then

50:         For Each strField In listFields

60:             If GetSQLFieldsFromList = "" Then
70:                 GetSQLFieldsFromList = strField
80:             Else
90:                 GetSQLFieldsFromList = GetSQLFieldsFromList & ", " & strField
100:            End If
110:        Next
120:    End If

130:    Exit Function
' Errors are reported and the function returns what was joined so far.
L0:
150:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Export.GetSQLFieldsFromList")
    End Function


    ''' <summary>
    ''' Runs a DDL script on its own connection, separate from adcConnection. The script is cut at
    ''' each literal "SPLIT", and the non-blank pieces run in order on one command and connection. A
    ''' USE in an earlier piece therefore applies to later ones in the same SQL Server session. It
    ''' returns True only if at least one piece ran and none failed; a script of only blanks returns
    ''' False.
    ''' </summary>
    Private Function ExecuteCreateSQLs(strSQL As String, strConn As String) As Boolean

10:     On Error GoTo L0

        Dim objConn As OleDb.OleDbConnection
        Dim objCMD As OleDb.OleDbCommand
        Dim varSplit As Object
        Dim varActionPortion As Object
        Dim strCurrentAction As String = ""

        'Default state assumes that no records were updated or an error occured in between
70:     ExecuteCreateSQLs = False

80:     objConn = New OleDb.OleDbConnection

90:     With objConn
100:        .ConnectionString = strConn
110:        .Open()
120:    End With

130:    objCMD = New OleDb.OleDbCommand
140:    With objCMD
150:        .Connection = objConn
160:        .CommandType = CommandType.Text
            .CommandTimeout = 180 ' 3 minutes for special purpose remove duplicate scripts
170:    End With

180:    varSplit = Split(strSQL, "SPLIT")

190:    For Each varActionPortion In varSplit
200:        strCurrentAction = CStr(varActionPortion)
210:        If Trim(CStr(varActionPortion)) <> "" Then
                'switch flag to indicated that an actual command to create was executed
220:            ExecuteCreateSQLs = True
230:            With objCMD
240:                .CommandText = CStr(varActionPortion)
250:                .ExecuteNonQuery()

260:                If Not Err.Number = 0 Then
270:                    objCMD.Dispose()
280:                    objConn.Close()
290:                    objConn.Dispose()

300:                    objConn = Nothing
310:                    objCMD = Nothing

320:                    ExecuteCreateSQLs = False
330:                    Exit Function
340:                End If
370:            End With
380:        End If
        Next
390:    objCMD.Dispose()
400:    objConn.Close()
410:    objConn.Dispose()
420:    Exit Function

' The connection and command are disposed. A missing ACE provider gets the dedicated help page;
' other errors are reported with the piece that was running.
L0:
430:    ExecuteCreateSQLs = False
440:    If Not objCMD Is Nothing Then objCMD.Dispose()
450:    If Not objConn Is Nothing Then objConn.Dispose()
460:    If InStr(Err.Description, "Microsoft.ACE.OLEDB.12.0") > 0 Then
470:        ShowErrorPeldeNorKBSite("https://www.vendor.example/kb/the-microsoft-ace-oledb-12-0-provider-is-not-registered-on-the-local-machine-4-2/", Err.Description, Err.Number, Erl, "ExecuteCreateSQLs")
480:        Err.Clear()
490:    Else
500:        subGlobalErrorHandler(Err.Description & vbCrLf & "strCurrentAction=" & strCurrentAction, Err.Number, Erl, "ExecuteCreateSQLs")
510:    End If
    End Function

    ''' <summary>
    ''' Cleans a list name for use as a table name. Dots become "_", brackets, quotes and several
    ''' punctuation marks are removed, "%20" becomes "_", and the result is cut to 64 characters and
    ''' trimmed. Example: "Sales.Q1 (draft)" becomes "Sales_Q1 draft"; spaces remain, which is why
    ''' every statement brackets the name.
    ''' </summary>
    Public Function GetValidDatabaseTableName(strTable As String) As String
10:     On Error GoTo L0
        Dim functionResult As String

30:     functionResult = Replace(strTable, ".", "_")

40:     functionResult = Replace(functionResult, "[", "")
50:     functionResult = Replace(functionResult, "]", "")
60:     functionResult = Replace(functionResult, "!", "")
70:     functionResult = Replace(functionResult, "`", "")
80:     functionResult = Replace(functionResult, "(", "")
90:     functionResult = Replace(functionResult, ")", "")
100:    functionResult = Replace(functionResult, Chr(34), "")
110:    functionResult = Replace(functionResult, ":", "")
120:    functionResult = Replace(functionResult, "-", "")
130:    functionResult = Replace(functionResult, ",", "")
140:    functionResult = Replace(functionResult, "/", "")
150:    functionResult = Replace(functionResult, "\", "")
160:    functionResult = Replace(functionResult, "%20", "_")

170:    If Len(functionResult) > 64 Then
180:        functionResult = Left(functionResult, 64)
190:    End If
200:    Return Trim(functionResult)
' Errors are reported and the function returns Nothing.
L0:
220:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CommonDBCodes.GetValidDatabaseTableName")
    End Function


    ''' <summary>
    ''' Export target settings held in SQLDatabaseInfo and read by the connection and DDL builders
    ''' in this module.
    ''' </summary>
    Public Structure tDBChoice
        ''' <summary>
        ''' Selects the Access, SQL Server or Azure branch in every builder.
        ''' </summary>
        Dim SDO_DB_Choice As enReportTo
        'sql server properties
        Dim SDO_Server As String
        ''' <summary>
        ''' Catalog name; in generated SQL it is bracketed with "]" doubled, or quoted with "'"
        ''' doubled in the sysdatabases lookup.
        ''' </summary>
        Dim SDO_Database As String
        Dim SDO_UserName As String
        Dim SDO_Password As String
        Dim SDO_ConnectionString As String
        ''' <summary>
        ''' Nonzero means Windows authentication (SSPI) for SQL Server; Azure ignores it and always
        ''' uses the user name and password.
        ''' </summary>
        Dim SDO_IntegratedSecurity As Integer
        'access mdb properties
        Dim SDO_MDBName As String
        ''' <summary>
        ''' Folder of the Access file; it is joined with "\" and the name returned by
        ''' GetDBCorrectFileName.
        ''' </summary>
        Dim SDO_MDBFolderPath As String
        Dim SDO_TableName As String
        ''' <summary>
        ''' 0 means the .mdb format and resource; any other value means .accdb.
        ''' </summary>
        Dim SDO_ACCDB As Integer
    End Structure


End Module

' Stands in for System.Data.OleDb with the providers the program names: Microsoft.ACE.OLEDB.12.0 / Jet
' (Access), SQLOLEDB.1 (SQL Server) and SQLNCLI11 (Azure SQL). The work is handed to SQLite through
' Mono.Data.Sqlite. An Access database is one SQLite file (Data Source; an empty file is a blank database).
' A server is a folder named by Data Source under the folder in the environment variable OLEDB_SERVERS_ROOT
' (default <temp>/OleDbServers); each of its databases is the file <database>.sqlite there, and master is
' the folder itself. The T-SQL the program sends is rewritten for SQLite by the rules in OleDbConnection.
Imports System.Data
Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace OleDbStandIn

    Public Class OleDbException
        Inherits DbException
        Public Sub New(strMessage As String)
            MyBase.New(strMessage)
        End Sub
    End Class

    Public Class OleDbConnection
        Implements IDisposable

        ' Applied in this order to every statement (IgnoreCase, Singleline).
        Private Shared ReadOnly Rules As (Pattern As String, Replacement As String)() = {
            ("^\s*IF NOT EXISTS \(SELECT .*?\)\s*CREATE TABLE", "CREATE TABLE IF NOT EXISTS"),
            ("^\s*IF NOT EXISTS \(SELECT .*?\)\s*(?=CREATE DATABASE)", ""),
            ("\[dbo\]\.", ""),
            (",\s*CONSTRAINT \S+ PRIMARY KEY CLUSTERED \(.*?\)", ""),
            ("\)\s*ON \[PRIMARY\]", ")"),
            ("(?<=^\s*ALTER TABLE (\[[^\]]*\]) ADD\b.*),\s*(?=\[)", "; ALTER TABLE $1 ADD "),
            ("(ADD\s+\[[^\]]*\] )(?:\[int\] IDENTITY \(1, 1\) NOT NULL|Counter PRIMARY KEY)", "$1INTEGER"),
            ("\[int\] IDENTITY \(1, 1\) NOT NULL|Counter PRIMARY KEY", "INTEGER PRIMARY KEY AUTOINCREMENT"),
            ("^\s*Select TOP 1 (.*)$", "SELECT $1 LIMIT 1"),
            ("SELECT @@IDENTITY", "SELECT last_insert_rowid()")}

        Public Property ConnectionString As String
        Friend Inner As SqliteConnection
        ' The server folder; "" for an Access database.
        Private strServerFolder As String = ""

        Public Sub New(Optional strConnectionString As String = "")
            ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Opening an already open connection closes the old SQLite link and opens a new one,
        ''' whereas System.Data.OleDb throws InvalidOperationException when the connection is not
        ''' closed.
        ''' </summary>
        Public Sub Open()
            Dim objBuilder As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim strSource As String = Replace(Setting(objBuilder, "Data Source"), "\", "/")
            If Setting(objBuilder, "Provider") Like "*.ACE.*" OrElse Setting(objBuilder, "Provider") Like "*.Jet.*" Then
                If Not File.Exists(strSource) Then Throw New OleDbException("Could not find file '" & strSource & "'.")
                Attach(strSource)
            Else
                Dim strRoot As String = Environment.GetEnvironmentVariable("OLEDB_SERVERS_ROOT")
                If String.IsNullOrEmpty(strRoot) Then strRoot = Path.Combine(Path.GetTempPath(), "OleDbServers")
                strServerFolder = Path.Combine(strRoot, Regex.Replace(strSource, "^tcp:|,\d+$", "", RegexOptions.IgnoreCase))
                If Not Directory.Exists(strServerFolder) Then Throw New OleDbException("[DBNETLIB][ConnectionOpen (Connect()).]SQL Server does not exist or access denied.")
                UseDatabase(Trim(Setting(objBuilder, "Initial Catalog")))
            End If
        End Sub

        Private Shared Function Setting(objBuilder As DbConnectionStringBuilder, strKey As String) As String
            Return If(objBuilder.ContainsKey(strKey), CStr(objBuilder(strKey)), "")
        End Function

        Private Function DatabaseFile(strDatabase As String) As String
            Return Path.Combine(strServerFolder, strDatabase & ".sqlite")
        End Function

        Private Sub UseDatabase(strDatabase As String)
            If strDatabase = "" OrElse LCase(strDatabase) = "master" Then
                Attach(":memory:")
            ElseIf File.Exists(DatabaseFile(strDatabase)) Then
                Attach(DatabaseFile(strDatabase))
            Else
                Throw New OleDbException("Cannot open database """ & strDatabase & """ requested by the login. The login failed.")
            End If
        End Sub

        Private Sub Attach(strFile As String)
            Close()
            ' Not waiting for each write to reach the disk keeps a large export fast.
            Inner = New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = strFile, .SyncMode = SynchronizationModes.Off}.ConnectionString)
            Inner.Open()
        End Sub

        Public Sub Close()
            If Inner IsNot Nothing Then Inner.Dispose()
            Inner = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ' "Tables" gives the user tables (TABLE_NAME, TABLE_TYPE), restricted by name at index 2;
        ' "Catalogs" gives the server's databases (CATALOG_NAME).
        Public Function GetSchema(strCollection As String, Optional strRestrictions As String() = Nothing) As DataTable
            ' Tables gives only TABLE_NAME and TABLE_TYPE, with TABLE_TYPE always TABLE and views
            ' left out, while System.Data.OleDb also returns catalog, schema and other columns and
            ' lists views; a collection name other than Catalogs is treated as Tables rather than
            ' rejected.
            Dim tblSchema As New DataTable(strCollection)
            If LCase(strCollection) = "catalogs" Then
                tblSchema.Columns.Add("CATALOG_NAME")
                For Each strFile In Directory.GetFiles(strServerFolder, "*.sqlite").OrderBy(Function(strName) strName)
                    tblSchema.Rows.Add(Path.GetFileNameWithoutExtension(strFile))
                Next
            Else
                Using objCommand As New SqliteCommand("SELECT name AS TABLE_NAME, 'TABLE' AS TABLE_TYPE FROM sqlite_master WHERE type = 'table' AND substr(name, 1, 7) <> 'sqlite_' AND (@Name IS NULL OR name = @Name COLLATE NOCASE) ORDER BY name", Inner)
                    objCommand.Parameters.AddWithValue("@Name", If(strRestrictions IsNot Nothing AndAlso strRestrictions.Length > 2 AndAlso strRestrictions(2) IsNot Nothing, CObj(strRestrictions(2)), DBNull.Value))
                    Using objAdapter As New SqliteDataAdapter(objCommand)
                        objAdapter.Fill(tblSchema)
                    End Using
                End Using
            End If
            Return tblSchema
        End Function

        Friend Shared Function Rewrite(strSQL As String) As String
            For Each objRule In Rules
                strSQL = Regex.Replace(strSQL, objRule.Pattern, objRule.Replacement, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Next
            Return strSQL
        End Function

        ' CREATE DATABASE makes the file, USE switches to it, TRUNCATE also starts the counter again at 1.
        Friend Function Execute(strSQL As String, blnScalar As Boolean) As Object
            Dim strText As String = Rewrite(strSQL)
            Dim objMatch As Match = Regex.Match(strText, "^\s*(CREATE DATABASE|USE|TRUNCATE TABLE) \[(.*)\]\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim strName As String = Replace(objMatch.Groups(2).Value, "]]", "]")
            Select Case UCase(objMatch.Groups(1).Value)
                Case "CREATE DATABASE"
                    File.Open(DatabaseFile(strName), FileMode.OpenOrCreate).Dispose()
                    Return 0
                Case "USE"
                    UseDatabase(strName)
                    Return 0
                Case "TRUNCATE TABLE"
                    strText = "DELETE FROM [" & objMatch.Groups(2).Value & "]; DELETE FROM sqlite_sequence WHERE name = @Table"
            End Select
            Using objCommand As New SqliteCommand(strText, Inner)
                If objMatch.Success Then objCommand.Parameters.AddWithValue("@Table", strName)
                Return If(blnScalar, objCommand.ExecuteScalar(), objCommand.ExecuteNonQuery())
            End Using
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public Property CommandType As CommandType = CommandType.Text
        Public Property CommandTimeout As Integer = 30

        Public Sub New(Optional strCommandText As String = "", Optional objConnection As OleDbConnection = Nothing)
            CommandText = strCommandText
            Connection = objConnection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            ' CommandType and CommandTimeout are never read, so a stored procedure name runs as
            ' plain text and no timeout applies, unlike System.Data.OleDb; a missing connection
            ' gives NullReferenceException rather than InvalidOperationException.
            Return CInt(Connection.Execute(CommandText, False))
        End Function

        Public Function ExecuteScalar() As Object
            Return Connection.Execute(CommandText, True)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable
        Friend ReadOnly Inner As SqliteDataAdapter
        Private ReadOnly objConnection As OleDbConnection
        Public Event RowUpdated(sender As Object, e As OleDbRowUpdatedEventArgs)

        Public Sub New(strSelect As String, objConnection As OleDbConnection)
            Me.objConnection = objConnection
            Inner = New SqliteDataAdapter(New SqliteCommand(OleDbConnection.Rewrite(strSelect)))
            AddHandler Inner.RowUpdated, AddressOf OnRowUpdated
        End Sub

        Public Function Fill(tblData As DataTable) As Integer
            ' The connection must already be open, since a closed one has no SQLite link to hand
            ' over; System.Data.OleDb's Fill and Update open a closed connection themselves and
            ' close it afterwards.
            Inner.SelectCommand.Connection = objConnection.Inner
            Return Inner.Fill(tblData)
        End Function

        Public Function Update(tblData As DataTable) As Integer
            Inner.SelectCommand.Connection = objConnection.Inner
            Return Inner.Update(tblData)
        End Function

        Private Sub OnRowUpdated(sender As Object, e As RowUpdatedEventArgs)
            ' Handlers get a new OleDbCommand carrying only the executed SQL text, not the command
            ' object the adapter ran as in System.Data.OleDb.
            Dim objArgs As New OleDbRowUpdatedEventArgs(e, New OleDbCommand(e.Command.CommandText, objConnection))
            RaiseEvent RowUpdated(Me, objArgs)
            e.Status = objArgs.Status
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Class OleDbRowUpdatedEventArgs
        Inherits RowUpdatedEventArgs
        Public Shadows ReadOnly Property Command As OleDbCommand

        Friend Sub New(e As RowUpdatedEventArgs, objCommand As OleDbCommand)
            MyBase.New(e.Row, e.Command, e.StatementType, e.TableMapping)
            Command = objCommand
            Errors = e.Errors
            Status = e.Status
        End Sub
    End Class

    Public Class OleDbCommandBuilder
        Private ReadOnly Inner As SqliteCommandBuilder

        Public Sub New(objAdapter As OleDbDataAdapter)
            Inner = New SqliteCommandBuilder(objAdapter.Inner)
        End Sub

        Public Property QuotePrefix As String
            Get
                Return Inner.QuotePrefix
            End Get
            Set(strValue As String)
                Inner.QuotePrefix = strValue
            End Set
        End Property

        Public Property QuoteSuffix As String
            Get
                Return Inner.QuoteSuffix
            End Get
            Set(strValue As String)
                Inner.QuoteSuffix = strValue
            End Set
        End Property
    End Class

End Namespace

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSQL
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tcTarget = New System.Windows.Forms.TabControl()
        Me.tpAccess = New System.Windows.Forms.TabPage()
        Me.tpSQLServer = New System.Windows.Forms.TabPage()
        Me.tpAzure = New System.Windows.Forms.TabPage()
        Me.lblFolder = New System.Windows.Forms.Label()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.cmdBrowseFolder = New System.Windows.Forms.Button()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.lblFileType = New System.Windows.Forms.Label()
        Me.optACCDB = New System.Windows.Forms.RadioButton()
        Me.optMDB = New System.Windows.Forms.RadioButton()
        Me.lblTableExistingDB = New System.Windows.Forms.Label()
        Me.txtTableExistingDB = New System.Windows.Forms.TextBox()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.optWindowsLogin = New System.Windows.Forms.RadioButton()
        Me.optSQLLogin = New System.Windows.Forms.RadioButton()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblDatabase = New System.Windows.Forms.Label()
        Me.txtDatabase = New System.Windows.Forms.TextBox()
        Me.cmdBrowseDatabases = New System.Windows.Forms.Button()
        Me.lblTableNameDBSQL = New System.Windows.Forms.Label()
        Me.txtTableNameDBSQL = New System.Windows.Forms.TextBox()
        Me.cmdBrowseTables = New System.Windows.Forms.Button()
        Me.cmdTestConnection = New System.Windows.Forms.Button()
        Me.lblServerAzure = New System.Windows.Forms.Label()
        Me.txtServerAzure = New System.Windows.Forms.TextBox()
        Me.lblServerAzureSuffix = New System.Windows.Forms.Label()
        Me.lblUserNameAzure = New System.Windows.Forms.Label()
        Me.txtUserNameAzure = New System.Windows.Forms.TextBox()
        Me.lblPasswordAzure = New System.Windows.Forms.Label()
        Me.txtPasswordAzure = New System.Windows.Forms.TextBox()
        Me.lblDatabaseAzure = New System.Windows.Forms.Label()
        Me.txtDatabaseAzure = New System.Windows.Forms.TextBox()
        Me.lblTableNameDBSQLAzure = New System.Windows.Forms.Label()
        Me.txtTableNameDBSQLAzure = New System.Windows.Forms.TextBox()
        Me.cmdTestConnectionAzure = New System.Windows.Forms.Button()
        Me.lblTableMessage = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fbd = New System.Windows.Forms.FolderBrowserDialog()
        Me.tcTarget.SuspendLayout()
        Me.tpAccess.SuspendLayout()
        Me.tpSQLServer.SuspendLayout()
        Me.tpAzure.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcTarget
        '
        Me.tcTarget.Controls.Add(Me.tpAccess)
        Me.tcTarget.Controls.Add(Me.tpSQLServer)
        Me.tcTarget.Controls.Add(Me.tpAzure)
        Me.tcTarget.Location = New System.Drawing.Point(12, 12)
        Me.tcTarget.Name = "tcTarget"
        Me.tcTarget.SelectedIndex = 0
        Me.tcTarget.Size = New System.Drawing.Size(440, 270)
        Me.tcTarget.TabIndex = 0
        '
        'tpAccess
        '
        Me.tpAccess.Controls.Add(Me.lblFolder)
        Me.tpAccess.Controls.Add(Me.txtFolder)
        Me.tpAccess.Controls.Add(Me.cmdBrowseFolder)
        Me.tpAccess.Controls.Add(Me.lblFileName)
        Me.tpAccess.Controls.Add(Me.txtFileName)
        Me.tpAccess.Controls.Add(Me.lblFileType)
        Me.tpAccess.Controls.Add(Me.optACCDB)
        Me.tpAccess.Controls.Add(Me.optMDB)
        Me.tpAccess.Controls.Add(Me.lblTableExistingDB)
        Me.tpAccess.Controls.Add(Me.txtTableExistingDB)
        Me.tpAccess.Location = New System.Drawing.Point(4, 22)
        Me.tpAccess.Name = "tpAccess"
        Me.tpAccess.Padding = New System.Windows.Forms.Padding(3)
        Me.tpAccess.Size = New System.Drawing.Size(432, 244)
        Me.tpAccess.TabIndex = 0
        Me.tpAccess.Text = "Access"
        Me.tpAccess.UseVisualStyleBackColor = True
        '
        'lblFolder
        '
        Me.lblFolder.AutoSize = True
        Me.lblFolder.Location = New System.Drawing.Point(15, 20)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.TabIndex = 0
        Me.lblFolder.Text = "Folder:"
        '
        'txtFolder
        '
        Me.txtFolder.Location = New System.Drawing.Point(120, 17)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.Size = New System.Drawing.Size(260, 20)
        Me.txtFolder.TabIndex = 1
        '
        'cmdBrowseFolder
        '
        Me.cmdBrowseFolder.Location = New System.Drawing.Point(386, 15)
        Me.cmdBrowseFolder.Name = "cmdBrowseFolder"
        Me.cmdBrowseFolder.Size = New System.Drawing.Size(30, 23)
        Me.cmdBrowseFolder.TabIndex = 2
        Me.cmdBrowseFolder.Text = "..."
        Me.cmdBrowseFolder.UseVisualStyleBackColor = True
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(15, 52)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.TabIndex = 3
        Me.lblFileName.Text = "File name:"
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(120, 49)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(260, 20)
        Me.txtFileName.TabIndex = 4
        '
        'lblFileType
        '
        Me.lblFileType.AutoSize = True
        Me.lblFileType.Location = New System.Drawing.Point(15, 84)
        Me.lblFileType.Name = "lblFileType"
        Me.lblFileType.TabIndex = 5
        Me.lblFileType.Text = "File type:"
        '
        'optACCDB
        '
        Me.optACCDB.AutoSize = True
        Me.optACCDB.Checked = True
        Me.optACCDB.Location = New System.Drawing.Point(120, 82)
        Me.optACCDB.Name = "optACCDB"
        Me.optACCDB.TabIndex = 6
        Me.optACCDB.TabStop = True
        Me.optACCDB.Text = ".accdb (Access 2007 or later)"
        Me.optACCDB.UseVisualStyleBackColor = True
        '
        'optMDB
        '
        Me.optMDB.AutoSize = True
        Me.optMDB.Location = New System.Drawing.Point(120, 105)
        Me.optMDB.Name = "optMDB"
        Me.optMDB.TabIndex = 7
        Me.optMDB.Text = ".mdb (Access 2000-2003)"
        Me.optMDB.UseVisualStyleBackColor = True
        '
        'lblTableExistingDB
        '
        Me.lblTableExistingDB.AutoSize = True
        Me.lblTableExistingDB.Location = New System.Drawing.Point(15, 140)
        Me.lblTableExistingDB.Name = "lblTableExistingDB"
        Me.lblTableExistingDB.TabIndex = 8
        Me.lblTableExistingDB.Text = "Table:"
        '
        'txtTableExistingDB
        '
        Me.txtTableExistingDB.Location = New System.Drawing.Point(120, 137)
        Me.txtTableExistingDB.Name = "txtTableExistingDB"
        Me.txtTableExistingDB.Size = New System.Drawing.Size(260, 20)
        Me.txtTableExistingDB.TabIndex = 9
        '
        'tpSQLServer
        '
        Me.tpSQLServer.Controls.Add(Me.lblServer)
        Me.tpSQLServer.Controls.Add(Me.txtServer)
        Me.tpSQLServer.Controls.Add(Me.optWindowsLogin)
        Me.tpSQLServer.Controls.Add(Me.optSQLLogin)
        Me.tpSQLServer.Controls.Add(Me.lblUserName)
        Me.tpSQLServer.Controls.Add(Me.txtUserName)
        Me.tpSQLServer.Controls.Add(Me.lblPassword)
        Me.tpSQLServer.Controls.Add(Me.txtPassword)
        Me.tpSQLServer.Controls.Add(Me.lblDatabase)
        Me.tpSQLServer.Controls.Add(Me.txtDatabase)
        Me.tpSQLServer.Controls.Add(Me.cmdBrowseDatabases)
        Me.tpSQLServer.Controls.Add(Me.lblTableNameDBSQL)
        Me.tpSQLServer.Controls.Add(Me.txtTableNameDBSQL)
        Me.tpSQLServer.Controls.Add(Me.cmdBrowseTables)
        Me.tpSQLServer.Controls.Add(Me.cmdTestConnection)
        Me.tpSQLServer.Location = New System.Drawing.Point(4, 22)
        Me.tpSQLServer.Name = "tpSQLServer"
        Me.tpSQLServer.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSQLServer.Size = New System.Drawing.Size(432, 244)
        Me.tpSQLServer.TabIndex = 1
        Me.tpSQLServer.Text = "SQL Server"
        Me.tpSQLServer.UseVisualStyleBackColor = True
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Location = New System.Drawing.Point(15, 20)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.TabIndex = 0
        Me.lblServer.Text = "Server:"
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(120, 17)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(260, 20)
        Me.txtServer.TabIndex = 1
        '
        'optWindowsLogin
        '
        Me.optWindowsLogin.AutoSize = True
        Me.optWindowsLogin.Checked = True
        Me.optWindowsLogin.Location = New System.Drawing.Point(120, 45)
        Me.optWindowsLogin.Name = "optWindowsLogin"
        Me.optWindowsLogin.TabIndex = 2
        Me.optWindowsLogin.TabStop = True
        Me.optWindowsLogin.Text = "Windows authentication"
        Me.optWindowsLogin.UseVisualStyleBackColor = True
        '
        'optSQLLogin
        '
        Me.optSQLLogin.AutoSize = True
        Me.optSQLLogin.Location = New System.Drawing.Point(120, 68)
        Me.optSQLLogin.Name = "optSQLLogin"
        Me.optSQLLogin.TabIndex = 3
        Me.optSQLLogin.Text = "SQL Server authentication"
        Me.optSQLLogin.UseVisualStyleBackColor = True
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Location = New System.Drawing.Point(15, 97)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.TabIndex = 4
        Me.lblUserName.Text = "User name:"
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(120, 94)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(260, 20)
        Me.txtUserName.TabIndex = 5
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(15, 126)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.TabIndex = 6
        Me.lblPassword.Text = "Password:"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(120, 123)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(260, 20)
        Me.txtPassword.TabIndex = 7
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Location = New System.Drawing.Point(15, 155)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.TabIndex = 8
        Me.lblDatabase.Text = "Database:"
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(120, 152)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(260, 20)
        Me.txtDatabase.TabIndex = 9
        '
        'cmdBrowseDatabases
        '
        Me.cmdBrowseDatabases.Location = New System.Drawing.Point(386, 150)
        Me.cmdBrowseDatabases.Name = "cmdBrowseDatabases"
        Me.cmdBrowseDatabases.Size = New System.Drawing.Size(30, 23)
        Me.cmdBrowseDatabases.TabIndex = 10
        Me.cmdBrowseDatabases.Text = "..."
        Me.cmdBrowseDatabases.UseVisualStyleBackColor = True
        '
        'lblTableNameDBSQL
        '
        Me.lblTableNameDBSQL.AutoSize = True
        Me.lblTableNameDBSQL.Location = New System.Drawing.Point(15, 184)
        Me.lblTableNameDBSQL.Name = "lblTableNameDBSQL"
        Me.lblTableNameDBSQL.TabIndex = 11
        Me.lblTableNameDBSQL.Text = "Table:"
        '
        'txtTableNameDBSQL
        '
        Me.txtTableNameDBSQL.Location = New System.Drawing.Point(120, 181)
        Me.txtTableNameDBSQL.Name = "txtTableNameDBSQL"
        Me.txtTableNameDBSQL.Size = New System.Drawing.Size(260, 20)
        Me.txtTableNameDBSQL.TabIndex = 12
        '
        'cmdBrowseTables
        '
        Me.cmdBrowseTables.Location = New System.Drawing.Point(386, 179)
        Me.cmdBrowseTables.Name = "cmdBrowseTables"
        Me.cmdBrowseTables.Size = New System.Drawing.Size(30, 23)
        Me.cmdBrowseTables.TabIndex = 13
        Me.cmdBrowseTables.Text = "..."
        Me.cmdBrowseTables.UseVisualStyleBackColor = True
        '
        'cmdTestConnection
        '
        Me.cmdTestConnection.Location = New System.Drawing.Point(120, 210)
        Me.cmdTestConnection.Name = "cmdTestConnection"
        Me.cmdTestConnection.Size = New System.Drawing.Size(130, 25)
        Me.cmdTestConnection.TabIndex = 14
        Me.cmdTestConnection.Text = "Test connection"
        Me.cmdTestConnection.UseVisualStyleBackColor = True
        '
        'tpAzure
        '
        Me.tpAzure.Controls.Add(Me.lblServerAzure)
        Me.tpAzure.Controls.Add(Me.txtServerAzure)
        Me.tpAzure.Controls.Add(Me.lblServerAzureSuffix)
        Me.tpAzure.Controls.Add(Me.lblUserNameAzure)
        Me.tpAzure.Controls.Add(Me.txtUserNameAzure)
        Me.tpAzure.Controls.Add(Me.lblPasswordAzure)
        Me.tpAzure.Controls.Add(Me.txtPasswordAzure)
        Me.tpAzure.Controls.Add(Me.lblDatabaseAzure)
        Me.tpAzure.Controls.Add(Me.txtDatabaseAzure)
        Me.tpAzure.Controls.Add(Me.lblTableNameDBSQLAzure)
        Me.tpAzure.Controls.Add(Me.txtTableNameDBSQLAzure)
        Me.tpAzure.Controls.Add(Me.cmdTestConnectionAzure)
        Me.tpAzure.Location = New System.Drawing.Point(4, 22)
        Me.tpAzure.Name = "tpAzure"
        Me.tpAzure.Padding = New System.Windows.Forms.Padding(3)
        Me.tpAzure.Size = New System.Drawing.Size(432, 244)
        Me.tpAzure.TabIndex = 2
        Me.tpAzure.Text = "Azure SQL"
        Me.tpAzure.UseVisualStyleBackColor = True
        '
        'lblServerAzure
        '
        Me.lblServerAzure.AutoSize = True
        Me.lblServerAzure.Location = New System.Drawing.Point(15, 20)
        Me.lblServerAzure.Name = "lblServerAzure"
        Me.lblServerAzure.TabIndex = 0
        Me.lblServerAzure.Text = "Server:"
        '
        'txtServerAzure
        '
        Me.txtServerAzure.Location = New System.Drawing.Point(120, 17)
        Me.txtServerAzure.Name = "txtServerAzure"
        Me.txtServerAzure.Size = New System.Drawing.Size(130, 20)
        Me.txtServerAzure.TabIndex = 1
        '
        'lblServerAzureSuffix
        '
        Me.lblServerAzureSuffix.AutoSize = True
        Me.lblServerAzureSuffix.Location = New System.Drawing.Point(252, 20)
        Me.lblServerAzureSuffix.Name = "lblServerAzureSuffix"
        Me.lblServerAzureSuffix.TabIndex = 2
        Me.lblServerAzureSuffix.Text = ".database.windows.net"
        '
        'lblUserNameAzure
        '
        Me.lblUserNameAzure.AutoSize = True
        Me.lblUserNameAzure.Location = New System.Drawing.Point(15, 52)
        Me.lblUserNameAzure.Name = "lblUserNameAzure"
        Me.lblUserNameAzure.TabIndex = 3
        Me.lblUserNameAzure.Text = "User name:"
        '
        'txtUserNameAzure
        '
        Me.txtUserNameAzure.Location = New System.Drawing.Point(120, 49)
        Me.txtUserNameAzure.Name = "txtUserNameAzure"
        Me.txtUserNameAzure.Size = New System.Drawing.Size(260, 20)
        Me.txtUserNameAzure.TabIndex = 4
        '
        'lblPasswordAzure
        '
        Me.lblPasswordAzure.AutoSize = True
        Me.lblPasswordAzure.Location = New System.Drawing.Point(15, 84)
        Me.lblPasswordAzure.Name = "lblPasswordAzure"
        Me.lblPasswordAzure.TabIndex = 5
        Me.lblPasswordAzure.Text = "Password:"
        '
        'txtPasswordAzure
        '
        Me.txtPasswordAzure.Location = New System.Drawing.Point(120, 81)
        Me.txtPasswordAzure.Name = "txtPasswordAzure"
        Me.txtPasswordAzure.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPasswordAzure.Size = New System.Drawing.Size(260, 20)
        Me.txtPasswordAzure.TabIndex = 6
        '
        'lblDatabaseAzure
        '
        Me.lblDatabaseAzure.AutoSize = True
        Me.lblDatabaseAzure.Location = New System.Drawing.Point(15, 116)
        Me.lblDatabaseAzure.Name = "lblDatabaseAzure"
        Me.lblDatabaseAzure.TabIndex = 7
        Me.lblDatabaseAzure.Text = "Database:"
        '
        'txtDatabaseAzure
        '
        Me.txtDatabaseAzure.Location = New System.Drawing.Point(120, 113)
        Me.txtDatabaseAzure.Name = "txtDatabaseAzure"
        Me.txtDatabaseAzure.Size = New System.Drawing.Size(260, 20)
        Me.txtDatabaseAzure.TabIndex = 8
        '
        'lblTableNameDBSQLAzure
        '
        Me.lblTableNameDBSQLAzure.AutoSize = True
        Me.lblTableNameDBSQLAzure.Location = New System.Drawing.Point(15, 148)
        Me.lblTableNameDBSQLAzure.Name = "lblTableNameDBSQLAzure"
        Me.lblTableNameDBSQLAzure.TabIndex = 9
        Me.lblTableNameDBSQLAzure.Text = "Table:"
        '
        'txtTableNameDBSQLAzure
        '
        Me.txtTableNameDBSQLAzure.Location = New System.Drawing.Point(120, 145)
        Me.txtTableNameDBSQLAzure.Name = "txtTableNameDBSQLAzure"
        Me.txtTableNameDBSQLAzure.Size = New System.Drawing.Size(260, 20)
        Me.txtTableNameDBSQLAzure.TabIndex = 10
        '
        'cmdTestConnectionAzure
        '
        Me.cmdTestConnectionAzure.Location = New System.Drawing.Point(120, 180)
        Me.cmdTestConnectionAzure.Name = "cmdTestConnectionAzure"
        Me.cmdTestConnectionAzure.Size = New System.Drawing.Size(130, 25)
        Me.cmdTestConnectionAzure.TabIndex = 11
        Me.cmdTestConnectionAzure.Text = "Test connection"
        Me.cmdTestConnectionAzure.UseVisualStyleBackColor = True
        '
        'lblTableMessage
        '
        Me.lblTableMessage.ForeColor = System.Drawing.Color.Red
        Me.lblTableMessage.Location = New System.Drawing.Point(12, 294)
        Me.lblTableMessage.Name = "lblTableMessage"
        Me.lblTableMessage.Size = New System.Drawing.Size(270, 20)
        Me.lblTableMessage.TabIndex = 1
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(296, 288)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 27)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(377, 288)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 27)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmSQL
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(464, 327)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblTableMessage)
        Me.Controls.Add(Me.tcTarget)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSQL"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export to Database"
        Me.tcTarget.ResumeLayout(False)
        Me.tpAccess.ResumeLayout(False)
        Me.tpAccess.PerformLayout()
        Me.tpSQLServer.ResumeLayout(False)
        Me.tpSQLServer.PerformLayout()
        Me.tpAzure.ResumeLayout(False)
        Me.tpAzure.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tcTarget As System.Windows.Forms.TabControl
    Friend WithEvents tpAccess As System.Windows.Forms.TabPage
    Friend WithEvents tpSQLServer As System.Windows.Forms.TabPage
    Friend WithEvents tpAzure As System.Windows.Forms.TabPage
    Friend WithEvents lblFolder As System.Windows.Forms.Label
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseFolder As System.Windows.Forms.Button
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents lblFileType As System.Windows.Forms.Label
    Friend WithEvents optACCDB As System.Windows.Forms.RadioButton
    Friend WithEvents optMDB As System.Windows.Forms.RadioButton
    Friend WithEvents lblTableExistingDB As System.Windows.Forms.Label
    Friend WithEvents txtTableExistingDB As System.Windows.Forms.TextBox
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents optWindowsLogin As System.Windows.Forms.RadioButton
    Friend WithEvents optSQLLogin As System.Windows.Forms.RadioButton
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseDatabases As System.Windows.Forms.Button
    Friend WithEvents lblTableNameDBSQL As System.Windows.Forms.Label
    Friend WithEvents txtTableNameDBSQL As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseTables As System.Windows.Forms.Button
    Friend WithEvents cmdTestConnection As System.Windows.Forms.Button
    Friend WithEvents lblServerAzure As System.Windows.Forms.Label
    Friend WithEvents txtServerAzure As System.Windows.Forms.TextBox
    Friend WithEvents lblServerAzureSuffix As System.Windows.Forms.Label
    Friend WithEvents lblUserNameAzure As System.Windows.Forms.Label
    Friend WithEvents txtUserNameAzure As System.Windows.Forms.TextBox
    Friend WithEvents lblPasswordAzure As System.Windows.Forms.Label
    Friend WithEvents txtPasswordAzure As System.Windows.Forms.TextBox
    Friend WithEvents lblDatabaseAzure As System.Windows.Forms.Label
    Friend WithEvents txtDatabaseAzure As System.Windows.Forms.TextBox
    Friend WithEvents lblTableNameDBSQLAzure As System.Windows.Forms.Label
    Friend WithEvents txtTableNameDBSQLAzure As System.Windows.Forms.TextBox
    Friend WithEvents cmdTestConnectionAzure As System.Windows.Forms.Button
    Friend WithEvents lblTableMessage As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents fbd As System.Windows.Forms.FolderBrowserDialog
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTables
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTables))
        Me.cmdChoose = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.lvTables = New System.Windows.Forms.ListView()
        Me.colTable = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout
        '
        'cmdChoose
        '
        Me.cmdChoose.Location = New System.Drawing.Point(173, 331)
        Me.cmdChoose.Name = "cmdChoose"
        Me.cmdChoose.Size = New System.Drawing.Size(93, 29)
        Me.cmdChoose.TabIndex = 1
        Me.cmdChoose.Text = "Choose"
        Me.cmdChoose.UseVisualStyleBackColor = true
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(272, 331)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(93, 29)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = true
        '
        'il
        '
        Me.il.ImageStream = CType(resources.GetObject("il.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        Me.il.Images.SetKeyName(0, "table")
        '
        'lvTables
        '
        Me.lvTables.BackColor = System.Drawing.SystemColors.Window
        Me.lvTables.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTable})
        Me.lvTables.FullRowSelect = true
        Me.lvTables.Location = New System.Drawing.Point(12, 12)
        Me.lvTables.MultiSelect = false
        Me.lvTables.Name = "lvTables"
        Me.lvTables.Size = New System.Drawing.Size(353, 313)
        Me.lvTables.SmallImageList = Me.il
        Me.lvTables.TabIndex = 0
        Me.lvTables.UseCompatibleStateImageBehavior = false
        Me.lvTables.View = System.Windows.Forms.View.Details
        '
        'colTable
        '
        Me.colTable.Text = "Tables"
        Me.colTable.Width = 318
        '
        'frmTables
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(378, 407)
        Me.Controls.Add(Me.lvTables)
        Me.Controls.Add(Me.cmdChoose)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "frmTables"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Choose from Existing Tables"
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents cmdChoose As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents il As ImageList
    Public WithEvents lvTables As ListView
    Friend WithEvents colTable As ColumnHeader
End Class

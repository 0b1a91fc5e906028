' A database-picking dialog: selecting a list entry stores its text in ChosenDatabase, and the
' Choose and Cancel buttons set DialogResult and hide the form, leaving ChosenDatabase readable
' afterwards.
Option Strict On

Public Class frmDatabases

    ''' <summary>
    ''' Stays empty until a row is selected, and Cancel does not reset it, so a cancelled dialog may
    ''' still hold a name.
    ''' </summary>
    Public ChosenDatabase As String = ""

    Private Sub cmdChoose_Click(sender As System.Object, e As System.EventArgs) Handles cmdChoose.Click
10:     On Error GoTo ErrorHandler

20:     Me.DialogResult = Windows.Forms.DialogResult.OK
30:     Me.Hide()

40:     Exit Sub

ErrorHandler:
50:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmDatabases.cmdChoose_Click")

    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
10:     On Error GoTo ErrorHandler

20:     Me.DialogResult = Windows.Forms.DialogResult.Cancel
30:     Me.Hide()

40:     Exit Sub

ErrorHandler:
50:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmDatabases.cmdCancel_Click")

    End Sub

    ''' <summary>
    ''' Only the first selected row counts; when the selection is cleared, Count is 0 and the
    ''' previous name stays.
    ''' </summary>
    Private Sub lvDatabases_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvDatabases.SelectedIndexChanged
10:     On Error GoTo ErrorHandler

20:     If Me.lvDatabases.SelectedItems IsNot Nothing Then
30:         If Me.lvDatabases.SelectedItems.Count > 0 Then
40:             Me.ChosenDatabase = Me.lvDatabases.SelectedItems(0).Text
50:         End If
60:     End If

70:     Exit Sub

ErrorHandler:
80:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmDatabases.lvDatabases_SelectedIndexChanged")

    End Sub
End Class

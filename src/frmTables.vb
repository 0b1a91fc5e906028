''' <summary>
''' Acts as a table-picking dialog: choosing a list item stores its text in ChosenTable, and the two
''' buttons set DialogResult and hide the form rather than closing it, so the caller can still read
''' ChosenTable afterwards. Each handler passes any error to subGlobalErrorHandler.
''' </summary>
Public Class frmTables
    Public ChosenTable As String = ""

    ''' <summary>
    ''' Choose does not check for a selection, so OK can come back with ChosenTable still empty.
    ''' </summary>
    Private Sub cmdChoose_Click(sender As Object, e As EventArgs) Handles cmdChoose.Click
10:     On Error GoTo L0

20:     DialogResult = DialogResult.OK
30:     Me.Hide()

40:     Exit Sub
L0:
50:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmTables.cmdChoose_Click")
    End Sub

    ''' <summary>
    ''' Cancel keeps ChosenTable, so callers must test for OK, not an empty name.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
10:     On Error GoTo L0

20:     DialogResult = DialogResult.Cancel
30:     Me.Hide()

40:     Exit Sub
L0:
50:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmTables.cmdCancel_Click")
    End Sub

    ''' <summary>
    ''' Only the first selected item is read, and clearing the selection leaves the previous name in
    ''' place.
    ''' </summary>
    Private Sub lvTables_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvTables.SelectedIndexChanged
10:     On Error GoTo L0

20:     If lvTables.SelectedItems IsNot Nothing Then
30:         If lvTables.SelectedItems.Count > 0 Then
40:             ChosenTable = lvTables.SelectedItems(0).Text
50:         End If
60:     End If

70:     Exit Sub
L0:
80:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmTables.lvDatabases_SelectedIndexChanged")
    End Sub
End Class

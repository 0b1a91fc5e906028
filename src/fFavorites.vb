''' <summary>
''' Shows the favourites saved in the current user's registry value as a list, and lets the caller
''' pick one or delete entries. On load, each registry line becomes a list item carrying its site,
''' list name and id. Load copies the selected entry into the three public fields and closes with
''' OK. Cancel blanks those fields and closes with Cancel. Remove writes the registry value back
''' without the selected entry, so the caller only needs to read the fields once the dialog returns.
''' </summary>
Public Class fFavorites
    '20080529-Added to support favorites list
    Public strURL As String
    Public strListName As String
    ''' <summary>
    ''' Comes from the item's Tag, the third registry field, which keeps its stored case while the
    ''' other two are lowercased.
    ''' </summary>
    Public strListGUID As String

    ''' <summary>
    ''' Each non-empty CRLF-separated line is split on semicolons. Field 1 becomes the item text,
    ''' field 0 the second column and field 2 the Tag, so "Site;Tasks;G1" gives item "tasks", column
    ''' "site", tag "G1". The list is cleared only when the value is non-empty.
    ''' </summary>
    Private Sub LoadFavoritesFromRegistry()

10:     On Error GoTo l_ErrorHandler

l_Process:

20:     Dim l_strFavorites As String
30:     Dim l_astrLines
40:     Dim l_strLine
50:     Dim l_astrFields
60:     Dim l_lstitm As ListViewItem
70:     l_strFavorites = ReadFromRegistry(Microsoft.Win32.RegistryHive.CurrentUser, "Software\PeldeNor\DBES", "Favorites", "")
80:     If l_strFavorites <> "" Then

90:         l_astrLines = Split(l_strFavorites, vbCrLf)

100:        lvLists.Items.Clear()

110:        For Each l_strLine In l_astrLines
120:            If l_strLine <> "" Then
130:                l_astrFields = Split(CStr(l_strLine), ";")
140:                l_lstitm = lvLists.Items.Add(LCase(CStr(l_astrFields(1))), "list")
150:                l_lstitm.SubItems.Add(LCase(CStr(l_astrFields(0))))
160:                l_lstitm.Tag = CStr(l_astrFields(2))
170:            End If
180:        Next

190:    End If

200:    If lvLists.Items.Count > 0 Then
            'Select the first
210:        lvLists.Items.Item(0).Selected = True
220:    End If

240:    Exit Sub
' A line with fewer than three fields raises an error here, leaving only the earlier lines listed.
l_ErrorHandler:
250:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.LoadFavoritesFromRegistry")
    End Sub

    ''' <summary>
    ''' Load stays disabled when nothing was read, so it cannot be pressed on an empty list.
    ''' </summary>
    Private Sub fFavorites_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
10:     On Error GoTo l_ErrorHandler
l_Process:

20:     LoadFavoritesFromRegistry()

30:     If lvLists.Items.Count = 0 Then
40:         cmdLoad.Enabled = False
50:     End If

60:     Exit Sub
l_ErrorHandler:
70:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.Form_Load")
    End Sub

    ''' <summary>
    ''' Blanking the fields means a caller reading them after Cancel gets empty strings rather than
    ''' an earlier pick.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        strURL = ""
        strListName = ""
        strListGUID = ""
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' With no selection DialogResult is left unset, so the dialog stays open.
    ''' </summary>
    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
10:     On Error GoTo l_ErrorHandler
l_Process:

20:     If lvLists.SelectedItems.Count = 0 Then
            'User did not select a List in the list, we remain in the whole selection loop
        Else
30:         strURL = lvLists.SelectedItems.Item(0).SubItems(1).Text
40:         strListName = lvLists.SelectedItems.Item(0).Text
50:         strListGUID = lvLists.SelectedItems.Item(0).Tag
60:         Me.DialogResult = Windows.Forms.DialogResult.OK
80:     End If

90:     Exit Sub
l_ErrorHandler:
100:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.cmdLoad_Click")
    End Sub

    ''' <summary>
    ''' Removes the selected favourite from the list and every registry line with its site, list
    ''' and id (compared as the list shows them), then selects the first one left.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
10:     On Error GoTo l_ErrorHandler
l_Process:

        Dim l_lstitm As ListViewItem
        Dim l_strLine
        Dim l_astrFields
        ' Collects the kept lines, with a CRLF only between them, so the stored value never starts
        ' with a break.
        Dim l_strValue As String = ""
20:     If lvLists.SelectedItems.Count = 0 Then Exit Sub
30:     l_lstitm = lvLists.SelectedItems.Item(0)

40:     For Each l_strLine In Split(ReadFromRegistry(Microsoft.Win32.RegistryHive.CurrentUser, "Software\PeldeNor\DBES", "Favorites", ""), vbCrLf)
50:         If l_strLine <> "" Then
60:             l_astrFields = Split(CStr(l_strLine), ";")
70:             If Not (LCase(CStr(l_astrFields(0))) = l_lstitm.SubItems(1).Text And LCase(CStr(l_astrFields(1))) = l_lstitm.Text And CStr(l_astrFields(2)) = CStr(l_lstitm.Tag)) Then
80:                 l_strValue = l_strValue & IIf(l_strValue = "", "", vbCrLf) & l_strLine
                End If
            End If
        Next
82:     WriteToRegistry(Microsoft.Win32.RegistryHive.CurrentUser, "Software\PeldeNor\DBES", "Favorites", l_strValue)

84:     lvLists.Items.Remove(l_lstitm)
86:     If lvLists.Items.Count > 0 Then
87:         lvLists.Items.Item(0).Selected = True
        Else
88:         cmdLoad.Enabled = False
        End If

90:     Exit Sub
' Errors go to the shared handler with the failing line from Erl; the registry may already be
' rewritten.
l_ErrorHandler:
100:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.cmdRemove_Click")
    End Sub
End Class

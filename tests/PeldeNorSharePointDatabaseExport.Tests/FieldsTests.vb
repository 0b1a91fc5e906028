Imports System.Reflection

''' <summary>
''' Choosing fields, saving the configuration, favorites, and the rules they rest on: the
''' chosen-fields record round trip, a favourite added once.
''' </summary>
Public Class FieldsTests

    ''' <summary>
    ''' The id that the sample site's Projects list carries; each favourite record ends with it, so
    ''' the tests compare saved favourites against it.
    ''' </summary>
    Private Const PROJECTS_GUID As String = "{2f7a102b-e7af-4aca-bbb4-f3e92a7f3d5d}"

    ''' <summary>A clean registry (nothing kept for the site), no list connection, the program started.</summary>
    Private Shared Function Fresh() As fMain
        ResetRegistry()
        ' Shared module state outlives a test because tests run one at a time in one process
        ' (parallelization is off), so a list connection left by an earlier test is cleared before
        ' the program starts.
        mSharePoint.objSharePointList = Nothing
        Return StartTests.StartProgram()
    End Function

    ''' <summary>The login dialog answered with the NTLM account (the export tests use it too).</summary>
    Friend Shared Function SignIn() As Answer
        ' Picks NTLM by setting SelectedIndex from the enum value, so the order of the items in
        ' cbModes must follow SPAuthenticationMode; clicking OK inside the action ends the dialog
        ' with these credentials.
        Return New Answer("Connect to", DialogResult.OK, Sub(f)
                                                             Dim frmLogin As login = CType(f, login)
                                                             frmLogin.cbModes.SelectedIndex = SPAuthenticationMode.NTLM
                                                             frmLogin.UsernameTextBox.Text = "spuser"
                                                             frmLogin.PasswordTextBox.Text = "Passw0rd!"
                                                             frmLogin.cmdOK.PerformClick()
                                                         End Sub)
    End Function

    ''' <summary>Loads the sample site and clicks its list Projects in the tree.</summary>
    Private Shared Sub OpenProjects(ByVal frm As fMain)
        frm.txtURL.Text = SiteUrl
        frm.cmdLoadURL.PerformClick()
        Pump()
        ' Takes the first list under the site root, so this relies on Projects coming first in the
        ' tree; the export tests look the node up by its text instead.
        Dim objNode = frm.tvSites.Nodes(0).Nodes(0)
        ' Tree nodes have no PerformClick, so the private handler is called directly with a
        ' left-button single click on that node; the Pump after it lets the work it posts finish
        ' before the grid is read.
        CallPrivate(frm, "tvSites_NodeMouseClick", frm.tvSites, New TreeNodeMouseClickEventArgs(objNode, MouseButtons.Left, 1, 0, 0))
        Pump()
    End Sub

    ''' <summary>
    ''' fps hosts a DataGridView as its first child control; its rows match the rows of
    ''' fps.ActiveSheet, so a row found through the sheet indexes the grid too.
    ''' </summary>
    Private Shared Function Grid(ByVal frm As fMain) As DataGridView
        Return CType(frm.fps.Controls(0), DataGridView)
    End Function

    Private Shared Function RowOf(ByVal frm As fMain, ByVal strCaption As String) As Integer
        ' First throws when no row has this caption, which fails the test at once rather than
        ' ticking a wrong row.
        Return Enumerable.Range(0, frm.fps.ActiveSheet.RowCount).First(Function(r) frm.fps.ActiveSheet.GetText(r, 0) = strCaption)
    End Function

    ''' <summary>Clicks the include box of a field's row with the mouse, as the user does.</summary>
    Private Shared Sub Tick(ByVal frm As fMain, ByVal strCaption As String)
        Dim objGrid = Grid(frm)
        ' Column 3 holds the include box; the click goes to the centre of its displayed rectangle,
        ' e.g. X 10 and width 20 give 10 + 20 \ 2 = 20.
        Dim rct = objGrid.GetCellDisplayRectangle(3, RowOf(frm, strCaption), False)
        Dim e = New MouseEventArgs(MouseButtons.Left, 1, rct.X + rct.Width \ 2, rct.Y + rct.Height \ 2, 0)
        ' The protected handlers are invoked in press, release, click order, the same sequence a
        ' real mouse click produces, so the grid toggles the box through its own mouse handling.
        For Each strMethod In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
            GetType(DataGridView).GetMethod(strMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objGrid, {e})
        Next
        Pump()
    End Sub

    ''' <summary>The captions of the ticked rows, each with its row colour.</summary>
    Private Shared Function Ticked(ByVal frm As fMain) As String()
        With frm.fps.ActiveSheet
            ' A row counts as ticked when the text in column 3 is "True"; each result pairs the
            ' caption with the colour name of the first cell, e.g. "Budget:Khaki", in grid row
            ' order and not in the order the rows were ticked.
            Return Enumerable.Range(0, .RowCount).Where(Function(r) .GetText(r, 3) = "True").Select(Function(r) .GetText(r, 0) & ":" & Grid(frm)(0, r).Style.BackColor.Name).ToArray()
        End With
    End Function

    ''' <summary>The row colours of the unticked rows, each once.</summary>
    Private Shared Function UntickedColours(ByVal frm As fMain) As String()
        With frm.fps.ActiveSheet
            ' Distinct collapses the colour shared by every unticked row into one item, so a
            ' uniform sheet yields {"LemonChiffon"}.
            Return Enumerable.Range(0, .RowCount).Where(Function(r) .GetText(r, 3) <> "True").Select(Function(r) Grid(frm)(0, r).Style.BackColor.Name).Distinct().ToArray()
        End With
    End Function

    Private Shared Sub AssertChosen(ByVal frm As fMain, ByVal intChosen As Integer)
        ' The Projects list of the sample site has 11 fields, and the label and the status-bar
        ' item "Fields" must show the same chosen count.
        Assert.Equal("Total Fields (11), Chosen Fields (" & intChosen & ")", frm.lblFields.Text)
        Assert.Equal("(" & intChosen & ") Fields Chosen for inclusion in Database", frm.sb.Items("Fields").Text)
    End Sub

    Private Shared Function Favorites() As String
        ' Appending "" turns Nothing for a missing value into "", so an absent record and an empty
        ' one compare the same.
        Return ReadFromRegistry(Microsoft.Win32.RegistryHive.CurrentUser, "Software\PeldeNor\DBES", "Favorites") & ""
    End Function

    <Fact>
    Public Sub TickingAndSelectAllFollowCountsAndColours()
        Ui(Sub()
               Dim frm = Fresh()
               OpenProjects(frm)
               AssertChosen(frm, 0)
               Tick(frm, "Budget")
               Tick(frm, "Title")
               Assert.Equal({"Budget:Khaki", "Title:Khaki"}, Ticked(frm))
               Assert.Equal({"LemonChiffon"}, UntickedColours(frm))
               AssertChosen(frm, 2)
               ' Clicking a ticked box a second time clears it and brings its row back to the
               ' unticked colour.
               Tick(frm, "Budget")
               Assert.Equal({"Title:Khaki"}, Ticked(frm))
               AssertChosen(frm, 1)
               ' Both "select all" boxes tick or clear every row, counting each row once.
               For Each chk In {frm.chkAll, frm.lblFPS}
                   chk.Checked = True
                   ' Counting the ":Khaki" endings checks in one step that all 11 rows are both
                   ' ticked and coloured.
                   Assert.Equal(11, Ticked(frm).Count(Function(s) s.EndsWith(":Khaki")))
                   AssertChosen(frm, 11)
                   chk.Checked = False
                   Assert.Empty(Ticked(frm))
                   Assert.Equal({"LemonChiffon"}, UntickedColours(frm))
                   AssertChosen(frm, 0)
               Next
           End Sub, SignIn())
    End Sub

    <Fact>
    Public Sub SaveKeepsTickedFieldsAndFavouriteForTheNextStart()
        Dim objFavorites As New Answer("Select a list from Favorites", DialogResult.OK, Sub(f)
                                                                                           Dim frmFavorites = CType(f, fFavorites)
                                                                                           ' The dialog lists the name in lower case although
                                                                                           ' the list was saved as "Projects".
                                                                                           Assert.Equal("projects", frmFavorites.lvLists.Items(0).Text)
                                                                                           frmFavorites.cmdLoad.PerformClick()
                                                                                       End Sub)
        Dim objSignIn = SignIn()
        Ui(Sub()
               Dim frm = Fresh()
               ' Save before any list is open fails with the report, and later saves still run.
               frm.cmdSave.PerformClick()
               OpenProjects(frm)
               ' Nothing ticked: nothing is written.
               frm.cmdSave.PerformClick()
               ' Nothing is ticked at this point, so the field record and the favourites stay
               ' empty and the saved message is not shown.
               Assert.Equal("", ReadFieldsFromRegistry(SiteUrl & "/Projects") & "")
               Assert.Equal("", Favorites())
               Assert.NotEqual("OLAP Configuration Saved!", frm.lblWarning.Text)
               Tick(frm, "Budget")
               Tick(frm, "Title")
               frm.cmdSave.PerformClick()
               Assert.Equal("OLAP Configuration Saved!", frm.lblWarning.Text)
               Assert.True(frm.lblWarning.Visible)
               ' One "name;caption;type" entry per ticked field, joined with ":"; the type is the
               ' field type's number, 10 for Currency and 2 for Text.
               Assert.Equal("Budget;Budget;10:Title;Title;2", ReadFieldsFromRegistry(SiteUrl & "/Projects"))
               ' A favourite is the lower-cased site URL ending in "/", the list name and its
               ' GUID, separated by ";".
               Assert.Equal(LCase(SiteUrl) & "/;Projects;" & PROJECTS_GUID, Favorites())
               ' The next start opens the list from Favorites with the two ticked again.
               frm.Close()
               ' A restart without Fresh: the registry keeps what was saved, and only the list
               ' connection is dropped.
               mSharePoint.objSharePointList = Nothing
               frm = StartTests.StartProgram()
               frm.cmdFavorites.PerformClick()
               Pump()
               ' tlpRight being shown is taken as the list having been loaded from the favourite.
               Assert.True(frm.tlpRight.Visible)
               Assert.Equal({"Budget:Khaki", "Title:Khaki"}, Ticked(frm))
               AssertChosen(frm, 2)
           End Sub, objSignIn, objFavorites, New Answer("In Function: fMain.cmdSave_Click", DialogResult.Cancel))
        ' The login dialog comes up only once across both starts.
        Assert.Equal(1, objSignIn.Times)
    End Sub

    <Fact>
    Public Sub FavoritesRemoveDeletesForGoodAndCancelChangesNothing()
        Dim strDepartments = LCase(SiteUrl) & "/;Departments;{2aa74b01-742d-4a14-8042-b20846011061}"
        Dim strProjects = LCase(SiteUrl) & "/;Projects;" & PROJECTS_GUID
        Dim lstSeen As New List(Of String)
        Dim frmLast As Form = Nothing
        Dim objFavorites As New Answer("Select a list from Favorites", DialogResult.Cancel)
        ' Act is set after construction because it reads objFavorites.Times, the number of
        ' showings so far including this one, to choose what to remove.
        objFavorites.Act = Sub(f)
                               Dim frmFavorites = CType(f, fFavorites)
                               frmLast = f
                               lstSeen.Add(String.Join(",", frmFavorites.lvLists.Items.Cast(Of ListViewItem).Select(Function(i) i.Text)) & ":" & frmFavorites.cmdLoad.Enabled)
                               If objFavorites.Times = 1 Then
                                   frmFavorites.lvLists.Items(1).Selected = True
                                   frmFavorites.cmdRemove.PerformClick()
                               ElseIf objFavorites.Times = 2 Then
                                   ' Nothing is selected on the second showing, yet the single
                                   ' remaining favourite is removed and Load becomes disabled on
                                   ' the empty list.
                                   frmFavorites.cmdRemove.PerformClick()
                               End If
                               lstSeen.Add(String.Join(",", frmFavorites.lvLists.Items.Cast(Of ListViewItem).Select(Function(i) i.Text)) & ":" & frmFavorites.cmdLoad.Enabled)
                               frmFavorites.cmdCancel.PerformClick()
                           End Sub
        Ui(Sub()
               Dim frm = Fresh()
               WriteToRegistry(Microsoft.Win32.RegistryHive.CurrentUser, "Software\PeldeNor\DBES", "Favorites", strDepartments & vbCrLf & strProjects)
               frm.cmdFavorites.PerformClick()
               Pump()
               ' Cancel was clicked, yet Projects stays removed from the registry, and since
               ' nothing was loaded the list panel stays hidden.
               Assert.Equal(strDepartments, Favorites())
               Assert.False(frm.tlpRight.Visible)
               ' Each click shows a fresh dialog.
               Assert.True(frmLast.IsDisposed)
               frm.cmdFavorites.PerformClick()
               Pump()
               Assert.Equal("", Favorites())
               ' A favourite saved after the list was emptied can be loaded again.
               WriteToRegistry(Microsoft.Win32.RegistryHive.CurrentUser, "Software\PeldeNor\DBES", "Favorites", strProjects)
               frm.cmdFavorites.PerformClick()
               Pump()
               Assert.Equal(strProjects, Favorites())
               Assert.False(frm.tlpRight.Visible)
           End Sub, objFavorites)
        ' Two entries per showing, before and after: remove projects, remove the last one (the
        ' list is then empty, Load is off), then the newly written projects untouched.
        Assert.Equal({"departments,projects:True", "departments:True", "departments:True", ":False", "projects:True", "projects:True"}, lstSeen)
    End Sub

    <Fact>
    Public Sub FavouriteThatFailsToLoadShowsTheWarning()
        Dim objFavorites As New Answer("Select a list from Favorites", DialogResult.OK, Sub(f) CType(f, fFavorites).cmdLoad.PerformClick())
        Ui(Sub()
               Dim frm = Fresh()
               frm.txtURL.Text = SiteUrl
               frm.cmdLoadURL.PerformClick()
               Pump()
               Assert.False(frm.lblWarning.Visible)
               ' A favourite for a list the sample site does not have, so loading it fails.
               WriteToRegistry(Microsoft.Win32.RegistryHive.CurrentUser, "Software\PeldeNor\DBES", "Favorites", LCase(SiteUrl) & "/;Gone;{0b0e5e2a-0000-4000-8000-000000000000}")
               frm.cmdFavorites.PerformClick()
               Pump()
               Assert.Equal("Invalid site or credential! Please try again!", frm.lblWarning.Text)
               Assert.True(frm.lblWarning.Visible)
           End Sub, SignIn(), objFavorites)
    End Sub

    <Fact>
    Public Sub ChosenFieldsRecordKeepsNamesCaptionsAndTypesAsTheGridShowsThem()
        Dim objList As New cSharePointFields
        For Each objType In {Microsoft.SharePoint.Client.FieldType.DateTime, Microsoft.SharePoint.Client.FieldType.Integer, Microsoft.SharePoint.Client.FieldType.MultiChoice, Microsoft.SharePoint.Client.FieldType.Text, Microsoft.SharePoint.Client.FieldType.Currency}
            ' The key and the Name are the type name plus "Field", e.g. "DateTimeField", matching
            ' the internal names in column 2 of the grid rows below.
            objList.dicList.Add(objType.ToString() & "Field", New cSharePointField With {.Name = objType.ToString() & "Field", .FieldType = objType})
        Next
        ' Rows as the grid gives them: caption, type name, internal name, include; one more empty
        ' row (Save sizes its array one row larger); a second row of the same name is ignored.
        Dim arrGrid(,) As Object = {{"Start Date", "DateTime", "DateTimeField", "True"}, {"Year", "Integer", "IntegerField", "True"},
                                    {"Tags", "MultiChoice", "MultiChoiceField", "True"}, {"Title", "Text", "TextField", "False"},
                                    {"Budget", "Currency", "CurrencyField", ""}, {"Again", "Text", "DateTimeField", "True"}, {Nothing, Nothing, Nothing, Nothing}}
        Dim objChosen As New cSharePointFields
        objChosen.FromArray(arrGrid, objList)
        Dim strRecord = objChosen.ToStringRecord()
        ' Only rows whose include is "True" are written, in grid order, with the caption from
        ' column 0 and the type's number, e.g. 15 for MultiChoice; Budget's "" include counts as
        ' not chosen.
        Assert.Equal("DateTimeField;Start Date;4:IntegerField;Year;1:MultiChoiceField;Tags;15", strRecord)
        Dim objRead As New cSharePointFields
        objRead.FromString(strRecord)
        ' Reading back restores name, caption and type from each entry and marks every field read
        ' as selected.
        Assert.Equal({"DateTimeField|Start Date|DateTime|True", "IntegerField|Year|Integer|True", "MultiChoiceField|Tags|MultiChoice|True"},
                     objRead.dicList.Values.Select(Function(f) f.Name & "|" & f.Caption & "|" & f.FieldType.ToString() & "|" & f.IsSelected))
        ' Nothing chosen gives an empty record, which reads back as no field.
        objChosen.FromArray(New Object(,) {{"Title", "Text", "TextField", "False"}}, objList)
        ' With no row ticked the record is "", not a lone separator.
        Assert.Equal("", objChosen.ToStringRecord())
        objRead = New cSharePointFields
        objRead.FromString("")
        Assert.Empty(objRead.dicList)
    End Sub

    <Fact>
    Public Sub FavouriteIsAddedOnceAndNewOnesGoFirst()
        Ui(Sub()
               Dim frm = Fresh()
               ' strListGUID is private, so it is set through reflection to the GUID of the list
               ' being saved before each call.
               Dim objGuidField = GetType(fMain).GetField("strListGUID", BindingFlags.NonPublic Or BindingFlags.Instance)
               objGuidField.SetValue(frm, PROJECTS_GUID)
               CallPrivate(frm, "saveListToFavorites", SiteUrl & "/", "Projects", PROJECTS_GUID)
               ' The same list written with a different case and without the trailing "/" is not
               ' added a second time; records are kept lower-cased.
               CallPrivate(frm, "saveListToFavorites", UCase(SiteUrl), "PROJECTS", PROJECTS_GUID)
               objGuidField.SetValue(frm, "{g}")
               CallPrivate(frm, "saveListToFavorites", SiteUrl & "/team/", "Contacts", "{g}")
               ' The newer favourite comes first, and records are separated by CR LF.
               Assert.Equal(LCase(SiteUrl) & "/team/;Contacts;{g}" & vbCrLf & LCase(SiteUrl) & "/;Projects;" & PROJECTS_GUID, Favorites())
           End Sub)
    End Sub

End Class

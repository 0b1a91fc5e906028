' Drives a form that connects to a SharePoint site, shows its sites and lists in a tree, lists the
' fields of a chosen list in a Spread grid with an include checkbox on each row, and exports the
' items of the ticked fields to a database. LoadOLAPCube builds the tree through the shared
' objSharePointNavigation connection, and expanding a site node fills that node later through
' ExpandSite. Clicking a list node goes through NodeClick and LoadSPList into LoadFields, which
' pre-ticks the fields saved in the registry for that list. The fields strSiteURL, strListName and
' strListGUID carry the current selection between these steps and must be set before LoadSPList
' runs. cmdSave_Click and GetDataToDB read the grid back into a cSharePointFields set, while
' blnLoading, blnProcessing and blnExpandingSite block re-entry into the long operations.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Public Class fMain
    ''' <summary>
    ''' Fields of the list currently in the grid, as returned by GetListFields. LoadFields,
    ''' UpdateStatus, SetSelectedFields, FromArray and the item conversion in
    ''' fncReturnAllDataFromList all read it, so it must be loaded before any of them runs.
    ''' </summary>
    Private objListFields As cSharePointFields
    ''' <summary>
    ''' Re-entry guard shared by GetDataToDB and cmdSave_Click. A click that arrives while it is set
    ''' returns at once, and both methods clear it on every path after setting it, including their
    ''' error handlers.
    ''' </summary>
    Private blnProcessing As Boolean

    ''' <summary>
    ''' Site URL of the selected list. NodeClick, cmdFavorites_Click and LoadOLAPCube set it, and
    ''' LoadSPList reads it. After a successful load it is replaced with the ServerPath of
    ''' objSharePointList.
    ''' </summary>
    Private strSiteURL As String
    ''' <summary>
    ''' Name of the selected list. It is empty while a site node or no node is selected, and
    ''' LoadOLAPCube clears it before it parses the typed URL.
    ''' </summary>
    Private strListName As String
    ''' <summary>
    ''' Identifier of the selected list, taken from the list node's Tag. When it is empty,
    ''' LoadSPList fills it with the list name so the connection always gets a value.
    ''' </summary>
    Private strListGUID As String

    ''' <summary>
    ''' Total number of fields in the loaded list. LoadFields resets it to zero and UpdateStatus
    ''' sets it from objListFields; both count labels show it.
    ''' </summary>
    Private intSharePointFields As Integer = 0
    ''' <summary>
    ''' Running count of ticked rows. UpdateCheckStatus adds one for each ticked row it processes
    ''' and subtracts one, never below zero, for each unticked row, so any code that walks every row
    ''' must reset it to zero first. UpdateStatus replaces it with a fresh count from
    ''' GetChosenFields.
    ''' </summary>
    Private intChosendFields As Integer = 0
    ''' <summary>
    ''' Set by NodeClick to the site URL of the clicked node: the node's own Tag for a site node, or
    ''' the parent's Tag for a list node.
    ''' </summary>
    Private ChosenSiteParentURL As String = ""
    ''' <summary>
    ''' Last node passed to NodeClick, whether the user clicked it or the tree building selected it
    ''' automatically.
    ''' </summary>
    Private objChosenTreeNode As TreeNode = Nothing
    ''' <summary>
    ''' Set while LoadOLAPCube or cmdFavorites_Click is loading. It stops
    ''' txtURL_SelectedValueChanged from starting a second load when the code itself changes
    ''' txtURL.Text, and it stops LoadOLAPCube from running twice.
    ''' </summary>
    Private blnLoading As Boolean = False
    ''' <summary>
    ''' Set while BeforeExpand runs ExpandSite. Application.DoEvents inside ExpandSite can deliver
    ''' another expand event, and this flag makes that event return without loading anything.
    ''' </summary>
    Private blnExpandingSite As Boolean = False
    ''' <summary>
    ''' Becomes True the first time LoadFields fills the grid. Until then SaveUISettings leaves the
    ''' saved column widths alone, so widths from an empty grid never overwrite the stored ones.
    ''' </summary>
    Private blnFPSGridShown As Boolean = False

    Private Function GetParentSiteURL(ByVal strSubSiteUrL As String) As String
        Dim strLeft As String

10:     On Error GoTo ErrHandler
20:
30:
40:     strLeft = fncClearEndSlash(strSubSiteUrL)

50:     If Len(strLeft) > 7 Then
60:         Dim lngPosition As Long = 0
            ' When the URL has no "/" at all, InStrRev returns 0 and Left returns an empty string,
            ' so the parent is empty.
            lngPosition = InStrRev(strLeft, "/")

70:         strLeft = Strings.Left(strLeft, lngPosition)
80:
        End If
90:     GetParentSiteURL = fncClearEndSlash(strLeft)

        Exit Function

' Reached only on a runtime error. Erl() passes the last numeric label reached, which tells the
' global handler which statement failed.
ErrHandler:
110:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.GetParentSiteURL")
    End Function

    ''' <summary>
    ''' Loads the URL typed in txtURL. The Boolean result of LoadOLAPCube is not used here.
    ''' </summary>
    Private Sub cmdLoadURL_Click(sender As System.Object, e As System.EventArgs) Handles cmdLoadURL.Click
        LoadOLAPCube()
    End Sub

    ''' <summary>
    ''' Connects to the URL in txtURL and builds the site tree, or loads the list directly when the
    ''' URL names one. Returns True only when GetWebSite succeeds. Every path that gets past the
    ''' guards must clear blnLoading and re-enable the controls, or the form stays locked.
    ''' </summary>
    Private Function LoadOLAPCube() As Boolean

        ' Counts the sites already placed in the tree. Only the first site, with count 1, receives
        ' the lists returned with it and is expanded; each later site gets an empty child so that
        ' it loads when it is first expanded.
        Dim lngIDCount As Integer

10:     On Error GoTo ErrHandler

20:     If Trim(txtURL.Text) = "" Then
            ' This check runs before any control is disabled or blnLoading is set, so returning
            ' here leaves nothing to restore.
            Exit Function
        End If
30:     If blnLoading Then
            ' A call made while another load is running returns False and leaves the screen as it
            ' is.
            Exit Function
        End If
        lblWarning.Text = ""

40:     cmdLoadURL.Enabled = False
50:     cmdFavorites.Enabled = False
60:     menuHelp.Enabled = False
70:     txtURL.Enabled = False
80:     lblLicenseKey.Enabled = False
90:     lblPurchaseLicense.Enabled = False
100:    lblProductPage.Enabled = False
110:    pb.Visible = True
120:    blnLoading = True

140:    Dim objSites As Dictionary(Of String, cField) = Nothing
150:    Dim objLists As Dictionary(Of String, cField) = Nothing

        ' Site part of the typed URL. strListName was cleared just above, so the branch that loads
        ' a single list runs only when GetSiteURLAndListName has put a list name into it.
        Dim strNewURL As String = ""
160:
170:    Dim strListSiteURL As String = ""
180:
190:
200:    Dim objSPSite As cField
        Dim objSPList As cField

210:    Dim objSubSiteNode As TreeNode = Nothing
220:    Dim objListNode As TreeNode = Nothing
230:    Dim strPreviousURL As String = ""
240:

250:    lblWarning.Visible = False
260:    tvSites.Nodes.Clear()
270:    pWait.Visible = True
280:    pFields.Visible = True

290:    sb.Items("txtSite").Text = ""
300:    sb.Items("List").Text = ""

310:    strListName = ""
320:    strListGUID = ""
330:    strSiteURL = ""

        'If the user has not keyed in a URL then exit
340:    If Trim(txtURL.Text) = "" Then
            lblWarning.Text = "You need to enter a valid URL to continue!"
            lblWarning.Visible = True

            Exit Function
        End If

        'Now get the root SharePoint
        strNewURL = GetSiteURLAndListName(Trim(txtURL.Text), strListName)

        'Now connect to SharePoint site and get the sites and lists
        objSharePointNavigation = New cSharePointConnection(strNewURL)
360:    lblProgressMain.Text = "Please wait... connecting to site!"

        'If the connection is established then Navigate
370:    If objSharePointNavigation.ServerPath <> "" Then
380:        objSites = New Dictionary(Of String, cField)
390:        objLists = New Dictionary(Of String, cField)
400:        If objSharePointNavigation.GetWebSite(objSites, objLists, True, "", intListType) Then

410:            LoadOLAPCube = True

420:            Call saveURLsToRegistry(Trim(txtURL.Text))

430:            strPreviousURL = Trim(txtURL.Text)
440:            txtURL.Items.Clear()
450:            LoadURLsFromRegistry()
460:            txtURL.Text = strPreviousURL

470:            sb.Items("txtSite").Text = LCase(objSharePointNavigation.ServerPath)

                'Now navigate to the specific list!
480:            If strListName <> "" Then
490:                sb.Items("List").Text = strListName
                    ' LoadSPList reads strSiteURL and strListName, so both must be set before the
                    ' call. On success strSiteURL is replaced with the connection's own
                    ' ServerPath.
                    strSiteURL = strNewURL

500:                If LoadSPList("list") Then
510:                    strSiteURL = objSharePointList.ServerPath
520:                    pFields.Visible = False
530:
                    Else
540:                    GoTo NavigateCompleted
                    End If

560:                GoTo EndOfHere
                End If
' Reached directly when the URL names no list, or by GoTo when loading the named list failed, so
' the site tree is still built in that case. Each site goes under the node whose key equals its
' parent URL; if no such node exists yet, the site becomes a root node unless a root with that key
' is already there. When a list's site matches the typed URL and its name matches strListName, the
' node is selected and loaded as if it had been clicked.
NavigateCompleted:
570:
580:            If Not objSites Is Nothing Then
590:                If objSites.Count > 0 Then
600:                    pWait.Visible = True
610:                    pFields.Visible = True
620:                    lblProgressMain.Text = "Please wait... retrieving sites and lists"

630:                    For Each objSPSite In objSites.Values
640:                        Application.DoEvents()
650:                        lngIDCount += 1
660:                        On Error GoTo ErrHandler

670:                        Dim strParentURL As String = GetParentSiteURL(objSPSite.sURL)
680:                        Dim objTreeNode() As TreeNode = tvSites.Nodes.Find(strParentURL, True)

690:                        If objTreeNode.Length > 0 Then
700:                            Dim objNode As TreeNode = objTreeNode(0)

710:                            objSubSiteNode = objNode.Nodes.Add(objSPSite.sURL, objSPSite.sName & " (" & LCase(objSPSite.sURL) & ")", "site")

720:                            objSubSiteNode.Tag = objSPSite.sURL
730:
                        Else
740:                            If Not (tvSites.Nodes.ContainsKey(objSPSite.sURL)) Then
750:                                objSubSiteNode = tvSites.Nodes.Add(objSPSite.sURL, objSPSite.sName & " (" & LCase(objSPSite.sURL) & ")", "site")

760:                                objSubSiteNode.Tag = objSPSite.sURL
770:
                            End If
780:
                        End If

790:                        If Not (objSubSiteNode Is Nothing) Then
800:                            objSubSiteNode.ImageKey = "site"
810:
                        End If

                        'Add any sub-sites in the selected node
820:                        If lngIDCount = 1 Then
830:                            If objLists.Count > 0 Then
840:                                For Each objSPList In objLists.Values
850:                                    Application.DoEvents()

860:                                    If Not (objSubSiteNode Is Nothing) Then
870:                                        If Not (objSubSiteNode.Nodes.ContainsKey(objSPList.sURL)) Then
880:                                            objListNode = objSubSiteNode.Nodes.Add(objSPList.sURL, objSPList.sName & " (" & CStr(objSPList.Count) & ")", GetSharePointListTypeIcon(objSPList.ListType))
890:                                            objListNode.Tag = objSPList.GUID
900:                                            objListNode.ImageKey = GetSharePointListTypeIcon(objSPList.ListType)

910:                                            strListSiteURL = GetSiteURLAndListName(objSPList.sURL, "")
                                            'Now check if the site or list is directly specified in the URL, if so then simulate clicking of treeview
920:                                            If LCase(Trim(fncClearEndSlash(txtURL.Text))) = LCase(fncClearEndSlash(strListSiteURL)) Then
930:                                                If LCase(objSPList.sName) = LCase(strListName) Then
940:                                                    tvSites.SelectedNode = objListNode

950:                                                    NodeClick(objListNode)
960:
                                                End If
970:
                                            End If

                                            'END OF IF ADDING list under the site node
980:
                                        End If
                                        'END OF IF RESPONDS TO OBJECT NODE
990:
                                    End If

                                    'END OF LOOP ADDING LISTS
1000:
                                Next
1010:
                            End If
                            'END OF RESPONDING TO OBJECT LIST

1020:                       objLists.Clear()

1030:                       objSubSiteNode.Expand()
1040:
                        Else
1050:                       objSubSiteNode.Nodes.Add(New TreeNode("", 22, 22)) 'This will display only the + sign without the system text.
1060:                       objSubSiteNode.Collapse()
1070:
                        End If

1080:                   objSubSiteNode = Nothing
1090:
                    Next
1100:
                End If
1110:
            End If
1120:
' Joined by the single-list path and the tree path once GetWebSite has succeeded. It hides the
' wait panel and shows the split view.
EndOfHere:
1130:           lblProgressMain.Text = ""
1140:           pWait.Visible = False
1150:           splitMain.Panel1Collapsed = False
1160:           splitMain.Visible = True
1170:           lblPleaseWait.Text = "Select a list from the tree to show the fields"
1180:
            Else
1190:           lblWarning.Text = "Invalid site or credential! Please try again!"
1200:           lblProgressMain.Text = "Please enter a valid SharePoint site and credential!"
1210:           lblWarning.Visible = True
1220:           pWait.Visible = True
1230:           splitMain.Visible = False
1240:
            End If
1250:
        Else
1260:       pWait.Visible = True
1270:       splitMain.Visible = False
1280:
        End If

        'End of using resource file objects
1290:   If Not (objSites Is Nothing) Then
1300:       objSites.Clear()
1310:
        End If
1320:   objSites = Nothing

1330:   If Not (objLists Is Nothing) Then
1340:       objLists.Clear()
1350:
        End If
1360:   objLists = Nothing

1370:   objSPSite = Nothing
1380:   objSPList = Nothing

1390:   blnLoading = False
1400:   pb.Visible = False

1410:   cmdLoadURL.Enabled = True
1420:   cmdFavorites.Enabled = True
1430:   menuHelp.Enabled = True
1440:   txtURL.Enabled = True
1450:   lblLicenseKey.Enabled = True
1460:   lblPurchaseLicense.Enabled = True
1470:   lblProductPage.Enabled = True

1480:   Exit Function

' Restores the same controls as the normal exit so the form stays usable after a failure. The
' result stays True if the error happened after GetWebSite had succeeded.
ErrHandler:
        blnLoading = False

1500:   cmdLoadURL.Enabled = True
1510:   cmdFavorites.Enabled = True
1520:   menuHelp.Enabled = True
1530:   txtURL.Enabled = True
1540:   lblLicenseKey.Enabled = True
1550:   lblPurchaseLicense.Enabled = True
1560:   lblProductPage.Enabled = True

1570:   subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.cmdLoadURL_Click")
    End Function

    ''' <summary>
    ''' Restores the window size, state and splitter from objUISettings with a minimum of 800 by 500
    ''' and a splitter of at least 200. A saved minimised state opens as Normal without applying the
    ''' saved size. It then allows TLS 1.0, 1.1 and 1.2 for outgoing connections and sets the trial
    ''' or registration messages. With blnEval False the URL frame is disabled, registered copies
    ''' hide the trial panel, and unregistered copies in evaluation show the remaining days by
    ''' replacing "[X]" in LANG_DAYS_LEFT.
    ''' </summary>
    Private Sub fMain_Load(sender As Object, e As EventArgs) Handles Me.Load
10:     On Error GoTo Errorhandler
20:     pb.Visible = False
30:     Me.Text = Me.Text & " - " & fncAppVersion() & " - " & GetBitness()

        'Set the system image list for the treeview
40:     sb.ImageList = ilTree

50:     pWait.Visible = True
60:     pWait.Dock = DockStyle.Fill
70:     splitMain.Dock = DockStyle.Fill
80:     pFields.Dock = DockStyle.Fill
90:     tlpRight.Dock = DockStyle.Fill

110:    pFields.Visible = False

120:    lblProgressMain.Text = "Enter a SharePoint site URL to proceed"

        'Load the previous dropdown values for last 20 URLs
130:    Call LoadURLsFromRegistry()

        'Now check the registry
140:    With objUISettings
150:        Dim lngWidth As Integer = .MainForm_Width
160:        Dim lngheight As Integer = .MainForm_Height

170:        If lngWidth < 800 Then lngWidth = 800
180:        If lngheight < 500 Then lngheight = 500

190:        Me.WindowState = .MainForm_WindowState

200:        If Me.WindowState = FormWindowState.Minimized Then
210:            Me.WindowState = FormWindowState.Normal
220:
            Else
230:            Me.Width = lngWidth
240:            Me.Height = lngheight
250:
            End If

260:        If .MainForm_Splitter < 200 Then
270:            splitMain.SplitterDistance = 200
280:
            Else
290:            splitMain.SplitterDistance = .MainForm_Splitter
300:
            End If
310:
        End With
        ' Hidden only now: a hidden SplitContainer keeps its first width, and scales the distance when shown.
100:    splitMain.Visible = False

        'Set registry transport security
320:    System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12

330:    If blnEval = False Then
340:        lblProgressMain.Text = Replace(LANG_DAYS_LEFT, "[X]", intRemainingdays) & vbCrLf & "The trial period has lapsed! You need to register to use this application further!"
350:        tlpTrialOver.Visible = True
360:        frameURL.Enabled = False

370:        sb.Items("txtSite").Text = "WARNING:"
380:        sb.Items("List").Text = "Unregistered version!"
390:        sb.Items("Fields").Text = "The trial period has lapsed! You need to register to use this application further!"
400:
        Else
410:        frameURL.Enabled = True
420:        If blnRegistered Then
430:            tlpTrialOver.Visible = False
440:            PurchaseALicenseToolStripMenuItem.Visible = False

450:            sb.Items("txtSite").Text = ""
460:            sb.Items("List").Text = ""
470:            sb.Items("Fields").Text = ""
480:            lblProgressMain.Text = "Enter a SharePoint site URL to proceed"
490:
            Else
500:            tlpTrialOver.Visible = True

510:            lblProgressMain.Text = Replace(LANG_DAYS_LEFT, "[X]", intRemainingdays) & vbCrLf & vbCrLf & lblProgressMain.Text

520:            sb.Items("txtSite").Text = "WARNING:"
530:            sb.Items("List").Text = "Unregistered version!"
540:            sb.Items("Fields").Text = "www.peldenor.example"
550:
            End If
560:
        End If

570:    Exit Sub

Errorhandler:
580:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.Load")
    End Sub

    ''' <summary>
    ''' Shows the license dialog modally. Only when blnRegistered changes from False to True during
    ''' the dialog does it refresh the trial panel, the URL frame and the status bar with the same
    ''' rules that fMain_Load uses.
    ''' </summary>
    Public Sub ShowRegister()
10:     On Error GoTo Errorhandler
20:     Dim Primary_blnRegistered As Boolean = blnRegistered
        ' The dialog is created anew on each call, so it starts with no state left over from a
        ' previous showing.
        Dim objRegister As fLicense

40:     objRegister = New fLicense

50:     objRegister.ShowDialog()

60:     If Primary_blnRegistered = False And blnRegistered = True Then
70:         If blnEval = False Then
80:             lblProgressMain.Text = Replace(LANG_DAYS_LEFT, "[X]", intRemainingdays) & vbCrLf & "The trial period has lapsed! You need to register to use this application further!"
90:             tlpTrialOver.Visible = True
100:            frameURL.Enabled = False

110:            sb.Items("txtSite").Text = "WARNING:"
120:            sb.Items("List").Text = "Unregistered version!"
130:            sb.Items("Fields").Text = "The trial period has lapsed! You need to register to use this application further!"
140:
            Else
150:            frameURL.Enabled = True
160:            If blnRegistered Then
170:                tlpTrialOver.Visible = False
180:                PurchaseALicenseToolStripMenuItem.Visible = False

190:                sb.Items("txtSite").Text = ""
200:                sb.Items("List").Text = ""
210:                sb.Items("Fields").Text = ""
                    lblProgressMain.Text = "Enter a SharePoint site URL to proceed"
220:
                Else
230:                tlpTrialOver.Visible = True

240:                lblProgressMain.Text = Replace(LANG_DAYS_LEFT, "[X]", intRemainingdays) & vbCrLf & vbCrLf & lblProgressMain.Text

250:                sb.Items("txtSite").Text = "WARNING:"
260:                sb.Items("List").Text = "Unregistered version!"
270:                sb.Items("Fields").Text = "www.peldenor.example"
280:
                End If
290:
            End If
300:
        End If

310:    Exit Sub

Errorhandler:
320:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.ShowRegister")
    End Sub

    ''' <summary>
    ''' Called when the form closes. The window state is not stored while minimised, and the size is
    ''' stored only in Normal state, so a maximised close keeps the last normal size. Widths of
    ''' columns 0, 1 and 3 are stored only after a grid has been shown; column 2 is hidden and has
    ''' no stored width.
    ''' </summary>
    Private Sub SaveUISettings()

10:     On Error GoTo Errorhandler

20:     With objUISettings

30:         If (blnFPSGridShown) Then
40:             .MainForm_Col_FieldName = fps.ActiveSheet.Columns.Item(0).Width
50:             .MainForm_Col_DataType = fps.ActiveSheet.Columns.Item(1).Width
60:             .MainForm_Col_IncludeInStatistics = fps.ActiveSheet.Columns.Item(3).Width
70:
            End If

80:         If Not Me.WindowState = FormWindowState.Minimized Then
90:             .MainForm_WindowState = Me.WindowState
100:
            End If

110:        If Me.WindowState = FormWindowState.Normal Then
120:            .MainForm_Width = Me.Width
130:            .MainForm_Height = Me.Height
140:
            End If

150:        .MainForm_Splitter = splitMain.SplitterDistance

160:        Call .SaveMainFormUIValues()
170:
        End With

180:    Exit Sub

Errorhandler:
190:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmFields.SaveUISettings")
    End Sub

    ''' <summary>
    ''' Fills the txtURL drop-down from the remembered URL value, whose entries are separated by
    ''' CRLF as saveURLsToRegistry writes them. Empty entries are skipped and every entry is
    ''' lowercased. The method only adds items, so LoadOLAPCube clears the list before calling it
    ''' again.
    ''' </summary>
    Private Sub LoadURLsFromRegistry()
10:     On Error GoTo Errorhandler

20:     Dim strValue As String

30:     'Always use registry security path BELOW:
40:     Dim HK As Microsoft.Win32.RegistryHive
50:     Dim strPath As String
        Dim strKey As String

        ' Holds the array returned by Split; for an empty stored value Split would give a single
        ' empty entry, and the check below skips that case entirely.
        Dim varData As Object
        Dim vVar As Object

        ' Per-user hive. saveURLsToRegistry and saveListToFavorites use the same hive and key
        ' path.
        HK = Microsoft.Win32.RegistryHive.CurrentUser
        strPath = "Software\PeldeNor\DBES"
        ' saveURLsToRegistry writes this same value name; the two must stay in step.
        strKey = "URLsList"

        'Read the last 20 url's and populate the list from registry
        strValue = ReadFromRegistry(HK, strPath, strKey, "")

60:     If strValue <> "" Then
70:         varData = Split(strValue, vbNewLine)

80:         For Each vVar In varData
90:             If vVar <> "" Then
100:                txtURL.Items.Add(LCase(CType(vVar, String)))
110:
                End If
120:
            Next
130:
        End If

140:    Exit Sub

Errorhandler:
150:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.LoadURLsFromRegistry")
    End Sub

    ''' <summary>
    ''' Puts a URL at the front of the remembered list, which holds at most 20 entries. The URL is
    ''' lowercased and its end slash cleared before it is compared and stored. If it is already
    ''' present, nothing is written and the order stays the same. Otherwise the first 19 non-empty
    ''' stored entries are kept and the new URL is placed before them. Example: with 20 stored
    ''' entries and a new URL, entries 1 to 19 are kept, entry 20 is dropped, and 20 entries are
    ''' written.
    ''' </summary>
    Private Sub saveURLsToRegistry(ByVal strURL As String)
10:     On Error GoTo Errorhandler

20:     Dim strValue As String

30:     'Always use registry security path BELOW:
40:     Dim HK As Microsoft.Win32.RegistryHive
50:     Dim strPath As String
60:     Dim strKey As String
70:     Dim varData As Object
        Dim vVar As Object
        ' Stays True until a stored entry equals the new URL; only then is the list rewritten.
        Dim blnAvailable As Boolean
        ' Number of stored entries kept so far. The limit of 19 leaves room for the new URL at the
        ' front.
        Dim lngCount As Integer

        HK = Microsoft.Win32.RegistryHive.CurrentUser
        strPath = "Software\PeldeNor\DBES"
        strKey = "URLsList"

        'Read the last 20 url's and populate the list from registry
        strValue = ReadFromRegistry(HK, strPath, strKey, "")

80:     blnAvailable = True
90:     varData = Split(strValue, vbNewLine)

100:    If strValue <> "" Then
110:        For Each vVar In varData
120:            If vVar <> "" Then
130:                If LCase(CType(vVar, String)) = fncClearEndSlash(LCase(strURL)) Then
140:                    blnAvailable = False
150:                    Exit For
                    End If
170:
                End If
180:
            Next
190:
        End If

200:    If blnAvailable = True Then
210:        lngCount = 0
220:        strValue = ""

230:        For Each vVar In varData
240:            If vVar <> "" Then
250:                If lngCount < 19 Then
                        ' Counted only for non-empty entries, so blank lines in the stored value
                        ' take no place in the limit.
                        lngCount += 1
260:                    If strValue = "" Then
270:                        strValue = LCase(CType(vVar, String))
280:
                        Else
290:                        strValue = strValue & vbCrLf & LCase(CType(vVar, String))
300:
                        End If
310:
                    End If
320:
                End If
330:
            Next

340:        If strValue = "" Then
350:            strValue = fncClearEndSlash(LCase(strURL))
360:
            Else
370:            strValue = fncClearEndSlash(LCase(strURL)) & vbCrLf & strValue
380:
            End If

390:        WriteToRegistry(Microsoft.Win32.RegistryHive.CurrentUser, "Software\PeldeNor\DBES", "URLsList", strValue)
400:
        End If

410:    Exit Sub

Errorhandler:
420:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.saveURLsToRegistry")
    End Sub

    ''' <summary>
    ''' Clears the sheet and lays out four columns: field name, data type, SharePoint name and an
    ''' include checkbox. The SharePoint name column is hidden but holds the internal name that
    ''' GetSharepointFieldNameFromCaption returns. When both saved widths of columns 0 and 1 are 60,
    ''' the saved widths are replaced with 120, 85 and 125 before use. Every column allows automatic
    ''' sorting by header click.
    ''' </summary>
    Private Sub subSetupGrid()
10:     On Error GoTo Errorhandler

20:     fps.ActiveSheet.Reset()

30:     With fps.ActiveSheet
            'Set the column count
40:         .ColumnCount = 4
50:         .ColumnHeader.Cells(0, 0).Text = "Field Name"
60:         .ColumnHeader.Cells(0, 1).Text = "Data Type"
70:         .Columns(1).HorizontalAlignment = CellHorizontalAlignment.Center
80:         .ColumnHeader.Cells(0, 2).Text = "SharePoint Name"
90:         .Columns(2).Visible = False

100:        .ColumnHeader.Cells(0, 3).Text = "Include in Database"
110:        Dim cbx As CheckBoxCellType = New CheckBoxCellType
120:        .Columns(3).CellType = cbx
130:        .ColumnHeader.Cells(0, 3).HorizontalAlignment = CellHorizontalAlignment.Center
140:        .Columns(3).HorizontalAlignment = CellHorizontalAlignment.Center

180:        If objUISettings.MainForm_Col_FieldName = 60 And objUISettings.MainForm_Col_DataType = 60 Then
190:            objUISettings.MainForm_Col_FieldName = 120
200:            objUISettings.MainForm_Col_DataType = 85
210:            objUISettings.MainForm_Col_IncludeInStatistics = 125
230:
            End If

240:        .Columns(0).Width = objUISettings.MainForm_Col_FieldName
250:        .Columns(1).Width = objUISettings.MainForm_Col_DataType
260:        .Columns(3).Width = objUISettings.MainForm_Col_IncludeInStatistics

            'ENABLE SORT FOR ALL COLUMNS!
280:        Dim C As Integer
290:        For C = 0 To fps.Sheets(0).ColumnCount - 1
300:            fps.Sheets(0).Columns(C).AllowAutoSort = True
310:
            Next
320:
        End With

330:    Exit Sub
Errorhandler:
340:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.subSetupGrid")
    End Sub

    ''' <summary>
    ''' Loads the fields of strListName on strSiteURL into the grid. Returns True only when the
    ''' connection is authenticated, GetListFields sets blnProceed, and the list has at
    ''' least one field. Otherwise the "please wait" panel stays in place of the grid.
    ''' </summary>
    Private Function LoadSPList(Optional ByVal strListImageKey As String = "list") As Boolean
10:     LoadSPList = False

20:     Dim blnProceed As Boolean = False

30:     On Error GoTo Errorhandler

40:     pb.Visible = True

50:     pFields.Visible = True

60:     lblPleaseWait.Text = "Retrieving the fields for this selected list. Please wait..."

70:     tlpRight.Visible = False

        'Setup the grid
80:     Call subSetupGrid()

        'If the GUID was not initialized
90:     If strListGUID = "" Then
            ' A list reached from a typed URL or a favourite may have no identifier, so the list
            ' name is passed in its place. Example: with strListName "Tasks" and an empty
            ' identifier, the connection receives "Tasks" for both.
            strListGUID = strListName
        End If

        'If we not have any SharePoint list connection object instantiated already
100:    If objSharePointList Is Nothing Then
110:        objSharePointList = New cSharePointConnection(strSiteURL, strListName, strListGUID)
120:
        Else
130:        Call AssignSharePointPathAndName(objSharePointList)
140:
        End If

150:    If objSharePointList.blnAuthenticated Then
160:        chkAll.Checked = False

170:        objListFields = objSharePointList.GetListFields(blnProceed)

180:        If blnProceed Then

190:            If objListFields.dicList.Count > 0 Then
200:                sb.Items("List").Text = strListName
210:                sb.Items("txtSite").Text = LCase(objSharePointList.ServerPath)
220:                sb.Items("txtSite").ImageKey = "site"
230:                sb.Items("List").ImageKey = strListImageKey

240:                LoadSPList = True

250:                lblFPS.Text = "Select fields from '" & strListName & "' to be included into the statistics"

260:                Call LoadFields(fncClearEndSlash(strSiteURL) & "/" & strListName)

270:                pFields.Visible = False
280:                tlpRight.Visible = True
290:
                Else
300:                LoadSPList = False
310:                pFields.Visible = True
320:                tlpRight.Visible = False
330:
                End If
340:
            End If
350:
        End If

360:    pb.Visible = False
370:    Exit Function

Errorhandler:
390:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "LoadSPList")
        ' Reached after the global handler has run. LoadSPList stays False and the progress bar
        ' stays visible.
        Exit Function
    End Function

    ''' <summary>
    ''' Fills the grid from objListFields. SetSelectedFields first marks the fields saved for
    ''' strListURL, which has the form site URL plus "/" plus list name, so ToArray can carry those
    ''' marks into the checkbox column. The status bar gets " (N Total Fields)" only when its text
    ''' has no "(" yet, so a second load does not add it twice. Rows are sorted, columns 0 and 1 are
    ''' locked, every row is painted by its tick, the counts are refreshed, and the saved widths are
    ''' applied again after SetArray.
    ''' </summary>
    Public Sub LoadFields(ByVal strListURL As String)
10:     On Error GoTo Errorhandler

20:     intSharePointFields = 0
        ' Set before the grid is filled, so SaveUISettings will store the column widths even if
        ' filling fails later in this method.
        blnFPSGridShown = True

60:     Call SetSelectedFields(strListURL, objListFields)

        'Show in the status bar total number of fields and selected fields
70:     If InStr(sb.Items("List").Text, "(") = 0 Then
80:         sb.Items("List").Text = sb.Items("List").Text & " (" & objListFields.dicList.Count & " Total Fields)"
90:
        End If

100:    If objListFields.dicList.Count > 0 Then
110:        fps.ActiveSheet.SetArray(0, 0, objListFields.ToArray)
120:        fps.ActiveSheet.RowCount = objListFields.dicList.Count
130:
        End If

140:    SortCol(1)
150:    Call LockCells(0, 1, 0, fps.ActiveSheet.RowCount - 1, True)
        ' Rows ticked from the saved record get the ticked colour; UpdateStatus recounts below.
160:    For C = 0 To fps.ActiveSheet.RowCount - 1
170:        Call UpdateCheckStatus(C)
180:    Next

1150:   Call UpdateStatus()
1160:   With fps.ActiveSheet
1170:       .Columns(0).Width = objUISettings.MainForm_Col_FieldName
1180:       .Columns(1).Width = objUISettings.MainForm_Col_DataType
1190:       .Columns(3).Width = objUISettings.MainForm_Col_IncludeInStatistics
1210:
        End With

1230:   Exit Sub

Errorhandler:
1240:   subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.LoadFields")
    End Sub

    ''' <summary>
    ''' Shows the total and chosen field counts in the labels and the status bar. With blnSkipChosen
    ''' True, the running count from UpdateCheckStatus is shown as it is instead of being recounted.
    ''' </summary>
    Private Sub UpdateStatus(Optional ByVal blnSkipChosen As Boolean = False)
        On Error GoTo Errorhandler

        'Determine the total number of sharepoint fields in the list
940:    intSharePointFields = objListFields.dicList.Count
950:    Me.lblSharePointFields.Text = "SharePoint Field" & " (" & intSharePointFields & ")"

        'Get the chosen fields count
990:    If blnSkipChosen = False Then
            ' Replaces the running total with a full recount of the grid, which corrects any drift
            ' left by earlier UpdateCheckStatus calls.
            intChosendFields = GetChosenFields()
        End If

1000:   lblFields.Text = "Total Fields (" & intSharePointFields & "), Chosen Fields (" & intChosendFields & ")"
1010:   sb.Items("Fields").Text = "(" & intChosendFields & ")" & " Fields Chosen for inclusion in Database"

1030:   Exit Sub

Errorhandler:
1040:   subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.UpdateStatus")
    End Sub

    ''' <summary>
    ''' Counts the rows whose column 3 text converts to True through fNZ. A blank or unreadable cell
    ''' counts as unticked because fNZ falls back to False. On an error the result is 0, because the
    ''' count is only assigned at the end.
    ''' </summary>
    Private Function GetChosenFields() As Integer

10:     On Error GoTo Errorhandler

20:     Dim lngCount As Integer
30:     Dim varChecked As Object
        Dim C As Integer
        lngCount = 0

40:     With fps.ActiveSheet
50:         If .NonEmptyRowCount > 0 Then
60:             For C = 0 To .NonEmptyRowCount - 1
70:                 varChecked = fNZ(.GetText(C, 3), VariantType.Boolean, False)
80:                 If varChecked = True Then
90:                     lngCount = lngCount + 1
100:
                    End If
110:
                Next
120:
            End If
130:
        End With

140:    GetChosenFields = lngCount

        Exit Function

Errorhandler:
160:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.GetChosenFields")
    End Function

    ''' <summary>
    ''' Locks the cells from Row to row2 and from Col to col2, both bounds included, and paints them
    ''' LemonChiffon, the same colour SetRowBackGround uses for unticked rows.
    ''' </summary>
    Public Sub LockCells(ByVal Col As Long, ByVal col2 As Long, ByVal Row As Long, ByVal row2 As Long, ByVal celllock As Boolean)
10:     On Error GoTo Errorhandler
20:
30:     fps.ActiveSheet.Cells(Row, Col, row2, col2).Locked = celllock

50:     Dim clrBack As Color = Color.LemonChiffon

130:    fps.ActiveSheet.Cells(Row, Col, row2, col2).BackColor = clrBack

140:    Exit Sub

Errorhandler:
150:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "LockCells")
    End Sub

    ''' <summary>
    ''' Paints columns 0 to 2 of one row Khaki when it is ticked and LemonChiffon when it is not.
    ''' The checkbox column keeps its own colour.
    ''' </summary>
    Public Sub SetRowBackGround(ByVal blnSelected As Boolean, ByVal intRow As Long, Optional ByVal blnCalculated As Boolean = False)

10:     On Error GoTo Errorhandler

30:     If blnSelected = True Then
40:         fps.ActiveSheet.Cells(intRow, 0, intRow, 2).BackColor = Color.Khaki
50:
        Else
60:         fps.ActiveSheet.Cells(intRow, 0, intRow, 2).BackColor = Color.LemonChiffon
70:
        End If

230:    Exit Sub

Errorhandler:
240:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SetRowBackGround")
    End Sub

    ''' <summary>
    ''' Reads the stored field record for strListURL and parses it into a temporary field set. Each
    ''' stored name that is also a key in objAllFields sets IsSelected True on that field of the
    ''' live set. Stored names missing from the current list, and empty names, are skipped. Flags
    ''' are only ever set here, never cleared.
    ''' </summary>
    Private Sub SetSelectedFields(ByVal strListURL As String, ByRef objAllFields As cSharePointFields)
        'Reads the contents of the field table
10:     On Error GoTo Errorhandler

20:     Dim strData As String

30:     strData = ReadFieldsFromRegistry(strListURL)

40:     Dim objFields As cSharePointFields

50:     objFields = New cSharePointFields
        ' The temporary set is cleared and released after use; only the IsSelected flags on
        ' objAllFields remain as the result.
        With objFields

60:         Call .FromString(strData)
70:         If .dicList.Count > 0 Then
80:             Dim objField As cSharePointField
90:             Dim objAFField As cSharePointField

100:
110:            If objAllFields.dicList.Count > 0 Then
120:                For Each objField In .dicList.Values
130:                    If objField.Name <> "" Then
140:                        If objAllFields.dicList.ContainsKey(objField.Name) Then
150:                            objAFField = objAllFields.dicList.Item(objField.Name)
160:                            objAFField.IsSelected = True
170:
                            End If
180:
                        End If
190:
                    Next
200:
                End If
210:
            End If
220:        .dicList.Clear()

        End With

230:    objFields = Nothing

240:    Exit Sub

Errorhandler:
250:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.SetSelectedFields")
    End Sub

    ''' <summary>
    ''' Sorts every row ascending on column 0. The Col argument is not passed to SortRows, so the
    ''' sort is by column 0 whatever value is given.
    ''' </summary>
    Public Sub SortCol(ByVal Col As Long)
10:     On Error GoTo Errorhandler
20:     fps.ActiveSheet.SortRows(0, True, True)

30:     Exit Sub
Errorhandler:
40:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmFields.SortCol")
    End Sub

    ''' <summary>
    ''' A Tag that starts with "{" marks a list node, because list nodes are tagged with their
    ''' identifier and site nodes with their URL. A site node clears the list selection. A list node
    ''' takes its name from the node text, which the tree built as name plus " (count)", and its
    ''' site from the parent's Tag. A parent with an empty Tag leaves strSiteURL unchanged. An
    ''' expand-child node has no Tag, so clicking it is handled like a site node.
    ''' </summary>
    Private Sub NodeClick(ByVal objNode As TreeNode)
10:     On Error GoTo Errorhandler

20:     Dim strParentURL As String = ""

30:     objChosenTreeNode = objNode
40:     If Strings.Left(objNode.Tag, 1) <> "{" Then
50:         ChosenSiteParentURL = objNode.Tag
60:         strListName = ""
70:         strSiteURL = ""
80:         strListGUID = ""
90:
        Else
100:        strListName = StripBracketsFromListName(objNode.Text)

110:        strParentURL = objNode.Parent.Tag
120:        ChosenSiteParentURL = strParentURL

130:        If strParentURL <> "" Then
140:            strSiteURL = strParentURL
150:
            End If

160:        strListGUID = objNode.Tag
170:        LoadSPList(objNode.ImageKey)

190:        tbFPS.Visible = True
200:        tbFPS.Refresh()
210:
        End If

220:    objNode.SelectedImageKey = objNode.ImageKey

230:    Exit Sub

Errorhandler:
240:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "TTS_M.NodeClick")
    End Sub

    ''' <summary>
    ''' Every mouse click on a node goes through NodeClick, whether or not that node was already
    ''' selected.
    ''' </summary>
    Private Sub tvSites_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles tvSites.NodeMouseClick
10:     On Error GoTo Errorhandler

30:     Call NodeClick(e.Node)

50:     Exit Sub

Errorhandler:
60:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.tvSites_NodeClick")
    End Sub


    ''' <summary>
    ''' Sets every row's checkbox to the box's state and repaints it. The count is reset first
    ''' because UpdateCheckStatus adds one for each ticked row, so it ends at the row count when
    ''' checked and at zero when unchecked. LoadSPList unchecks this box after the sheet has been
    ''' reset, so that call walks no rows.
    ''' </summary>
    Private Sub chkAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkAll.CheckedChanged
10:     On Error GoTo Errorhandler
        intChosendFields = 0

20:     If chkAll.Checked = True Then
30:         With fps.ActiveSheet
40:             For C = 0 To .NonEmptyRowCount - 1
50:                 .SetText(C, 3, CBool("1"))
60:                 UpdateCheckStatus(C)
70:
                Next
80:
            End With

        Else

90:         With fps.ActiveSheet
100:            For C = 0 To .NonEmptyRowCount - 1
110:                .SetText(C, 3, CBool("0"))
120:                UpdateCheckStatus(C)
130:
                Next
140:
            End With
        End If

150:    Exit Sub

Errorhandler:
160:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmFields.chkAll_Click")
    End Sub

    Public Function AssignSharePointPathAndName(ByRef objSharePoint As cSharePointConnection) As Boolean
10:     On Error GoTo Errorhandler

20:     AssignSharePointPathAndName = False
30:     With objSharePoint
50:         If LCase(.ServerPath) = LCase(strSiteURL) And LCase(.ListName) = LCase(strListName) Then
60:             AssignSharePointPathAndName = True
70:
            End If
80:         .ServerPath = strSiteURL
90:         .ListName = strListName
100:        .ListGUID = strListGUID

        End With

190:    Exit Function

Errorhandler:
210:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePoint.AssignSharePointPathAndName")
    End Function

    ''' <summary>
    ''' Fetches every item of the current list for ViewFields. Items are keyed "1", "2" and so on in
    ''' fetch order. The result is an empty dictionary when there is no connection, no proceed flag or
    ''' no items, and Nothing after an error.
    ''' </summary>
    Private Function fncReturnAllDataFromList(ByVal ViewFields As System.Collections.Generic.List(Of String), ByVal strQueryXML As String) As Dictionary(Of String, cData)
10:     On Error GoTo Errorhandler
20:     Dim objAllItems As List(Of Microsoft.SharePoint.Client.ListItem) = Nothing
30:     Dim objAllData As Dictionary(Of String, cData) = New Dictionary(Of String, cData)

40:     Dim lngCount As Integer
50:     Dim blnProceed As Boolean
60:     Dim blnFurtherQueryAction As Boolean
70:

110:    If Not (objSharePointList Is Nothing) Then
120:        objAllItems = objSharePointList.GetListItems2(ViewFields, strQueryXML, blnProceed, blnFurtherQueryAction, False)

130:        If blnProceed Then
140:            If Not (objAllItems Is Nothing) Then
150:                If objAllItems.Count > 0 Then

160:                    Dim objSingleData As cData

                        ' The counter rises before each add, so the first item gets key 1. Every
                        ' item is converted with objListFields, so the field set of the loaded
                        ' list must match ViewFields.
                        For Each objListItem In objAllItems
170:                        lngCount = lngCount + 1
180:                        objSingleData = New cData
190:                        objSingleData.FromSharePointListItem(objListItem, objListFields)
200:                        If Not (objAllData.ContainsKey(lngCount)) Then
210:                            objAllData.Add(lngCount, objSingleData)
220:
                            End If
230:
                        Next
240:
                    End If
250:
                End If
260:
            End If
270:
        End If

280:    objAllItems = Nothing
290:    fncReturnAllDataFromList = objAllData
        Exit Function
' After an error the function returns Nothing rather than an empty dictionary.
Errorhandler:
310:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fncReturnAllDataFromList")
    End Function

    ''' <summary>
    ''' Exports the ticked fields of the loaded list. The grid is copied into an array, turned into
    ''' the chosen-field set with FromArray, and that set gives the view fields for the query. The
    ''' frmSQL dialog chooses the target; on OK the selection and a favourite are saved, all items
    ''' are fetched and fncFillDataToDB writes them. If writing fails, the table name box for the
    ''' chosen database type is cleared and the dialog is shown again, until the write succeeds or
    ''' the dialog is cancelled.
    ''' </summary>
    Private Sub GetDataToDB()
10:     On Error GoTo Errorhandler

20:     Dim blnAllExported As Boolean
30:     Dim objChosenFields As cSharePointFields
40:     Dim arrData As Object
50:     Dim objField As cSharePointField
60:     Dim C As Long
70:     Dim R As Long
80:     Dim objNewMTMDB As frmSQL
        ' Included in the error text reported by the error handler.
        Dim lngCount As Long

        ' These locals hide the form fields of the same names and are read from objSharePointList,
        ' so the export uses the connection's current path and list.
        Dim strSiteURL As String = ""
90:     Dim strListName As String = ""

100:    If objSharePointList Is Nothing Then Exit Sub

110:    If blnProcessing = True Then Exit Sub

120:    strSiteURL = objSharePointList.ServerPath
130:    strListName = objSharePointList.ListName
140:    If strSiteURL = "" Then Exit Sub
150:    If strListName = "" Then Exit Sub

160:    tbFPS.Enabled = False
170:    blnProcessing = True

180:    objChosenFields = New cSharePointFields

190:    arrData = Nothing
200:    If fps.ActiveSheet.NonEmptyRowCount > 0 Then
210:        ReDim arrData(fps.ActiveSheet.NonEmptyRowCount, 3)
220:
        Else
230:        ReDim arrData(0, 3)
240:
        End If

250:
        'Fill the array from spreadsheet to the array!
260:
270:
280:    For C = 0 To fps.ActiveSheet.NonEmptyColumnCount - 1
290:        For R = 0 To fps.ActiveSheet.NonEmptyRowCount - 1
300:            arrData(R, C) = fps.ActiveSheet.GetText(R, C)
310:
            Next
320:
        Next

330:    objChosenFields.FromArray(arrData, objListFields)

        'Go through the chosen fields to create SQL Query
340:    Dim objViewFields As New List(Of String)

350:    If objChosenFields.dicList.Count > 0 Then
360:        For Each objField In objChosenFields.dicList.Values
370:            objViewFields.Add(objField.Name)
380:
            Next
390:
        Else
400:        lblWarning.Text = "You need to include a few fields to continue!"
410:        lblWarning.Visible = True
420:        GoTo CleanUp
440:
        End If

        'Import the table in database
450:    objNewMTMDB = New frmSQL
460:    objNewMTMDB.strSiteUrl = strSiteURL
470:    objNewMTMDB.strListName = strListName
480:    objNewMTMDB.LoadEmptyDBInfo()

' Loop entry: the same dialog is shown again after a failed write, with its table name box
' cleared.
RETRY:
490:    If objNewMTMDB.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' An empty table name falls back to the list name, and if that is empty too, to
            ' "tblTable".
            Dim strTableName As String

500:        strTableName = Trim(SQLDatabaseInfo.SDO_TableName)

510:        If strTableName = "" Then
520:            If strListName <> "" Then
530:                strTableName = Trim(strListName)
540:
                Else
550:                strTableName = "tblTable"
560:
                End If
570:
            End If

580:        pWait.Visible = True
590:        pb.Visible = True
            'Status: Updating statistics
600:        lblProgressMain.Text = "Please wait... retrieving items from the list"

            'Save the details in registry
610:        strFullRegistryPath = fncClearEndSlash(strSiteURL) & "/" & strListName
620:        Call WriteFieldsToRegistry(strFullRegistryPath, objChosenFields.ToStringRecord)
630:        Call saveListToFavorites(strSiteURL, strListName, strListGUID)

640:        Dim blnSuccess As Boolean
650:
660:        Dim objAllData As New Dictionary(Of String, cData)

670:        Dim strCAMLQuery As String = GetAllItemQueryCAML()

680:        objAllData = fncReturnAllDataFromList(objViewFields, strCAMLQuery)

690:        lngCount = 0

700:        blnSuccess = fncFillDataToDB(objAllData, objChosenFields, pb, lblProgressMain, strTableName, blnAllExported)

710:        objAllData.Clear()

720:        If blnAllExported Then
730:            If SQLDatabaseInfo.SDO_DB_Choice = enReportTo.ReportToAccess Then
740:                lblWarning.Text = "Export to Database Completed (" & strFullAccessFilePath & ")"
750:
                ElseIf SQLDatabaseInfo.SDO_DB_Choice = enReportTo.ReportToMSSQL Then
760:                lblWarning.Text = "Export to Database Completed (" & SQLDatabaseInfo.SDO_Server & "\" & SQLDatabaseInfo.SDO_Database & ")"
770:
                Else
780:                lblWarning.Text = "Export to Database Completed (" & SQLDatabaseInfo.SDO_Server & ".database.windows.net\" & SQLDatabaseInfo.SDO_Database & ")"
790:
                End If
800:            lblWarning.Visible = True
810:
            End If

820:        If blnSuccess = False Then
830:            objNewMTMDB.lblTableMessage.Text = "Specify a new table name"
840:            If SQLDatabaseInfo.SDO_DB_Choice = enReportTo.ReportToAccess Then
850:                objNewMTMDB.txtTableExistingDB.Text = ""
860:
                ElseIf SQLDatabaseInfo.SDO_DB_Choice = enReportTo.ReportToMSSQL Then
870:                objNewMTMDB.txtTableNameDBSQL.Text = ""
880:
                Else
890:                objNewMTMDB.txtTableNameDBSQLAzure.Text = ""
900:
                End If

910:            GoTo RETRY
920:
            End If
930:
        End If

940:    On Error Resume Next

950:    objNewMTMDB.Close()
960:    Err.Clear()
' Also reached from the no-fields path, where no dialog exists; that is why the dialog is closed
' before this label.
CleanUp:

970:    pb.Visible = False

980:    objChosenFields = Nothing

990:    pWait.Visible = False

1000:   lblProgressMain.Text = ""

1010:   blnProcessing = False

1020:   tbFPS.Enabled = True
1030:   tbFPS.Refresh()

1040:   Exit Sub
' Restores the toolbar, the guard and the progress bar so another export can start after a
' failure.
Errorhandler:
1050:   tbFPS.Enabled = True
1060:   blnProcessing = False
1070:   pb.Visible = False

1080:   subGlobalErrorHandler(Err.Description & vbCrLf & CStr(lngCount), Err.Number, Erl(), "fMain.GetDataToDB")
    End Sub

    ''' <summary>
    ''' Adds a favourite to the front of the Favorites value. Each line holds "url;list;guid". A
    ''' favourite with the same URL (with or without its end slash) and list name, ignoring case,
    ''' is not added again. Existing lines are rewritten with the URL lowercased. Each line needs
    ''' at least three ";" parts, otherwise arrVar(2) raises an error and nothing is written.
    ''' </summary>
    Private Sub saveListToFavorites(ByVal strURL As String, ByVal strListName As String, ByVal strGUID As String)

10:     On Error GoTo Errorhandler

20:     Dim strValue As String

30:     'Always use registry security path BELOW:
40:     Dim HK As Microsoft.Win32.RegistryHive
50:     Dim strPath As String
60:     Dim strKey As String
70:     Dim varData As Object
80:     Dim vVar As Object

        ' Parts of one stored line: URL, list name and identifier, in that order.
        Dim arrVar As Object
        ' Stays True until a stored line matches the new favourite; a match leaves the stored
        ' value untouched, so an existing favourite is not moved to the front.
        Dim blnAvailable As Boolean

        HK = Microsoft.Win32.RegistryHive.CurrentUser
        strPath = "Software\PeldeNor\DBES"
        strKey = "Favorites"

        ' Unlike the URL list, favourites have no limit on their number; every existing line is
        ' written back.
        strValue = ReadFromRegistry(HK, strPath, strKey, "")

90:     blnAvailable = True
100:    varData = Split(strValue, vbNewLine)

110:    If strValue <> "" Then
120:        For Each vVar In varData

130:            If vVar <> "" Then

140:                arrVar = Split(vVar, ";")

150:                If LCase(fncClearEndSlash(CType(arrVar(0), String))) = LCase(fncClearEndSlash(strURL)) And LCase(CType(arrVar(1), String)) = LCase(strListName) Then
160:                    blnAvailable = False
170:                    Exit For
                    End If
190:
                End If

200:
            Next
210:
        End If

230:    If blnAvailable = True Then
240:        strValue = ""

250:        For Each vVar In varData
260:            If vVar <> "" Then

270:                arrVar = Split(vVar, ";")

280:                If strValue = "" Then
290:                    strValue = LCase(CType(arrVar(0), String)) & ";" & CType(arrVar(1), String) & ";" & CType(arrVar(2), String)
300:
                    Else
310:                    strValue = strValue & vbCrLf & LCase(CType(arrVar(0), String)) & ";" & CType(arrVar(1), String) & ";" & CType(arrVar(2), String)
320:
                    End If
330:
                End If
340:
            Next

350:        If strValue = "" Then
360:            strValue = LCase(strURL) & ";" & strListName & ";" & strListGUID
370:
            Else
380:            strValue = LCase(strURL) & ";" & strListName & ";" & strListGUID & vbCrLf & strValue
390:
            End If

400:        WriteToRegistry(Microsoft.Win32.RegistryHive.CurrentUser, "Software\PeldeNor\DBES", "Favorites", strValue)
410:
        End If

430:    Exit Sub

Errorhandler:
440:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.saveURLsToRegistry")
    End Sub

    Private Sub btnExportToDatabase_Click(sender As Object, e As EventArgs) Handles btnExportToDatabase.Click
        ' Export runs only through GetDataToDB, which ignores the click while another export or
        ' save is running.
        GetDataToDB()
    End Sub

    ''' <summary>
    ''' On OK, copies the chosen site, list and identifier into the selection fields, then disposes
    ''' the dialog and sets its default instance to Nothing, so the next click builds a fresh one.
    ''' Errors during that disposal are ignored. When both site and list are set, the controls are
    ''' locked, the tree panel is collapsed because no tree is built on this path, and the list is
    ''' loaded directly with LoadSPList.
    ''' </summary>
    Private Sub cmdFavorites_Click(sender As Object, e As EventArgs) Handles cmdFavorites.Click
10:     On Error GoTo Errorhandler

20:     If fFavorites.ShowDialog = Windows.Forms.DialogResult.OK Then
30:         strSiteURL = fFavorites.strURL
40:         strListName = fFavorites.strListName
50:         strListGUID = fFavorites.strListGUID

            ' blnLoading must be set before txtURL.Text changes, because that change can
            ' raise SelectedValueChanged and start LoadOLAPCube.
            lblWarning.Text = ""

60:         On Error Resume Next
70:         fFavorites.Dispose()
80:         My.Forms.fFavorites = Nothing
90:         Err.Clear()

100:        On Error GoTo Errorhandler

110:        If strSiteURL <> "" And strListName <> "" Then
120:            cmdLoadURL.Enabled = False
130:            cmdFavorites.Enabled = False
140:            menuHelp.Enabled = False
150:            txtURL.Enabled = False
160:            blnLoading = True

170:            splitMain.Panel1Collapsed = True

180:            txtURL.Text = strSiteURL

210:            pb.Visible = True

220:            lblProgressMain.Text = "Please wait... connecting to list.."
230:            If LoadSPList() Then
240:                strSiteURL = objSharePointList.ServerPath
250:                lblProgressMain.Text = ""
260:                pWait.Visible = False
270:                pb.Visible = False
280:                splitMain.Visible = True
290:
                Else
300:                splitMain.Visible = False
310:                pWait.Visible = True
320:                pb.Visible = False

330:                lblWarning.Text = "Invalid site or credential! Please try again!"
335:                lblWarning.Visible = True
340:                lblProgressMain.Text = "Please enter a valid SharePoint site and credential!"
350:
                End If
360:
            End If

370:        blnLoading = False
380:        cmdLoadURL.Enabled = True
390:        cmdFavorites.Enabled = True
400:        menuHelp.Enabled = True
410:        txtURL.Enabled = True
420:
        Else
425:        fFavorites.Dispose()
        End If

430:    Exit Sub

' Unlocks the same controls as the normal path; the tree panel stays collapsed.
Errorhandler:
440:    blnLoading = False
450:    cmdLoadURL.Enabled = True
460:    cmdFavorites.Enabled = True
470:    menuHelp.Enabled = True
480:    txtURL.Enabled = True

490:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.cmdFavorites_Click")
    End Sub

    ''' <summary>
    ''' Finds the first row whose column 0 text equals strCaption, with matching case, and returns
    ''' the hidden SharePoint name from column 2 of that row. With no match or an empty grid the
    ''' result is Nothing.
    ''' </summary>
    Public Function GetSharepointFieldNameFromCaption(ByVal strCaption As String) As String
10:     On Error GoTo Errorhandler

20:     If fps.ActiveSheet.RowCount > 0 Then
            Dim C As Long
            Dim varSPName As Object
            Dim varCaption As Object

30:         For C = 0 To fps.ActiveSheet.RowCount - 1
                varCaption = Nothing
40:             varCaption = fps.ActiveSheet.GetText(C, 0)
50:             If CStr(varCaption) = strCaption Then
                    varSPName = Nothing
60:                 varSPName = fps.ActiveSheet.GetText(C, 2)
70:                 GetSharepointFieldNameFromCaption = CStr(varSPName)
80:                 Exit For
                End If
100:
            Next
110:
        End If
120:    Exit Function
Errorhandler:
130:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Main.GetSharepointFieldNameFromCaption")
    End Function

    ''' <summary>
    ''' Reverse of GetSharepointFieldNameFromCaption: finds the first row whose hidden column 2
    ''' equals strSPFieldName, with matching case, and returns its column 0 caption, or Nothing when
    ''' no row matches.
    ''' </summary>
    Public Function GetSharepointFieldCaptionFromName(ByVal strSPFieldName As String) As String
10:     On Error GoTo Errorhandler

20:     If fps.ActiveSheet.RowCount > 0 Then
            Dim C As Long
            Dim varSPName As Object
            Dim varCaption As Object

30:         For C = 0 To fps.ActiveSheet.RowCount - 1
                varSPName = Nothing
40:             varSPName = fps.ActiveSheet.GetText(C, 2)
50:             If CStr(varSPName) = strSPFieldName Then
                    varCaption = Nothing
60:                 varCaption = fps.ActiveSheet.GetText(C, 0)
70:                 GetSharepointFieldCaptionFromName = CStr(varCaption)
80:                 Exit For
                End If
100:
            Next
110:
        End If
120:    Exit Function
Errorhandler:
130:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Main.GetSharepointFieldCaptionFromName")
    End Function

    ''' <summary>
    ''' True when any row's column 0 caption equals strFieldName ignoring case, for example "title"
    ''' against "Title"; False when none matches or the grid is empty.
    ''' </summary>
    Public Function CustomFieldAlreadyExist(ByVal strFieldName As String) As Boolean
10:     On Error GoTo Errorhandler

20:     If fps.ActiveSheet.RowCount > 0 Then
            Dim varCaption As Object
            Dim C As Long

30:         For C = 0 To fps.ActiveSheet.RowCount - 1
                varCaption = Nothing
40:             varCaption = fps.ActiveSheet.GetText(C, 0)

50:             If UCase(CStr(varCaption)) = UCase(strFieldName) Then
60:                 CustomFieldAlreadyExist = True
70:                 Exit Function
                End If
90:
            Next
100:
        End If

110:    Exit Function
Errorhandler:
120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmFields.CustomFieldAlreadyExist")
    End Function

    Private Sub HelpManualToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpManualToolStripMenuItem.Click
        OpenHelpPDFFile()
    End Sub

    Private Sub ContactUsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ContactUsToolStripMenuItem.Click
        subExecute("https://www.peldenor.example/contact/")
    End Sub

    Private Sub PurchaseALicenseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PurchaseALicenseToolStripMenuItem.Click
        GotoPurchasePage()
    End Sub

    Private Sub VisitProductWebsiteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VisitProductWebsiteToolStripMenuItem.Click
        GotoHomePage()
    End Sub

    Private Sub AboutThisProductToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutThisProductToolStripMenuItem.Click
        Call ShowAbout()
    End Sub

    ''' <summary>
    ''' A site node whose only child has empty text has not been loaded yet. ExpandSite appends the
    ''' real lists and sub-sites after that child, so FirstNode is still the empty child afterwards
    ''' and is removed. The result of ExpandSite is not used; the empty child is removed either way.
    ''' </summary>
    Private Sub tvSites_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles tvSites.BeforeExpand
10:     On Error GoTo Errorhandler

        ' A nested expansion, raised while DoEvents runs inside ExpandSite, is ignored rather than
        ' loaded twice.
        If blnExpandingSite Then
            Exit Sub
        End If

30:     If e.Node.GetNodeCount(False) = 1 And e.Node.FirstNode.Text = "" Then
            ' Set before ExpandSite and cleared after the empty child is removed, so only one site
            ' loads at a time.
            blnExpandingSite = True
40:         If ExpandSite(e.Node) = False Then
50:
            End If
60:         e.Node.FirstNode.Remove()
            blnExpandingSite = False
70:
        End If

80:     Err.Clear()
90:     Exit Sub

Errorhandler:
        ' The flag is cleared so later expansions still work; if the error came before removal,
        ' the empty child stays and the next expansion tries again.
        blnExpandingSite = False

100:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.tvSites_BeforeExpand")
    End Sub

    ''' <summary>
    ''' Points the shared navigation connection at the node's URL and adds its lists, then its
    ''' sub-sites, under the node. List nodes are keyed by URL, so a list already present is
    ''' skipped. Each new sub-site gets an empty child so that it loads in turn when expanded.
    ''' Returns True when GetWebSite returned at least one list or site. It also clears blnLoading
    ''' and uses lblWarning as its progress text.
    ''' </summary>
    Private Function ExpandSite(ByRef objSiteNode As TreeNode) As Boolean

        ' Counts the sub-sites added; it is used only for counting here.
        Dim lngIDCount As Integer

10:     On Error GoTo Errorhandler

20:     ExpandSite = False

30:     Dim objSites As Dictionary(Of String, cField) = Nothing
40:     Dim objLists As Dictionary(Of String, cField) = Nothing
50:
60:
70:
80:     Dim objSPSite As cField
        Dim objSPList As cField

90:     Dim objSubSiteNode As TreeNode = Nothing
100:    Dim strListSiteURL As String = ""
110:    Dim objListNode As TreeNode = Nothing
120:
130:    Dim strSiteURL As String = objSiteNode.Tag

140:    lblWarning.Visible = False
150:    objSharePointNavigation.ServerPath = strSiteURL
160:    lblWarning.Visible = True

        'If the connection is established then Navigate
170:    If objSharePointNavigation.ServerPath <> "" Then
200:        objSites = New Dictionary(Of String, cField)
210:        objLists = New Dictionary(Of String, cField)
220:        If objSharePointNavigation.GetWebSite(objSites, objLists, False, "", intListType) Then
230:            If Not (objLists Is Nothing) Then
240:                If objLists.Count > 0 Then
250:                    For Each objSPList In objLists.Values
260:                        Application.DoEvents()

270:                        ExpandSite = True

280:                        If Not (objSiteNode Is Nothing) Then
290:                            If Not (objSiteNode.Nodes.ContainsKey(objSPList.sURL)) Then
300:                                objListNode = objSiteNode.Nodes.Add(objSPList.sURL, objSPList.sName & " (" & CStr(objSPList.Count) & ")", GetSharePointListTypeIcon(objSPList.ListType))
310:                                objListNode.Tag = objSPList.GUID
320:                                objListNode.ImageKey = GetSharePointListTypeIcon(objSPList.ListType)

                                    'Now check if the site or list is directly specified in the URL, if so then simulate clicking of treeview

330:                                strListSiteURL = GetSiteURLAndListName(objSPList.sURL, "")
340:                                If LCase(Trim(txtURL.Text)) = LCase(fncClearEndSlash(strListSiteURL)) Then
350:                                    If LCase(objSPList.sName) = LCase(strListName) Then
360:                                        tvSites.SelectedNode = objListNode

370:                                        NodeClick(objListNode)
380:
                                        End If
390:
                                    End If
400:
                                End If
410:
                            End If
420:
                        Next
430:
                    End If
440:
                End If

450:            objLists = Nothing
                'Add any sub-sites in the selected node
460:            If objSites.Count > 0 Then
470:                lblWarning.Text = "Please wait... retrieving sites And lists"
480:                lblWarning.Visible = True

490:                For Each objSPSite In objSites.Values
500:                    ExpandSite = True
510:                    Application.DoEvents()
520:                    lngIDCount = lngIDCount + 1
530:                    On Error GoTo Errorhandler

540:                    lblWarning.Text = "Please wait... retrieving site '" & objSPSite.sName & "'"

550:                    With objSiteNode
560:                        objSubSiteNode = .Nodes.Add(objSPSite.sURL, objSPSite.sName & " (" & LCase(objSPSite.sURL) & ")", "site")

570:                        objSubSiteNode.Tag = objSPSite.sURL
                        End With

580:                    If Not (objSubSiteNode Is Nothing) Then
590:                        objSubSiteNode.ImageKey = "site"
600:
                        End If

610:                    If objSubSiteNode.Nodes.Count = 0 Then
620:                        objSubSiteNode.Nodes.Add(New TreeNode("", 22, 22)) 'This will display only the + sign without the system text.
630:                        objSubSiteNode.Collapse()
640:
                        Else
650:                        objSubSiteNode.Expand()
660:
                        End If

670:                    objSubSiteNode = Nothing
680:
                    Next
690:
                End If
700:            lblWarning.Text = ""
710:
            End If
720:
        End If

730:    blnLoading = False

740:    If Not (objSites Is Nothing) Then
750:        objSites.Clear()
760:
        End If

770:    objSites = Nothing

780:    If Not (objLists Is Nothing) Then
790:        objLists.Clear()
800:
        End If

810:    objLists = Nothing

820:    objSPSite = Nothing
830:    objSPList = Nothing

840:    Exit Function
Errorhandler:
860:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.ExpandSite")
    End Function


    ''' <summary>
    ''' Saves the ticked fields of the loaded list without exporting. The grid is copied into an
    ''' array six columns wide and turned into the chosen-field set; when that set is empty, nothing
    ''' is saved and no message appears. Before any list has loaded, objSharePointList is Nothing,
    ''' so reading it raises an error and the handler clears the guard.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click

10:     On Error GoTo Errorhandler

20:     Dim objChosenFields As cSharePointFields
30:     Dim arrData As Object
40:     Dim C As Long
        Dim r As Long

        ' Locals that hide the form fields; the saved key comes from the connection's own path and
        ' list name.
        Dim strSiteURL As String = ""
50:     Dim strListName As String = ""

60:     If blnProcessing = True Then
            Exit Sub
        End If

70:     blnProcessing = True
80:     strSiteURL = objSharePointList.ServerPath
90:     strListName = objSharePointList.ListName
100:    If strSiteURL = "" Then
            ' The guard must be cleared on each early return, or every later save and export would
            ' be ignored.
            blnProcessing = False
            Exit Sub
        End If
110:    If strListName = "" Then
            blnProcessing = False
            Exit Sub
        End If

120:    objChosenFields = New cSharePointFields

130:    arrData = Nothing
140:    If fps.ActiveSheet.NonEmptyRowCount > 0 Then
150:        ReDim arrData(fps.ActiveSheet.NonEmptyRowCount, 5)
160:
        Else
170:        ReDim arrData(0, 5)
180:
        End If

        'Fill the array from spreadsheet to the array!
220:    For C = 0 To fps.ActiveSheet.NonEmptyColumnCount - 1
230:        For r = 0 To fps.ActiveSheet.NonEmptyRowCount - 1
240:            arrData(r, C) = fps.ActiveSheet.GetText(r, C)
250:
            Next
260:
        Next

270:    Call objChosenFields.FromArray(arrData, objListFields)

        'If the user choose a few fields then save them
280:    If objChosenFields.dicList.Count > 0 Then
290:        strFullRegistryPath = fncClearEndSlash(strSiteURL) & "/" & strListName
300:        Call WriteFieldsToRegistry(strFullRegistryPath, objChosenFields.ToStringRecord)

310:        Call saveListToFavorites(strSiteURL, strListName, strListGUID)

320:        lblWarning.Text = "OLAP Configuration Saved!"
325:        lblWarning.Visible = True
330:
        End If

340:    blnProcessing = False

350:    Exit Sub
Errorhandler:
355:    blnProcessing = False
360:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.cmdSave_Click")
    End Sub

    ''' <summary>
    ''' Choosing a remembered URL from the drop-down loads it at once. blnLoading stops this when
    ''' the code itself sets txtURL.Text during a load.
    ''' </summary>
    Private Sub txtURL_SelectedValueChanged(sender As Object, e As EventArgs) Handles txtURL.SelectedValueChanged
10:     On Error GoTo Errorhandler

        If blnLoading Then Exit Sub

20:     If Trim(txtURL.Text) = "" Then Exit Sub

30:     Call LoadOLAPCube()

40:     Exit Sub

Errorhandler:
50:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.txtDBPath_SelectedValueChanged")
    End Sub

    ''' <summary>
    ''' Enforces the same 800 by 500 minimum size that fMain_Load applies to the restored size.
    ''' </summary>
    Private Sub fMain_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
10:     On Error GoTo Errorhandler
20:     If Me.Width < 800 Then
30:         Me.Width = 800
40:
        End If

50:     If Me.Height < 500 Then
60:         Me.Height = 500
70:
        End If

80:     Exit Sub

Errorhandler:
90:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "OLAP.frmMain_ResizeEnd")
    End Sub

    Private Sub fMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Stores size, state, splitter and column widths before the form goes away.
        Call SaveUISettings()
    End Sub

    Private Sub fps_Change(sender As Object, e As ChangeEventArgs) Handles fps.Change
        ' Runs for every changed cell. Columns 0 and 1 are locked and column 2 is hidden, so in
        ' practice the change is a checkbox tick in column 3.
        Call UpdateCheckStatus(e.Row)
    End Sub

    ''' <summary>
    ''' Repaints one row by its column 3 tick and changes the running count by one. Example: with 3
    ''' chosen, unticking a row gives 2, and ticking one gives 4. The count never drops below zero.
    ''' Each call assumes one change of state, so walking all rows needs the count reset to zero
    ''' first, as the select-all handlers do.
    ''' </summary>
    Private Sub UpdateCheckStatus(ByVal intRow As Integer)
10:
40:     Dim varChecked As Object
50:     Dim blnCalculated As Boolean
        On Error GoTo Errorhandler

60:     varChecked = fNZ(fps.ActiveSheet.GetText(intRow, 3), VariantType.Boolean, False)

140:    If varChecked = False Then
150:        Call SetRowBackGround(False, intRow, blnCalculated)

160:        If intChosendFields > 0 Then
170:            intChosendFields = intChosendFields - 1
180:
            End If
190:
        Else
200:        Call SetRowBackGround(True, intRow, blnCalculated)

210:        intChosendFields = intChosendFields + 1
220:
        End If

230:    lblFields.Text = "Total Fields (" & intSharePointFields & "), Chosen Fields (" & intChosendFields & ")"
240:    sb.Items("Fields").Text = "(" & intChosendFields & ")" & " Fields Chosen for inclusion in Database"

250:    Exit Sub
Errorhandler:
260:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmFields.fps_Change")
    End Sub

    Private Sub lblLicenseKey_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblLicenseKey.LinkClicked
        Call ShowRegister()
    End Sub

    Private Sub lblPurchaseLicense_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblPurchaseLicense.LinkClicked
        GotoPurchasePage()
    End Sub

    Private Sub lblProductPage_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblProductPage.LinkClicked
        GotoHomePage()
    End Sub

    Private Sub LicenseInformationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LicenseInformationToolStripMenuItem.Click
        Call ShowRegister()
    End Sub

    ''' <summary>
    ''' Same select-all behaviour as chkAll: resets the count, writes "True" or "False" into column
    ''' 3 of every row, and lets UpdateCheckStatus recount and repaint each row.
    ''' </summary>
    Private Sub lblFPS_CheckedChanged(sender As Object, e As EventArgs) Handles lblFPS.CheckedChanged
10:     On Error GoTo Errorhandler
20:     intChosendFields = 0
30:     If fps.ActiveSheet.NonEmptyRowCount > 0 Then
            Dim C As Long

40:         For C = 0 To fps.ActiveSheet.NonEmptyRowCount - 1
                ' CStr of the Boolean gives "True" or "False", which fNZ in UpdateCheckStatus
                ' reads back as the tick.
                fps.ActiveSheet.SetText(C, 3, CStr(lblFPS.Checked))
60:             UpdateCheckStatus(C)
            Next
70:
        End If

80:     Exit Sub

Errorhandler:
90:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmFields.lblFPS_CheckedChanged")
    End Sub

End Class

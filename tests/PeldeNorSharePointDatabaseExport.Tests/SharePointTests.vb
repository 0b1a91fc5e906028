''' <summary>
''' Connecting to a site, opening a list by its URL, expanding a sub-site, a list's fields, the
''' login dialog, and the error paths they rest on (wrong password, Cancel, missing list, paging
''' past 5000 items).
''' </summary>
Public Class SharePointTests

    Private Const NTLM As String = "3|spuser|Passw0rd!"

    ''' <summary>A clean registry, no list connection left from another test, and the program started.</summary>
    Private Shared Function Fresh() As fMain
        ResetRegistry()
        Forget()
        mSharePoint.objSharePointList = Nothing
        Return StartTests.StartProgram()
    End Function

    ''' <summary>
    ''' Blanks what the program keeps for the site. ResetRegistry alone does not do it within one
    ''' run: Mono keeps a key whose name holds "/" (here "http://localhost:port/") cached after
    ''' DeleteSubKeyTree, so the old values would still be read.
    ''' </summary>
    Private Shared Sub Forget()
        For Each strName In {"UserName", "Password", "Domain", "AuthenticationMode", "LastChosenAuthenticationMode", "actk"}
            WriteSettingToRegistry(EncodeFolderPath(GetRootSiteURL(SiteUrl)), strName, "")
        Next
    End Sub

    ''' <summary>Enters the URL and presses Load, as the user does.</summary>
    Private Shared Sub LoadSite(ByVal frm As fMain, ByVal strUrl As String)
        frm.txtURL.Text = strUrl
        frm.cmdLoadURL.PerformClick()
        Pump()
    End Sub

    ''' <summary>
    ''' Answers the login dialogs in turn: a step "mode|user|password" picks the mode, fills the
    ''' boxes and clicks OK; "Cancel" (and every dialog past the last step) clicks Cancel, so a
    ''' refused sign-in can never loop.
    ''' </summary>
    Private Shared Function Logins(ParamArray steps() As String) As Answer
        Dim objAnswer As New Answer("Connect to")
        objAnswer.Act = Sub(f)
                            Dim frmLogin As login = CType(f, login)
                            Dim strStep() As String = If(objAnswer.Times <= steps.Length, steps(objAnswer.Times - 1), "Cancel").Split("|"c)
                            If strStep(0) = "Cancel" Then
                                frmLogin.Cancel.PerformClick()
                                Return
                            End If
                            frmLogin.cbModes.SelectedIndex = CInt(strStep(0))
                            If strStep.Length > 1 Then frmLogin.UsernameTextBox.Text = strStep(1)
                            If strStep.Length > 2 Then frmLogin.PasswordTextBox.Text = strStep(2)
                            frmLogin.cmdOK.PerformClick()
                        End Sub
        Return objAnswer
    End Function

    ''' <summary>The children of a tree node as they read.</summary>
    Private Shared Function Texts(ByVal objNodes As TreeNodeCollection) As String()
        Return objNodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    ''' <summary>The grid rows as "caption|type|include".</summary>
    Private Shared Function Rows(ByVal frm As fMain) As String()
        With frm.fps.ActiveSheet
            Return Enumerable.Range(0, .RowCount).Select(Function(r) .GetText(r, 0) & "|" & .GetText(r, 1) & "|" & .GetText(r, 3)).ToArray()
        End With
    End Function

    Private Shared Function Kept(ByVal strName As String) As String
        Return ReadSettingFromRegistry(EncodeFolderPath(GetRootSiteURL(SiteUrl)), strName)
    End Function

    <Fact>
    Public Sub ConnectSignsInBuildsTreeAndRemembersTheSite()
        Dim objLogin = Logins(NTLM)
        Ui(Sub()
               Dim frm = Fresh()
               Dim strOld = Enumerable.Range(1, 20).Select(Function(i) "http://old/" & i).ToArray()
               WriteToRegistry(Microsoft.Win32.RegistryHive.CurrentUser, "Software\PeldeNor\DBES", "URLsList", String.Join(vbCrLf, strOld))
               LoadSite(frm, SiteUrl)
               Assert.Equal({"Demo Site (" & SiteUrl & ")"}, Texts(frm.tvSites.Nodes))
               Dim objRoot = frm.tvSites.Nodes(0)
               Assert.Equal({"Projects (5)", "Departments (3)", "Tasks (5200)", "Team Site (" & SiteUrl & "/team)"}, Texts(objRoot.Nodes))
               Assert.Equal({""}, Texts(objRoot.Nodes(3).Nodes))
               ' The recent list: the new URL first, 20 at most.
               Assert.Equal({SiteUrl}.Concat(strOld.Take(19)), frm.txtURL.Items.Cast(Of String))
               Assert.Equal("", frm.lblWarning.Text)
               frm.Close()
               ' The next start signs in with what was kept for the site, picking the recent URL;
               ' the URL is not listed twice.
               frm = StartTests.StartProgram()
               frm.txtURL.SelectedIndex = 0
               Pump()
               Assert.Equal(4, frm.tvSites.Nodes(0).Nodes.Count)
               Assert.Equal(20, frm.txtURL.Items.Count)
           End Sub, objLogin)
        Assert.Equal(1, objLogin.Times)
    End Sub

    <Fact>
    Public Sub CancelGivesInvalidSiteAndWrongPasswordAsksAgain()
        Dim objLogin = Logins("Cancel", "3|spuser|wrong", NTLM)
        Ui(Sub()
               Dim frm = Fresh()
               LoadSite(frm, SiteUrl)
               Assert.Equal("Invalid site or credential! Please try again!", frm.lblWarning.Text)
               Assert.Equal(0, frm.tvSites.Nodes.Count)
               Assert.Equal(0, frm.txtURL.Items.Count)
               LoadSite(frm, SiteUrl)
               Assert.Equal(1, frm.tvSites.Nodes.Count)
           End Sub, objLogin)
        Assert.Equal(3, objLogin.Times)
        ' The first dialog of a sign-in has no warning; after the refused password it shows the
        ' server's refusal (ExecuteActionAgain puts errDesc there on a repeat).
        Assert.DoesNotContain("(401)", objLogin.Seen(1))
        Assert.Contains("(401) Unauthorized", objLogin.Seen(2))
    End Sub

    <Fact>
    Public Sub ListUrlOpensTheListFieldsWithoutTree()
        Ui(Sub()
               Dim frm = Fresh()
               LoadSite(frm, SiteUrl & "/team/Lists/Contacts/AllItems.aspx")
               Assert.Equal(0, frm.tvSites.Nodes.Count)
               Assert.Equal({"Birthday|DateTime|False", "Business Phone|Text|False", "E-mail|Text|False", "First Name|Text|False", "Last Name|Text|False"}, Rows(frm))
               Assert.True(frm.tlpRight.Visible)
           End Sub, Logins(NTLM))
    End Sub

    <Fact>
    Public Sub MissingListOfListUrlFallsBackToTree()
        Ui(Sub()
               Dim frm = Fresh()
               LoadSite(frm, SiteUrl & "/Lists/NoSuchList/AllItems.aspx")
               Assert.False(frm.tlpRight.Visible)
               Assert.Equal(4, frm.tvSites.Nodes(0).Nodes.Count)
           End Sub, Logins(NTLM))
    End Sub

    <Fact>
    Public Sub ExpandingSubSitesReadsEachFromItsOwnSite()
        Ui(Sub()
               Dim frm = Fresh()
               LoadSite(frm, SiteUrl)
               Dim objTeam = frm.tvSites.Nodes(0).Nodes(3)
               objTeam.Expand()
               Pump()
               Assert.Equal({"Contacts (3)", "Archive (" & SiteUrl & "/team/archive)"}, Texts(objTeam.Nodes))
               objTeam.Nodes(1).Expand()
               Pump()
               Assert.Equal({"History (2)"}, Texts(objTeam.Nodes(1).Nodes))
           End Sub, Logins(NTLM))
    End Sub

    <Fact>
    Public Sub ClickingAListShowsItsVisibleWritableFields()
        Ui(Sub()
               Dim frm = Fresh()
               LoadSite(frm, SiteUrl)
               Dim objTeam = frm.tvSites.Nodes(0).Nodes(3)
               objTeam.Expand()
               Pump()
               CallPrivate(frm, "NodeClick", objTeam.Nodes(0))
               Assert.Equal(5, frm.fps.ActiveSheet.RowCount)
               Assert.Equal("Contacts (5 Total Fields)", frm.sb.Items("List").Text)
               CallPrivate(frm, "NodeClick", frm.tvSites.Nodes(0).Nodes(0))
               Assert.Equal({"Active|Boolean|False", "Budget|Currency|False", "Department|Lookup|False", "Description|Note|False", "Manager|User|False", "Progress|Number|False",
                             "Start Date|DateTime|False", "Status|Choice|False", "Tags|MultiChoice|False", "Title|Text|False", "Website|URL|False"}, Rows(frm))
               Assert.Equal("Total Fields (11), Chosen Fields (0)", frm.lblFields.Text)
               Assert.Equal("(0) Fields Chosen for inclusion in Database", frm.sb.Items("Fields").Text)
           End Sub, Logins(NTLM))
    End Sub

    <Fact>
    Public Sub LoginModesShowTheirFieldsAndEachSignsIn()
        Dim lstShown As New List(Of String)
        Dim objLogin = Logins("2|spuser|Passw0rd!", "1", "0|user@contoso.example")
        Dim actSignIn = objLogin.Act
        objLogin.Act = Sub(f)
                           Dim frmLogin As login = CType(f, login)
                           For intMode = 0 To 3
                               If objLogin.Times > 1 Then Exit For
                               frmLogin.cbModes.SelectedIndex = intMode
                               lstShown.Add(frmLogin.cbModes.Text & ":" & String.Concat(frmLogin.UsernameTextBox.Visible And 1, frmLogin.PasswordTextBox.Visible And 1, frmLogin.tbDomain.Visible And 1))
                           Next
                           actSignIn(f)
                       End Sub
        Ui(Sub()
               Dim frm = Fresh()
               ' Forms, then Default Windows Credentials, then Microsoft 365, each on a site with nothing kept.
               For Each intMode In {2, 1, 0}
                   Forget()
                   LoadSite(frm, SiteUrl)
                   Assert.Equal(1, frm.tvSites.Nodes.Count)
                   Assert.Equal(CStr(intMode), Kept("AuthenticationMode"))
               Next
               Assert.NotEqual("", Kept("actk"))
               ' A kept token the server refuses is dropped and a new one fetched, without a dialog.
               WriteSettingToRegistry(EncodeFolderPath(GetRootSiteURL(SiteUrl)), "actk", "refused")
               LoadSite(frm, SiteUrl)
               Assert.Equal(1, frm.tvSites.Nodes.Count)
               Assert.NotEqual("refused", Kept("actk"))
               Assert.NotEqual("", Kept("actk"))
           End Sub, objLogin)
        Assert.Equal({"Microsoft 365:100", "Default Windows Credentials:000", "Forms:110", "NTLM:111"}, lstShown)
        Assert.Equal(3, objLogin.Times)
    End Sub

End Class

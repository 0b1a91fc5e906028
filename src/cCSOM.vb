' Wraps a SharePoint client context (CSOM) for one site URL: it builds the context from stored or
' entered credentials, then reads webs, lists, fields, items and users, and creates or changes
' sites, lists, fields and items. Authenticate has to run before any request method, because they
' all use the context it builds; SetSiteURL can later re-point that context at another site. Most
' request methods share one loop: queue the work, call ExecuteQuery under On Error Resume Next,
' and on failure ask ExecuteActionAgain whether to retry, after which AuthenticateCredential
' rebuilds the context and the pass repeats. In those loops a retry sets a flag, so SaveCredential
' runs once a later request succeeds (in two of them only when RememberCredential is set). Errors
' that escape the loops are passed to subGlobalErrorHandler, and the method then returns its
' type's default value.
Imports System.Linq.Expressions
Imports System.Net
Imports Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.Utilities
Imports ListCollection = Microsoft.SharePoint.Client.ListCollection

''' <summary>
''' One object holds one site connection: context, Url and web are shared by all request methods,
''' and each of those methods takes web from context again before it queues work.
''' </summary>
Public Class cCSOM
    ''' <summary>
    ''' Only AuthenticateCredential builds it. A retry replaces it with a fresh context that has
    ''' nothing queued, which is why each loop pass queues its whole request again.
    ''' </summary>
    Dim context As ClientContext = Nothing
    ''' <summary>
    ''' Site URL in use. Set by Authenticate and SetSiteURL, it builds the context, is the key for
    ''' ReadCredential and SaveCredential, and is the base of the dictionary keys made by the Load
    ''' methods.
    ''' </summary>
    Dim Url As String
    ''' <summary>
    ''' Most request methods set it True after a request succeeds and False just before they ask
    ''' ExecuteActionAgain about a retry.
    ''' </summary>
    Dim blnValidContext As Boolean = False
    ''' <summary>
    ''' Last web taken from context.Web; each request method reassigns it before use, and GetMaxID
    ''' sets it to Nothing on failure.
    ''' </summary>
    Dim web As Web = Nothing

    ''' <summary>
    ''' Points the object at strSPSiteURL and builds a context for it. The first attempt reads
    ''' stored credentials. When that attempt reports an error, ExecuteActionAgain may trim the user
    ''' name or show the login form, and the attempt repeats with blnReadCredential False. An empty
    ''' URL gives False without any attempt. A True result only means a context was built, so
    ''' credentials the server rejects show up on a later request.
    ''' </summary>
    Public Function Authenticate(ByVal strSPSiteURL As String) As Boolean
10:     On Error GoTo L3
20:     Dim blnAuthenticate As Boolean = True
30:     Dim intLineNumber As Integer = 0
40:     Dim blnReadCredential As Boolean = True
50:     Dim tErr As ErrObject = Nothing
        ' Url is stored before the emptiness test, so even an empty URL replaces the previous one.
        Url = strSPSiteURL

60:     If Url <> "" Then
' Every pass after a retry has blnReadCredential False, which makes AuthenticateCredential rebuild
' the context from the credentials just entered instead of reading storage.
TryAgain:
70:         blnAuthenticate = AuthenticateCredential(, blnReadCredential, tErr, intLineNumber)
80:         If blnAuthenticate = True Then
                GoTo L1
            Else
90:             If Not tErr Is Nothing Then
100:                Dim errDesc As String = tErr.Description & " (AuthenticateCredential = " & intLineNumber & ")"
110:                Dim csomErrType As mSharePoint.CSOMErrorType = mSharePoint.GetErrorType(tErr)
120:                If ExecuteActionAgain(csomErrType, errDesc) = True Then
130:                    blnReadCredential = False
140:                    Err.Clear()
150:                    tErr = Nothing
160:                    GoTo TryAgain
                    End If
                End If
            End If

190:        tErr = Nothing
200:        Err.Clear()
210:        GoTo L2
' blnReadCredential is False only after at least one retry, so credentials that were only read from
' storage are not written back.
L1:

230:        On Error GoTo L3

280:        If blnReadCredential = False Then
290:            SaveCredential(Url)
            End If
' Also reached when the attempt failed and no retry was made; blnAuthenticate is then False.
L2:
320:        tErr = Nothing
        Else
340:        blnAuthenticate = False
        End If
360:    Return blnAuthenticate
' Errors outside the retry path land here; there is no Return after the handler, so the function
' yields False.
L3:
380:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SharePointObject.Authenticate")
    End Function

    ''' <summary>
    ''' Builds context only when none exists, AuthenticationMode differs from the last build, or
    ''' blnReadCredential is False (a retry with the credentials just entered, or a re-pointed URL);
    ''' otherwise it returns True without contacting the server. The Office 365 branch is also taken
    ''' whenever the URL test says so, whatever the mode. With that branch and a blank UserName,
    ''' no context is made and the attempt fails, so the caller asks for a sign-in. Errors inside
    ''' the branches do not reach the global handler: the error and its line go back through
    ''' errObject and intLineNumber, and the result is False.
    ''' </summary>
    Private Function AuthenticateCredential(Optional ByVal SiteURL As String = "", Optional ByVal blnReadCredential As Boolean = True, Optional ByRef errObject As ErrObject = Nothing, Optional ByRef intLineNumber As Integer = 0) As Boolean
10:     On Error GoTo L1
20:     Dim strURL As String = ""
30:     Dim blnProceed As Boolean = True
40:     mAccessToken.blnTriedAccessToken = False
50:     If context Is Nothing Or AuthenticationMode <> PreviousAuthenticationMode Or blnReadCredential = False Then
60:         ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
70:         If SiteURL = "" Then
80:             strURL = Url
            Else
100:            strURL = SiteURL
            End If
120:        If blnReadCredential Then ReadCredential(strURL)
150:        PreviousAuthenticationMode = AuthenticationMode
160:        On Error Resume Next
170:        If IsOffice365Site(strURL) = True Or AuthenticationMode = SPAuthenticationMode.Office365 Then

180:            If Trim(UserName) <> "" Then
190:                context = mAccessToken.GetAccessTokenFromSharePointServer(UserName, strURL)
                Else
200:                Err.Raise(5)
                End If
            ElseIf AuthenticationMode = SPAuthenticationMode.DefaultCredentials Then

230:            context = New ClientContext(strURL)
240:            context.Credentials = CredentialCache.DefaultCredentials
            ElseIf AuthenticationMode = SPAuthenticationMode.Forms Then
260:            context = New ClientContext(strURL)
270:            ServicePointManager.Expect100Continue = False
280:            context.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication
290:            context.FormsAuthenticationLoginInfo = New FormsAuthenticationLoginInfo(UserName, Password)
            ElseIf AuthenticationMode = SPAuthenticationMode.NTLM Then
310:            If Trim(UserName) = "" Then
320:                context = New ClientContext(strURL)
330:                context.Credentials = CredentialCache.DefaultCredentials
                Else
350:                context = New ClientContext(strURL)
360:                context.Credentials = New NetworkCredential(UserName, Password, Domain)
                End If
            End If
410:        If Err.Number <> 0 Then
420:            intLineNumber = Erl()
430:            errObject = Err
440:            blnProceed = False
            End If
        End If
470:    Return blnProceed
' Only errors raised before the switch to Resume Next, for instance while reading credentials,
' land here; later ones go back through errObject instead.
L1:
490:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cCSOM.AuthenticateCredential" & vbCrLf & vbCrLf & "strSPSiteURL=" & strURL)
    End Function

    ''' <summary>
    ''' Logs in through the site's authentication web service with the class's UserName and
    ''' Password. It returns the session cookie named in the login result, or Nothing when the login
    ''' or the cookie lookup fails. It reads the web URL from context, so a context must exist
    ''' first.
    ''' </summary>
    Private Function AuthenticateFBASite() As System.Net.Cookie
        Dim intErrNumber As Integer = 10
        Dim strWebURL As String = context.Url
        intErrNumber = 20
        Dim cookie As Cookie = Nothing
        intErrNumber = 30
        ' The Using block disposes the web service proxy on every return path below.
        Using AuthenticationService = New FormAuthenticationService.Authentication
            'mimic one login sequence
            intErrNumber = 40
            AuthenticationService.Url = mGenericFunctions.fncClearEndSlash(strWebURL) + "/_vti_bin/authentication.asmx"
            intErrNumber = 50
            ' Without a container the proxy keeps no cookies, so the login cookie read below would
            ' not exist.
            AuthenticationService.CookieContainer = New System.Net.CookieContainer()
            intErrNumber = 60
            ' The result's ErrorCode selects one of the three branches below; only NoError leads
            ' to a cookie lookup.
            Dim loginResult = AuthenticationService.Login(UserName, Password)
            intErrNumber = 70
            If loginResult.ErrorCode = FormAuthenticationService.LoginErrorCode.NoError Then
                intErrNumber = 80
                Try
                    intErrNumber = 90
                    ' Only cookies that apply to the web's URI are returned, so the login cookie
                    ' must have been issued for that address.
                    Dim cookieCollection = AuthenticationService.CookieContainer.GetCookies(New Uri(strWebURL))
                    intErrNumber = 100
                    ' The cookie is picked by the name the login result reports; CookieCollection
                    ' gives Nothing for a name it does not hold.
                    cookie = cookieCollection(loginResult.CookieName)
                    intErrNumber = 110
                    Return cookie
                Catch ex As Exception
                    intErrNumber = 130
                    Return cookie
                End Try
            ElseIf loginResult.ErrorCode = FormAuthenticationService.LoginErrorCode.PasswordNotMatch Then
                intErrNumber = 160
                Return cookie
            Else
                intErrNumber = 180
                Return cookie
            End If
        End Using
    End Function

    ''' <summary>
    ''' Decides whether a failed call should be repeated. None and ListDontExist give False at once.
    ''' For a wrong password, a UserName holding "/" or "\" is cut down by
    ''' fncGetOnlyUserNameFromLoginBox and, if anything remains, retried without asking. No network
    ''' gives False; the message shows only while blnDisconnectedNetworkMessageDisplayed is False,
    ''' and this method then sets it. On a first failure (blnRepeatAction False) after an
    ''' access-token attempt, the root site's stored "actk" setting is blanked and True returned.
    ''' Otherwise the login form opens, and the result is True unless Cancelled is True when it
    ''' closes.
    ''' </summary>
    Public Function ExecuteActionAgain(ByVal ErrorType As mSharePoint.CSOMErrorType, Optional ByVal errDesc As String = "", Optional ByVal blnRepeatAction As Boolean = False) As Boolean
10:     On Error GoTo L0
20:     Dim blnAgain As Boolean = False
30:     If ErrorType <> CSOMErrorType.None And ErrorType <> CSOMErrorType.ListDontExist Then
40:         If ErrorType = CSOMErrorType.WrongUserNamePassword Then
50:             If InStr(UserName, "/") > 0 Or InStr(UserName, "\") > 0 Then
60:                 UserName = fncGetOnlyUserNameFromLoginBox(UserName)
70:                 If UserName <> "" Then
80:                     blnAgain = True
90:                     Return blnAgain
                    End If
                End If
            End If
140:        If IsOutsideNetworkAvailable() = False Then
150:            If Not blnDisconnectedNetworkMessageDisplayed Then
160:                blnDisconnectedNetworkMessageDisplayed = True
170:                MsgBox("It seems either the system is disconnected from the network or the site '" & LCase(Url) & "' is unavailable!" & vbCrLf & vbCrLf & "Review your network connectivity and try back again later.", MsgBoxStyle.Critical, "Database Exporter for SharePoint")
                End If
190:            blnAgain = False
200:            Return blnAgain
            End If
230:        If blnRepeatAction = False And blnTriedAccessToken = True Then
240:            Dim RootSiteUrl As String = GetRootSiteURL(Url)
250:            RootSiteUrl = Trim(EncodeFolderPath(RootSiteUrl))
260:            WriteSettingToRegistry(RootSiteUrl, "actk", "")
270:            Cancelled = False
280:            Return True
            End If
300:        Dim errmessage As String = ""
310:        Dim ofrm As login = New login
320:        ofrm.Text = LANG_CONNECT_TO & " '" & TrimServerDisplayName(Url) & "'."
330:        ofrm.lblConnectingTo.Text = Url
340:        ofrm.lblConnectingTo.Tag = Url
350:        If UserName <> "" Then
360:            errmessage = LANG_INVALID_USERNAME_PASSWORD
            Else
380:            errmessage = ""
            End If
400:        If errDesc <> "" Then
410:            If blnRepeatAction = True Then
420:                errmessage = errDesc
                Else
440:                errmessage = ""
                End If
            End If
470:        ofrm.lblwarning.Text = errmessage
480:        ofrm.ShowDialog()
490:        If Cancelled = False Then
500:            blnAgain = True
510:            Return blnAgain
            Else
540:            blnAgain = False
            End If
        End If
590:    Return blnAgain
' Errors go to the global handler and the function then yields False.
L0:
610:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SharePointObject.ExecuteActionAgain1")
    End Function

    ''' <summary>
    ''' Copies the user's Id, login name, email and title into the shared current-user fields, then
    ''' writes each non-empty value to the settings store under an empty site key. A Nothing user
    ''' leaves the fields as they were.
    ''' </summary>
    Private Sub SaveCurrentUserInfoToRegistry(ByVal objSPUser As User)
10:     On Error GoTo L0
20:     If Not (objSPUser Is Nothing) Then
30:         CurrentUserID = objSPUser.Id
40:         CurrentUserLoginName = objSPUser.LoginName
50:         CurrentUserEmailAddress = objSPUser.Email
60:         CurrrentUserDisplayName = objSPUser.Title
70:         If CurrentUserID <> "" Then
80:             WriteSettingToRegistry("", CurrentUserIDRegName, CurrentUserID)
            End If
100:        If CurrentUserLoginName <> "" Then
110:            WriteSettingToRegistry("", CurrentUserLoginNameRegName, CurrentUserLoginName)
            End If
130:        If CurrentUserEmailAddress <> "" Then
140:            WriteSettingToRegistry("", CurrentUserEmailRegName, CurrentUserEmailAddress)
            End If
160:        If CurrrentUserDisplayName <> "" Then
170:            WriteSettingToRegistry("", CurrentUserDisplayNameRegName, CurrrentUserDisplayName)
            End If
        End If
200:    objSPUser = Nothing
210:    Exit Sub
' Error 5 is cleared and the sub ends quietly; any other error goes to the global handler.
L0:
220:    If Err.Number = 5 Then
230:        Err.Clear()
        Else
260:        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.SaveCurrentUserInfoToRegistry")
        End If
    End Sub

    ''' <summary>
    ''' Adds one entry per sub-web, named by its Title and keyed by the full URL that
    ''' GetValidRootURL builds from Url and the sub-web's server-relative path. Only the direct
    ''' sub-webs that GetWebSite loaded are listed, not their children.
    ''' </summary>
    Private Sub LoadSubSitesToDictionary(ByVal objWebs As WebCollection, ByRef dicSubSites As Dictionary(Of String, cField))
10:     On Error GoTo L0
20:     Dim objsubweb As Web = Nothing
30:     Dim oField As cField = Nothing
40:     For Each objsubweb In objWebs
50:         Dim ValidRootURL As String = GetValidRootURL(Url, objsubweb.ServerRelativeUrl)
60:         oField = New cField
70:         oField.sName = objsubweb.Title
80:         oField.sURL = ValidRootURL
90:         dicSubSites.Add(ValidRootURL, oField)
        Next
110:    Exit Sub
' A duplicate key raised by Add lands here and ends the loop, so the sub-webs after it are not
' added.
L0:
120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.LoadSubSitesToDictionary")
    End Sub

    Public Function GetValidRootURL(ByVal SiteParentURL As String, ByVal SubSiteRelativeURL As String) As String
10:     On Error GoTo L0
20:     Dim strValidURL As String = SiteParentURL
30:     Dim startpos As Integer = 0
40:     Dim RelativeRightURL As String = SiteParentURL
50:     Dim SubRelativeRIghtURL As String = ""
60:     Dim SubRelativeleftURL As String = ""
70:     startpos = InStrRev(SubSiteRelativeURL, "/")
80:     If startpos > 0 Then
90:         SubRelativeleftURL = Left(SubSiteRelativeURL, startpos)
        End If
110:    If SubRelativeleftURL <> "" Then
120:        If Right(RelativeRightURL, 1) <> "/" Then
130:            RelativeRightURL = RelativeRightURL & "/"
            End If
150:        SubRelativeRIghtURL = Mid(RelativeRightURL, Len(RelativeRightURL) - Len(SubRelativeleftURL) + 1)
160:        If SubRelativeRIghtURL = SubRelativeleftURL And Len(SubRelativeRIghtURL) > 1 Then
170:            strValidURL = fncClearEndSlash(SiteParentURL) & "/" & Replace(SubSiteRelativeURL, SubRelativeleftURL, "")
            Else
190:            strValidURL = fncClearEndSlash(SiteParentURL) & SubSiteRelativeURL
            End If
        End If
220:    Return strValidURL
' Errors land here and the function yields Nothing.
L0:
240:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.GetValidRootURL")
    End Function

    ''' <summary>
    ''' Adds lists to dicLists keyed by the lowercase Url plus the default view path. With
    ''' intListType 0, GenericList or Tasks every list is accepted; any other value accepts only lists whose
    ''' BaseTemplate equals it. Document libraries and template 112 are always excluded. A list
    ''' whose key is already present is skipped, so the first one wins.
    ''' </summary>
    Private Sub LoadListsToDictionary(ByVal objLists As ListCollection, ByRef dicLists As Dictionary(Of String, cField), Optional ByVal intListType As Integer = 0)
10:     On Error GoTo L0
20:     Dim objlist As List = Nothing
30:     Dim blnAcceptedList As Boolean = False
40:     Dim oField As cField = Nothing
50:     Dim intTemplate As Integer = 0
70:     If Not (objLists Is Nothing) Then
80:         For Each objlist In objLists
90:             blnAcceptedList = True
100:            intTemplate = objlist.BaseTemplate
110:            If intTemplate = intListType Then
120:                blnAcceptedList = True
                Else
140:                blnAcceptedList = False
                End If
160:            If intListType = 0 Or intListType = enCreateListType.GenericList Or intListType = enCreateListType.Tasks Then
170:                blnAcceptedList = True
                End If
190:            If objlist.BaseType = BaseType.DocumentLibrary Or objlist.BaseTemplate = 112 Then
200:                blnAcceptedList = False
                End If
220:            If blnAcceptedList = True Then
230:                oField = New cField
                    ' ListType holds the list's own template, which can differ from intListType
                    ' when the filter accepted every list.
                    oField.ListType = intTemplate
240:                oField.sName = objlist.Title
250:                oField.GUID = objlist.Id.ToString("B")
                    ' ItemCount, like every list property read here, has to be in GetWebSite's
                    ' Include list; reading one that was not loaded raises an error that ends the
                    ' loop in L0.
                    oField.Count = objlist.ItemCount
260:                oField.sURL = fncClearEndSlash(LCase(Url)) & GetListViewURLRelative(objlist.DefaultViewUrl)
270:                If Not dicLists.ContainsKey(oField.sURL) Then
280:                    dicLists.Add(oField.sURL, oField)
                    End If
                End If
            Next
        End If
330:    Exit Sub
' An error ends the loop early, so the lists after the failing one are missing from dicLists.
L0:
340:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.LoadListsToDictionary")
    End Sub

    ''' <summary>
    ''' Loads the web, its sub-webs and its lists in one request, with the retry loop of
    ''' GetListFields. With blnAddParentSite the web itself goes first into dicSubSites, keyed by its
    ''' URL without the end slash, so the caller can make it the root node. webGUID gets the web's
    ''' braced Id. False when ExecuteActionAgain gives up (cancel, no network).
    ''' </summary>
    Public Function GetWebSite(ByRef dicSubSites As Dictionary(Of String, cField), ByRef dicLists As Dictionary(Of String, cField), Optional ByVal blnAddParentSite As Boolean = True, Optional ByRef webGUID As String = "", Optional ByVal intListType As Integer = 0) As Boolean
10:     On Error GoTo L6
20:     Dim blnSavedCredential As Boolean = False
        ' The loop ends only through Return: on success, or when ExecuteActionAgain gives up.
        While True
            ' Clearing at the top of each pass keeps an error left by the caller or the last pass
            ' from being read as a failure of this request.
            Err.Clear()
            ' Resume Next lets a failed ExecuteQuery fall through to the Err.Number test. The
            ' success branch switches back to GoTo L6, so errors while filling the dictionaries
            ' reach the handler instead of passing silently.
            On Error Resume Next
30:         web = context.Web
40:         context.Load(web)
50:         context.Load(web.Webs)
60:         context.Load(web.Lists, Function(objLists) objLists.Include(Function(objList) objList.Title, Function(objList) objList.Id, Function(objList) objList.BaseTemplate, Function(objList) objList.BaseType, Function(objList) objList.ItemCount, Function(objList) objList.DefaultViewUrl))
70:         context.ExecuteQuery()
80:         If Err.Number = 0 Then
90:             On Error GoTo L6
100:            blnValidContext = True
110:            If blnSavedCredential = True Then
120:                SaveCredential(Url)
                End If
140:            If blnAddParentSite Then
150:                Dim oField As cField = New cField
160:                oField.sName = web.Title
170:                oField.sURL = fncClearEndSlash(Url)
180:                dicSubSites.Add(oField.sURL, oField)
                End If
200:            LoadSubSitesToDictionary(web.Webs, dicSubSites)
210:            LoadListsToDictionary(web.Lists, dicLists, intListType)
220:            webGUID = web.Id.ToString("B")
230:            Return True
            Else
250:            Dim errDesc As String = Err.Description & " (GetWebSite = " & Erl() & ") "
260:            Dim csomErrType As mSharePoint.CSOMErrorType = mSharePoint.GetErrorType(Err)
270:            blnValidContext = False
280:            If ExecuteActionAgain(csomErrType, errDesc, blnSavedCredential) = True Then
290:                blnSavedCredential = True
300:                Err.Clear()
310:                AuthenticateCredential(, False)
                Else
330:                Return False
                End If
            End If
        End While
        Exit Function
' The handler ends the function without a Return, so GetWebSite yields False.
L6:
360:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.GetWebSite")
    End Function

    ''' <summary>
    ''' The web's lists, loaded in one request. blnSuccess is False when the request fails.
    ''' FilterListName is not used.
    ''' </summary>
    Public Function GetListCollection(ByRef blnSuccess As Boolean, Optional ByVal FilterListName As String = "") As ListCollection
10:     On Error Resume Next
20:     web = context.Web
30:     context.Load(web.Lists)
40:     context.ExecuteQuery()
50:     blnSuccess = (Err.Number = 0)
60:     Err.Clear()
70:     Return web.Lists
    End Function

    ''' <summary>
    ''' Re-points this object at another site: a different URL rebuilds the context with the
    ''' credentials in use, so lists and fields are read from that site.
    ''' </summary>
    Public Sub SetSiteURL(ByVal strSPSiteURL As String)
10:     On Error GoTo L0
20:     strSPSiteURL = GetValidServerURL(strSPSiteURL)
30:     If strSPSiteURL = "" Or strSPSiteURL = Url Then Exit Sub
40:     Url = strSPSiteURL
50:     AuthenticateCredential(, False)
60:     Exit Sub
L0:
70:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.SetSiteURL")
    End Sub

    ''' <summary>
    ''' Loads the field collection of a list, named by GUID or title, together with the current
    ''' user, in one request, and stores the user's details on success. A missing list returns
    ''' Nothing with blnProceed True. Other failures go through ExecuteActionAgain, which may show
    ''' the login form; the context is then rebuilt and the request is queued again on it.
    ''' </summary>
    Public Function GetListFields(ByVal strList As String, ByRef blnProceed As Boolean) As FieldCollection
10:     On Error GoTo L6
Again:
20:     Dim blnSavedCredential As Boolean = False
        While True
            Err.Clear()
            ' Resume Next sends a failed ExecuteQuery to the Err.Number test below instead of the
            ' L6 handler.
            On Error Resume Next
30:         web = context.Web
50:         Dim objList As List
            ' Any strList that parses as a GUID is looked up by Id, so a list whose title parses
            ' as a GUID is found by Id and never by title.
            Dim g As Guid
60:         If Guid.TryParse(strList, g) Then
70:             objList = web.Lists.GetById(g)
            Else
90:             objList = web.Lists.GetByTitle(strList)
            End If

110:        context.Load(web.CurrentUser)
120:        context.Load(objList.Fields)
130:        context.ExecuteQuery()

140:        If Err.Number = 0 Then
150:            blnValidContext = True
160:            If blnSavedCredential = True Then
170:                SaveCredential(Url)
                End If
190:            blnProceed = True
200:            SaveCurrentUserInfoToRegistry(web.CurrentUser)
210:            Return objList.Fields
            Else
230:            Dim errDesc As String = Err.Description & " (GetListFields = " & Erl() & ") "
240:            Dim csomErrType As mSharePoint.CSOMErrorType = mSharePoint.GetErrorType(Err)
250:            If csomErrType = CSOMErrorType.ListDontExist Then
260:                Err.Clear()
270:                blnProceed = True
280:                Exit Function
                End If

290:            blnValidContext = False
300:            If ExecuteActionAgain(csomErrType, errDesc, blnSavedCredential) = True Then
310:                blnSavedCredential = True
320:                Err.Clear()
330:                AuthenticateCredential(, False)
                Else
360:                blnProceed = False
                    ' Returns Nothing with blnProceed False, the only exit that reports failure.
                    Exit Function
                End If
            End If
        End While
        Exit Function
L6:
410:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.GetListFields")
    End Function

    ''' <summary>
    ''' Loads the list object itself, resolved by GUID or title, along with the current user, and
    ''' stores the user's details on success. The login-form retry happens only when UserName is
    ''' blank. With a user name, any failure goes to the global handler and the function returns
    ''' Nothing. A missing list gives Nothing with blnProceed True.
    ''' </summary>
    Public Function GetList(ByVal strList As String, ByRef blnProceed As Boolean) As List
10:     On Error GoTo L10
20:     Dim blnSavedCredential As Boolean = False
Again:
        While True
            Err.Clear()
            ' Stored credentials are read again only before the first pass, so values entered in
            ' the login form during a retry are not replaced by stored ones.
            On Error Resume Next
30:         web = context.Web
50:         Dim objList As List
            Dim g As Guid
60:         If Guid.TryParse(strList, g) Then
70:             objList = web.Lists.GetById(g)
            Else
90:             objList = web.Lists.GetByTitle(strList)
            End If

110:        context.Load(web.CurrentUser)
120:        context.Load(objList)
130:        If blnSavedCredential = False Then ReadCredential(Url)
140:        context.ExecuteQuery()
150:        If Err.Number = 0 Then
160:            blnValidContext = True
170:            If blnSavedCredential = True Then
180:                SaveCredential(Url)
                End If
200:            SaveCurrentUserInfoToRegistry(web.CurrentUser)
210:            blnProceed = True
220:            Return objList
            Else
240:            If Trim(UserName) = "" Then
250:                Dim errDesc As String = Err.Description & " (GetList = " & Erl() & ") "
260:                Dim csomErrType As mSharePoint.CSOMErrorType = mSharePoint.GetErrorType(Err)
270:                If csomErrType = CSOMErrorType.ListDontExist Then
280:                    Err.Clear()
290:                    blnProceed = True
300:                    Exit Function
                    End If

310:                blnValidContext = False
320:                If ExecuteActionAgain(csomErrType, errDesc, blnSavedCredential) = True Then
330:                    blnSavedCredential = True
340:                    Err.Clear()
350:                    AuthenticateCredential(, False)
                    Else
380:                    blnProceed = False
                        Exit Function
                    End If
                Else
420:                GoTo L10
                End If
            End If
        End While
        Exit Function
' Also the target of the GoTo taken on a failure when UserName is not blank; Err still holds the
' request's error, so the handler reports it.
L10:
490:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.GetList")
    End Function

    ''' <summary>
    ''' Finds the largest item ID with a one-row query sorted by ID descending. For example, items
    ''' with IDs 3, 7 and 12 give 12, whatever the item count. A missing list and an empty list both
    ''' give 0 with blnProceed True. Other failures go through ExecuteActionAgain and the
    ''' rebuild-and-retry loop.
    ''' </summary>
    Public Function GetMaxID(ByVal strList As String, ByRef blnProceed As Boolean) As Integer
10:     On Error GoTo L6

30:     Dim objList As List
        ' Made once per call; each pass rewrites only its ViewXml, so the same query object is
        ' reused after a retry.
        Dim objQuery As New CamlQuery
40:     Dim blnSavedCredential As Boolean = False
Again:
        While True
            Err.Clear()
            ' With Resume Next active, First() on an empty result raises an error that is passed
            ' over; objListItem stays Nothing and the function returns 0.
            On Error Resume Next
50:         web = context.Web
            Dim g As Guid

70:         If Guid.TryParse(strList, g) Then
80:             objList = web.Lists.GetById(g)
            Else
100:            objList = web.Lists.GetByTitle(strList)
            End If

120:        Dim strCamlQuery As String = ""
130:        strCamlQuery = "<View><Query><OrderBy><FieldRef Name ='ID' Ascending='False'/></OrderBy></Query><RowLimit>1</RowLimit></View>"

140:        objQuery.ViewXml = strCamlQuery
150:        objQuery.DatesInUtc = False
160:        Dim collListItems As Microsoft.SharePoint.Client.ListItemCollection = objList.GetItems(objQuery)
170:        context.Load(collListItems)
180:        context.ExecuteQuery()
190:        If Err.Number = 0 Then
200:            blnValidContext = True
210:            blnProceed = True

220:            Dim objListItem As Microsoft.SharePoint.Client.ListItem = Nothing
230:            Dim intID As Integer = 0

240:            objListItem = collListItems.First()
250:            If Not (objListItem Is Nothing) Then
260:                intID = objListItem.FieldValues("ID")
                End If
280:            Return intID
            Else
300:            objList = Nothing
310:            web = Nothing
320:            collListItems = Nothing

330:            Dim errDesc As String = Err.Description & " (GetMaxID = " & Erl() & ") "
340:            Dim csomErrType As mSharePoint.CSOMErrorType = mSharePoint.GetErrorType(Err)
350:            If csomErrType = CSOMErrorType.ListDontExist Then
360:                Err.Clear()
370:                blnProceed = True
380:                Exit Function
                End If

390:            blnValidContext = False
400:            If ExecuteActionAgain(csomErrType, errDesc, blnSavedCredential) = True Then
410:                blnSavedCredential = True
420:                Err.Clear()
430:                AuthenticateCredential(, False)
                Else
460:                blnProceed = False
                    ' Gives 0 with blnProceed False.
                    Exit Function
                End If
            End If
        End While
        Exit Function
L6:
530:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.GetMaxID")
    End Function

    ''' <summary>
    ''' Reads every item of a list in pages of 5000, loading only the ViewFields for each item,
    ''' until the server returns no further position. First, a non-empty query triggers GetMaxID.
    ''' When the largest ID is above 5000, the filter is dropped and blnFurtherQueryAction is set,
    ''' so all items come back unfiltered. For example, a list whose highest ID is 5001 loses its
    ''' filter even if it holds ten items. blnSkipMaxIDCheck skips this check. There is no retry
    ''' loop, so a failed page goes to L0.
    ''' </summary>
    Public Function GetListItems2(ByVal strList As String, ByVal ViewFields As List(Of String), ByVal strQueryXML As String, ByRef blnProceed As Boolean, ByRef blnFurtherQueryAction As Boolean, Optional ByVal blnSkipMaxIDCheck As Boolean = False) As List(Of Microsoft.SharePoint.Client.ListItem)
10:     On Error GoTo L0
20:     Dim objListItemColPosition As ListItemCollectionPosition = Nothing
30:     Dim objListItems As List(Of Microsoft.SharePoint.Client.ListItem) = New List(Of Microsoft.SharePoint.Client.ListItem)
40:     Dim strSource As String = ""
50:     Dim strViewFields As String = ""
60:     Dim intMaxID As Integer = 0
70:     If strList = "" Then
            ' An empty list name returns Nothing and leaves blnProceed and blnFurtherQueryAction
            ' untouched.
            Exit Function
        End If
80:     If blnSkipMaxIDCheck = False Then
90:         If strQueryXML <> "" Then
100:            intMaxID = GetMaxID(strList, blnProceed)
110:            If blnProceed = False Then
                    ' GetMaxID failed and no retry was taken, so no item request is sent and the
                    ' result is Nothing.
                    Exit Function
                End If
120:            If intMaxID > 5000 Then
130:                blnFurtherQueryAction = True
140:                strQueryXML = ""
                End If
            End If
        End If
190:    Dim objList As List
        ' The same CamlQuery serves every page; only its ListItemCollectionPosition changes,
        ' starting at Nothing for the first page. Scope='Recursive' takes in items inside folders,
        ' and ordering by ID gives each page a fixed place. Example: 12000 items are read in three
        ' requests returning 5000, 5000 and 2000.
        Dim objQuery As New CamlQuery
200:    Dim objListItem As Microsoft.SharePoint.Client.ListItem = Nothing
210:    Dim intID As Integer = 0
220:    Dim strCamlQuery As String = ""
230:    Dim strQueryElement As String = ""
240:    Dim intQueryActionCount As Integer = 0

250:    web = context.Web

        Dim g As Guid
270:    If Guid.TryParse(strList, g) Then
280:        objList = web.Lists.GetById(g)
        Else
300:        objList = web.Lists.GetByTitle(strList)
        End If

320:    context.Load(web.CurrentUser)

330:    strViewFields = GetFieldsXML(ViewFields)
340:    strQueryElement = strQueryXML
350:    If strQueryElement <> "" Then
360:        If Left(UCase(strQueryElement), 7) <> "<QUERY>" Then
370:            strQueryElement = "<Query>" & strQueryElement & "</Query>"
            End If
        End If

400:    strSource = "<View Scope='Recursive'>"
410:    strSource = strSource & strQueryElement & strViewFields
430:    strSource = strSource & "<OrderBy><FieldRef Name=""ID"" Ascending=""True"" /></OrderBy>"
440:    strSource = strSource & "<RowLimit>5000</RowLimit>"
450:    strSource = strSource & "</View>"

460:    objQuery.ViewXml = strSource
470:    objQuery.DatesInUtc = False
480:    Do
490:        objQuery.ListItemCollectionPosition = objListItemColPosition
500:        Dim collListItems As Microsoft.SharePoint.Client.ListItemCollection = objList.GetItems(objQuery)

520:        Dim includeExpressions() As Expression(Of Func(Of ListItem, Object)) = CreateListItemLoadExpressions(ViewFields)

530:        Dim response As IEnumerable(Of ListItem) = Nothing
540:        response = context.LoadQuery(collListItems.Include(includeExpressions))

550:        context.Load(collListItems, Function(objItems) objItems.ListItemCollectionPosition)

560:        context.ExecuteQuery()

570:        objListItemColPosition = collListItems.ListItemCollectionPosition

580:        If response IsNot Nothing Then
590:            If response.Count > 0 Then
600:                objListItems.AddRange(response)
                End If
            End If
630:        intQueryActionCount = intQueryActionCount + 1
        Loop While Not objListItemColPosition Is Nothing

650:    If Err.Number = 0 Then
660:        blnValidContext = True
670:        SaveCurrentUserInfoToRegistry(web.CurrentUser)
680:        blnProceed = True
        End If
700:    Return objListItems

' The handler message carries the CAML built so far and the context URL. The function then yields
' Nothing, and blnProceed keeps whatever value GetMaxID left in it.
L0:
720:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.GetListItems2" & vbCrLf & strSource & vbCrLf & vbCrLf & context.Url)
    End Function

    ''' <summary>
    ''' Reads up to 5000 items in one request, loading only the ViewFields, with an optional CAML
    ''' query that gets wrapped in a Query element when it lacks one. Unlike GetListItems2 there is
    ''' no paging and no sort order, so items beyond the row limit are not returned. Failures follow
    ''' the ExecuteActionAgain retry loop, and credentials are saved after a retry only when
    ''' RememberCredential is True.
    ''' </summary>
    Public Function GetListItems(ByVal strList As String, ByVal ViewFields As List(Of String), ByVal strQueryXML As String, ByRef blnProceed As Boolean) As IEnumerable(Of Microsoft.SharePoint.Client.ListItem)
10:     On Error GoTo L6
20:     Dim blnSavedCredential As Boolean = False
        ' Declared outside the loop so that the L6 handler can report the last CAML string.
        Dim strSource As String = ""
30:     If strList = "" Then
            Exit Function
        End If
        ' Once wrapped, strQueryXML begins with <Query>, so a retry pass does not wrap it a second
        ' time.
        While True
            Err.Clear()
            On Error Resume Next
            Dim objList As List
50:         Dim objQuery As New CamlQuery
60:         web = context.Web

70:         If Not IsGUID(strList) Then
80:             objList = web.Lists.GetByTitle(strList)
            Else
100:            Dim listGuid As System.Guid = New Guid(strList)
110:            objList = web.Lists.GetById(listGuid)
            End If

130:        strSource = ""
140:        Dim strViewFields As String = ""

150:        strViewFields = GetFieldsXML(ViewFields)

160:        If strQueryXML <> "" Then
170:            If Left(UCase(strQueryXML), 7) <> "<QUERY>" Then
180:                strQueryXML = "<Query>" & strQueryXML & "</Query>"
                End If
            End If

210:        strSource = "<View>"
220:        strSource = strSource & strQueryXML
230:        strSource = strSource & strViewFields
240:        strSource = strSource & "<RowLimit>5000</RowLimit>"
250:        strSource = strSource & "</View>"

260:        objQuery.ViewXml = strSource
270:        objQuery.DatesInUtc = False
280:        Dim collListItems As Microsoft.SharePoint.Client.ListItemCollection = objList.GetItems(objQuery)

300:        Dim includeExpressions() As Expression(Of Func(Of ListItem, Object)) = CreateListItemLoadExpressions(ViewFields)
310:        Dim response As IEnumerable(Of ListItem) = Nothing
320:        response = context.LoadQuery(collListItems.Include(includeExpressions))

330:        context.ExecuteQuery()

340:        If Err.Number = 0 Then
350:            blnValidContext = True
360:            If blnSavedCredential = True Then
370:                If RememberCredential = True Then
380:                    SaveCredential(Url)
                    End If
                End If
410:            blnProceed = True
420:            Return response
            Else
440:            Dim errDesc As String = Err.Description & " (GetListItems = " & Erl() & ") "
450:            Dim csomErrType As mSharePoint.CSOMErrorType = mSharePoint.GetErrorType(Err)
460:            If csomErrType = CSOMErrorType.ListDontExist Then
470:                Err.Clear()
480:                blnProceed = True
                    ' A missing list returns Nothing with blnProceed True, so blnProceed alone
                    ' does not show that items came back.
                    Exit Function
                End If

500:            blnValidContext = False
510:            If ExecuteActionAgain(csomErrType, errDesc, blnSavedCredential) = True Then
520:                blnSavedCredential = True
530:                Err.Clear()
540:                AuthenticateCredential(, False)
                Else
570:                blnProceed = False
                    Exit Function
                End If
            End If
        End While
        Exit Function
' The handler message carries the CAML and the context URL; the result is Nothing.
L6:
620:    subGlobalErrorHandler(Err.Description & vbCrLf & strSource & vbCrLf & vbCrLf & context.Url, Err.Number, Erl(), "cCSOM.GetListItems")
    End Function

    ''' <summary>
    ''' Applies the per-field settings in dicFieldsToUpdate as one batch. The list fields are loaded
    ''' first, each change is queued, and a single ExecuteQuery sends them all. Fields are found by
    ''' internal name or title. ExecuteActionAgain is always called with False here, so every
    ''' failure counts as a first one. With a non-blank UserName, any failure jumps to L5, which
    ''' clears the error and returns False; so does a batch of changes that the server refuses.
    ''' </summary>
    Public Function UpdateFieldSchemaOfListBatch(ByVal strList As String, ByVal dicFieldsToUpdate As Dictionary(Of String, SPFieldUpdate)) As Boolean
10:     On Error GoTo L8
20:     Dim blnSavedCredential As Boolean = False
TryAgain:
30:     Dim oField As Microsoft.SharePoint.Client.Field = Nothing
40:     Dim fieldUpdate As SPFieldUpdate
        ' There is no Err.Clear at the top of a pass: the retry branch clears the error before
        ' looping, and every other branch leaves the loop.
        While True
50:         Dim blnProceed As Boolean = False
70:         web = context.Web
            ' Until the switch to Resume Next below, an error while queuing the field load goes to
            ' L8, and the result is False.
            Dim objList As List
80:         If Not IsGUID(strList) Then
90:             objList = web.Lists.GetByTitle(strList)
            Else
110:            Dim listGuid As System.Guid = New Guid(strList)
120:            objList = web.Lists.GetById(listGuid)
            End If

140:        context.Load(objList.Fields)
160:        If blnSavedCredential = False Then ReadCredential(Url)

170:        On Error Resume Next
180:        context.ExecuteQuery()
190:        If Err.Number = 0 Then
200:            blnValidContext = True
210:            If blnSavedCredential = True Then
220:                If RememberCredential = True Then
230:                    SaveCredential(Url)
                    End If
                End If
270:            blnProceed = True
280:            If objList.Fields.Count > 0 Then
290:                For Each fieldUpdate In dicFieldsToUpdate.Values
300:                    oField = objList.Fields.GetByInternalNameOrTitle(fieldUpdate.InternalName)
310:                    If Not (oField Is Nothing) Then
320:                        Select Case fieldUpdate.DataType
                                ' A multi-select choice becomes MultiChoice with radio-button
                                ' editing, a single one becomes Choice as a drop-down. An empty
                                ' ChoiceList gets the single LANG_NONE entry, so Choices is never
                                ' empty, and Required is always cleared.
                                Case FieldType.Choice
330:                                Dim ofieldchoice As FieldChoice = Nothing
340:                                ofieldchoice = context.CastTo(Of FieldChoice)(oField)
350:                                If Not (ofieldchoice Is Nothing) Then
360:                                    If fieldUpdate.FillInChoice = True Then
370:                                        ofieldchoice.FillInChoice = True
                                        Else
390:                                        ofieldchoice.FillInChoice = False
                                        End If

410:                                    If fieldUpdate.blnMultiSelect = True Then
420:                                        ofieldchoice.EditFormat = ChoiceFormatType.RadioButtons
430:                                        ofieldchoice.FieldTypeKind = FieldType.MultiChoice
                                        Else
450:                                        ofieldchoice.EditFormat = ChoiceFormatType.Dropdown
460:                                        ofieldchoice.FieldTypeKind = FieldType.Choice
                                        End If
480:                                    ofieldchoice.Required = False
490:                                    If fieldUpdate.ChoiceList.Count = 0 Then
500:                                        Dim lstChoice As List(Of String) = New List(Of String)
510:                                        lstChoice.Add(LANG_NONE)
520:                                        ofieldchoice.Choices = lstChoice.ToArray
                                        Else
540:                                        ofieldchoice.Choices = fieldUpdate.ChoiceList.ToArray
                                        End If
560:                                    ofieldchoice.Update()
                                    End If
                                ' The Note schema uses * for each quote and converts them at the
                                ' end. For example, InternalName Notes, DisplayName A&B and
                                ' RichText False give <Field Name="Notes" DisplayName="A&amp;B"
                                ' Type="Note" RichText="FALSE" ... />. FullHTML takes precedence
                                ' over RichText, and DisplayName goes through
                                ' SecurityElement.Escape.
                                Case FieldType.Note
590:                                Dim strSchemaBody As String = ""
600:                                If fieldUpdate.FullHTML Then
610:                                    strSchemaBody = "<Field Name=*" & fieldUpdate.InternalName & "* DisplayName=*" & System.Security.SecurityElement.Escape(fieldUpdate.DisplayName) & "* Type=*Note* RichText=*TRUE* RichTextMode=*FullHtml* RowOrdinal=*0* AppendOnly=*False* RestrictedMode=*TRUE* IsolateStyles=*TRUE* NumLines=*10* Required=*FALSE* />"
                                    Else
630:                                    Dim RichTextSegment As String = ""
640:                                    If fieldUpdate.RichText = True Then
650:                                        RichTextSegment = "RichText=*TRUE* "
                                        Else
670:                                        RichTextSegment = "RichText=*FALSE* "
                                        End If
690:                                    strSchemaBody = "<Field Name=*" & fieldUpdate.InternalName & "* DisplayName=*" & System.Security.SecurityElement.Escape(fieldUpdate.DisplayName) & "* Type=*Note* " & RichTextSegment & " RowOrdinal=*0* AppendOnly=*False* NumLines=*10* Required=*FALSE* />"
                                    End If
710:                                oField.SchemaXml = Replace(strSchemaBody, "*", """")
720:                                oField.Update()
                                ' Lookup fields are always set to allow multiple values, whatever
                                ' the SPFieldUpdate holds; User fields below follow its
                                ' MultipleValues.
                                Case FieldType.Lookup
740:                                Dim oFieldLookup As FieldLookup = Nothing
750:                                oFieldLookup = context.CastTo(Of FieldLookup)(oField)
760:                                If Not (oFieldLookup Is Nothing) Then
770:                                    oFieldLookup.AllowMultipleValues = True
780:                                    oFieldLookup.Update()
                                    End If
                                Case FieldType.User
810:                                Dim oFieldUser As FieldUser = Nothing
820:                                oFieldUser = context.CastTo(Of FieldUser)(oField)
830:                                If Not (oFieldUser Is Nothing) Then
840:                                    oFieldUser.AllowMultipleValues = fieldUpdate.MultipleValues
850:                                    oFieldUser.Update()
                                    End If
                                ' No change is queued for DateTime, Counter or any type not named
                                ' in this Select.
                                Case FieldType.DateTime
                                Case FieldType.Counter
                            End Select
                        End If
                    Next
                End If
900:            context.ExecuteQuery()
910:            If Err.Number <> 0 Then GoTo L5
                ' Reached once both requests succeed; blnProceed was set True before the changes
                ' were queued.
                Return blnProceed
            Else
920:            If Trim(UserName) = "" Then
930:                Dim errDesc As String = Err.Description & " (UpdateFieldSchemaOfListBatch = " & Erl() & ") "

940:                Dim csomErrType As mSharePoint.CSOMErrorType = mSharePoint.GetErrorType(Err)
950:                If csomErrType = CSOMErrorType.ListDontExist Then
960:                    Err.Clear()
970:                    blnProceed = True
                        Return blnProceed
                    Else
990:                    blnValidContext = False
1000:                   If ExecuteActionAgain(csomErrType, errDesc, False) = True Then
1010:                       blnSavedCredential = True
1020:                       Err.Clear()
1030:                       AuthenticateCredential(, False)
                        Else
1060:                       blnProceed = False
                            Exit Function
                        End If
                    End If
                Else
                    GoTo L5
                End If
            End If
        End While
        Exit Function
' Errors raised before the switch to Resume Next land here, and the function then returns False.
L8:
1150:   subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.UpdateFieldSchemaOfListBatch")
1160:   Exit Function
L5:
1100:   Err.Clear()
        Exit Function
    End Function

    ''' <summary>
    ''' Adds each field XML string in objFieldsCollection to the list with AddFieldAsXml, not adding
    ''' it to the default view and using the XML's own name as the internal-name hint. All additions
    ''' go in one request with the current-user load. Retries happen only with a blank UserName;
    ''' otherwise a failure reaches the global handler and the result is False. A missing list
    ''' counts as success.
    ''' </summary>
    Public Function UpdateList(ByVal strList As String, ByVal objFieldsCollection As Collection) As Boolean
10:     On Error GoTo L10
20:     Dim blnSavedCredential As Boolean = False
TryAgain:
        While True
            Err.Clear()
            ' Resume Next sends a failed ExecuteQuery to the Err.Number test instead of L10; each
            ' pass queues the additions again on the rebuilt context.
            On Error Resume Next
30:         UpdateList = False
40:         Dim strNewField As String
50:         web = context.Web
            Dim objList As List
            Dim listGuid As System.Guid
70:         If Guid.TryParse(strList, listGuid) Then
80:             objList = web.Lists.GetById(listGuid)
            Else
100:            objList = web.Lists.GetByTitle(strList)
            End If
130:        For Each strNewField In objFieldsCollection
140:            objList.Fields.AddFieldAsXml(strNewField, False, AddFieldOptions.AddFieldInternalNameHint)
            Next

160:        If blnSavedCredential = False Then ReadCredential(Url)

170:        context.Load(web.CurrentUser)
180:        context.ExecuteQuery()
190:        If Err.Number = 0 Then
200:            blnValidContext = True
210:            If blnSavedCredential = True Then
220:                SaveCredential(Url)
                End If
240:            SaveCurrentUserInfoToRegistry(web.CurrentUser)
250:            UpdateList = True
260:            Exit Function
            Else
270:            If Trim(UserName) = "" Then
280:                Dim errDesc As String = Err.Description & " (UpdateList = " & Erl() & ") "
290:                Dim csomErrType As mSharePoint.CSOMErrorType = mSharePoint.GetErrorType(Err)
300:                If csomErrType = CSOMErrorType.ListDontExist Then
310:                    Err.Clear()
320:                    UpdateList = True
330:                    Exit Function
                    End If
340:                blnValidContext = False
350:                If ExecuteActionAgain(csomErrType, errDesc, blnSavedCredential) = True Then
360:                    blnSavedCredential = True
370:                    Err.Clear()
380:                    AuthenticateCredential(, False)
                    Else
410:                    UpdateList = False
                        Exit Function
                    End If
                Else
450:                GoTo L10
                End If
            End If
        End While
        Exit Function
L10:
530:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.UpdateList")
540:    Exit Function
    End Function

    ''' <summary>
    ''' Deletes one item by ID in a single request that also loads the current user. An ID of 0 or
    ''' less queues no delete, so the request only loads the user and the result is True. Retry,
    ''' missing-list and non-blank UserName cases work as in UpdateList.
    ''' </summary>
    Public Function DeleteListItem(ByVal strList As String, ByVal ListItemID As Integer) As Boolean
10:     On Error GoTo L10
20:     Dim blnSavedCredential As Boolean = False
TryAgain:
        While True
            Err.Clear()
            On Error Resume Next
30:         DeleteListItem = False
50:         web = context.Web
            Dim objList As List
            Dim listGuid As System.Guid
70:         If Guid.TryParse(strList, listGuid) Then
80:             objList = web.Lists.GetById(listGuid)
            Else
100:            objList = web.Lists.GetByTitle(strList)
            End If
120:        context.Load(web.CurrentUser)

130:        If ListItemID > 0 Then
140:            Dim oitem As ListItem = objList.GetItemById(ListItemID)
150:            oitem.DeleteObject()
            End If

170:        If blnSavedCredential = False Then ReadCredential(Url)

180:        context.ExecuteQuery()
190:        If Err.Number = 0 Then
200:            If blnSavedCredential = True Then
210:                SaveCredential(Url)
                End If
230:            SaveCurrentUserInfoToRegistry(web.CurrentUser)
240:            DeleteListItem = True
250:            Exit Function
            Else
260:            If Trim(UserName) = "" Then
270:                Dim errDesc As String = Err.Description & " (DeleteListItem = " & Erl() & ") "
280:                Dim csomErrType As mSharePoint.CSOMErrorType = mSharePoint.GetErrorType(Err)
290:                If csomErrType = CSOMErrorType.ListDontExist Then
300:                    Err.Clear()
310:                    DeleteListItem = True
320:                    Exit Function
                    End If

330:                If ExecuteActionAgain(csomErrType, errDesc, blnSavedCredential) = True Then
340:                    blnSavedCredential = True
350:                    Err.Clear()
360:                    AuthenticateCredential(, False)
                    Else
390:                    DeleteListItem = False
                        Exit Function
                    End If
                Else
430:                GoTo L10
                End If
            End If
        End While
        Exit Function
L10:
510:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.DeleteListItem")
520:    Exit Function
    End Function

    ''' <summary>
    ''' Turns field names into Include expressions of the form listItem(name), so LoadQuery fetches
    ''' exactly those fields for each item. The name is copied into a variable declared inside the
    ''' loop, so each lambda keeps its own field. An empty list gives an empty array. A Nothing list
    ''' raises an error that the handler catches, and the result is then Nothing.
    ''' </summary>
    Private Shared Function CreateListItemLoadExpressions(ByVal viewFields As List(Of String)) As Expression(Of Func(Of ListItem, Object))()
10:     On Error GoTo L0

20:     Dim expressions As List(Of Expression(Of Func(Of ListItem, Object))) = New List(Of Expression(Of Func(Of ListItem, Object)))
        Dim fld As String
30:     For Each fld In viewFields
40:         Dim name As String = fld
50:         Dim propertyExpression As Expression(Of Func(Of ListItem, Object)) = Function(listItem) listItem(name)
60:         expressions.Add(propertyExpression)
        Next fld

80:     Return expressions.ToArray()
L0:
100:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Global.CreateListItemLoadExpressions")
    End Function

    ''' <summary>
    ''' Creates a list with the given template, title and description in one request. Retries happen
    ''' only with a blank UserName; otherwise errors reach the global handler and the result is
    ''' False. A ListDontExist error counts as success. The new list's Id is not returned;
    ''' CreateNewList returns it.
    ''' </summary>
    Public Function AddList(ByVal ListName As String, ByVal Description As String, ByVal ListType As ListTemplateType) As Boolean
10:     On Error GoTo L10
20:     Dim blnSavedCredential As Boolean = False
TryAgain:
        While True
            Err.Clear()
            On Error Resume Next
30:         AddList = False

40:         web = context.Web
            Dim newList As List
60:         Dim newListInfo As New ListCreationInformation
70:         newListInfo.Title = ListName
80:         newListInfo.TemplateType = ListType
90:         newList = web.Lists.Add(newListInfo)
100:        newList.Description = Description

110:        newList.Update()
120:        If blnSavedCredential = False Then ReadCredential(Url)
140:        context.ExecuteQuery()
150:        If Err.Number = 0 Then
160:            If blnSavedCredential = True Then
180:                SaveCredential(Url)
                End If
210:            AddList = True
220:            Exit Function
            Else
230:            If Trim(UserName) = "" Then
240:                Dim errDesc As String = Err.Description & " (AddList = " & Erl() & ") "
250:                Dim csomErrType As mSharePoint.CSOMErrorType = mSharePoint.GetErrorType(Err)
260:                If csomErrType = CSOMErrorType.ListDontExist Then
270:                    Err.Clear()
280:                    AddList = True
290:                    Exit Function
                    End If

300:                If ExecuteActionAgain(csomErrType, errDesc, blnSavedCredential) = True Then
310:                    blnSavedCredential = True
320:                    AuthenticateCredential(, False)
330:                    Err.Clear()
                    Else
360:                    AddList = False
                        Exit Function
                    End If
                Else
400:                GoTo L10
                End If
            End If
        End While
        Exit Function
L10:
450:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.AddList")
460:    Exit Function
    End Function

    ''' <summary>
    ''' Resolves UserEmail to a user principal from all principal sources in one request. Request
    ''' errors are passed over, so the result is whatever Value holds, which is Nothing when the
    ''' request did not fill it.
    ''' </summary>
    Public Function GetSharePointUserFromEmail(ByVal UserEmail As String) As Microsoft.SharePoint.Client.Utilities.PrincipalInfo
10:     On Error GoTo L1
20:     Dim oPrincipalUser As Microsoft.SharePoint.Client.Utilities.PrincipalInfo = Nothing
30:     Dim oPrincipalResult As ClientResult(Of PrincipalInfo) = Utility.ResolvePrincipal(context, context.Web, UserEmail, PrincipalType.User, PrincipalSource.All, Nothing, True)

40:     On Error Resume Next
50:     context.ExecuteQuery()
60:     oPrincipalUser = oPrincipalResult.Value
        ' Cleared so the passed-over request error does not reach the caller's Err test.
        Err.Clear()
70:     Return oPrincipalUser
' Errors raised before the switch to Resume Next, such as building the resolve call, land here,
' and the result is Nothing.
L1:
90:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.GetSharePointUserFromEmail")
100:    Err.Clear()
        Exit Function
    End Function


    ''' <summary>
    ''' Loads the entry with the given Id from the site's user information list. Request errors are
    ''' passed over, so an Id with no entry still returns the item object, whose fields were not
    ''' loaded.
    ''' </summary>
    Public Function GetSharePointUserProfileFromSharePointUserId(ByVal Id As Integer) As Microsoft.SharePoint.Client.ListItem
10:     On Error GoTo L1
20:     Dim oUserProfileListItem As Microsoft.SharePoint.Client.ListItem = Nothing
30:     oUserProfileListItem = context.Web.SiteUserInfoList.GetItemById(Id)
40:     context.Load(oUserProfileListItem)
50:     On Error Resume Next
60:     context.ExecuteQuery()
70:     Return oUserProfileListItem
' Errors raised before Resume Next, such as a Nothing context, land here, and the result is
' Nothing.
L1:
90:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.GetSharePointUserProfileFromSharePointUserId")
100:    Err.Clear()
        Exit Function
    End Function

    ''' <summary>
    ''' Major part of the server version the context reports. CreateNewSite reads it only after its
    ''' permission request has run, and compares it with 14.
    ''' </summary>
    Public Function GetSharePointVersionInteger() As Integer
        On Error GoTo L0
        Return context.ServerVersion.Major
' If context or ServerVersion is Nothing, the error lands here and the function yields 0, which
' sends CreateNewSite down its branch for major versions up to 14.
L0:
90:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.GetSharePointVersion")
100:    Err.Clear()
        Exit Function
    End Function

    ''' <summary>
    ''' Reads the site's user information list, loading ID, Name, EMail and Title for each entry.
    ''' The CAML ViewFields and the Include expressions name the same four fields. No filter is set,
    ''' and errors go to the handler with a Nothing result.
    ''' </summary>
    Public Function GetAllSharePointUsers() As IEnumerable(Of Microsoft.SharePoint.Client.ListItem)
10:     On Error GoTo L0
20:     Dim blnSavedCredential As Boolean = False

30:     Dim siteUserInfoList As List = context.Web.SiteUserInfoList

40:     Dim camlQuery As New CamlQuery()
50:     Dim strViewXML As String = ""
60:     strViewXML = "<View><ViewFields>"
70:     strViewXML = strViewXML & "<FieldRef Name=*ID*/>"
80:     strViewXML = strViewXML & "<FieldRef Name=*Name*/>"
90:     strViewXML = strViewXML & "<FieldRef Name=*EMail*/>"
100:    strViewXML = strViewXML & "<FieldRef Name=*Title*/>"
110:    strViewXML = strViewXML & "</ViewFields></View>"
120:    strViewXML = Replace(strViewXML, "*", """")
130:    camlQuery.ViewXml = strViewXML
140:    Dim userItems As ListItemCollection = siteUserInfoList.GetItems(camlQuery)


150:    Dim viewFields As List(Of String) = New List(Of String)
160:    viewFields.Add("ID")
170:    viewFields.Add("Name")
180:    viewFields.Add("EMail")
190:    viewFields.Add("Title")

210:    Dim includeExpressions() As Expression(Of Func(Of ListItem, Object)) = CreateListItemLoadExpressions(viewFields)

220:    Dim response As IEnumerable(Of ListItem) = Nothing
230:    response = context.LoadQuery(userItems.Include(includeExpressions))

240:    context.ExecuteQuery()
250:    Return response
' The handler ends the function without a Return, so the result is Nothing.
L0:
270:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.GetAllSharePointUsers")
280:    Err.Clear()
        Exit Function
    End Function

    ''' <summary>
    ''' Works like GetAllSharePointUsers with five more profile fields and a Where clause, so an
    ''' entry with no EMail value is left out. The '*' placeholders become double quotes before the
    ''' XML is used.
    ''' </summary>
    Public Function ImportUsersFromSharePoint() As IEnumerable(Of Microsoft.SharePoint.Client.ListItem)
10:     On Error GoTo L0
20:     Dim blnSavedCredential As Boolean = False
30:     Dim siteUserInfoList As List = context.Web.SiteUserInfoList

40:     Dim camlQuery As New CamlQuery()
50:     Dim strQueryXML As String = ""
60:     strQueryXML = "<Query><Where><IsNotNull><FieldRef Name=*EMail* /></IsNotNull></Where></Query>"

70:     Dim strViewXML As String = ""
80:     strViewXML = "<View><ViewFields>"
90:     strViewXML = strViewXML & "<FieldRef Name=*ID*/>"
100:    strViewXML = strViewXML & "<FieldRef Name=*Name*/>"
110:    strViewXML = strViewXML & "<FieldRef Name=*EMail*/>"
120:    strViewXML = strViewXML & "<FieldRef Name=*Title*/>"
130:    strViewXML = strViewXML & "<FieldRef Name=*Department*/>"
140:    strViewXML = strViewXML & "<FieldRef Name=*MobilePhone*/>"
150:    strViewXML = strViewXML & "<FieldRef Name=*JobTitle*/>"
160:    strViewXML = strViewXML & "<FieldRef Name=*TimeZone*/>"
170:    strViewXML = strViewXML & "<FieldRef Name=*IsSiteAdmin*/>"
180:    strViewXML = strViewXML & "</ViewFields>"
190:    strViewXML = strViewXML & strQueryXML
200:    strViewXML = strViewXML & "</View>"
210:    strViewXML = Replace(strViewXML, "*", """")
220:    camlQuery.ViewXml = strViewXML
230:    Dim userItems As ListItemCollection = siteUserInfoList.GetItems(camlQuery)


240:    Dim viewFields As List(Of String) = New List(Of String)
250:    viewFields.Add("ID")
260:    viewFields.Add("Name")
270:    viewFields.Add("EMail")
280:    viewFields.Add("Title")
290:    viewFields.Add("Department")
300:    viewFields.Add("MobilePhone")
310:    viewFields.Add("JobTitle")
320:    viewFields.Add("TimeZone")
330:    viewFields.Add("IsSiteAdmin")

350:    Dim includeExpressions() As Expression(Of Func(Of ListItem, Object)) = CreateListItemLoadExpressions(viewFields)

360:    Dim response As IEnumerable(Of ListItem) = Nothing
370:    response = context.LoadQuery(userItems.Include(includeExpressions))

380:    context.ExecuteQuery()
390:    Return response
' The handler ends the function without a Return, so the result is Nothing.
L0:
410:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.ImportUsersFromSharePoint")
420:    Err.Clear()
        Exit Function
    End Function

    ''' <summary>
    ''' Makes two requests: a ManageSubwebs permission check on the context's web, then creation of
    ''' the sub-web SiteName with the chosen template. On success newUrl gets the new web's full
    ''' URL. On refused permission or failed creation, ErrorMessasge gets a text for the user and
    ''' the result stays False.
    ''' </summary>
    Public Function CreateNewSite(ByVal Title As String, ByVal Description As String, ByVal SiteName As String, Optional ByVal SiteType As SharePointSiteType = SharePointSiteType.BlankSite, Optional ByVal blnSamePermission As Boolean = True, Optional ByRef newUrl As String = "", Optional ByRef ErrorMessasge As String = "") As Boolean
10:     On Error GoTo L1
20:     CreateNewSite = False
30:     Dim bp As New BasePermissions
40:     bp.[Set](PermissionKind.ManageSubwebs)
60:     Dim cr As ClientResult(Of Boolean) = context.Web.DoesUserHavePermissions(bp)
        ' Resume Next means a failed permission request leaves cr.Value False, which is then
        ' reported as missing permission.
        On Error Resume Next
70:     context.ExecuteQuery()
80:     If cr.Value = True Then
90:         Dim SharePointVersionInt As Integer = GetSharePointVersionInteger()
            ' The new web always uses language 1033 and the template name from
            ' GetWebTemplateNameFromEnumType.
            Dim newWeb As Web
100:        Dim intLCID As Integer = 1033 'English
110:        Dim n As New WebCreationInformation()
120:        With n
130:            .Url = SiteName
140:            .Title = Title
150:            .Description = Description
160:            .WebTemplate = GetWebTemplateNameFromEnumType(SiteType)
170:            .Language = intLCID
180:            .UseSamePermissionsAsParentSite = blnSamePermission
            End With
            ' Add only queues the creation; it reaches the server in the next ExecuteQuery
            ' together with the load of the URL properties.
            newWeb = context.Web.Webs.Add(n)
200:        If SharePointVersionInt > 14 Then
210:            context.Load(newWeb, Function(w) w.Url)
            Else
230:            context.Load(newWeb, Function(w) w.ServerRelativeUrl)
240:            context.Load(context.Site, Function(s) s.Url)
            End If
            ' Servers above major version 14 return the web's full Url. For the others, the
            ' address is built from the site collection Url plus the web's server-relative URL.
            On Error Resume Next
260:        context.ExecuteQuery()
270:        If Err.Number = 0 Then
280:            CreateNewSite = True
290:            If SharePointVersionInt > 14 Then
300:                newUrl = newWeb.Url
                Else
320:                newUrl = context.Site.Url & newWeb.ServerRelativeUrl
                End If
            Else
350:            ErrorMessasge = "The site '" & SiteName & "' might have already existed!" & vbCrLf & "Try with another Site Name" & vbCrLf & vbCrLf & "Error:" & Err.Description
360:            Err.Clear()
            End If
        Else
390:        ErrorMessasge = "You don't appear to have adequate permission on the'" & context.Url & "' site to perform this action!" & vbCrLf & "Review your permission options with your administrator (CreateNewSite)"
        End If
410:    bp = Nothing
420:    Exit Function
' Errors outside the Resume Next stretches land here, and the result stays False.
L1:
440:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.CreateNewSite")
450:    Err.Clear()
        Exit Function
    End Function

    ''' <summary>
    ''' Maps a SharePointSiteType value to the web template name passed to WebCreationInformation.
    ''' </summary>
    Private Function GetWebTemplateNameFromEnumType(ByVal SiteType As SharePointSiteType) As String
10:     On Error GoTo L0
20:     Dim strWebTemplateName As String = ""
30:     Select Case SiteType
            Case SharePointSiteType.BlankSite
40:             strWebTemplateName = "STS#1"
            Case SharePointSiteType.TeamSite
60:             strWebTemplateName = "STS#0"
            Case SharePointSiteType.DocumentWorkspace
80:             strWebTemplateName = "STS#2"
            Case SharePointSiteType.BasicMeetingWorkspace
100:            strWebTemplateName = "MPS#0"
            Case SharePointSiteType.BlankMeetingWorkspace
120:            strWebTemplateName = "MPS#1"
            Case SharePointSiteType.DecisionMeetingWorkspace
140:            strWebTemplateName = "MPS#2"
            Case SharePointSiteType.SocialMeetingWorkspace
160:            strWebTemplateName = "MPS#3"
            Case SharePointSiteType.MultipageMeetingWorkspace
180:            strWebTemplateName = "MPS#4"
            Case SharePointSiteType.Blog
200:            strWebTemplateName = "BLOG#0"
            Case SharePointSiteType.GroupWorkSite
220:            strWebTemplateName = "SGS#0"
            ' Any value not named above gets the same template as BlankSite.
            Case Else
240:            strWebTemplateName = "STS#1"
        End Select

260:    Return strWebTemplateName
' On error the function yields Nothing as the template name.
L0:
280:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.GetWebTemplateNameFromEnumType")
290:    Err.Clear()
        Exit Function
    End Function

    ''' <summary>
    ''' Has the same two-request shape as CreateNewSite, checking the ManageLists permission. On
    ''' success ListGUID gets the Id in braced "B" form and DefaultViewUrl gets the list's default
    ''' view URL. On refusal or failure the result is False, from the Nothing assigned at the start,
    ''' and ErrorMessasge is set.
    ''' </summary>
    Public Function CreateNewList(ByVal ListName As String, ByVal Description As String, ByVal template As ListTemplateType, Optional ByRef ListGUID As String = "", Optional ByRef DefaultViewUrl As String = "", Optional ByRef ErrorMessasge As String = "") As Boolean
10:     On Error GoTo L1
20:     CreateNewList = Nothing
30:     Dim bp As New BasePermissions
40:     bp.[Set](PermissionKind.ManageLists)
50:     Dim cr As ClientResult(Of Boolean) = context.Web.DoesUserHavePermissions(bp)
60:     On Error Resume Next
70:     context.ExecuteQuery()
80:     If cr.Value = True Then
            Dim newList As List
100:        Dim newListInfo As New ListCreationInformation
110:        newListInfo.Title = ListName
120:        newListInfo.TemplateType = template
130:        newList = context.Web.Lists.Add(newListInfo)
140:        newList.Description = Description
150:        newList.Update()
160:        context.Load(newList, Function(l) l.Id, Function(l) l.DefaultViewUrl)
170:        On Error Resume Next
180:        context.ExecuteQuery()
190:        If Err.Number = 0 Then
200:            ListGUID = newList.Id.ToString("B")
210:            DefaultViewUrl = newList.DefaultViewUrl
220:            CreateNewList = True
            Else
240:            ErrorMessasge = "The list '" & ListName & "' might have already existed!" & vbCrLf & "Try with another List Name" & vbCrLf & vbCrLf & "Error:" & Err.Description
250:            Err.Clear()
            End If
        Else
280:        ErrorMessasge = "You don't appear to have adequate permission on the'" & context.Url & "' site to perform this action!" & vbCrLf & "Review your permission options with your administrator (CreateNewList)"
        End If
300:    Exit Function
' Errors outside the Resume Next stretches land here, and the result stays False.
L1:
320:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cCSOM.CreateNewList")
330:    Err.Clear()
        Exit Function
    End Function
End Class

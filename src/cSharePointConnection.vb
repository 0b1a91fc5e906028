' Wraps a cCSOM instance for one SharePoint site URL and, optionally, one list, and exposes site,
' list, field, item and user queries through it. Each constructor normalises the URL with
' GetValidServerURL and authenticates once. The result in blnAuthenticated gates every later
' method, which otherwise returns an empty or default result. Several methods call SetSiteURL with
' ServerPath before delegating. List methods identify the list by ListGUID when it is set and by
' ListName otherwise. GetAllLists replaces ServerPath, so later calls work against that URL.
' Errors go to subGlobalErrorHandler, after which functions return Nothing or False.
Imports System.ComponentModel
Imports Microsoft.SharePoint.Client

Public Class cSharePointConnection

    Public ServerPath As String
    Public ListName As String
    ''' <summary>
    ''' When non-empty, this takes precedence over ListName as the list identifier passed to cCSOM.
    ''' </summary>
    Public ListGUID As String
    Private objCSOM As cCSOM
    ''' <summary>
    ''' Set only by the constructors' Authenticate call, so it stays False if construction fails
    ''' before or during that call; every query method checks it before using objCSOM.
    ''' </summary>
    Public blnAuthenticated As Boolean = False

    ''' <summary>
    ''' Creates objCSOM before resolving the URL, so a failure in GetValidServerURL leaves an
    ''' instance in place but blnAuthenticated False.
    ''' </summary>
    Public Sub New(ByVal pServerPath As String)

        On Error GoTo L0

        objCSOM = New cCSOM

        ServerPath = GetValidServerURL(pServerPath)
        blnAuthenticated = objCSOM.Authenticate(ServerPath)

        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.New1")

    End Sub

    ''' <summary>
    ''' Stores the list identifiers before authenticating; pListGUID defaults to empty, so list
    ''' lookups fall back to pListName.
    ''' </summary>
    Public Sub New(ByVal pServerPath As String, ByVal pListName As String, Optional ByVal pListGUID As String = "")

        On Error GoTo L0

        ServerPath = GetValidServerURL(pServerPath)
        ListName = pListName
        ListGUID = pListGUID

        objCSOM = New cCSOM
        blnAuthenticated = objCSOM.Authenticate(ServerPath)


        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.New2")

    End Sub

    ''' <summary>
    ''' The ByRef dictionaries and webGUID are handed straight to cCSOM.GetWebSite for it to fill.
    ''' When not authenticated the function ends without a Return and yields False.
    ''' </summary>
    Public Function GetWebSite(Optional ByRef dicSubSites As Dictionary(Of String, cField) = Nothing, Optional ByRef dicLists As Dictionary(Of String, cField) = Nothing, Optional ByVal blnAddParentSite As Boolean = True, Optional ByRef webGUID As String = "", Optional ByVal intListType As Integer = 0) As Boolean

        On Error GoTo L0

        If blnAuthenticated Then
            objCSOM.SetSiteURL(ServerPath)
            Return objCSOM.GetWebSite(dicSubSites, dicLists, blnAddParentSite, webGUID, intListType)
        End If

        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.GetWebSite")

    End Function

    ''' <summary>
    ''' Returns the lists of strSiteURL keyed by view URL, filtered by template and excluding
    ''' document libraries. It returns an empty dictionary when not authenticated or when the
    ''' collection fetch reports failure, and Nothing if an error is raised.
    ''' </summary>
    Public Function GetAllLists(ByVal strSiteURL As String, Optional intListType As Integer = 0, Optional FilterListName As String = "") As Dictionary(Of String, cField)

        On Error GoTo L0

        Dim dicResults As Dictionary(Of String, cField) = New Dictionary(Of String, cField)
        Dim objLists As ListCollection
        Dim objList As List
        Dim blnAllowedListType As Boolean
        Dim objField As cField
        Dim currentListType As Integer = 0
        Dim blnSuccess = True

        ' Side effect: ServerPath now points at strSiteURL for this call and for all later calls
        ' on this instance.
        ServerPath = strSiteURL

        If blnAuthenticated Then

            objCSOM.SetSiteURL(ServerPath)
            objLists = objCSOM.GetListCollection(blnSuccess, FilterListName)

            If blnSuccess Then
                If objLists IsNot Nothing Then
                    For Each objList In objLists
                        blnAllowedListType = True
                        currentListType = objList.BaseTemplate

                        ' intListType 0 accepts every template; otherwise only a matching
                        ' BaseTemplate passes. For example, intListType 5 keeps a list with
                        ' BaseTemplate 5 and drops one with BaseTemplate 7.
                        If currentListType = intListType And intListType <> 0 Then
                            blnAllowedListType = True
                        Else
                            blnAllowedListType = False
                        End If

                        If intListType = 0 Then
                            blnAllowedListType = True
                        End If

                        ' Applied after the template test, so document libraries are dropped
                        ' whatever intListType is.
                        If objList.BaseType = BaseType.DocumentLibrary Then blnAllowedListType = False

                        If blnAllowedListType Then
                            objField = New cField

                            objField.sName = objList.Title
                            objField.GUID = objList.Id.ToString("B")
                            ' The key is the lowercased site path run through fncClearEndSlash and
                            ' joined to the relative default view URL; when two lists yield the
                            ' same URL, only the first is kept.
                            objField.sURL = fncClearEndSlash(LCase(ServerPath)) & GetListViewURLRelative(objList.DefaultViewUrl)

                            If Not dicResults.ContainsKey(objField.sURL) Then
                                dicResults.Add(objField.sURL, objField)
                            End If

                        End If
                    Next
                End If
            End If

        End If

        Return dicResults

        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.GrabAllLists")

    End Function

    ''' <summary>
    ''' Builds the editable field set of the current list; blnProceed is filled by
    ''' cCSOM.GetListFields for the caller to inspect.
    ''' </summary>
    Public Function GetListFields(ByRef blnProceed As Boolean) As cSharePointFields

        On Error GoTo L0

        Dim objFields As cSharePointFields = New cSharePointFields
        Dim objCollFields As FieldCollection = Nothing
        Dim objField As Field
        Dim objSPField As cSharePointField

        If blnAuthenticated Then
            Dim strListName As String = ""
            If ListGUID <> "" Then
                strListName = ListGUID
            Else
                strListName = ListName
            End If

            objCSOM.SetSiteURL(ServerPath)
            objCollFields = objCSOM.GetListFields(strListName, blnProceed)

            If objCollFields IsNot Nothing Then
                If objCollFields.Count > 0 Then
                    For Each objField In objCollFields
                        objSPField = New cSharePointField

                        ' Copied before filtering, so an object is built for every field even when
                        ' that field is then skipped.
                        objSPField.FromSPField(objField)

                        ' A field must be visible, writable and have a title to be offered.
                        If Not objField.Hidden And Not objField.ReadOnlyField Then
                            If objField.Title <> "" Then

                                'exclude the ContentType field, the Version field and computed or calculated fields
                                If objField.InternalName <> "ContentType" And objField.Title <> "Version" And objField.FieldTypeKind <> FieldType.Computed And objField.FieldTypeKind <> FieldType.Calculated Then
                                    ' Keyed by InternalName; when a name repeats, the first field
                                    ' is kept.
                                    If Not objFields.dicList.ContainsKey(objField.InternalName) Then objFields.dicList.Add(objField.InternalName, objSPField)
                                End If

                            End If
                        End If
                    Next
                End If
            End If


        End If

        objCollFields = Nothing
        objField = Nothing
        objSPField = Nothing

        Return objFields

        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.GrabListFields")

    End Function

    ''' <summary>
    ''' The parameters shadow the ListGUID and ListName fields, so the lookup uses the arguments
    ''' rather than the instance's list; the proceed flag set by cCSOM is discarded.
    ''' </summary>
    Public Function GetListInfo(ByVal ListGUID As String, Optional ByVal ListName As String = "") As List

        On Error GoTo L0

        Dim proceed As Boolean = False
        Dim ListID As String
        If ListGUID <> "" Then
            ListID = ListGUID
        Else
            ListID = ListName
        End If

        If blnAuthenticated Then
            Return objCSOM.GetList(ListID, proceed)
        Else
            Return Nothing
        End If

        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.GrabListInfo")

    End Function

    ''' <summary>
    ''' Returns Nothing when not authenticated; blnProceed is set by cCSOM for the caller.
    ''' </summary>
    Public Function GetListItems(ByVal ViewFields As List(Of String), ByVal strQueryXML As String, ByRef blnProceed As Boolean) As IEnumerable(Of ListItem)

        On Error GoTo L0

        Dim objListItems As IEnumerable(Of ListItem) = Nothing

        If blnAuthenticated Then
            Dim ListID As String
            If ListGUID <> "" Then
                ListID = ListGUID
            Else
                ListID = ListName
            End If

            objListItems = objCSOM.GetListItems(ListID, ViewFields, strQueryXML, blnProceed)
        End If

        Return objListItems

        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.GrabListItems")
    End Function

    ''' <summary>
    ''' Uses the same list selection as GetListItems but returns a List and also passes back
    ''' blnFurtherQueryAction from cCSOM; blnSkipMaxIDCheck is forwarded unchanged.
    ''' </summary>
    Public Function GetListItems2(ByVal ViewFields As List(Of String), ByVal strQueryXML As String, ByRef blnProceed As Boolean, ByRef blnFurtherQueryAction As Boolean, Optional ByVal blnSkipMaxIDCheck As Boolean = False) As List(Of ListItem)

        On Error GoTo L0

        Dim objListItems As List(Of ListItem) = Nothing

        If blnAuthenticated Then
            Dim ListID As String
            If ListGUID <> "" Then
                ListID = ListGUID
            Else
                ListID = ListName
            End If

            objCSOM.SetSiteURL(ServerPath)
            objListItems = objCSOM.GetListItems2(ListID, ViewFields, strQueryXML, blnProceed, blnFurtherQueryAction, blnSkipMaxIDCheck)
        End If

        Return objListItems

        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.GrabListItems2")
    End Function

    ''' <summary>
    ''' Returns Nothing when not authenticated.
    ''' </summary>
    Public Function GetAllSharePointUsers() As IEnumerable(Of ListItem)

        On Error GoTo L0

        If blnAuthenticated Then
            Return objCSOM.GetAllSharePointUsers
        End If

        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.GetAllSharePointUsers")

    End Function

    ''' <summary>
    ''' Uses the same guard as GetAllSharePointUsers but delegates to a different cCSOM member.
    ''' </summary>
    Public Function ImportUsersFromSharePoint() As IEnumerable(Of ListItem)

        On Error GoTo L0

        If blnAuthenticated Then
            Return objCSOM.ImportUsersFromSharePoint
        End If

        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.ImportUsersFromSharePoint")

    End Function

End Class

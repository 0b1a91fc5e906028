' Stand-in for the SharePoint client library (CSOM: Microsoft.SharePoint.Client.Runtime.dll and
' Microsoft.SharePoint.Client.dll), holding only the members the program calls.
' Objects are lazy proxies. Load/LoadQuery queue them (retrieval lambdas are accepted and ignored: every
' property is loaded). ExecuteQuery posts the queue as XML to <context url>/_vti_bin/client.svc/ProcessQuery
' on the SharePoint server stand-in (stubs/SharePointServer) and fills the objects from its answer.
' Wire format: request <Request><Web/|Webs/|Lists/|CurrentUser/|List/|Fields/|Items Index="n" (Id|Title)="list"
' [Paging="…"]><ViewXml>…</ViewXml></Items></Request>; answer <Response ServerVersion="…"><Result Index="n"
' attributes…>child objects…</Result>…</Response>, or <Response><Error TypeName="…">message</Error></Response>.
Imports System.Globalization
Imports System.IO
Imports System.Linq.Expressions
Imports System.Net
Imports System.Text
Imports System.Xml.Linq

Namespace Microsoft.SharePoint.Client

    Friend Module mStandIn
        Friend Function NotSupported(strWhat As String) As NotSupportedException
            Return New NotSupportedException(strWhat & " is not supported by the SharePoint client stand-in (stubs/Microsoft.SharePoint.Client).")
        End Function
    End Module

    Public Enum ClientAuthenticationMode
        [Default] = 0
        FormsAuthentication = 1
    End Enum

    Public Class FormsAuthenticationLoginInfo
        Public Property LoginName As String
        Public Property Password As String
        Public Sub New(loginName As String, password As String)
            Me.LoginName = loginName
            Me.Password = password
        End Sub
    End Class

    Public Class WebRequestExecutor
        Public Property RequestHeaders As WebHeaderCollection
    End Class

    Public Class WebRequestEventArgs
        Inherits EventArgs
        Public ReadOnly Property WebRequestExecutor As WebRequestExecutor
        Friend Sub New(executor As WebRequestExecutor)
            WebRequestExecutor = executor
        End Sub
    End Class

    Public Class ServerException
        Inherits Exception
        Public ReadOnly Property ServerErrorTypeName As String
        Friend Sub New(message As String, typeName As String)
            MyBase.New(message)
            ServerErrorTypeName = typeName
            Source = "Microsoft.SharePoint.Client.Runtime"
        End Sub
    End Class

    Public Class PropertyOrFieldNotInitializedException
        Inherits InvalidOperationException
        Public Sub New()
            MyBase.New("The property or field has not been initialized. It has not been requested or the request has not been executed. It may need to be explicitly requested.")
        End Sub
    End Class

    Public Class ClientContext
        Public ReadOnly Property Url As String
        Public Property Credentials As ICredentials
        Public Property AuthenticationMode As ClientAuthenticationMode
        Public Property FormsAuthenticationLoginInfo As FormsAuthenticationLoginInfo
        Public Event ExecutingWebRequest As EventHandler(Of WebRequestEventArgs)
        Private objWeb As Web
        Private objServerVersion As Version
        Private lstPending As New List(Of ClientObject)

        Public Sub New(webFullUrl As String)
            Url = webFullUrl
        End Sub

        Public ReadOnly Property Web As Web
            Get
                If objWeb Is Nothing Then objWeb = ClientObject.Proxy(Of Web)(Me, New XElement("Web"))
                Return objWeb
            End Get
        End Property

        Public ReadOnly Property Site As Site
            Get
                ' Always throws here, while the real ClientContext.Site returns a Site proxy for
                ' the site collection.
                Throw NotSupported("ClientContext.Site")
            End Get
        End Property

        ''' <summary>Known only after a request has run.</summary>
        Public ReadOnly Property ServerVersion As Version
            Get
                If objServerVersion Is Nothing Then Throw New PropertyOrFieldNotInitializedException()
                Return objServerVersion
            End Get
        End Property

        Public Sub Load(Of T As ClientObject)(clientObject As T, ParamArray retrievals As Expression(Of Func(Of T, Object))())
            If Not lstPending.Contains(clientObject) Then lstPending.Add(clientObject)
        End Sub

        ''' <summary>Takes a collection (or its Include): the collection itself is loaded and returned.</summary>
        Public Function LoadQuery(Of T As ClientObject)(clientObjects As IEnumerable(Of T)) As IEnumerable(Of T)
            Dim objCollection As ClientObject = TryCast(clientObjects, ClientObject)
            ' The real LoadQuery accepts LINQ queries over a collection. Here only the collection
            ' itself or its Include result works, and any other IEnumerable throws.
            If objCollection Is Nothing Then Throw NotSupported("LoadQuery over a LINQ query")
            Load(objCollection)
            Return clientObjects
        End Function

        Public Function CastTo(Of T As ClientObject)(obj As ClientObject) As T
            ' The real CastTo returns the object as the derived client type. Here it always
            ' throws.
            Throw NotSupported("ClientContext.CastTo")
        End Function

        ''' <summary>
        ''' Sends the queued loads in one request. Transport errors are the framework's own WebException
        ''' (a 401 reads "(401) Unauthorized"); a server-side error becomes a ServerException.
        ''' </summary>
        Public Sub ExecuteQuery()
            Dim lstQueued As List(Of ClientObject) = lstPending
            lstPending = New List(Of ClientObject)
            Dim xRequest As New XElement("Request")
            For Each objQueued In lstQueued
                Dim xLoad As New XElement(objQueued.Path)
                xLoad.SetAttributeValue("Index", xRequest.Elements.Count)
                xRequest.Add(xLoad)
            Next
            Dim objRequest As HttpWebRequest = CType(WebRequest.Create(Url.TrimEnd("/"c) & "/_vti_bin/client.svc/ProcessQuery"), HttpWebRequest)
            objRequest.Method = "POST"
            objRequest.ContentType = "text/xml; charset=utf-8"
            ' Every sign-in with a user name travels as Basic; default credentials send the machine's
            ' logged-on user as "Negotiate <base64 user name>", standing for integrated Windows sign-in.
            Dim strUser As String = ""
            Dim strPassword As String = ""
            Dim objNetworkCredential As NetworkCredential = TryCast(Credentials, NetworkCredential)
            If AuthenticationMode = ClientAuthenticationMode.FormsAuthentication AndAlso FormsAuthenticationLoginInfo IsNot Nothing Then
                strUser = FormsAuthenticationLoginInfo.LoginName
                strPassword = FormsAuthenticationLoginInfo.Password
            ElseIf objNetworkCredential IsNot Nothing AndAlso objNetworkCredential.UserName <> "" Then
                strUser = If(objNetworkCredential.Domain <> "", objNetworkCredential.Domain & "\", "") & objNetworkCredential.UserName
                strPassword = objNetworkCredential.Password
            End If
            ' The real library does not build this header itself. It passes Credentials to the
            ' HTTP request, which answers the server's challenge. With forms sign-in it logs in
            ' first and sends the cookie it gets back.
            If strUser <> "" Then objRequest.Headers("Authorization") = "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(strUser & ":" & strPassword))
            If strUser = "" AndAlso Credentials Is CredentialCache.DefaultCredentials Then objRequest.Headers("Authorization") = "Negotiate " & Convert.ToBase64String(Encoding.UTF8.GetBytes(Environment.UserName))
            ' The real WebRequestExecutor also exposes the underlying web request. Here a handler
            ' gets only the headers collection, so edits to headers reach this request but nothing
            ' else can be changed.
            RaiseEvent ExecutingWebRequest(Me, New WebRequestEventArgs(New WebRequestExecutor With {.RequestHeaders = objRequest.Headers}))
            Dim bytBody As Byte() = Encoding.UTF8.GetBytes(xRequest.ToString())
            Dim xResponse As XElement
            Try
                Using objStream As Stream = objRequest.GetRequestStream()
                    objStream.Write(bytBody, 0, bytBody.Length)
                End Using
                Using objResponse As WebResponse = objRequest.GetResponse(), objReader As New StreamReader(objResponse.GetResponseStream())
                    xResponse = XElement.Parse(objReader.ReadToEnd())
                End Using
            Catch ex As WebException When ex.Status = WebExceptionStatus.NameResolutionFailure
                ' Mono words this "Error: NameResolutionFailure"; callers match the .NET Framework wording.
                Throw New WebException("The remote name could not be resolved: '" & objRequest.RequestUri.Host & "'", ex, ex.Status, Nothing) With {.Source = "System"}
            End Try
            If xResponse.@ServerVersion <> "" Then objServerVersion = New Version(xResponse.@ServerVersion)
            Dim xError As XElement = xResponse.Element("Error")
            If xError IsNot Nothing Then Throw New ServerException(xError.Value, xError.@TypeName)
            For Each xResult In xResponse.Elements("Result")
                lstQueued(CInt(xResult.@Index)).Fill(xResult)
            Next
        End Sub
    End Class

    ''' <summary>A proxy: Path tells the server which object it is; the values arrive with Fill.</summary>
    Public MustInherit Class ClientObject
        Friend Context As ClientContext
        Friend Path As XElement
        Private dicValues As Dictionary(Of String, String)

        Friend Shared Function Proxy(Of T As {ClientObject, New})(objContext As ClientContext, xPath As XElement) As T
            Return New T With {.Context = objContext, .Path = xPath}
        End Function

        Friend Overridable Sub Fill(xValues As XElement)
            dicValues = xValues.Attributes.ToDictionary(Function(a) a.Name.LocalName, Function(a) a.Value)
        End Sub

        ''' <summary>A property value; throws as the real library does when it was never loaded.</summary>
        Friend Function PropertyValue(strName As String) As String
            Dim strValue As String = Nothing
            If dicValues Is Nothing OrElse Not dicValues.TryGetValue(strName, strValue) Then Throw New PropertyOrFieldNotInitializedException()
            Return strValue
        End Function

        Friend Function HasValue(strName As String) As Boolean
            Return dicValues IsNot Nothing AndAlso dicValues.ContainsKey(strName)
        End Function

        ''' <summary>A child object's path.</summary>
        Friend Function ChildPath(strName As String) As XElement
            ' The real library lets code go on from an object read out of a collection, for
            ' example to a list's Fields. Here such objects have no path, so any child access
            ' throws.
            If Path Is Nothing Then Throw NotSupported("Navigating from an object read out of a collection")
            Return New XElement(strName, Path.Attributes)
        End Function
    End Class

    Public MustInherit Class ClientObjectCollection(Of T As {ClientObject, New})
        Inherits ClientObject
        Implements IEnumerable(Of T)
        Private lstItems As List(Of T)

        ''' <summary>The path of an object read out of the collection: none, it cannot be navigated further.</summary>
        Friend Overridable Function ItemPath(xItem As XElement) As XElement
            Return Nothing
        End Function

        Friend Overrides Sub Fill(xValues As XElement)
            MyBase.Fill(xValues)
            lstItems = New List(Of T)
            For Each xItem In xValues.Elements
                Dim objItem As T = Proxy(Of T)(Context, ItemPath(xItem))
                objItem.Fill(xItem)
                lstItems.Add(objItem)
            Next
        End Sub

        Private ReadOnly Property Items As List(Of T)
            Get
                If lstItems Is Nothing Then Throw New PropertyOrFieldNotInitializedException()
                Return lstItems
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>Every property is loaded anyway: the collection itself stands for the query.</summary>
        Public Function Include(ParamArray retrievals As Expression(Of Func(Of T, Object))()) As IEnumerable(Of T)
            Return Me
        End Function

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Web
        Inherits ClientObject
        Private objLists As ListCollection
        Private objWebs As WebCollection
        Private objCurrentUser As User

        Public ReadOnly Property Id As Guid
            Get
                Return New Guid(PropertyValue("Id"))
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return PropertyValue("Title")
            End Get
        End Property

        Public ReadOnly Property Url As String
            Get
                Return PropertyValue("Url")
            End Get
        End Property

        Public ReadOnly Property ServerRelativeUrl As String
            Get
                Return PropertyValue("ServerRelativeUrl")
            End Get
        End Property

        Public ReadOnly Property Lists As ListCollection
            Get
                If objLists Is Nothing Then objLists = Proxy(Of ListCollection)(Context, ChildPath("Lists"))
                Return objLists
            End Get
        End Property

        Public ReadOnly Property Webs As WebCollection
            Get
                If objWebs Is Nothing Then objWebs = Proxy(Of WebCollection)(Context, ChildPath("Webs"))
                Return objWebs
            End Get
        End Property

        Public ReadOnly Property CurrentUser As User
            Get
                If objCurrentUser Is Nothing Then objCurrentUser = Proxy(Of User)(Context, ChildPath("CurrentUser"))
                Return objCurrentUser
            End Get
        End Property

        Public ReadOnly Property SiteUserInfoList As List
            Get
                ' Always throws, while the real property returns the hidden user information list.
                Throw NotSupported("Web.SiteUserInfoList")
            End Get
        End Property

        Public Function DoesUserHavePermissions(permissionMask As BasePermissions) As ClientResult(Of Boolean)
            ' Always throws. The real method returns a ClientResult that is filled when
            ' ExecuteQuery runs.
            Throw NotSupported("Web.DoesUserHavePermissions")
        End Function
    End Class

    Public Class WebCollection
        Inherits ClientObjectCollection(Of Web)
        Public Function Add(parameters As WebCreationInformation) As Web
            Throw NotSupported("WebCollection.Add")
        End Function
    End Class

    Public Class Site
        Inherits ClientObject
        Public ReadOnly Property Url As String
            Get
                Return PropertyValue("Url")
            End Get
        End Property
    End Class

    Public Class User
        Inherits ClientObject
        Public ReadOnly Property Id As Integer
            Get
                Return CInt(PropertyValue("Id"))
            End Get
        End Property
        Public ReadOnly Property LoginName As String
            Get
                Return PropertyValue("LoginName")
            End Get
        End Property
        Public ReadOnly Property Email As String
            Get
                Return PropertyValue("Email")
            End Get
        End Property
        Public ReadOnly Property Title As String
            Get
                Return PropertyValue("Title")
            End Get
        End Property
    End Class

    Public Class ListCollection
        Inherits ClientObjectCollection(Of List)
        Friend Overrides Function ItemPath(xItem As XElement) As XElement
            Return New XElement("List", New XAttribute("Id", xItem.@Id))
        End Function
        Public Function GetById(id As Guid) As List
            Return Proxy(Of List)(Context, New XElement("List", New XAttribute("Id", id)))
        End Function
        Public Function GetByTitle(title As String) As List
            Return Proxy(Of List)(Context, New XElement("List", New XAttribute("Title", title)))
        End Function
        Public Function Add(parameters As ListCreationInformation) As List
            Throw NotSupported("ListCollection.Add")
        End Function
    End Class

    Public Class List
        Inherits ClientObject
        Private objFields As FieldCollection

        Public ReadOnly Property Id As Guid
            Get
                Return New Guid(PropertyValue("Id"))
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return PropertyValue("Title")
            End Get
        End Property

        Public ReadOnly Property ItemCount As Integer
            Get
                Return CInt(PropertyValue("ItemCount"))
            End Get
        End Property

        Public ReadOnly Property BaseTemplate As Integer
            Get
                Return CInt(PropertyValue("BaseTemplate"))
            End Get
        End Property

        Public ReadOnly Property BaseType As BaseType
            Get
                Return CType([Enum].Parse(GetType(BaseType), PropertyValue("BaseType")), BaseType)
            End Get
        End Property

        Public ReadOnly Property DefaultViewUrl As String
            Get
                Return PropertyValue("DefaultViewUrl")
            End Get
        End Property

        ''' <summary>
        ''' Unlike the other properties, this is a plain stored value. ExecuteQuery never fills it,
        ''' and reading it before it is set gives Nothing rather than the exception the real library
        ''' throws for an unloaded property.
        ''' </summary>
        Public Property Description As String

        Public ReadOnly Property Fields As FieldCollection
            Get
                If objFields Is Nothing Then objFields = Proxy(Of FieldCollection)(Context, ChildPath("Fields"))
                Return objFields
            End Get
        End Property

        ''' <summary>The query (ViewXml and position) is taken as it stands now.</summary>
        Public Function GetItems(query As CamlQuery) As ListItemCollection
            Dim xPath As XElement = ChildPath("Items")
            If query.ListItemCollectionPosition IsNot Nothing Then xPath.SetAttributeValue("Paging", query.ListItemCollectionPosition.PagingInfo)
            xPath.Add(New XElement("ViewXml", query.ViewXml))
            Return Proxy(Of ListItemCollection)(Context, xPath)
        End Function

        Public Function GetItemById(id As Integer) As ListItem
            ' Always throws. The real method returns a proxy for the item with that id.
            Throw NotSupported("List.GetItemById")
        End Function

        Public Sub Update()
            ' Always throws, so changes to a list, such as Description, cannot be sent to the
            ' server.
            Throw NotSupported("List.Update")
        End Sub
    End Class

    Public Class FieldCollection
        Inherits ClientObjectCollection(Of Field)
        Public Function GetByInternalNameOrTitle(strName As String) As Field
            ' Always throws. The real method returns a proxy for the named field.
            Throw NotSupported("FieldCollection.GetByInternalNameOrTitle")
        End Function
        Public Function AddFieldAsXml(schemaXml As String, addToDefaultView As Boolean, options As AddFieldOptions) As Field
            Throw NotSupported("FieldCollection.AddFieldAsXml")
        End Function
    End Class

    Public Class Field
        Inherits ClientObject
        Public ReadOnly Property Id As Guid
            Get
                Return New Guid(PropertyValue("Id"))
            End Get
        End Property
        Public ReadOnly Property Title As String
            Get
                Return PropertyValue("Title")
            End Get
        End Property
        Public ReadOnly Property InternalName As String
            Get
                Return PropertyValue("InternalName")
            End Get
        End Property
        Public Property FieldTypeKind As FieldType
            Get
                Return CType([Enum].Parse(GetType(FieldType), PropertyValue("FieldTypeKind"), True), FieldType)
            End Get
            Set(value As FieldType)
                ' Setting always throws here, while the real FieldTypeKind can be changed and sent
                ' with Update.
                Throw NotSupported("Changing Field.FieldTypeKind")
            End Set
        End Property
        Public ReadOnly Property Hidden As Boolean
            Get
                Return CBool(PropertyValue("Hidden"))
            End Get
        End Property
        Public ReadOnly Property ReadOnlyField As Boolean
            Get
                Return CBool(PropertyValue("ReadOnlyField"))
            End Get
        End Property
        Public ReadOnly Property Sealed As Boolean
            Get
                Return CBool(PropertyValue("Sealed"))
            End Get
        End Property
        ''' <summary>
        ''' Write-only here, and setting it always throws. The real SchemaXml can be both read and
        ''' written.
        ''' </summary>
        Public WriteOnly Property SchemaXml As String
            Set(value As String)
                Throw NotSupported("Changing Field.SchemaXml")
            End Set
        End Property
        Public Sub Update()
            Throw NotSupported("Field.Update")
        End Sub
    End Class

    Public Class FieldChoice
        Inherits Field
        ''' <summary>
        ''' These are plain stored values that ExecuteQuery never fills. FieldCollection also only
        ''' ever creates base Field objects, so no loaded field is of this type.
        ''' </summary>
        Public Property FillInChoice As Boolean
        Public Property EditFormat As ChoiceFormatType
        Public Property Required As Boolean
        Public Property Choices As String()
    End Class

    Public Class FieldLookup
        Inherits Field
        Public Property AllowMultipleValues As Boolean
    End Class

    Public Class FieldUser
        Inherits FieldLookup
    End Class

    Public Class ListItemCollection
        Inherits ClientObjectCollection(Of ListItem)
        ''' <summary>Nothing after the last page.</summary>
        Public ReadOnly Property ListItemCollectionPosition As ListItemCollectionPosition
            Get
                If Not HasValue("Index") Then Throw New PropertyOrFieldNotInitializedException()
                If Not HasValue("Paging") Then Return Nothing
                Return New ListItemCollectionPosition With {.PagingInfo = PropertyValue("Paging")}
            End Get
        End Property
    End Class

    Public Class ListItem
        Inherits ClientObject
        Private dicFieldValues As Dictionary(Of String, Object)

        ''' <summary>
        ''' Values by internal name: Integer (Counter/Integer), Double (Number/Currency), Date, Boolean,
        ''' FieldLookupValue, FieldUserValue, FieldUrlValue, String() (MultiChoice), else String; Nothing when empty.
        ''' </summary>
        Public ReadOnly Property FieldValues As Dictionary(Of String, Object)
            Get
                If dicFieldValues Is Nothing Then Throw New PropertyOrFieldNotInitializedException()
                Return dicFieldValues
            End Get
        End Property

        Default Public ReadOnly Property Item(fieldName As String) As Object
            Get
                If Not FieldValues.ContainsKey(fieldName) Then Throw New PropertyOrFieldNotInitializedException()
                Return FieldValues(fieldName)
            End Get
        End Property

        Public Sub DeleteObject()
            Throw NotSupported("ListItem.DeleteObject")
        End Sub

        Friend Overrides Sub Fill(xValues As XElement)
            dicFieldValues = New Dictionary(Of String, Object)
            For Each xValue In xValues.Elements("V")
                dicFieldValues(xValue.@N) = ParseValue(xValue.@T, xValue.Value)
            Next
        End Sub

        ''' <summary>Reads a value as the site file writes it: "id;#text", ";#a;#b;#", "url, description".</summary>
        Private Shared Function ParseValue(strType As String, strRaw As String) As Object
            If strType Is Nothing Then Return Nothing
            Dim strParts As String() = strRaw.Split({";#"}, StringSplitOptions.None)
            Dim intComma As Integer = strRaw.IndexOf(", ")
            Select Case strType
                Case "i"
                    Return Integer.Parse(strRaw, CultureInfo.InvariantCulture)
                Case "d"
                    Return Double.Parse(strRaw, CultureInfo.InvariantCulture)
                Case "t"
                    Return Date.Parse(strRaw, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
                Case "b"
                    Return strRaw = "1" OrElse String.Equals(strRaw, "true", StringComparison.OrdinalIgnoreCase)
                Case "l"
                    ' For "id;#text" only the last part is kept, so "3;#Alpha" gives LookupValue
                    ' "Alpha". This FieldLookupValue has no LookupId, unlike the real class, which
                    ' carries the id.
                    Return New FieldLookupValue With {.LookupValue = strParts(strParts.Length - 1)}
                Case "u"
                    Return New FieldUserValue With {.LookupValue = strParts(strParts.Length - 1)}
                Case "a"
                    If intComma < 0 Then Return New FieldUrlValue With {.Url = strRaw, .Description = strRaw}
                    Return New FieldUrlValue With {.Url = strRaw.Substring(0, intComma), .Description = strRaw.Substring(intComma + 2)}
                Case "m"
                    ' ";#a;#b;#" splits to the two-element array {"a", "b"}, because empty entries
                    ' are dropped.
                    Return strRaw.Split({";#"}, StringSplitOptions.RemoveEmptyEntries)
            End Select
            Return strRaw
        End Function
    End Class

    Public Class FieldLookupValue
        Public Property LookupValue As String
    End Class

    Public Class FieldUserValue
        Inherits FieldLookupValue
    End Class

    Public Class FieldUrlValue
        Public Property Url As String
        Public Property Description As String
    End Class

    Public Class ListItemCollectionPosition
        Public Property PagingInfo As String
    End Class

    Public Class CamlQuery
        Public Property ViewXml As String
        Public Property DatesInUtc As Boolean
        Public Property ListItemCollectionPosition As ListItemCollectionPosition
    End Class

    Public Class ClientResult(Of T)
        Public ReadOnly Property Value As T
    End Class

    Public Class BasePermissions
        Public Sub [Set](perm As PermissionKind)
            ' Always throws, so no permission mask can be built for DoesUserHavePermissions.
            Throw NotSupported("BasePermissions.Set")
        End Sub
    End Class

    Public Class WebCreationInformation
        Public Property Url As String
        Public Property Title As String
        Public Property Description As String
        Public Property WebTemplate As String
        Public Property Language As Integer
        Public Property UseSamePermissionsAsParentSite As Boolean
    End Class

    Public Class ListCreationInformation
        Public Property Title As String
        Public Property TemplateType As Integer
    End Class

    Public Enum FieldType
        Invalid = 0
        [Integer] = 1
        Text = 2
        Note = 3
        DateTime = 4
        Counter = 5
        Choice = 6
        Lookup = 7
        [Boolean] = 8
        Number = 9
        Currency = 10
        URL = 11
        Computed = 12
        Threading = 13
        Guid = 14
        MultiChoice = 15
        GridChoice = 16
        Calculated = 17
        File = 18
        Attachments = 19
        User = 20
        Recurrence = 21
        CrossProjectLink = 22
        ModStat = 23
        [Error] = 24
        ContentTypeId = 25
        PageSeparator = 26
        ThreadIndex = 27
        WorkflowStatus = 28
        AllDayEvent = 29
        WorkflowEventType = 30
        Geolocation = 31
        OutcomeChoice = 32
        MaxItems = 33
    End Enum

    Public Enum BaseType
        GenericList = 0
        DocumentLibrary = 1
    End Enum

    Public Enum ListTemplateType
        GenericList = 100
        Announcements = 104
        Contacts = 105
        Events = 106
        Tasks = 107
        IssueTracking = 1100
    End Enum

    Public Enum ChoiceFormatType
        Dropdown = 0
        RadioButtons = 1
    End Enum

    Public Enum AddFieldOptions
        AddFieldInternalNameHint = 8
    End Enum

    Public Enum PermissionKind
        ManageLists = 12
        ManageSubwebs = 24
    End Enum

End Namespace

Namespace Microsoft.SharePoint.Client.Utilities

    Public Class PrincipalInfo
    End Class

    Public Enum PrincipalType
        User = 1
    End Enum

    Public Enum PrincipalSource
        All = 15
    End Enum

    Public Class Utility
        Public Shared Function ResolvePrincipal(context As ClientContext, web As Web, input As String, scopes As PrincipalType, sources As PrincipalSource, usersContainer As Object, inputIsEmailOnly As Boolean) As ClientResult(Of PrincipalInfo)
            ' Always throws. The real method returns a ClientResult holding the resolved principal
            ' once ExecuteQuery runs.
            Throw NotSupported("Utility.ResolvePrincipal")
        End Function
    End Class

End Namespace

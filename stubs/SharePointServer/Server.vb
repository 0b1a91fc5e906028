' Stand-in for a SharePoint server (the client.svc endpoint the client library stand-in talks to) and for the
' Microsoft 365 sign-in service. Usage: SharePointServer.exe <site file> <prefix such as http://localhost:8089/>
' The site file format is described at the top of SampleSite.xml.
' Endpoints:
'   POST <prefix>_token  form field login=<login> (a password field is ignored: Microsoft 365 mode asks none)
'        -> 200 text/plain token to send as "Authorization: Bearer <token>", 401 for an unknown login.
'   POST <web url>/_vti_bin/client.svc/ProcessQuery  (request/answer format: see stubs/Microsoft.SharePoint.Client)
'        needs "Authorization: Basic user:password" (a "domain\" part is ignored), "Bearer <issued token>" or
'        "Negotiate <base64 machine user>" (integrated Windows sign-in: taken as the user marked Windows="TRUE"),
'        else 401 with WWW-Authenticate: Basic realm="SharePoint". The web is the longest matching web URL.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml.Linq

Module mSharePointServer
    Private xSite As XElement
    Private dicTokens As New Dictionary(Of String, XElement)

    Sub Main(args As String())
        xSite = XElement.Load(args(0))
        Dim strBasePath As String = New Uri(args(1)).AbsolutePath.TrimEnd("/"c)
        For Each xWeb In xSite.Descendants("Web")
            xWeb.SetAttributeValue("Path", If(xWeb.Parent.Name = "Web", xWeb.Parent.@Path, strBasePath) & If(xWeb.@Url = "", "", "/" & xWeb.@Url))
            For Each xList In xWeb.Elements("List")
                GenerateItems(xList)
            Next
        Next
        Dim objListener As New HttpListener
        objListener.Prefixes.Add(args(1))
        objListener.Start()
        Console.WriteLine("SharePoint stand-in listening on " & args(1))
        Do
            Dim objContext As HttpListenerContext = objListener.GetContext()
            Try
                Answer(objContext)
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                objContext.Response.Abort()
            End Try
        Loop
    End Sub

    ''' <summary>Gives every item an ID and adds items up to the list's Count with made-up values.</summary>
    Private Sub GenerateItems(xList As XElement)
        Dim intId As Integer = 0
        For Each xItem In xList.Elements("Item")
            If xItem.@ID = "" Then xItem.SetAttributeValue("ID", intId + 1)
            intId = Math.Max(intId, CInt(xItem.@ID))
        Next
        For intId = intId + 1 To CInt(If(xList.@Count, "0"))
            Dim xItem As New XElement("Item", New XAttribute("ID", intId))
            For Each xField In xList.Elements("Field")
                Select Case xField.@Type
                    Case "Text", "Note"
                        xItem.SetAttributeValue(xField.@Name, xField.@Name & " " & intId)
                    Case "Integer", "Number"
                        xItem.SetAttributeValue(xField.@Name, intId)
                    Case "Currency"
                        xItem.SetAttributeValue(xField.@Name, (intId * 1.25).ToString(CultureInfo.InvariantCulture))
                    Case "DateTime"
                        xItem.SetAttributeValue(xField.@Name, New Date(2024, 1, 1).AddHours(intId).ToString("s"))
                    Case "Boolean"
                        xItem.SetAttributeValue(xField.@Name, intId Mod 2)
                    Case "Choice"
                        Dim strChoices As String() = If(xField.@Choices, "").Split(";"c)
                        xItem.SetAttributeValue(xField.@Name, strChoices(intId Mod strChoices.Length))
                End Select
            Next
            xList.Add(xItem)
        Next
    End Sub

    Private Sub Answer(objContext As HttpListenerContext)
        Dim objRequest As HttpListenerRequest = objContext.Request
        Dim strPath As String = Uri.UnescapeDataString(objRequest.Url.AbsolutePath)
        Dim strBody As String = New StreamReader(objRequest.InputStream, Encoding.UTF8).ReadToEnd()
        Dim xUser As XElement
        If strPath.EndsWith("/_token") Then
            xUser = FindUser(ReadForm(strBody, "login"))
            If xUser Is Nothing Then
                Send(objContext, 401, "unknown login", "text/plain")
            Else
                Dim strToken As String = Guid.NewGuid().ToString("N")
                ' Issued tokens stay valid for the life of the process and are never removed,
                ' unlike Microsoft 365 access tokens, which expire.
                dicTokens(strToken) = xUser
                Send(objContext, 200, strToken, "text/plain")
            End If
            Return
        End If
        xUser = Authenticate(objRequest.Headers("Authorization"))
        If xUser Is Nothing Then
            objContext.Response.AddHeader("WWW-Authenticate", "Basic realm=""SharePoint""")
            Send(objContext, 401, "401 UNAUTHORIZED", "text/plain")
            Return
        End If
        Dim intService As Integer = strPath.IndexOf("/_vti_bin/client.svc", StringComparison.OrdinalIgnoreCase)
        Dim strWebPath As String = If(intService < 0, strPath, strPath.Substring(0, intService)).TrimEnd("/"c) & "/"
        Dim xWeb As XElement = xSite.Descendants("Web").Where(Function(w) strWebPath.StartsWith(w.@Path & "/", StringComparison.OrdinalIgnoreCase)).OrderBy(Function(w) w.@Path.Length).LastOrDefault()
        If intService < 0 OrElse xWeb Is Nothing OrElse objRequest.HttpMethod <> "POST" Then
            Send(objContext, 404, "404 NOT FOUND", "text/plain")
            Return
        End If
        Send(objContext, 200, Process(XElement.Parse(strBody), xWeb, objRequest.Url.GetLeftPart(UriPartial.Authority), xUser).ToString(), "text/xml")
    End Sub

    Private Sub Send(objContext As HttpListenerContext, intStatus As Integer, strText As String, strType As String)
        Dim bytBody As Byte() = Encoding.UTF8.GetBytes(strText)
        objContext.Response.StatusCode = intStatus
        objContext.Response.ContentType = strType & "; charset=utf-8"
        objContext.Response.ContentLength64 = bytBody.Length
        objContext.Response.OutputStream.Write(bytBody, 0, bytBody.Length)
        objContext.Response.Close()
        Console.WriteLine(objContext.Request.HttpMethod & " " & objContext.Request.Url.AbsolutePath & " " & intStatus)
    End Sub

    Private Function ReadForm(strBody As String, strName As String) As String
        For Each strPair In strBody.Split("&"c)
            Dim strParts As String() = strPair.Split("="c)
            If strParts.Length = 2 AndAlso strParts(0) = strName Then Return Uri.UnescapeDataString(strParts(1).Replace("+", " "))
        Next
        Return ""
    End Function

    ''' <summary>A user by login; a "domain\" or "domain/" part is ignored.</summary>
    Private Function FindUser(strLogin As String) As XElement
        strLogin = strLogin.Substring(strLogin.LastIndexOfAny({"\"c, "/"c}) + 1)
        Return xSite.Elements("User").FirstOrDefault(Function(u) String.Equals(u.@Login, strLogin, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Function Authenticate(strHeader As String) As XElement
        Dim xUser As XElement = Nothing
        If strHeader Is Nothing Then Return Nothing
        If strHeader.StartsWith("Bearer ", StringComparison.OrdinalIgnoreCase) Then
            dicTokens.TryGetValue(strHeader.Substring(7).Trim(), xUser)
        ElseIf strHeader.StartsWith("Negotiate ", StringComparison.OrdinalIgnoreCase) Then
            ' The text after Negotiate is never read: whatever it holds, the first user with
            ' Windows="TRUE" is signed in at once, where real integrated Windows sign-in checks
            ' the Kerberos or NTLM token and may need a challenge round-trip.
            xUser = xSite.Elements("User").FirstOrDefault(Function(u) IsTrue(u.@Windows))
        ElseIf strHeader.StartsWith("Basic ", StringComparison.OrdinalIgnoreCase) Then
            Dim strPair As String = Encoding.UTF8.GetString(Convert.FromBase64String(strHeader.Substring(6).Trim()))
            Dim intColon As Integer = strPair.IndexOf(":"c)
            If intColon > 0 Then xUser = FindUser(strPair.Substring(0, intColon))
            If xUser IsNot Nothing AndAlso xUser.@Password <> strPair.Substring(intColon + 1) Then xUser = Nothing
        End If
        Return xUser
    End Function

    ''' <summary>Answers each load of the request in order; the first error answers the whole request.</summary>
    Private Function Process(xRequest As XElement, xWeb As XElement, strAuthority As String, xUser As XElement) As XElement
        Dim strWebUrl As String = strAuthority & xWeb.@Path
        ' ServerVersion is a fixed value, where a real SharePoint server reports its own build.
        Dim xResponse As New XElement("Response", New XAttribute("ServerVersion", "16.0.0.0"))
        For Each xLoad In xRequest.Elements
            Dim xResult As New XElement("Result", New XAttribute("Index", xLoad.@Index))
            Select Case xLoad.Name.LocalName
                Case "Web"
                    xResult.Add(WebValues(xWeb, strWebUrl))
                Case "Webs"
                    xResult.Add(xWeb.Elements("Web").Select(Function(w) New XElement("Web", WebValues(w, strAuthority & w.@Path))))
                Case "Lists"
                    xResult.Add(xWeb.Elements("List").Select(Function(l) New XElement("List", ListValues(l, xWeb))))
                Case "CurrentUser"
                    xResult.Add(New XAttribute("Id", xUser.@Id), New XAttribute("LoginName", xUser.@Login), New XAttribute("Email", If(xUser.@Email, "")), New XAttribute("Title", xUser.@Title))
                Case Else
                    Dim xList As XElement = xWeb.Elements("List").FirstOrDefault(Function(l) If(xLoad.@Id IsNot Nothing, New Guid(l.@Id) = New Guid(xLoad.@Id), String.Equals(l.@Title, xLoad.@Title, StringComparison.OrdinalIgnoreCase)))
                    If xList Is Nothing Then
                        Return ErrorResponse("System.ArgumentException", "List '" & If(xLoad.@Title, xLoad.@Id) & "' does not exist at site with URL '" & strWebUrl & "'.")
                    End If
                    Select Case xLoad.Name.LocalName
                        Case "List"
                            xResult.Add(ListValues(xList, xWeb))
                        Case "Fields"
                            xResult.Add(xList.Elements("Field").Select(Function(f) New XElement("Field", FieldValues(f, xList))))
                        Case "Items"
                            Try
                                AddItems(xResult, xList, xLoad)
                            Catch ex As Exception
                                Return ErrorResponse("Microsoft.SharePoint.SPException", "Cannot complete this action. " & ex.Message)
                            End Try
                    End Select
            End Select
            xResponse.Add(xResult)
        Next
        Return xResponse
    End Function

    Private Function ErrorResponse(strTypeName As String, strMessage As String) As XElement
        Return New XElement("Response", New XElement("Error", New XAttribute("TypeName", strTypeName), strMessage))
    End Function

    Private Function WebValues(xWeb As XElement, strWebUrl As String) As Object
        Return {New XAttribute("Id", xWeb.@Id), New XAttribute("Title", xWeb.@Title), New XAttribute("Url", strWebUrl), New XAttribute("ServerRelativeUrl", If(xWeb.@Path = "", "/", xWeb.@Path))}
    End Function

    Private Function ListValues(xList As XElement, xWeb As XElement) As Object
        Dim strFolder As String = If(xList.@Url, xList.@Title.Replace(" ", ""))
        Dim blnLibrary As Boolean = xList.@BaseType = "1"
        Return {New XAttribute("Id", xList.@Id), New XAttribute("Title", xList.@Title), New XAttribute("ItemCount", xList.Elements("Item").Count),
                New XAttribute("BaseTemplate", xList.@Template), New XAttribute("BaseType", If(xList.@BaseType, "0")),
                New XAttribute("DefaultViewUrl", xWeb.@Path & If(blnLibrary, "/" & strFolder & "/Forms/AllItems.aspx", "/Lists/" & strFolder & "/AllItems.aspx"))}
    End Function

    ''' <summary>A field's values; a missing Id is made from the list's Id and the field's name.</summary>
    Private Function FieldValues(xField As XElement, xList As XElement) As Object
        Dim strId As String = If(xField.@Id, New Guid(MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(xList.@Id & xField.@Name))).ToString())
        Return {New XAttribute("Id", strId), New XAttribute("Title", If(xField.@Title, xField.@Name)), New XAttribute("InternalName", xField.@Name),
                New XAttribute("FieldTypeKind", xField.@Type), New XAttribute("Hidden", IsTrue(xField.@Hidden)),
                New XAttribute("ReadOnlyField", IsTrue(xField.@ReadOnly)), New XAttribute("Sealed", IsTrue(xField.@Sealed))}
    End Function

    Private Function IsTrue(strValue As String) As Boolean
        Return String.Equals(strValue, "TRUE", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' The items the CAML ViewXml selects: Where (see Test), ViewFields (ID always included; none = all fields),
    ''' OrderBy ID, RowLimit and paging. The position is "Paged=TRUE&amp;p_ID=&lt;last ID of the page&gt;".
    ''' </summary>
    Private Sub AddItems(xResult As XElement, xList As XElement, xLoad As XElement)
        Dim strViewXml As String = xLoad.Element("ViewXml").Value
        Dim xView As XElement = If(strViewXml.Trim() = "", New XElement("View"), XElement.Parse(strViewXml))
        Dim dicFields As Dictionary(Of String, XElement) = xList.Elements("Field").ToDictionary(Function(f) f.@Name, StringComparer.OrdinalIgnoreCase)
        Dim xWhere As XElement = xView.Descendants("Where").Elements.FirstOrDefault()
        Dim xOrder As XElement = xView.Descendants("OrderBy").Elements("FieldRef").FirstOrDefault()
        ' Only the first OrderBy FieldRef's Ascending flag is read and items are always ordered by
        ' ID, whatever field it names; SharePoint sorts by the named field.
        Dim blnDescending As Boolean = xOrder IsNot Nothing AndAlso String.Equals(xOrder.@Ascending, "FALSE", StringComparison.OrdinalIgnoreCase)
        Dim intLastId As Integer = If(blnDescending, Integer.MaxValue, 0)
        If xLoad.@Paging <> "" Then intLastId = CInt(xLoad.@Paging.Substring(xLoad.@Paging.IndexOf("p_ID=") + 5))
        Dim lstItems As List(Of XElement) = xList.Elements("Item").Where(Function(i) If(blnDescending, CInt(i.@ID) < intLastId, CInt(i.@ID) > intLastId) AndAlso (xWhere Is Nothing OrElse Test(xWhere, i, dicFields))).OrderBy(Function(i) CInt(i.@ID)).ToList()
        If blnDescending Then lstItems.Reverse()
        Dim strRowLimit As String = xView.Descendants("RowLimit").Select(Function(r) r.Value).FirstOrDefault()
        If strRowLimit <> "" AndAlso lstItems.Count > CInt(strRowLimit) Then
            lstItems = lstItems.Take(CInt(strRowLimit)).ToList()
            xResult.SetAttributeValue("Paging", "Paged=TRUE&p_ID=" & lstItems.Last().@ID)
        End If
        Dim lstNames As List(Of String) = xView.Descendants("ViewFields").Elements("FieldRef").Select(Function(f) f.@Name).Where(Function(n) dicFields.ContainsKey(n)).ToList()
        If lstNames.Count = 0 Then
            lstNames = dicFields.Keys.ToList()
        ElseIf Not lstNames.Contains("ID") AndAlso dicFields.ContainsKey("ID") Then
            lstNames.Add("ID")
        End If
        For Each xItem In lstItems
            xResult.Add(New XElement("Item", lstNames.Select(Function(n) ItemValue(dicFields(n), xItem.Attribute(dicFields(n).@Name)?.Value))))
        Next
    End Sub

    ''' <summary>One value as &lt;V N="name" T="type letter"&gt;raw text&lt;/V&gt;; no T when empty.</summary>
    Private Function ItemValue(xField As XElement, strRaw As String) As XElement
        Dim xValue As New XElement("V", New XAttribute("N", xField.@Name))
        If strRaw Is Nothing OrElse strRaw = "" Then Return xValue
        Dim strLetter As String = "s"
        Select Case xField.@Type
            Case "Counter", "Integer" : strLetter = "i"
            Case "Number", "Currency" : strLetter = "d"
            Case "DateTime" : strLetter = "t"
            Case "Boolean", "Attachments", "AllDayEvent" : strLetter = "b"
            Case "Lookup" : strLetter = "l"
            Case "URL" : strLetter = "a"
            Case "MultiChoice" : strLetter = "m"
            Case "User" : strLetter = "u"
        End Select
        xValue.Add(New XAttribute("T", strLetter), strRaw)
        Return xValue
    End Function

    ''' <summary>
    ''' A CAML condition: only Gt (the program sends &lt;Gt&gt; on ID), comparing the field's value with the
    ''' Value as integers. An item without a value does not match.
    ''' </summary>
    Private Function Test(xCondition As XElement, xItem As XElement, dicFields As Dictionary(Of String, XElement)) As Boolean
        ' Every other CAML comparison or logical element, such as Eq, Lt, And and Or, throws here
        ' and so becomes an SPException error answer, though SharePoint supports them.
        If xCondition.Name.LocalName <> "Gt" Then Throw New NotSupportedException("CAML element " & xCondition.Name.LocalName & " is not supported by the SharePoint server stand-in.")
        Dim xField As XElement = Nothing
        dicFields.TryGetValue(xCondition.Element("FieldRef").@Name, xField)
        Dim strValue As String = If(xField Is Nothing, Nothing, xItem.Attribute(xField.@Name)?.Value)
        Return strValue IsNot Nothing AndAlso CInt(strValue) > CInt(xCondition.Element("Value").Value)
    End Function
End Module

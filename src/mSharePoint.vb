' Shared helpers and global state for working with SharePoint through the client object model.
' They turn field names, values, dates and comparison operators into CAML and field-schema XML
' strings, map between the program's type names and FieldType, and clean file and field names.
' They also classify CSOM errors and keep per-site sign-in settings in the registry.
' ReadCredential fills the credential globals (UserName, Password, Domain and both mode values)
' and SaveCredential writes them back, both keyed by the root site of a URL. The query builders
' stack: both getQueryXMLLogicalOperator variants take their tags from the two
' GetLogicalOperationSymbol functions, and the date variant formats its value through
' GetSharePointDateCAML, which falls back to GetSharePointDateFormatFromString. Many functions
' send errors to subGlobalErrorHandler and then run off their end, returning whatever had been
' assigned so far.
Imports Microsoft.SharePoint.Client
Imports System.Text.RegularExpressions
Imports System.Security

Public Module mSharePoint

    Public Const CONST_NEW_FIELD As String = "[NEW LIST FIELD]"
    ''' <summary>
    ''' Operator name that GetLogicalOperationSymbolOpening and GetLogicalOperationSymbolClosing
    ''' turn into the Contains tags; the other operators are passed as literal symbols such as
    ''' "&lt;=".
    ''' </summary>
    Public Const CONST_CONTAINS As String = "Contains"
    Private Const SHAREPOINT_FILE_SIZE_LIMIT_LENGTH As Integer = 128
    ''' <summary>
    ''' Sign-in globals shared by ReadCredential and SaveCredential. Password holds plain text while
    ''' in memory and is protected only when SaveCredential writes it.
    ''' </summary>
    Public UserName As String
    Public Password As String
    Public AuthenticationMode As SPAuthenticationMode
    Public PreviousAuthenticationMode As SPAuthenticationMode
    Public CurrentUserID As String = ""
    Public CurrrentUserDisplayName As String = ""
    Public CurrentUserLoginName As String = ""
    Public CurrentUserEmailAddress As String = ""
    ''' <summary>
    ''' Names under which the current user's details are kept. The stored names are these strings as
    ''' they stand, which differ from the variable names (for example CurrentUserEmailRegName holds
    ''' "CurrentUserEmailRegName", not "CurrentUserEmail").
    ''' </summary>
    Public CurrentUserIDRegName As String = "CurrentUserID"
    Public CurrentUserLoginNameRegName As String = "CurrentUserLoginName"
    Public CurrentUserEmailRegName As String = "CurrentUserEmailRegName"
    Public CurrentUserDisplayNameRegName As String = "CurrentUserDisplayRegName"

    'VARIABLES
    Public Domain As String = ""
    ''' <summary>
    ''' Kept as an Integer, not as SPAuthenticationMode. ReadCredential passes the current value as
    ''' its own default, so a site with nothing stored keeps the last choice made anywhere.
    ''' </summary>
    Public LastChosenAuthenticationMode As Integer = 0
    Public RememberCredential As Boolean = False
    Public Cancelled As Boolean = False
    Public blnNotEnoughCredential As Boolean = False
    Public strActualInnerListName As String = ""
    ''' <summary>
    ''' Starts at 0, which matches none of the enCreateListType members because they all start at
    ''' 100.
    ''' </summary>
    Public intListType As enCreateListType = 0
    Public blnDisconnectedNetworkMessageDisplayed As Boolean = False
    ''' <summary>
    ''' The main window's connections: objSharePointNavigation builds the tree, objSharePointList
    ''' reads the chosen list.
    ''' </summary>
    Public objSharePointNavigation As cSharePointConnection
    Public objSharePointList As cSharePointConnection
    Public Const CASE_ID_CID As String = "**X**"


    Public Const LIST_ACTUAL_NAME As String = "LIST_ACTUAL_NAME"

    ''' <summary>
    ''' SharePoint's own type names. GetEquivalentSharePointDataType accepts these as well as the
    ''' program's names below.
    ''' </summary>
    Public Const CONST_SP_DATE_TIME_TYPE As String = "DateTime"
    Public Const CONST_SP_BOOLEAN_TYPE As String = "Boolean"
    Public CONST_SP_ATTACHMENTS_TYPE As String = "Attachments"

    ''' <summary>
    ''' The program's type names. GetEquivalentSharePointDataType maps each of them to a FieldType,
    ''' and GetEquivalentSharePointDataTypeStringFromEnum maps back, though not always to the same
    ''' string: "Yes/No" goes to Boolean and comes back as "Boolean".
    ''' </summary>
    Public Const CONST_DATE_TIME_TYPE As String = "Date/Time"
    Public Const CONST_CURRENCY_TYPE As String = "Currency"
    Public Const CONST_NUMBER_TYPE As String = "Number"
    Public Const CONST_TEXT_TYPE As String = "Text"
    Public Const CONST_YES_NO_TYPE As String = "Yes/No"
    Public Const CONST_NOTE_TYPE As String = "Note"
    Public Const CONST_COMPOSITE_TYPE As String = "Composite"
    Public Const CONST_URL_TYPE As String = "URL"
    Public Const CONST_USER_TYPE As String = "User"
    Public Const CONST_USER_MULTI_TYPE As String = "UserMulti"
    Public Const CONST_LOOKUP_MULTI_TYPE As String = "LookupMulti"
    Public Const CONST_LOOKUP_TYPE As String = "Lookup"
    Public Const CONST_CHOICE_TYPE As String = "Choice"
    Public Const CONST_NUMERIC_TYPE As String = "Numeric"


    Public Enum AutoCreateFieldsMode
        All = 0
        MandatoryFieldsOnly = 1
        UserChosenFields = 2
    End Enum

    ''' <summary>
    ''' Classifies the pending VB error into a CSOMErrorType; err.Number 0 gives None. Exceptions
    ''' raised by the client runtime assembly are classified by the server-side type name that
    ''' ServerException carries, and all other exceptions by phrases in their message. For example,
    ''' a failed request whose message contains "(401)" gives WrongUserNamePassword.
    ''' </summary>
    Public Function GetErrorType(ByVal err As ErrObject) As CSOMErrorType
        Dim objException As Exception
        GetErrorType = CSOMErrorType.None
        If err.Number <> 0 Then
            GetErrorType = CSOMErrorType.Others
            objException = err.GetException()
            ' Source names the assembly that raised the exception. Only the client runtime path
            ' looks for a ServerException; every other source goes to message matching.
            If objException.Source = "Microsoft.SharePoint.Client.Runtime" Then
                Dim objServerException As Microsoft.SharePoint.Client.ServerException = Nothing
                ' A runtime exception that is not a ServerException leaves the result at Others.
                objServerException = TryCast(err.GetException(), Microsoft.SharePoint.Client.ServerException)
                If Not objServerException Is Nothing Then
                    If objServerException.ServerErrorTypeName <> "" Then
                        ' Both sides are lowercased, so case is ignored. Server types not listed
                        ' here stay Others.
                        Select Case LCase(objServerException.ServerErrorTypeName)
                            Case LCase("System.UnauthorizedAccessException")
                                GetErrorType = CSOMErrorType.NotEnoughRights
                            Case LCase("System.ArgumentException")
                                GetErrorType = CSOMErrorType.ListDontExist
                        End Select
                    Else
                        ' With no server type name to go on, the message text is searched for the
                        ' forms authentication phrase.
                        If InStr(objException.Message, "forms authentication") > 0 Then
                            GetErrorType = CSOMErrorType.ServerNoFormsAuthentication
                        Else
                            GetErrorType = CSOMErrorType.Others
                        End If
                    End If
                End If
                objServerException = Nothing
            Else
                ' An HTTP 401 status in the message means the credentials were refused. The
                ' resolve phrase that follows means the host in the URL could not be found.
                If InStr(objException.Message, "(401)") > 0 Then
                    GetErrorType = CSOMErrorType.WrongUserNamePassword
                Else
                    If InStr(objException.Message, "The remote name could not be resolved") > 0 Then
                        GetErrorType = CSOMErrorType.InvalidURL
                    Else
                        GetErrorType = CSOMErrorType.Others
                    End If
                End If
            End If
            objException = Nothing
        End If
    End Function
    ''' <summary>
    ''' Results of GetErrorType. None is returned only when no error is pending.
    ''' </summary>
    Public Enum CSOMErrorType
        None
        WrongUserNamePassword
        NotEnoughRights
        ListDontExist
        InvalidURL
        ServerNoFormsAuthentication
        Others
    End Enum
    ''' <summary>
    ''' SaveCredential stores this as its integer value, so member order fixes the saved numbers
    ''' (Office365 = 0, Forms = 2). Reordering the members would change what existing saved settings
    ''' mean.
    ''' </summary>
    Public Enum SPAuthenticationMode
        Office365
        DefaultCredentials
        Forms
        NTLM
    End Enum

    ''' <summary>
    ''' Builds a SecureString one character at a time and makes it read-only, so it cannot be
    ''' appended to afterwards. Null or empty input throws ArgumentException instead of producing an
    ''' empty secure string.
    ''' </summary>
    Public Function ToSecureString(input As String) As SecureString
        If String.IsNullOrEmpty(input) Then
            Throw New ArgumentException("Input string is empty and cannot be made into a SecureString", "input")
        End If

        Dim secure = New SecureString()
        For Each c As Char In input
            secure.AppendChar(c)
        Next
        secure.MakeReadOnly()
        Return secure
    End Function
    ''' <summary>
    ''' Copies the secure string into an unmanaged BSTR and reads it back as a managed string. The
    ''' Finally block zeroes and frees the BSTR even if reading fails. The returned managed string
    ''' is an ordinary String.
    ''' </summary>
    Public Function ToInsecureString(input As SecureString) As String
        Dim returnValue As String = String.Empty
        Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.SecureStringToBSTR(input)
        Try
            returnValue = System.Runtime.InteropServices.Marshal.PtrToStringBSTR(ptr)
        Finally
            System.Runtime.InteropServices.Marshal.ZeroFreeBSTR(ptr)
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' The values are SharePoint list template numbers and equal the same-named members of
    ''' enSharePointListType, so a value converts between the two enums by number.
    ''' </summary>
    Public Enum enCreateListType
        GenericList = 100
        IssueTracking = 1100
        Announcements = 104
        Contacts = 105
        Events = 106
        Tasks = 107
    End Enum

    ''' <summary>
    ''' List template numbers as read by GetSharePointListTypeIcon. Others = 0 matches no template.
    ''' </summary>
    Public Enum enSharePointListType
        Others = 0
        GenericList = 100
        IssueTracking = 1100
        Announcements = 104
        Contacts = 105
        Events = 106
        Tasks = 107
        GanttTasks = 150
        Survey = 102
        Links = 103
        DiscussionBoard = 108

    End Enum
    Public Enum SharePointActionMode
        NewLisItem = 0
        UpdateListItem = 1
        DeleteListItem = 2
    End Enum
    Public Enum SharePointUserProfileData
        DisplayName
        Email
        LoginName
        JobTitle
        Department
        IsSiteAdmin
        IsActive
        MobilePhone
        GUID
        TimeZone
        Time24
    End Enum
    Public Enum SharePointSiteType
        BlankSite = 0
        TeamSite = 1
        DocumentWorkspace = 2
        BasicMeetingWorkspace = 3
        BlankMeetingWorkspace = 4
        DecisionMeetingWorkspace = 5
        SocialMeetingWorkspace = 6
        MultipageMeetingWorkspace = 7
        Blog = 8
        GroupWorkSite = 9
    End Enum
    Public Enum eTicketMode
        NewTicketEmpty
        NewTicketFromEmail
        EditTicket
    End Enum

    Public Enum eTicketType
        OngoingIssue = 0
        ResolvedIssue = 1
        Both = 2
    End Enum
    ''' <summary>
    ''' Accepts the 8-4-4-4-12 hex form, with or without braces. Each brace is optional on its own,
    ''' so a string with only an opening brace also matches. Nothing returns False.
    ''' </summary>
    Public Function IsGUID(ByVal TestString As String) As Boolean
        Dim guidRegEx As Regex = New Regex("^(\{){0,1}[0-9a-fA-F]{8}\-[0-9a-fA-F]{4}\-[0-9a-fA-F]{4}\-[0-9a-fA-F]{4}\-[0-9a-fA-F]{12}(\}){0,1}$", RegexOptions.Compiled)
        If Not TestString Is Nothing Then
            If guidRegEx.IsMatch(TestString) Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns "" for years 1, 1899 and 4501, which count as no date here; any other date comes
    ''' back converted from local time to UTC. The return type is Object because it carries either a
    ''' String or a Date.
    ''' </summary>
    Public Function GetSharePointDate(dtDate As Date) As Object
        On Error GoTo L0

        ' Or evaluates all three tests. For example, Date.MinValue (year 1) gives "".
        If Year(dtDate) = 4501 Or Year(dtDate) = 1899 Or Year(dtDate) = 1 Then
            Return ""
        End If
        ' A Date whose Kind is Unspecified is taken as local time, so 10:00 on a machine at UTC+2
        ' becomes 08:00.
        dtDate = TimeZoneInfo.ConvertTimeToUtc(dtDate)
        Return dtDate
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "mSharePoint.GetSharePointDate")

    End Function

    ''' <summary>
    ''' Wraps one FieldRef for each non-empty name inside ViewFields; Nothing or an empty list gives
    ''' "&lt;ViewFields&gt;&lt;/ViewFields&gt;". For example, {"Title", "", "ID"} gives
    ''' &lt;ViewFields&gt;&lt;FieldRef Name="Title"/&gt;&lt;FieldRef
    ''' Name="ID"/&gt;&lt;/ViewFields&gt;.
    ''' </summary>
    Public Function GetFieldsXML(ByVal viewFields As List(Of String)) As String
        Dim thisField As String
        On Error GoTo L0
        Dim strFieldsXML As String = "<ViewFields>"
        If Not viewFields Is Nothing Then
            thisField = ""
            For Each thisField In viewFields
                If Not thisField = "" Then
                    strFieldsXML += GetSharePointFieldXML(thisField)
                End If
            Next
        End If
        strFieldsXML += "</ViewFields>"
        Return strFieldsXML
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Global.GetFieldsXML")
    End Function

    ''' <summary>
    ''' Formats a date as SHAREPOINT_DATE_FORMAT in up to three attempts, each run only if the one
    ''' before it raised. The first attempt uses the current culture, where ":" becomes that
    ''' culture's time separator. The second uses invariant formatting. The last parses the date's
    ''' own text through GetSharePointDateFormatFromString.
    ''' </summary>
    Public Function GetSharePointDateCAML(ByVal dtDate As Date) As String
        '2008-12-23T21:00:00Z
        On Error Resume Next
        Dim strDate As String = ""
        strDate = DateTime.Parse(CStr(dtDate)).ToString(SHAREPOINT_DATE_FORMAT)
        ' Under Resume Next, strDate keeps its last successful value. If every attempt fails, the
        ' result is whatever GetSharePointDateFormatFromString returns.
        If Err.Number <> 0 Then
            Err.Clear()
            On Error Resume Next
            strDate = DateTime.Parse(CStr(dtDate)).ToString(SHAREPOINT_DATE_FORMAT, System.Globalization.DateTimeFormatInfo.InvariantInfo)

            If Err.Number <> 0 Then
                Err.Clear()
                strDate = GetSharePointDateFormatFromString(CStr(dtDate))

            End If
        End If
        Return strDate
        Exit Function

    End Function

    ''' <summary>
    ''' Parses text written in the current culture's short date plus long time pattern. If that
    ''' fails, it parses the short date pattern alone. The result is written in
    ''' SHAREPOINT_DATE_FORMAT with invariant formatting. Parsing uses InvariantInfo, so month or
    ''' AM/PM names in another language do not parse. If both parses fail, the result stays "".
    ''' </summary>
    Public Function GetSharePointDateFormatFromString(ByVal strDate As String) As String
        On Error GoTo L1
        Dim strDateFormat As String
        strDateFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        ' Empty culture patterns fall back to the US-style patterns given here.
        If strDateFormat = "" Then strDateFormat = "M/d/yyyy"

        Dim strTimeFormat As String
        strTimeFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern
        If strTimeFormat = "" Then strTimeFormat = "h:mm:ss tt"

        Dim strFormat As String
        strFormat = strDateFormat & " " & strTimeFormat
        Dim strDateTime As String = ""
        On Error Resume Next
        ' In en-US the pattern is "M/d/yyyy h:mm:ss tt", so "12/23/2008 9:00:00 PM" gives
        ' "2008-12-23T21:00:00Z".
        strDateTime = DateTime.ParseExact(strDate, strFormat, System.Globalization.DateTimeFormatInfo.InvariantInfo).ToString(SHAREPOINT_DATE_FORMAT, System.Globalization.DateTimeFormatInfo.InvariantInfo)
        If Err.Number <> 0 Then
            Err.Clear()
            On Error Resume Next
            strDateTime = DateTime.ParseExact(strDate, strDateFormat, System.Globalization.DateTimeFormatInfo.InvariantInfo).ToString(SHAREPOINT_DATE_FORMAT, System.Globalization.DateTimeFormatInfo.InvariantInfo)
        End If
        Return strDateTime
        Exit Function
L1:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePoint.GetSharePointDateFormatFromString")
    End Function
    ''' <summary>
    ''' Builds a minimal Field schema element. Quotes are written as asterisks and then all turned
    ''' into double quotes at once. For example, ("Due", "DateTime") gives &lt;Field Type="DateTime"
    ''' DisplayName="Due"/&gt;.
    ''' </summary>
    Public Function NewSharePointField(ByVal FieldName As String, ByVal DataType As String) As String
        On Error Resume Next
        Dim strField As String
        strField = "<Field Type=*" & DataType & "* DisplayName=*" & FieldName & "*/>"
        strField = Replace(strField, "*", """")
        Return strField
    End Function

    Public Function GetListViewURLRelative(ByVal strRawUrl As String) As String
        On Error GoTo L0
        Dim strTemp As String = ""

        Dim Position As Integer = 0
        Position = InStr(LCase(strRawUrl), "/lists/")
        If Position > 0 Then
            strTemp = Right(strRawUrl, Len(strRawUrl) - (Position - 1))
        End If

        ' strTemp is also empty when the input itself is empty; in that case the empty input is
        ' returned.
        If strTemp = "" Then
            strTemp = strRawUrl
        End If

        Return LCase(strTemp)


        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePoint.GetListViewURLRelative")
    End Function
    '------------------------------------------------------------------
    Public Function GetEquivalentSharePointDataType(ByVal strDataTypeName As String) As Microsoft.SharePoint.Client.FieldType
        ' Maps program or server type names to a FieldType. Composite and URL become Text, and
        ' LookupMulti becomes a single Lookup. Any name not listed, Nothing included, becomes
        ' Text.
        Select Case strDataTypeName

            Case CONST_YES_NO_TYPE
                GetEquivalentSharePointDataType = FieldType.Boolean
            Case CONST_TEXT_TYPE, CONST_COMPOSITE_TYPE, CONST_URL_TYPE
                GetEquivalentSharePointDataType = FieldType.Text
            Case CONST_DATE_TIME_TYPE, CONST_SP_DATE_TIME_TYPE
                GetEquivalentSharePointDataType = FieldType.DateTime
            Case CONST_NUMERIC_TYPE, CONST_NUMBER_TYPE
                GetEquivalentSharePointDataType = FieldType.Number
            Case CONST_CURRENCY_TYPE
                GetEquivalentSharePointDataType = FieldType.Currency
            Case CONST_NOTE_TYPE
                GetEquivalentSharePointDataType = FieldType.Note
            Case CONST_CHOICE_TYPE
                GetEquivalentSharePointDataType = FieldType.Choice
            Case CONST_USER_TYPE '"Contact"

                GetEquivalentSharePointDataType = FieldType.User
            Case CONST_LOOKUP_TYPE, CONST_LOOKUP_MULTI_TYPE

                GetEquivalentSharePointDataType = FieldType.Lookup
            Case CONST_SP_BOOLEAN_TYPE
                GetEquivalentSharePointDataType = FieldType.Boolean
            Case CONST_SP_ATTACHMENTS_TYPE
                GetEquivalentSharePointDataType = FieldType.Attachments
            Case Else
                GetEquivalentSharePointDataType = FieldType.Text
        End Select
    End Function
    ''' <summary>
    ''' Builds a Choice field schema, or a MultiChoice one with checkboxes when blnMultiSelect is
    ''' set, otherwise a dropdown. FillInChoice is always TRUE, and Required and Indexed are always
    ''' FALSE. A blank strName leaves out the Name attribute. The choice texts are encoded with
    ''' fncHTMLEncode; the names are inserted as given.
    ''' </summary>
    Function ChoicesValuesSP(ByVal strName As String, ByVal strDisplayName As String, ByVal VarList As List(Of String), Optional ByVal blnMultiSelect As Boolean = False) As String
        Dim strFillInChoice As String
        Dim strChoicesXML As String = ""
        Dim blnFillInChoice As Boolean = True
        On Error GoTo L0
        If IsDBNull(VarList) Then Exit Function
        If blnFillInChoice = True Then
            strFillInChoice = "FillInChoice=*TRUE*"
        Else
            strFillInChoice = "FillInChoice=*FALSE*"
        End If
        Dim strFormatInChoice As String
        Dim strType As String
        If blnMultiSelect Then
            strFormatInChoice = "Format=*Checkboxes*"
            strType = "Type=*MultiChoice*"
        Else
            strFormatInChoice = "Format=*Dropdown*"
            strType = "Type=*Choice*"
        End If
        Dim strTempName As String = ""
        If strName = "" Then
            strTempName = ""
        Else
            strTempName = " Name=*" & strName & "*"
        End If
        ' For example, ("", "Status", {"Open", "Closed"}) gives <Field Type="Choice"
        ' DisplayName="Status" Format="Dropdown" FillInChoice="TRUE" Required="FALSE"
        ' Indexed="FALSE" RowOrdinal="0"
        ' ><Default>Open</Default><CHOICES><CHOICE>Open</CHOICE><CHOICE>Closed</CHOICE></CHOICES></Field>.
        strChoicesXML = "<Field " & strType & strTempName & " DisplayName=*" & strDisplayName & "* " & strFormatInChoice & " " & strFillInChoice & " Required=*FALSE* Indexed=*FALSE* RowOrdinal=*0* >"


        '<Default>Overdue</Default>
        If UBound(VarList.ToArray) = -1 Then
        Else
            ' The default is always the first list item, encoded as the choices are, even though
            ' blank items are left out of CHOICES. An empty list produces a field with no Default
            ' and no CHOICES.
            strChoicesXML = strChoicesXML & "<Default>" & fncHTMLEncode(VarList(0)) & "</Default>" & "<CHOICES>"
            Dim strPossibleValue As String
            For Each strPossibleValue In VarList
                If Trim(strPossibleValue) = "" Then
                Else
                    strChoicesXML = strChoicesXML & "<CHOICE>" & fncHTMLEncode(strPossibleValue) & "</CHOICE>"
                End If
            Next
            strChoicesXML = strChoicesXML & "</CHOICES>"
        End If
        strChoicesXML = strChoicesXML & "</Field>"
        strChoicesXML = Replace(strChoicesXML, "*", """")
        Return strChoicesXML
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "mSharePoint.ChoicesValuesSP")
    End Function

    ''' <summary>
    ''' Maps a FieldType back to a type name. Boolean and DateTime come back as the server names
    ''' "Boolean" and "DateTime", User as "UserMulti", and every FieldType not listed, Attachments
    ''' included, as "Text".
    ''' </summary>
    Public Function GetEquivalentSharePointDataTypeStringFromEnum(ByVal SPType As Microsoft.SharePoint.Client.FieldType) As String
        Select Case SPType
            Case Microsoft.SharePoint.Client.FieldType.Boolean
                GetEquivalentSharePointDataTypeStringFromEnum = CONST_SP_BOOLEAN_TYPE
            Case Microsoft.SharePoint.Client.FieldType.Text
                GetEquivalentSharePointDataTypeStringFromEnum = CONST_TEXT_TYPE
            Case Microsoft.SharePoint.Client.FieldType.DateTime
                GetEquivalentSharePointDataTypeStringFromEnum = CONST_SP_DATE_TIME_TYPE
            Case Microsoft.SharePoint.Client.FieldType.Number
                GetEquivalentSharePointDataTypeStringFromEnum = CONST_NUMBER_TYPE
            Case Microsoft.SharePoint.Client.FieldType.Currency
                GetEquivalentSharePointDataTypeStringFromEnum = CONST_CURRENCY_TYPE
            Case Microsoft.SharePoint.Client.FieldType.Note
                GetEquivalentSharePointDataTypeStringFromEnum = CONST_NOTE_TYPE
            Case Microsoft.SharePoint.Client.FieldType.Choice
                GetEquivalentSharePointDataTypeStringFromEnum = CONST_CHOICE_TYPE
            Case Microsoft.SharePoint.Client.FieldType.User
                GetEquivalentSharePointDataTypeStringFromEnum = CONST_USER_MULTI_TYPE
            Case Microsoft.SharePoint.Client.FieldType.Lookup
                GetEquivalentSharePointDataTypeStringFromEnum = CONST_LOOKUP_TYPE
            Case Else
                GetEquivalentSharePointDataTypeStringFromEnum = CONST_TEXT_TYPE
        End Select
    End Function

    ''' <summary>
    ''' Reads the whole file in one call, sized by FileInfo.Length. On any error it shows a message
    ''' box and returns Nothing.
    ''' </summary>
    Function FileToByte(ByVal fname As String) As Byte()
        On Error GoTo L0
        Dim fInfo As System.IO.FileInfo = New System.IO.FileInfo(fname)
        Dim numBytes As Long = fInfo.Length
        Dim fStream As System.IO.FileStream = New System.IO.FileStream(fname, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        Dim br As System.IO.BinaryReader = New System.IO.BinaryReader(fStream)
        ' CInt raises an overflow for a file of 2 GB or more, and that overflow goes to the error
        ' handler.
        FileToByte = br.ReadBytes(CInt(numBytes))
        br.Close()
        fStream.Close()

        Exit Function
L0:
        ' fStream is Nothing when the failure came before the stream was opened.
        If Not fStream Is Nothing Then fStream.Close()
        MsgBox("File error: " & Err.Description)
    End Function


    ''' <summary>
    ''' Sortable date form used for CAML values: "T" and "Z" are written as literal letters and the
    ''' hour is 24-hour, as in 2008-12-23T21:00:00Z.
    ''' </summary>
    Public Const SHAREPOINT_DATE_FORMAT As String = "yyyy-MM-ddTHH:mm:ssZ"
    ''' <summary>
    ''' Encodes only &amp;, &lt; and &gt;, which is enough for XML element text. ChoicesValuesSP and
    ''' fncAddField pass values through it.
    ''' </summary>
    Public Function fncHTMLEncode(ByVal strToEncode As String) As String
        On Error Resume Next
        Dim strEncoded As String
        strEncoded = strToEncode
        ' The ampersand is replaced first so that the &lt; and &gt; produced next are not encoded
        ' a second time. For example, "a<b&c" becomes "a&lt;b&amp;c". Quotes are left as they are.
        strEncoded = Replace(strEncoded, "&", "&amp;")
        strEncoded = Replace(strEncoded, "<", "&lt;")
        strEncoded = Replace(strEncoded, ">", "&gt;")
        Return strEncoded
    End Function
    Public Function fncAddField(ByVal strFieldName As String, ByVal strValue As String) As String
        On Error Resume Next
        Dim strOutput As String
        strOutput = "<Field Name ="
        ' The field name is inserted as given and only the value is encoded. For example,
        ' ("Title", "A&B") gives <Field Name ="Title">A&amp;B</Field>.
        strOutput = strOutput & """" & strFieldName & """>"
        strOutput = strOutput & fncHTMLEncode(strValue)
        strOutput = strOutput & "</Field>"
        Return strOutput
    End Function


    ''' <summary>
    ''' Removes characters that SharePoint file names reject, turns ":" and "." into "-", and cuts
    ''' the result to 124 characters. For example, "Re: Q3 report.docx" gives "Re- Q3 report-docx".
    ''' The extension's dot is replaced too, so the result has no dot at all.
    ''' </summary>
    Public Function getSharePointFriendlyFileNameWithoutDot(ByVal strFileName As String) As String
        Dim strReturnFileName As String
        strReturnFileName = strFileName

        strReturnFileName = Replace(strReturnFileName, "(", "")
        strReturnFileName = Replace(strReturnFileName, "[", "")
        strReturnFileName = Replace(strReturnFileName, "~", "")
        strReturnFileName = Replace(strReturnFileName, "#", "")
        strReturnFileName = Replace(strReturnFileName, "%", "")
        strReturnFileName = Replace(strReturnFileName, "&", "")
        strReturnFileName = Replace(strReturnFileName, "*", "")
        strReturnFileName = Replace(strReturnFileName, "{", "")
        strReturnFileName = Replace(strReturnFileName, "}", "")
        strReturnFileName = Replace(strReturnFileName, "<", "")
        strReturnFileName = Replace(strReturnFileName, ">", "")
        strReturnFileName = Replace(strReturnFileName, "?", "")
        strReturnFileName = Replace(strReturnFileName, "/", "")
        strReturnFileName = Replace(strReturnFileName, "\", "")
        strReturnFileName = Replace(strReturnFileName, "+", "")
        strReturnFileName = Replace(strReturnFileName, "|", "")
        strReturnFileName = Replace(strReturnFileName, """", "")
        strReturnFileName = Replace(strReturnFileName, "]", "")
        strReturnFileName = Replace(strReturnFileName, ")", "")

        strReturnFileName = Replace(strReturnFileName, ":", "-")
        strReturnFileName = Replace(strReturnFileName, ".", "-")
        strReturnFileName = Replace(strReturnFileName, """", "")
        Dim lngMaxLength As Integer = 124
        ' sharepoint can keep at most 124 characters in the file name
        If Len(strReturnFileName) > lngMaxLength Then
            strReturnFileName = Left(strReturnFileName, lngMaxLength)
        End If


        Return strReturnFileName

    End Function

    ''' <summary>
    ''' Passes the name straight to GetValidWindowsFileName under its own error handler.
    ''' </summary>
    Function TransformToValidFileName(ByVal strRawName As String) As String
        On Error GoTo L0
        Return GetValidWindowsFileName(strRawName)
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePoint.TransformToValidFileName")
    End Function

    ''' <summary>
    ''' Removes the characters Windows forbids in file names and turns ":" into "-". Unlike the
    ''' SharePoint variant, it keeps dots, spaces and brackets and sets no length limit. If nothing
    ''' is left, as for "???", the text of GetRandom(100000, 999999) becomes the name.
    ''' </summary>
    Public Function GetValidWindowsFileName(ByVal strRawFileName As String) As String
        On Error Resume Next
        Dim strFileName As String = Replace(strRawFileName, ":", "-")

        strFileName = Replace(strFileName, "?", "")
        strFileName = Replace(strFileName, "/", "")
        strFileName = Replace(strFileName, "\", "")
        strFileName = Replace(strFileName, "*", "")
        strFileName = Replace(strFileName, "<", "")
        strFileName = Replace(strFileName, ">", "")
        strFileName = Replace(strFileName, "|", "")
        strFileName = Replace(strFileName, """", "")
        strFileName = Replace(strFileName, """", "")
        If strFileName = "" Then
            strFileName = CStr(GetRandom(100000, 999999))
        End If
        Return strFileName

    End Function

    ''' <summary>
    ''' Same as GetValidWindowsFileName except that slashes become "." rather than being removed, so
    ''' "12/23/2008" gives "12.23.2008". An empty result stays empty.
    ''' </summary>
    Public Function GetValidWindowsFileName2(ByVal strRawFileName As String) As String
        On Error Resume Next
        Dim strFileName As String = Replace(strRawFileName, ":", "-")
        strFileName = Replace(strFileName, "?", "")
        strFileName = Replace(strFileName, "/", ".")
        strFileName = Replace(strFileName, "\", ".")
        strFileName = Replace(strFileName, "*", "")
        strFileName = Replace(strFileName, "<", "")
        strFileName = Replace(strFileName, ">", "")
        strFileName = Replace(strFileName, "|", "")
        strFileName = Replace(strFileName, """", "")
        strFileName = Replace(strFileName, """", "")
        Return strFileName

    End Function

    ''' <summary>
    ''' For example, "Title" gives &lt;FieldRef Name="Title"/&gt;. The name is inserted without
    ''' escaping.
    ''' </summary>
    Public Function GetSharePointFieldXML(ByVal strField As String) As String
        Return Replace("<FieldRef Name=*" & strField & "*/>", "*", """")
    End Function

    ''' <summary>
    ''' Finds the web URL inside a page URL by the first marker present, checked in this order:
    ''' "/lists/", "/_layouts/", "/forms/", "/sitepages", then a ".aspx" page. A URL with none of
    ''' these comes back unchanged. The returned URL keeps its trailing slash. Only the "/lists/"
    ''' case sets strListName; otherwise it keeps the value the caller passed.
    ''' </summary>
    Public Function GetSiteURLAndListName(ByVal strRawURL As String, Optional ByRef strListName As String = "") As String
        On Error GoTo L0

        '  "http://localhost:8888/Shared%20Documents/Lists/Calendar/DispForm.aspx?ID=5"
        '"http://localhost:8888/Lists/Calendar/DispForm.aspx?ID=5"
        ' should return "http://localhost:8888/

        Dim strURL As String
        ' Matching is done on a lowercased copy, but slicing uses the original text, so the
        ' original case is kept.
        Dim lngPositionLists As Integer = InStr(LCase(strRawURL), "/lists/")
        If lngPositionLists > 0 Then
            strURL = Left(strRawURL, lngPositionLists)
            ' 7 is the length of "/lists/", so this looks for the slash that ends the list name.
            Dim lngPositionNextSlash As Integer = InStr(lngPositionLists + 7, strRawURL, "/")
            ' A URL that ends with the list name gets a slash appended, so the name still has an
            ' end to cut at.
            If lngPositionNextSlash = 0 Then
                strRawURL = strRawURL & "/"
                lngPositionNextSlash = InStr(lngPositionLists + 7, strRawURL, "/")
            End If
            strListName = Mid(strRawURL, lngPositionLists + 7, lngPositionNextSlash - (lngPositionLists + 7))
            ' Only %20 is decoded; any other escapes stay as they are.
            strListName = Replace(strListName, "%20", " ")
            Return strURL
            Exit Function
        End If


        Dim lngPositionLayouts As Integer = InStr(LCase(strRawURL), "/_layouts/")
        If lngPositionLayouts > 0 Then
            strURL = Left(strRawURL, lngPositionLayouts)
            Return strURL
            Exit Function
        End If


        Dim lngPositionForms As Integer = InStr(LCase(strRawURL), "/forms/")

        If lngPositionForms > 0 Then
            strURL = Left(strRawURL, lngPositionForms - 1)
            'Now get the strRawurl from the beginning to previous of the last /"
            Dim lngPositionOfPreviousSlash As Integer = InStrRev(strURL, "/")
            strURL = Left(strRawURL, lngPositionOfPreviousSlash)
            Return strURL
            Exit Function
        End If

        ' The form with a trailing slash is searched first; the bare "/sitepages" form also
        ' catches a URL that ends with it.
        lngPositionForms = InStr(LCase(strRawURL), "/sitepages/")
        If lngPositionForms = 0 Then
            lngPositionForms = InStr(LCase(strRawURL), "/sitepages")
        End If
        If lngPositionForms > 0 Then
            strURL = Left(strRawURL, lngPositionForms)
            Return strURL
            Exit Function
        End If


        Dim lngPositionOfPageASPX As Integer = InStrRev(LCase(strRawURL), ".aspx")
        If lngPositionOfPageASPX > 0 Then
            'Now get the strRawurl from the beginning to previous of the last /"
            Dim lngPositionOfPreviousSlash As Integer = InStrRev(LCase(strRawURL), "/")
            If lngPositionOfPreviousSlash > 0 Then
                strURL = Left(strRawURL, lngPositionOfPreviousSlash)
                Return strURL
                Exit Function
            End If
        End If

        Return strRawURL
        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePoint.URLAndList")
    End Function

    ''' <summary>
    ''' Builds one CAML comparison element with no Where wrapper, such as &lt;Eq&gt;&lt;FieldRef
    ''' Name="Status" /&gt;&lt;Value Type="Text"&gt;Open&lt;/Value&gt;&lt;/Eq&gt;. An operator the
    ''' tag functions do not know gives empty tags, which leaves a bare FieldRef and Value.
    ''' </summary>
    Public Function getQueryXMLLogicalOperator(ByVal strField As String, ByVal strValue As String, Optional ByVal strDatType As String = "Text", Optional ByVal strLogicalOperator As String = "=", Optional ByVal UseCurrentUser As Boolean = False) As String
        'CAML sample
        '     <Where>
        '<Eq>
        '<FieldRef Name=\"Duration\" />
        '<Value Type=\"Number\">2</Value>
        '</Eq>
        '</Where>
        On Error GoTo L0
        Dim strQueryXML As String
        Dim strLogicalOperatorOpening As String
        Dim strLogicalOperatorClosing As String
        strLogicalOperatorOpening = GetLogicalOperationSymbolOpening(strLogicalOperator)
        strLogicalOperatorClosing = GetLogicalOperationSymbolClosing(strLogicalOperator)
        strQueryXML = strLogicalOperatorOpening

        strQueryXML = strQueryXML & "<FieldRef Name=" & Chr(34) & strField & Chr(34) & " />"
        ' IsNull and IsNotNull take only the FieldRef and no Value.
        If strLogicalOperator <> "IsNull" And strLogicalOperator <> "IsNotNull" Then
            If Not UseCurrentUser Then
                ' SecurityElement.Escape encodes &, <, >, double quote and apostrophe in the
                ' value, so "A&B" becomes "A&amp;B". The field name and type are not escaped.
                strQueryXML = strQueryXML & "<Value Type=" & Chr(34) & strDatType & Chr(34) & ">" & System.Security.SecurityElement.Escape(strValue) & "</Value>"
            Else
                ' With UseCurrentUser, the UserID element replaces the value, so the comparison is
                ' against the signed-in user. For a Text comparison, the UserID element also
                ' carries Type="Text".
                If strDatType = CONST_TEXT_TYPE Then
                    strQueryXML = strQueryXML & "<Value Type=" & Chr(34) & strDatType & Chr(34) & ">" & "<UserID Type=""Text""/></Value>"
                Else
                    strQueryXML = strQueryXML & "<Value Type=" & Chr(34) & strDatType & Chr(34) & ">" & "<UserID/></Value>"
                End If
            End If
        End If
        strQueryXML = strQueryXML & strLogicalOperatorClosing
        Return strQueryXML
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "modSharePoint.getQueryXMLLogicalOperator")
    End Function


    ''' <summary>
    ''' Maps each operator symbol or name to its CAML opening tag; an unknown operator gives "". It
    ''' must hold the same keys as GetLogicalOperationSymbolClosing, or the element comes out
    ''' unbalanced.
    ''' </summary>
    Public Function GetLogicalOperationSymbolOpening(ByVal strLogicalOperator As String) As String
        Dim strLogicalOperatorOpening As String = ""
        Select Case strLogicalOperator
            Case "<"
                strLogicalOperatorOpening = "<Lt>"

            Case ">"
                strLogicalOperatorOpening = "<Gt>"

            Case "="
                strLogicalOperatorOpening = "<Eq>"

            Case "<="
                strLogicalOperatorOpening = "<Leq>"

            Case ">="
                strLogicalOperatorOpening = "<Geq>"

            Case "<>"
                strLogicalOperatorOpening = "<Neq>"

            Case CONST_CONTAINS
                strLogicalOperatorOpening = "<Contains>"
            Case "IsNull"
                strLogicalOperatorOpening = "<IsNull>"
            Case "IsNotNull"
                strLogicalOperatorOpening = "<IsNotNull>"
        End Select
        Return strLogicalOperatorOpening
    End Function

    ''' <summary>
    ''' Closing partner of GetLogicalOperationSymbolOpening; for example, "&gt;=" gives
    ''' "&lt;/Geq&gt;".
    ''' </summary>
    Public Function GetLogicalOperationSymbolClosing(ByVal strLogicalOperator As String) As String
        Dim strLogicalOperatorClosing As String = ""
        Select Case strLogicalOperator
            Case "<"
                strLogicalOperatorClosing = "</Lt>"

            Case ">"
                strLogicalOperatorClosing = "</Gt>"

            Case "="
                strLogicalOperatorClosing = "</Eq>"

            Case "<="
                strLogicalOperatorClosing = "</Leq>"

            Case ">="
                strLogicalOperatorClosing = "</Geq>"

            Case "<>"
                strLogicalOperatorClosing = "</Neq>"

            Case CONST_CONTAINS
                strLogicalOperatorClosing = "</Contains>"
            Case "IsNull"
                strLogicalOperatorClosing = "</IsNull>"
            Case "IsNotNull"
                strLogicalOperatorClosing = "</IsNotNull>"

        End Select
        Return strLogicalOperatorClosing
    End Function

    ''' <summary>
    ''' Date form of getQueryXMLLogicalOperator. With IncludeTimeValue FALSE, only the date part is
    ''' compared. In a culture whose time separator is ":", ("Due", 12/23/2008 9:00 PM, "&lt;")
    ''' gives &lt;Lt&gt;&lt;FieldRef Name="Due" /&gt;&lt;Value IncludeTimeValue="FALSE"
    ''' Type="DateTime"&gt;2008-12-23T21:00:00Z&lt;/Value&gt;&lt;/Lt&gt;.
    ''' </summary>
    Public Function getQueryXMLLogicalOperatorDate(ByVal FieldName As String, ByVal dtOn As Date, Optional ByVal strLogicalOperator As String = "=", Optional ByVal blnIncludeTimeInComparion As Boolean = False) As String

        '    <Where>
        '<Eq>
        '<FieldRef Name="Date" />
        '<Value Type="DateTime">2008-12-23T21:00:00Z</Value>
        '</Eq>
        '</Where>

        On Error GoTo L0


        Dim strQueryXML As String
        Dim strLogicalOperatorOpening As String
        Dim strLogicalOperatorClosing As String
        Dim strIncludeTimeInValue As String = ""
        strLogicalOperatorOpening = GetLogicalOperationSymbolOpening(strLogicalOperator)
        strLogicalOperatorClosing = GetLogicalOperationSymbolClosing(strLogicalOperator)
        If blnIncludeTimeInComparion Then
            strIncludeTimeInValue = "TRUE"
        Else
            strIncludeTimeInValue = "FALSE"
        End If
        strQueryXML = strLogicalOperatorOpening
        strQueryXML = strQueryXML & "<FieldRef Name=" & Chr(34) & FieldName & Chr(34) & " />"
        If strLogicalOperator <> "IsNull" And strLogicalOperator <> "IsNotNull" Then
            ' The date text comes from GetSharePointDateCAML; if all of its attempts fail, the
            ' Value element is empty.
            strQueryXML = strQueryXML & "<Value IncludeTimeValue=" & Chr(34) & strIncludeTimeInValue & Chr(34) & " Type=" & Chr(34) & "DateTime" & Chr(34) & ">" & GetSharePointDateCAML(dtOn) & "</Value>"
        End If
        strQueryXML = strQueryXML & strLogicalOperatorClosing
        Return strQueryXML
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "modSharePoint.getQueryXMLLogicalOperatorDate")
    End Function

    ''' <summary>
    ''' Reduces a string to the characters XML 1.0 allows; for example, "a" &amp; Chr(1) &amp; "b"
    ''' gives "ab".
    ''' </summary>
    Public Function RemoveIllegalXMLCharacters(ByVal Content As String) As String
        On Error GoTo L1
        Dim result As New System.Text.StringBuilder()
        ' If there is no content
        If Content Is Nothing OrElse Content = String.Empty Then
            Return String.Empty
        End If

        Dim current As Char
        For i As Integer = 0 To Content.Length - 1
            current = Content(i)
            ' Keeps only XML 1.0 characters. Each Char is a single UTF-16 unit, so a character
            ' above U+FFFF, such as an emoji, is kept as its two surrogate halves (D800 to DFFF)
            ' when they stand as a pair; a lone half is dropped. Null or empty input returns an
            ' empty string.
            If (AscW(current) = &H9) OrElse (AscW(current) = &HA) OrElse (AscW(current) = &HD) OrElse _
            ((AscW(current) >= &H20) AndAlso (AscW(current) <= &HD7FF)) OrElse ((AscW(current) >= &HE000) AndAlso (AscW(current) <= &HFFFD)) OrElse _
            Char.IsSurrogatePair(Content, i) OrElse (i > 0 AndAlso Char.IsSurrogatePair(Content, i - 1)) Then
                result.Append(current)
            End If
        Next
        Return result.ToString()
        Exit Function
L1:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "CaseData.RemoveIllegalXMLCharacters")
    End Function


    ''' <summary>
    ''' Strips brackets, punctuation, separators and spaces. Letters, digits and any character not
    ''' listed (such as an apostrophe or "=") are kept. Unlike the file-name version, nothing
    ''' becomes "-" and there is no length limit. For example, "Due Date (UTC)" gives "DueDateUTC".
    ''' Different names can end up the same: "Due-Date" and "Due Date" both give "DueDate".
    ''' </summary>
    Public Function GetSharePointFriendlyFieldName(ByVal strFieldName As String) As String
        Dim strSPFriendlyFieldName As String
        strSPFriendlyFieldName = strFieldName
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "(", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "[", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "~", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "#", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "%", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "&", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "*", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "{", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "}", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "<", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, ">", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "?", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "/", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "\", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "+", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "|", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, """", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "]", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, ")", "")

        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, ":", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, ";", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "!", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "@", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "$", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "^", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, ",", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, ".", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "-", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, "_", "")
        strSPFriendlyFieldName = Replace(strSPFriendlyFieldName, " ", "")

        Return strSPFriendlyFieldName
    End Function

    ''' <summary>
    ''' Plain fields describing a field's settings, with no behaviour of their own; each one starts
    ''' as Nothing or False.
    ''' </summary>
    Public Class SPFieldUpdate
        Public InternalName As String
        Public DisplayName As String
        Public DataType As FieldType
        Public ChoiceList As List(Of String)
        Public MultipleValues As Boolean
        Public FillInChoice As Boolean
        Public blnMultiSelect As Boolean
        Public RichText As Boolean
        Public FullHTML As Boolean
        Public SchemaXML As String

    End Class

    ''' <summary>
    ''' One attachment entry. ToText writes it as "ServerRelativeUrl|DELETE|LocalAttachmentPath" and
    ''' FromText reads that form back. The middle token is empty when Delete is False, as in
    ''' "/Lists/T/Attachments/5/a.txt||".
    ''' </summary>
    Public Class SharePointAttachmentInfo
        Public ServerRelativeUrl As String
        Public Delete As Boolean
        Public LocalAttachmentPath As String
        ''' <summary>
        ''' Empty text leaves every field unchanged. Tokens after the third are ignored. Delete is
        ''' only ever set to True here, never cleared, so parsing into a reused object keeps an
        ''' earlier True.
        ''' </summary>
        Public Sub FromText(ByVal strTag As String)
            On Error GoTo L0
            If strTag = "" Then Exit Sub
            'using |(pipe) to separate attachment elements because semicolons are allowed in file names
            Dim VarSplitAttachmentInfoTokens As Object
            VarSplitAttachmentInfoTokens = Split(strTag, "|")
            ' Split of non-empty text always returns at least one element, so ServerRelativeUrl is
            ' always set on this path.
            If UBound(VarSplitAttachmentInfoTokens) >= 0 Then
                ServerRelativeUrl = VarSplitAttachmentInfoTokens(0)
                If UBound(VarSplitAttachmentInfoTokens) >= 1 Then

                    Dim strTempDelete As String = ""
                    strTempDelete = VarSplitAttachmentInfoTokens(1)
                    If strTempDelete = "DELETE" Then
                        Delete = True
                    End If
                    If UBound(VarSplitAttachmentInfoTokens) >= 2 Then
                        LocalAttachmentPath = VarSplitAttachmentInfoTokens(2)
                    End If
                End If
            End If

            Exit Sub
L0:
            subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointAttachmentInfo.FromText")
        End Sub

        ''' <summary>
        ''' Always writes three tokens and two pipes, so FromText gets all three back. Fields that
        ''' are Nothing are written as empty.
        ''' </summary>
        Public Function ToText() As String
            On Error GoTo L0
            Dim strDelete As String = ""
            If Delete Then
                strDelete = "DELETE"
            End If
            Return ServerRelativeUrl & "|" & strDelete & "|" & LocalAttachmentPath
            Exit Function
L0:
            subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointAttachmentInfo.ToText")
        End Function

    End Class

    ''' <summary>
    ''' Fills UserName, Password, Domain and both modes from what SaveCredential kept for the root
    ''' site of strURL. A site with nothing kept gives blank values, Forms (a blank login sends no
    ''' credentials, so the site refuses it and the login dialog opens; default Windows credentials
    ''' are tried only once chosen there) and the last chosen mode as it was.
    ''' </summary>
    Public Sub ReadCredential(ByVal strURL As String)
10:     On Error GoTo L0
20:     Dim strSection As String = EncodeFolderPath(GetRootSiteURL(strURL))
30:     UserName = ReadSettingFromRegistry(strSection, "UserName")
40:     Password = ReadSettingFromRegistry(strSection, "Password")
50:     If Password <> "" Then Password = System.Text.Encoding.UTF8.GetString(Cryptography.ProtectedData.Unprotect(Convert.FromBase64String(Password), Nothing, Cryptography.DataProtectionScope.CurrentUser))
60:     Domain = ReadSettingFromRegistry(strSection, "Domain")
70:     AuthenticationMode = CInt(ReadSettingFromRegistry(strSection, "AuthenticationMode", CStr(SPAuthenticationMode.Forms)))
80:     LastChosenAuthenticationMode = CInt(ReadSettingFromRegistry(strSection, "LastChosenAuthenticationMode", CStr(LastChosenAuthenticationMode)))
90:     Exit Sub
' Failures while reading, unprotecting or converting end here. Globals assigned before the failing
' line keep their new values.
L0:
100:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "mSharePoint.ReadCredential")
    End Sub

    ''' <summary>
    ''' Keeps the sign-in globals for the root site of strURL; the password only as ProtectedData
    ''' of the current user (Base64).
    ''' </summary>
    Public Sub SaveCredential(ByVal strURL As String)
10:     On Error GoTo L0
20:     Dim strSection As String = EncodeFolderPath(GetRootSiteURL(strURL))
30:     Dim strPassword As String = ""
40:     If Password <> "" Then strPassword = Convert.ToBase64String(Cryptography.ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(Password), Nothing, Cryptography.DataProtectionScope.CurrentUser))
50:     WriteSettingToRegistry(strSection, "UserName", UserName)
60:     WriteSettingToRegistry(strSection, "Password", strPassword)
70:     WriteSettingToRegistry(strSection, "Domain", Domain)
80:     WriteSettingToRegistry(strSection, "AuthenticationMode", CStr(CInt(AuthenticationMode)))
90:     WriteSettingToRegistry(strSection, "LastChosenAuthenticationMode", CStr(LastChosenAuthenticationMode))
100:    Exit Sub
' A failure partway through leaves some values written and the rest as they were. An empty
' Password is stored as "", and ReadCredential reads that back as empty without unprotecting it.
L0:
110:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "mSharePoint.SaveCredential")
    End Sub

    Public Function IsOffice365Site(ByVal strURL As String) As Boolean
        On Error Resume Next
        Return LCase(New Uri(strURL).Host).EndsWith(".sharepoint.com")
    End Function

    ''' <summary>
    ''' Image key of ilTree (fMain) for a list of the given template number.
    ''' </summary>
    Public Function GetSharePointListTypeIcon(ByVal ListType As Integer) As String
        ' Takes an Integer so that a raw template number works directly. GenericList (100) and any
        ' template not listed fall to "list".
        Select Case ListType
            Case enSharePointListType.Tasks
                Return "task"
            Case enSharePointListType.Events
                Return "event"
            Case enSharePointListType.Contacts
                Return "contact"
            Case enSharePointListType.Announcements
                Return "announcement"
            Case enSharePointListType.Links
                Return "link"
            Case enSharePointListType.Survey
                Return "survey"
            Case enSharePointListType.DiscussionBoard
                Return "discussion"
            Case enSharePointListType.IssueTracking
                Return "issue"
            Case enSharePointListType.GanttTasks
                Return "gantt"
            Case Else
                Return "list"
        End Select
    End Function

    ''' <summary>
    ''' Selects every item (IDs start at 1); GetListItems2 wraps it in &lt;Query&gt;.
    ''' </summary>
    Public Function GetAllItemQueryCAML() As String
        Return "<Where><Gt><FieldRef Name='ID' /><Value Type='Counter'>0</Value></Gt></Where>"
    End Function

    Public Enum SPNoteFieldType
        Plain = 0
        RichTextOnly = 1
        RichTextFullHtml = 2

    End Enum
End Module

''' <summary>
''' Web reference to SharePoint's forms sign-in service /_vti_bin/authentication.asmx, in the
''' style of a generated SOAP proxy. Only Login is used (cCSOM.AuthenticateFBASite).
''' </summary>
Namespace FormAuthenticationService

    <System.Web.Services.WebServiceBindingAttribute(Name:="AuthenticationSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>
    Partial Public Class Authentication
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' The attribute sends Login as a document/literal SOAP call under the Login action URI;
        ''' Wrapped puts username and password inside one Login element and unpacks the answer from
        ''' one wrapper.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/Login", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function Login(ByVal username As String, ByVal password As String) As LoginResult
            ' Invoke blocks until the service answers; a SOAP fault comes back as an exception,
            ' not as a result.
            Dim results() As Object = Me.Invoke("Login", New Object() {username, password})
            ' The first array element is the method's return value.
            Return CType(results(0), LoginResult)
        End Function
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>
    Partial Public Class LoginResult
        Public CookieName As String
        Public ErrorCode As LoginErrorCode
        Public TimeoutSeconds As Integer
    End Class

    ''' <summary>
    ''' The XML serializer reads and writes these members by name, so each name must match the
    ''' service's text exactly.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>
    Public Enum LoginErrorCode
        NoError
        NotInFormsAuthenticationMode
        PasswordNotMatch
    End Enum
End Namespace

Imports System.Net
Imports Microsoft.SharePoint.Client

''' <summary>
''' Microsoft 365 sign-in. The token comes from the sign-in service named by the setting
''' SP_TOKEN_SERVICE_URL and is kept per root site as registry value "actk".
''' </summary>
Module mAccessToken
    ''' <summary>
    ''' True once a context was built with a token, so ExecuteActionAgain may blank the kept token
    ''' and retry silently.
    ''' </summary>
    Public blnTriedAccessToken As Boolean = False

    ''' <summary>
    ''' Returns a context for strURL that sends the token as "Authorization: Bearer" on every
    ''' request. The kept token is reused; without one, UserName and Password are posted as the form
    ''' fields login and password and the plain-text answer is kept. Errors go back to the caller
    ''' (AuthenticateCredential), which classifies them, so a refused login reads "(401)".
    ''' </summary>
    Public Function GetAccessTokenFromSharePointServer(ByVal UserName As String, ByVal strURL As String) As ClientContext
        Dim strSection As String = Trim(EncodeFolderPath(GetRootSiteURL(strURL)))
        Dim strToken As String = ReadSettingFromRegistry(strSection, "actk")
        If strToken = "" Then
            Using objWebClient As New WebClient
                strToken = Trim(System.Text.Encoding.UTF8.GetString(objWebClient.UploadValues(Environ("SP_TOKEN_SERVICE_URL"), New System.Collections.Specialized.NameValueCollection From {{"login", UserName}, {"password", Password}})))
            End Using
            WriteSettingToRegistry(strSection, "actk", strToken)
        End If
        blnTriedAccessToken = True
        Dim objContext As ClientContext = New ClientContext(strURL)
        AddHandler objContext.ExecutingWebRequest, Sub(sender, e) e.WebRequestExecutor.RequestHeaders("Authorization") = "Bearer " & strToken
        Return objContext
    End Function
End Module

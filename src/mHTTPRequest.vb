' Fetches a URL's body as text and checks for a network connection. ExecuteUrl returns the body
' decoded as UTF-8 only for status 200 and turns every other outcome into an exception reading
' "Unable to execute URL.".
Option Explicit On
Imports System.IO
Imports System.Text
Imports System.Net

Public Module mHTTPRequest
   '
   Function ExecuteUrl(ByVal fullUrl As String, Optional ByVal bAllowAutoRedirect As Boolean = True, Optional ByVal iTimeout As Integer = -1) As String
      Dim strLocation As Integer = 10
      Dim request As HttpWebRequest = Nothing
      strLocation = 20
      Dim response As HttpWebResponse = Nothing
      ' SecurityProtocol is process-wide, so each call resets it for every later connection in the
      ' program.
      System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12 Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls
      strLocation = 30
      Try
         strLocation = 40
         request = CType(WebRequest.Create(fullUrl), HttpWebRequest)
         strLocation = 50
         request.AllowAutoRedirect = bAllowAutoRedirect
         strLocation = 60
         ' The default -1 is Timeout.Infinite, so without a value the request waits indefinitely;
         ' other values are milliseconds.
         request.Timeout = iTimeout
         strLocation = 70
         Try
            strLocation = 80
            response = CType(request.GetResponse(), HttpWebResponse)
            strLocation = 90
            Select Case response.StatusCode
               Case HttpStatusCode.OK
                  strLocation = 100
                  Dim stream As Stream = response.GetResponseStream()
                  strLocation = 110
                  Dim encode As Encoding = Encoding.UTF8
                  strLocation = 120
                  Dim reader As New StreamReader(stream, encode)
                  strLocation = 130
                  Dim str As String = reader.ReadToEnd()
                  strLocation = 140
                  Return str
               ' With redirects followed, a 301 or 302 is resolved before this point, so this case
               ' is met only when bAllowAutoRedirect is False.
               Case HttpStatusCode.Moved, HttpStatusCode.Redirect
                  strLocation = 160
                  Throw New Exception(String.Format("Unable to read response content.  URL has moved. StatusCode={0}.", response.StatusCode))

               Case HttpStatusCode.NotFound
                  strLocation = 180
                  Throw New Exception(String.Format("Unable to read response content. URL not found. StatusCode={0}.", response.StatusCode))

               Case Else
                  strLocation = 200
                  Throw New Exception(String.Format("Unable to read response content. StatusCode={0}.", response.StatusCode))

            End Select
         Catch exc As WebException
            strLocation = 220
            Throw New Exception("Unable to execute URL.", exc)
         Finally
            strLocation = 240
            ' Finally also runs after the Return above, so the response is closed once the body is
            ' read.
            If Not IsNothing(response) Then
               strLocation = 250
               response.Close()
               strLocation = 260
            End If
            strLocation = 270
         End Try
      Catch ex As Exception
         strLocation = 290
         ' Every failure, the status exceptions included, is wrapped again here, so callers find
         ' the cause one or two InnerException levels down.
         Throw New Exception("Unable to execute URL.", ex)
      End Try
   End Function

   ''' <summary>
   ''' Reports only whether a network connection is up; it sends nothing, so it says nothing about
   ''' reaching a given host.
   ''' </summary>
   Public Function IsOutsideNetworkAvailable() As Boolean
      Dim bIsGood As Boolean = False
      If My.Computer.Network.IsAvailable = True Then
         bIsGood = True
      Else
         bIsGood = False
      End If
      '
      Return bIsGood
   End Function
End Module

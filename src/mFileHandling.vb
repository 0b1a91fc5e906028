' String helpers for site URLs, file paths, login names and dates, plus shell launching and a
' process-bitness check. None keep state, so they can be called in any order. Most either jump on
' error to a label that reports through subGlobalErrorHandler with the routine name and Erl(),
' then return the type's default, or use Resume Next and carry on silently. Several URL helpers
' end with fncClearEndSlash, which drops one trailing / or \.
Imports System.IO
Imports System.Reflection.Assembly
Imports System.Globalization


Friend Module mFileHandling

   Public Function getURLwithoutHTTP(strRawURL As String) As String
10:      On Error GoTo L0
20:      If strRawURL = "" Then Exit Function
30:      Dim strURL As String = strRawURL

80:      strURL = Replace(strURL, "http:\\", "")
90:      strURL = Replace(strURL, "https:\\", "")

801:     strURL = Replace(strURL, "http://", "")
901:     strURL = Replace(strURL, "https://", "")

220:     getURLwithoutHTTP = fncClearEndSlash(strURL)
      Exit Function
L0:
240:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "getURLwithoutHTTP")
   End Function
   ''' <summary>
   ''' Keeps the text after the last \ or /, so "DOMAIN\jdoe" gives "jdoe" and a login with no
   ''' separator comes back whole. A trailing separator, as in "DOMAIN\", yields an empty name, so
   ''' the whole login is returned.
   ''' </summary>
   Public Function fncGetOnlyUserNameFromLoginBox(strLogin) As String
10:      On Error Resume Next
20:      Dim strUserName As String = ""
30:
      Dim i As Integer
40:      For i = Len(strLogin) To 1 Step -1
50:         If Mid$(strLogin, i, 1) = "\" Or Mid$(strLogin, i, 1) = "/" Then
60:            strUserName = Mid(strLogin, i + 1)
70:            Exit For
80:         End If
90:      Next i
100:     If strUserName = "" Then
110:        strUserName = strLogin
120:     End If
130:     fncGetOnlyUserNameFromLoginBox = strUserName
140:     Err.Clear()
   End Function

   Public Function TrimServerDisplayName(strURL As String) As String
      Dim strResult As String = LCase(strURL)

      strResult = Replace(strResult, "http://", "")
      strResult = Replace(strResult, "https://", "")

      TrimServerDisplayName = fncClearEndSlash(strResult)
   End Function

   ''' <summary>
   ''' Start failures are swallowed by Resume Next; subExecute instead offers the user a message.
   ''' </summary>
   Public Sub ExecuteShell(strFileorURL As String)

10:      On Error Resume Next
         ' As in subExecute: on Linux the system's opener opens the file or URL.
         If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", """" & strFileorURL & """")
         Else
20:      Process.Start(strFileorURL)
         End If

30:      Err.Clear()
   End Sub


   'It uses the string contained in strDateString to create a 
   'date value. It returns a date value or an empty date value if
   'the string contained cannot be converted to a date tijme value.
   Public Function GetCuluturedDate(strDateString As String) As Date
10:      On Error GoTo L1
20:
110:     Dim dtResult As DateTime
30:      If strDateString = "" Then Exit Function
40:      On Error Resume Next
50:      dtResult = strDateString
60:      If Err.Number <> 0 Then
70:         Err.Clear()
80:         On Error GoTo L1
90:
100:
120:        Dim sDatePattern As String = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
130:        If sDatePattern = "" Then
            ' Both ParseExact calls pair the current culture's pattern with InvariantInfo, so /
            ' and : match only / and :, and tt only AM or PM; under en-US "M/d/yyyy h:mm:ss tt"
            ' accepts "3/5/2021 2:07:09 PM".
            sDatePattern = "M/d/yyyy"
         End If

140:        Dim sTimePattern As String = CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern

150:        If sTimePattern = "" Then
            sTimePattern = "h:mm:ss tt"
         End If

160:        Dim sDateTimePattern As String = sDatePattern & " " & sTimePattern
170:        On Error Resume Next
180:        dtResult = DateTime.ParseExact(strDateString, sDateTimePattern, System.Globalization.DateTimeFormatInfo.InvariantInfo)
190:        If Err.Number <> 0 Then
200:           Err.Clear()
            ' This is the last attempt, date only. If it also fails, dtResult keeps its default of
            ' 1/1/0001 00:00, which is also what empty input returns.
            On Error Resume Next
220:           dtResult = DateTime.ParseExact(strDateString, sDatePattern, System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Err.Clear()
230:        End If
240:     End If
250:     Return dtResult
260:     Exit Function
' Reached only from steps outside the Resume Next regions, such as reading the culture's patterns;
' the function then returns the Date default.
L1:
270:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileHandling.GetCuluturedDate")
   End Function

   'Returns the file name without the extension(s)
   Public Function GetFileNameWithoutExtension(strFileName As String) As String
10:
20:
30:      On Error Resume Next
40:      Dim strFileNameNoPath As String = fncGetFileName(strFileName)
50:      If strFileNameNoPath = "" Then
         ' A path ending in a separator gives an empty name, so the full input is used. Only the
         ' last dot counts: "a.tar.gz" gives "a.tar"; with no dot, Left gets -1 and raises an
         ' error, Resume Next skips the assignment and the name returns unchanged.
         strFileNameNoPath = strFileName
      End If
60:      Dim intLastDot As Long = InStrRev(strFileNameNoPath, ".")
70:      strFileNameNoPath = Left(strFileNameNoPath, intLastDot - 1)
80:      Err.Clear()
90:      Return strFileNameNoPath
   End Function
   '
   '
   Public Function fncGetFileName(strFullPath As String) As String
10:      On Error GoTo L0
20:
30:      Dim i As Integer
      ' Starting from the whole input means a name with no \ or / comes back as is;
      ' "C:\data\list.xml" gives "list.xml".
      Dim strResult As String = strFullPath
40:      For i = Len(strFullPath) To 1 Step -1
50:         If Mid$(strFullPath, i, 1) = "\" Or Mid$(strFullPath, i, 1) = "/" Then
60:            strResult = Mid(strFullPath, i + 1)
70:            Exit For
         End If
90:      Next i

100:     Return strResult
L0:
120:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.fncGetFileName")
   End Function

   ' Strips the brackets from the listname - ex: (1000)
   Public Function StripBracketsFromListName(strList As String) As String
10:      On Error GoTo L0
20:      Dim strListName As String = ""
30:
40:      If Right(strList, 1) = ")" Then
50:         Dim intPOS As Integer = InStrRev(strList, "(")
60:         If intPOS > 0 Then
70:            strListName = Left(strList, intPOS - 1)
80:         End If
90:      Else
100:        strListName = strList
110:     End If
120:     Return Trim(strListName)
' "Tasks (1000)" gives "Tasks"; a name ending in ")" with no "(" gives "". Return leaves before
' this label, so it runs only on error.
L0:
140:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.StripBracketsFromListName")
   End Function

   ' Takes str http://zoom/test/sitetxt and returns http://zoom/
   Public Function GetRootSiteURL(strRawSite As String) As String
10:
20:      On Error Resume Next
30:
      Dim pos As Integer
40:      Dim strTempStr As String = strRawSite
50:      pos = InStr(9, strTempStr, "/")
60:      If pos > 0 Then
70:         strTempStr = Left(strTempStr, pos)
80:      End If
90:      Return strTempStr
100:     Err.Clear()
   End Function

   '
   Public Function ExtractDomainFromEmail(emailAddress As String) As String
10:      On Error GoTo L0
20:      If String.IsNullOrEmpty(emailAddress) Then
30:         Return Nothing
      End If
50:      Dim parts As String() = emailAddress.Split("@"c)
60:      If parts.Length = 2 Then
70:         Return parts(1)
      End If
90:      Return Nothing
L0:
120:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "OutlookCode.ExtractDomainFromEmail")
   End Function
   '
   Public Function GetValidServerURL(pUrl As String) As String
10:      On Error GoTo L0
      Dim strserverUrl As String = pUrl
20:      If Right(strserverUrl, 1) <> "/" Then
30:         strserverUrl = strserverUrl & "/"
40:      End If
50:      strserverUrl = LCase(strserverUrl)
60:      strserverUrl = Replace(strserverUrl, "http:\\", "http://")
70:      strserverUrl = Replace(strserverUrl, "https:\\", "https://")
80:      strserverUrl = Replace(strserverUrl, "\", "/")

90:      If Len(strserverUrl) < 2 Then Exit Function
      '
100:     If Left(strserverUrl, 7) <> "http://" Then
110:        If Left(strserverUrl, 8) <> "https://" Then
120:           strserverUrl = Replace(strserverUrl, "http:", "")
130:           strserverUrl = Replace(strserverUrl, "https:", "")
140:           strserverUrl = "http://" & strserverUrl
150:        End If
160:     End If
      Return strserverUrl
L0:
180:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "OutlookCode.GetValidServerURL")
   End Function
   '
   Public Function GetSQLDatabaseNameFromSiteUrl(pUrl As String) As String
10:      On Error GoTo L0
20:      Dim strSQLDatabase = fncClearEndSlash(pUrl)

30:      strSQLDatabase = Replace(strSQLDatabase, "http:\\", "")
40:      strSQLDatabase = Replace(strSQLDatabase, "https:\\", "")
50:      strSQLDatabase = Replace(strSQLDatabase, "http://", "")
60:      strSQLDatabase = Replace(strSQLDatabase, "https://", "")
70:      strSQLDatabase = Replace(strSQLDatabase, "\", "_")
80:      strSQLDatabase = Replace(strSQLDatabase, "/", "_")

      '
90:      strSQLDatabase = LCase(strSQLDatabase)
100:     Return strSQLDatabase
L0:
120:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "OutlookCode.GetSQLDatabaseNameFromSiteUrl")
   End Function
   '
   ' Returns true if application is running in 64-bit
   Public Function IsCurrentAppRunningIn64Bit() As Boolean
10:      On Error GoTo L0
20:      Dim bRet As Boolean = False
30:      If IntPtr.Size = 4 Then
40:         bRet = False
50:      ElseIf IntPtr.Size = 8 Then
60:         bRet = True
70:      End If
80:      Return bRet
L0:
100:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Outlook.IsCurrentAppRunningIn64Bit")
   End Function
   '
   ' "64-bit" or "32-bit", as the program runs now (shown in the title and About).
   Public Function GetBitness() As String
      ' Follows the process's pointer size, so a 32-bit process on a 64-bit system reports
      ' "32-bit".
      If IsCurrentAppRunningIn64Bit() Then
         Return "64-bit"
      Else
         Return "32-bit"
      End If
   End Function
   '
   'Returns the extension name from the file name without the dot.
   'E.g. from source\list.xml it shall return xml
   Public Function GetExtensionNameWithoutDotFromFileName(strFileName As String) As String
10:      On Error GoTo L0
20:      Dim strExt As String = ""
30:      Dim intPosit As Integer = 0
50:      intPosit = InStrRev(strFileName, ".")
      ' Takes everything after the last dot, lower-cased: "source\list.XML" gives "xml", no dot
      ' gives "", and "my.dir\file" gives "dir\file".
      If intPosit > 0 Then
60:         strExt = Right(strFileName, Len(strFileName) - intPosit)
      End If
90:      Return LCase(strExt)
L0:
110:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetExtensionNameWithoutDotFromFileName")
   End Function
End Module

Imports System.Globalization

''' <summary>
''' The licence state. Without a saved key the copy runs a 30-day trial counted from the first
''' start, whose date is kept in the registry value FirstStart (yyyy-MM-dd) under
''' HKEY_CURRENT_USER\Software\PeldeNor\DBES. A key saved in the all-users settings file (cSettings)
''' makes the copy registered: a key ending "EL" is an enterprise licence, any other a personal
''' one. A key ending "DX" is an extended trial: not registered, 15 more days from its activation
''' date, shown as an enterprise licence.
''' </summary>
Module mLicense

    Public objGlobalSettings As cSettings

    Public blnRegistered As Boolean
    Public blnEval As Boolean
    Public intRemainingdays As Integer
    Public strLicensedKey As String = ""
    Public strRegisteredEmail As String = ""
    Public strDateActivated As String = ""
    Public IsEnterpriseLicense As Boolean
    Public IsExtendedTrial As Boolean

    Private Const DATE_FORMAT As String = "yyyy-MM-dd"
    Private Const TRIAL_DAYS As Integer = 30
    Private Const EXTENDED_TRIAL_DAYS As Integer = 15

    ''' <summary>
    ''' Days left of a trial of intDays that began on strStartDate; an unreadable date leaves no
    ''' days.
    ''' </summary>
    Private Function fncDaysLeft(strStartDate As String, intDays As Integer) As Integer
        Dim dtStart As Date
        If Not Date.TryParseExact(strStartDate, DATE_FORMAT, CultureInfo.InvariantCulture, DateTimeStyles.None, dtStart) Then Return 0
        Return Math.Max(0, intDays - CInt(DateDiff(DateInterval.Day, dtStart, Today)))
    End Function

    ''' <summary>
    ''' Reads the licence from objGlobalSettings (ReadSettings must have run) and sets the state
    ''' above. The first call on a computer records today as the first start.
    ''' </summary>
    Public Sub subGetLicense()
10:     On Error GoTo L0
20:     Dim strFirstStart As String = ReadSettingFromRegistry("", "FirstStart")
30:     If strFirstStart = "" Then
40:         strFirstStart = Today.ToString(DATE_FORMAT, CultureInfo.InvariantCulture)
50:         WriteSettingToRegistry("", "FirstStart", strFirstStart)
60:     End If

70:     strLicensedKey = Trim(objGlobalSettings.LicenseKey)
80:     strRegisteredEmail = Trim(objGlobalSettings.RegisteredEmail)
90:     strDateActivated = Trim(objGlobalSettings.DateActivated)
100:    blnRegistered = False
110:    IsEnterpriseLicense = False
120:    IsExtendedTrial = False

130:    If strLicensedKey = "" Then
140:        intRemainingdays = fncDaysLeft(strFirstStart, TRIAL_DAYS)
150:    ElseIf Strings.Right(strLicensedKey, 2) = "DX" Then
160:        IsEnterpriseLicense = True
170:        IsExtendedTrial = True
180:        intRemainingdays = fncDaysLeft(strDateActivated, EXTENDED_TRIAL_DAYS)
190:    Else
200:        blnRegistered = True
210:        IsEnterpriseLicense = (Strings.Right(strLicensedKey, 2) = "EL")
220:        intRemainingdays = 0
230:    End If

240:    blnEval = blnRegistered Or intRemainingdays > 0
250:    Exit Sub
L0:
260:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "mLicense.subGetLicense")
    End Sub

    ''' <summary>
    ''' Stores strLicensedKey, strRegisteredEmail and today as the activation date in the all-users
    ''' settings file. Returns the message for the user (extended trial or licence applied), or ""
    ''' when the file could not be written.
    ''' </summary>
    Public Function SaveLicenseToSettingsFile(blnLicenseExpiration As Boolean) As String
10:     On Error GoTo L0
20:     strDateActivated = Today.ToString(DATE_FORMAT, CultureInfo.InvariantCulture)
30:     objGlobalSettings.LicenseKey = strLicensedKey
40:     objGlobalSettings.RegisteredEmail = strRegisteredEmail
50:     objGlobalSettings.DateActivated = strDateActivated
60:     If objGlobalSettings.SaveSettings() = "" Then Return ""
70:     If blnLicenseExpiration Then
80:         Return LANG_TRAIL_EXTENDED
90:     Else
100:        Return LANG_LICENSE_APPLIED_SUCCESSFULLY
110:    End If
L0:
120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "mLicense.SaveLicenseToSettingsFile")
    End Function

End Module

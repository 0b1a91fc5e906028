''' <summary>
''' Shows one of two panels depending on mLicense state: a trial panel with the days left, or a
''' registered panel with the key, email, activation date and edition. It also activates a key
''' entered by the user. The trimmed email and key are first checked against two built-in temporary
''' keys, and otherwise sent to a registration web service; a non-empty returned key counts as
''' success. On success the key and email go into mLicense and are saved, then settings and license
''' state are reloaded before the form closes.
''' </summary>
Public Class fLicense

    ''' <summary>
    ''' Both frames are hidden and moved to the top-left corner, so whichever one is shown sits in
    ''' the same place. The edition text is chosen by IsEnterpriseLicense first, then
    ''' IsExtendedTrial. strMessage only appears on the registered panel and is blank by default.
    ''' </summary>
    Public Sub subApplyLicense(Optional ByVal strMessage As String = "")
10:     On Error GoTo L0
20:     frameLicenseRegistered.Visible = False
30:     frameLicenseTrial.Visible = False
40:     frameLicenseTrial.Top = 0
50:     frameLicenseTrial.Left = 0
60:     frameLicenseRegistered.Left = 0
70:     frameLicenseRegistered.Top = 0
170:    If Not mLicense.blnRegistered Then
190:        lblLicenseDesc.Text = Replace(LANG_LICENSE_DESC, "[X]", 30)
200:        lblTrialDays.Text = Replace(LANG_DAYS_LEFT, "[X]", mLicense.intRemainingdays)
210:        frameLicenseTrial.Visible = True
220:
        Else
230:        Me.Text = LANG_LICENSE_INFORMATION
240:        txtLicenseKey.Text = mLicense.strLicensedKey
250:        txtRegisteredUser.Text = mLicense.strRegisteredEmail
260:        lblActivatedDate.Text = mLicense.strDateActivated
270:        If Not mLicense.IsEnterpriseLicense Then
310:            txtEdition.Text = "Personal License"
330:
            Else
340:            If mLicense.IsExtendedTrial Then
350:                txtEdition.Text = "Extended Trial license (" & mLicense.intRemainingdays & " days remaining.)"
360:
                Else
370:                txtEdition.Text = "Enterprise license"
380:
                End If
390:
            End If
400:        lblSuccess.Text = strMessage
410:        frameLicenseRegistered.Visible = True
420:
        End If
430:    Exit Sub
' Erl returns the numeric label of the failing statement, which is why the statements carry
' labels.
L0:
440:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "ApplyLicense")

    End Sub

    ''' <summary>
    ''' False means a request is running: the progress bar is shown and input is blocked. True
    ''' reverses this, and the activate handler calls it with True on both outcomes.
    ''' </summary>
    Private Sub subIdleProgressBar(blnProcess As Boolean)
10:     On Error Resume Next
20:     pb.Visible = Not blnProcess
30:     txtCode.Enabled = blnProcess
40:     txtRegisteredEmail.Enabled = blnProcess
50:     cmdBuyNow.Enabled = blnProcess
60:     Err.Clear()
    End Sub

    ''' <summary>
    ''' Because And binds tighter than Or, each temporary email is tested as a pair. Reuse is
    ''' refused only when the saved email and the typed email are both that same temporary address.
    ''' </summary>
    Private Sub cmdActivate_Click(sender As Object, e As EventArgs) Handles cmdActivate.Click
        ' Set only when the accepted key ends in "DX". It marks an extended trial rather than full
        ' registration, and it picks both the save mode and the confirmation text.
        Dim blnLicenseExpiration As Boolean
10:
20:
30:     On Error GoTo L0
40:     If Trim(txtCode.Text) = "" Or Trim(txtRegisteredEmail.Text) = "" Then
50:         lblWarning.Text = LANG_LICENSE_ENTER_AGAIN
60:
        Else
70:         If LCase(mLicense.strRegisteredEmail) = "demo@vendor.example" And LCase(Trim(txtRegisteredEmail.Text)) = "demo@vendor.example" Or LCase(mLicense.strRegisteredEmail) = "extendedtrial@vendor.example" And LCase(Trim(txtRegisteredEmail.Text)) = "extendedtrial@vendor.example" Then
80:             lblWarning.Text = "Sorry, the temporary license has already been used!"
90:             Exit Sub
            End If
110:        subIdleProgressBar(False)
            ' An empty result means the key was rejected or the server could not be reached.
            Dim strKey As String
120:        strKey = fncActivateLicense(Trim(txtRegisteredEmail.Text), Trim(txtCode.Text))
130:        If strKey = "" Then
140:            subIdleProgressBar(True)
150:            lblWarning.Text = LANG_LICENSE_INVALID
160:
            Else
170:            mLicense.blnEval = True
180:            subIdleProgressBar(True)
190:            mLicense.strLicensedKey = strKey
200:            mLicense.strRegisteredEmail = Trim(txtRegisteredEmail.Text)
210:            If Strings.Right(Trim(strKey), 2) = "DX" Then
220:                blnLicenseExpiration = True
230:                Me.TopMost = False
240:
                Else
250:                mLicense.blnRegistered = True
260:
                End If
                ' An empty save result skips the confirmation, but the settings reload and
                ' Me.Close below still run.
                Dim strResult As String
270:            strResult = mLicense.SaveLicenseToSettingsFile(blnLicenseExpiration)
280:            If strResult <> "" Then
290:                Me.Hide()
300:                If blnLicenseExpiration Then
310:                    MsgBox(LANG_TRAIL_EXTENDED, MsgBoxStyle.Information, "Database Exporter for SharePoint")
320:
                    Else
330:                    MsgBox(LANG_LICENSE_APPLIED_SUCCESSFULLY, MsgBoxStyle.Information, "Database Exporter for SharePoint")
340:
                    End If
350:
                End If
360:
370:
380:
390:            objGlobalSettings = New cSettings()
400:            objGlobalSettings.ReadSettings()
                ' Rebuilding objGlobalSettings and re-reading the license makes the newly saved
                ' license take effect without a restart.
                mLicense.subGetLicense()
410:
420:            Me.Close()
430:
            End If
440:
        End If
450:    Exit Sub
L0:
460:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cmdActivate.Click")

    End Sub

    ''' <summary>
    ''' True only for one of the two temporary emails (compared case-insensitively) paired with its
    ''' exact built-in key (case-sensitive and untrimmed). Every other pair returns the default
    ''' False.
    ''' </summary>
    Public Function fncIsLocalLicenses(strEmail As String, strKey As String) As Boolean
10:     On Error Resume Next
20:     If LCase(strEmail) = "demo@vendor.example" Then
30:         If strKey = "DEMO_KEY_PLACEHOLDER_DX" Then
40:             fncIsLocalLicenses = True
50:
            End If
60:
        Else
            If LCase(strEmail) = "extendedtrial@vendor.example" Then
70:             If strKey = "EXTENDED_TRIAL_KEY_PLACEHOLDER_DX" Then
80:                 fncIsLocalLicenses = True
90:
                End If
100:
            End If
        End If
110:    Err.Clear()
    End Function

    ''' <summary>
    ''' Returns the trimmed key when accepted and "" otherwise. A key ending "EL" selects one App
    ''' code in the request and any other suffix selects the second. Switching to Resume Next lets
    ''' Err.Number be inspected after the request: error 5 shows a possible-reason message, and
    ''' success requires the reply to contain "RegistrationSuccessful".
    ''' </summary>
    Public Function fncActivateLicense(strRegisteredEmail As String, strLicenseKey As String) As String
10:     On Error GoTo L1
        Dim strKey As String
20:     strKey = ""
30:     If fncIsLocalLicenses(strRegisteredEmail, strLicenseKey) Then
40:         strKey = Trim(strLicenseKey)
50:
        Else
60:
70:
            Dim strUrl As String, strReturn As String
80:         If Strings.Right(strLicenseKey, 2) = "EL" Then
90:             strUrl = "https://www.vendor.example/dbscripts/RegisterProduct.php?App=DBESEL&Email=" & Uri.EscapeDataString(strRegisteredEmail) & "&Key=" & Uri.EscapeDataString(strLicenseKey)
100:
            Else
110:            strUrl = "https://www.vendor.example/dbscripts/RegisterProduct.php?App=DBESSU&Email=" & Uri.EscapeDataString(strRegisteredEmail) & "&Key=" & Uri.EscapeDataString(strLicenseKey)
120:
            End If
130:        On Error Resume Next
140:        strReturn = mHTTPRequest.ExecuteUrl(strUrl, True, -1)
150:        If Err.Number = 5 Then
160:            lblFailedMessage.Text = LANG_LICENSE_FAILED_POSSIBLE_REASON
170:
            ElseIf Err.Number = 0 Then
180:            If InStr(1, strReturn, "RegistrationSuccessful") > 0 Then
190:                strKey = Trim(strLicenseKey)
200:
                End If
210:
            End If
220:
        End If
230:    Return strKey
240:    Exit Function
L1:
250:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fncActivateLicense")

    End Function

    Private Sub fLicense_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Called with no message, so the success label starts blank.
        subApplyLicense()
    End Sub

    Private Sub cmdBuyNow_Click(sender As Object, e As EventArgs) Handles cmdBuyNow.Click
        mUrl.PurchaseUrl()
    End Sub

    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Describes the current edition using the same order of checks as subApplyLicense. It then
    ''' switches to the trial panel so a new key can be activated.
    ''' </summary>
    Private Sub cmdChangeLicense_Click(sender As Object, e As EventArgs) Handles cmdChangeLicense.Click
10:     On Error Resume Next
20:
        Dim strMessage As String
30:     If Not mLicense.IsEnterpriseLicense Then
70:         strMessage = "a Personal License"
90:
        Else
100:        If mLicense.IsExtendedTrial Then
110:            strMessage = "an Extended Trial License"
120:
            Else
130:            strMessage = "an Enterprise License"
140:
            End If
150:
        End If
160:    lblTrialDays.Text = "You currently have " & strMessage
170:    lblLicenseDesc.Text = Replace(LANG_LICENSE_DESC, "[X]", 30)
180:    frameLicenseRegistered.Visible = False
190:    frameLicenseTrial.Visible = True
200:    Err.Clear()

    End Sub
End Class

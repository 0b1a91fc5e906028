''' <summary>
''' Shows a dialog where the user picks a SharePoint authentication mode and enters credentials, and
''' stores the result in shared mSharePoint fields instead of returning it. Load fills the mode list
''' and preselects the last chosen mode, which makes the visibility handler show only the fields
''' that mode uses. OK copies the relevant fields and the mode back, while Cancel blanks them and
''' sets Cancelled, so callers should check Cancelled after the dialog closes. The combo index is
''' compared directly with SPAuthenticationMode values, so the order of items added in Load must
''' match those values.
''' </summary>
Public Class login
    ''' <summary>
    ''' Each branch writes all three credential fields and blanks the ones its mode does not use, so
    ''' values from an earlier mode are not carried over. Any index that is not matched, such as
    ''' NTLM, falls to Else and takes the username, password and domain.
    ''' </summary>
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
10:     On Error GoTo ErrorHandler


20:     mSharePoint.Cancelled = False

30:     If cbModes.SelectedIndex = mSharePoint.SPAuthenticationMode.Office365 Then
40:         mSharePoint.UserName = Trim(UsernameTextBox.Text)
50:         mSharePoint.Password = ""
60:         mSharePoint.Domain = ""
70:
        ElseIf cbModes.SelectedIndex = mSharePoint.SPAuthenticationMode.DefaultCredentials Then

80:         mSharePoint.UserName = ""
90:         mSharePoint.Password = ""
100:        mSharePoint.Domain = ""

110:
        ElseIf cbModes.SelectedIndex = mSharePoint.SPAuthenticationMode.Forms Then

120:        mSharePoint.UserName = Trim(UsernameTextBox.Text)
130:        mSharePoint.Password = Trim(PasswordTextBox.Text)
            mSharePoint.Domain = ""

150:
        Else


160:        mSharePoint.UserName = Trim(UsernameTextBox.Text)
170:        mSharePoint.Password = Trim(PasswordTextBox.Text)
190:        mSharePoint.Domain = Trim(tbDomain.Text)

200:
        End If

210:    mSharePoint.AuthenticationMode = cbModes.SelectedIndex

220:    mSharePoint.LastChosenAuthenticationMode = cbModes.SelectedIndex

230:    Me.Close()

240:    Exit Sub

' Erl reports the numeric line label where the error occurred, which is why each statement is
' numbered; the form stays open after an error.
ErrorHandler:
250:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "login.OK_Click")
    End Sub

    ''' <summary>
    ''' LastChosenAuthenticationMode is left unchanged, so reopening the dialog still preselects the
    ''' previous choice even though the active mode falls back to default credentials.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

10:     On Error GoTo ErrorHandler

20:     mSharePoint.Cancelled = True

30:     mSharePoint.UserName = ""
40:     mSharePoint.Password = ""
50:     mSharePoint.Domain = ""


100:    mSharePoint.AuthenticationMode = mSharePoint.SPAuthenticationMode.DefaultCredentials

110:    Me.Close()

120:    Exit Sub

ErrorHandler:
130:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "login.Cancel_Click")
    End Sub

    ''' <summary>
    ''' Assigning SelectedIndex raises SelectedIndexChanged, which sets field visibility before the
    ''' text boxes are prefilled. A stored mode outside 0 to 3 makes that assignment fail, and the
    ''' handler then skips the prefill.
    ''' </summary>
    Private Sub login_Load(sender As Object, e As EventArgs) Handles MyBase.Load

10:     On Error GoTo ErrorHandler


150:    cbModes.Items.Clear()


160:    With cbModes
200:        .Items.Add("Microsoft 365")
170:        .Items.Add("Default Windows Credentials")
190:        .Items.Add("Forms")
180:        .Items.Add("NTLM")
210:        .SelectedIndex = mSharePoint.LastChosenAuthenticationMode

220:
        End With

260:    UsernameTextBox.Text = Trim(mSharePoint.UserName)
270:    PasswordTextBox.Text = Trim(mSharePoint.Password)
290:    tbDomain.Text = Trim(mSharePoint.Domain)

        Me.TopMost = False
300:    Exit Sub
ErrorHandler:
310:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "login.Load")
    End Sub

    ''' <summary>
    ''' Visibility mirrors OK_Click: Microsoft 365 shows only the username, default credentials
    ''' shows nothing, Forms adds the password, and any other mode also shows the domain with its
    ''' optional marker.
    ''' </summary>
    Private Sub cbModes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbModes.SelectedIndexChanged


10:     On Error GoTo ErrorHandler


30:     lblOptional.Visible = False

50:     If cbModes.SelectedIndex = mSharePoint.SPAuthenticationMode.Office365 Then
60:         UsernameLabel.Visible = True
70:         UsernameTextBox.Visible = True
80:         PasswordTextBox.Visible = False
90:         PasswordLabel.Visible = False
100:        tbDomain.Visible = False
110:        lblDomain.Visible = False
120:        lblOptional.Visible = False

130:
        ElseIf cbModes.SelectedIndex = mSharePoint.SPAuthenticationMode.DefaultCredentials Then


140:        UsernameLabel.Visible = False
150:        UsernameTextBox.Visible = False
160:        PasswordTextBox.Visible = False
170:        PasswordLabel.Visible = False
180:        tbDomain.Visible = False
190:        lblDomain.Visible = False
200:        lblOptional.Visible = False


210:
        ElseIf cbModes.SelectedIndex = mSharePoint.SPAuthenticationMode.Forms Then


220:        UsernameLabel.Visible = True
230:        UsernameTextBox.Visible = True
240:        PasswordTextBox.Visible = True
250:        PasswordLabel.Visible = True
260:        tbDomain.Visible = False
270:        lblDomain.Visible = False
280:        lblOptional.Visible = False

300:
        Else


310:        UsernameLabel.Visible = True
320:        UsernameTextBox.Visible = True
330:        PasswordTextBox.Visible = True
340:        PasswordLabel.Visible = True
350:        tbDomain.Visible = True
360:        lblDomain.Visible = True
370:        lblOptional.Visible = True


390:
        End If


400:    Exit Sub
ErrorHandler:
410:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "login.cbModes_SelectedIndexChanged")

    End Sub

    ''' <summary>
    ''' Errors from launching the Tag target are ignored, so a missing or invalid target does
    ''' nothing, and Err.Clear leaves no error state behind.
    ''' </summary>
    Private Sub lblConnectingTo_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblConnectingTo.LinkClicked

10:     On Error Resume Next
20:     lblConnectingTo.LinkVisited = True


30:     Diagnostics.Process.Start(lblConnectingTo.Tag)

40:     Err.Clear()

    End Sub

End Class

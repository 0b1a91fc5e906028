Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Collections.ObjectModel

''' <summary>J1 start, J17 layout kept, and the trial rules the start rests on.</summary>
Public Class StartTests

    ''' <summary>Starts the program as its application framework does and shows the main window.</summary>
    Public Shared Function StartProgram() As fMain
        Dim objApp = New PeldeNor.SharePoint.DatabaseExporter.My.MyApplication
        CallPrivate(objApp, "OnStartup", New StartupEventArgs(New ReadOnlyCollection(Of String)(New List(Of String))))
        CallPrivate(objApp, "OnCreateMainForm")
        Dim frm As fMain = objApp.GetType().GetProperty("MainForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(objApp)
        frm.Show()
        Pump()
        Return frm
    End Function

    <Fact>
    Public Sub StartShowsTrialStatus()
        ResetRegistry()
        Ui(Sub()
               Dim frm = StartProgram()
               Assert.Contains("You have 30 days left", frm.lblProgressMain.Text)
               Assert.Contains("Enter a SharePoint site URL to proceed", frm.lblProgressMain.Text)
               Assert.Equal("Unregistered version!", frm.sb.Items("List").Text)
               Assert.True(frm.frameURL.Enabled)
           End Sub)
    End Sub

    ''' <summary>
    ''' Runs body with the all-users settings file as body leaves it, then puts the file back as it
    ''' was (or deletes it), so that the machine is never left registered.
    ''' </summary>
    Private Shared Sub WithSettingsFile(ByVal body As Action)
        Dim strPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PeldeNor", "DBES", "Settings.xml")
        Dim strOld = If(File.Exists(strPath), File.ReadAllText(strPath), Nothing)
        Try
            body()
        Finally
            If strOld Is Nothing Then File.Delete(strPath) Else File.WriteAllText(strPath, strOld)
            Reload()
        End Try
    End Sub

    ''' <summary>Saves a key as a successful activation does (SaveLicenseToSettingsFile) and returns its message.</summary>
    Private Shared Function SaveKey(ByVal strKey As String) As String
        strLicensedKey = strKey
        strRegisteredEmail = "user@example.com"
        Return SaveLicenseToSettingsFile(Strings.Right(strKey, 2) = "DX")
    End Function

    ''' <summary>Reads the licence again from the settings file, as the start does.</summary>
    Private Shared Sub Reload()
        objGlobalSettings = New cSettings
        objGlobalSettings.ReadSettings()
        subGetLicense()
    End Sub

    <Fact>
    Public Sub TrialIsCountedFromTheFirstStartAndLapses()
        ResetRegistry()
        Ui(Sub()
               Try
                   ' The first start records the day; the trial counts from it.
                   Reload()
                   Assert.Equal(Today.ToString("yyyy-MM-dd"), ReadSettingFromRegistry("", "FirstStart"))
                   WriteSettingToRegistry("", "FirstStart", Today.AddDays(-10).ToString("yyyy-MM-dd"))
                   Reload()
                   Assert.Equal(20, intRemainingdays)
                   Assert.True(blnEval)
                   ' A first start in the future leaves no days.
                   WriteSettingToRegistry("", "FirstStart", Today.AddDays(1).ToString("yyyy-MM-dd"))
                   Reload()
                   Assert.False(blnEval)
                   ' Past the trial the start disables the URL frame and says so.
                   WriteSettingToRegistry("", "FirstStart", "2000-01-01")
                   Dim frm = StartProgram()
                   Assert.False(frm.frameURL.Enabled)
                   Assert.Contains("You have 0 days left", frm.lblProgressMain.Text)
                   Assert.Equal("The trial period has lapsed! You need to register to use this application further!", frm.sb.Items("Fields").Text)
                   Assert.Equal("Unregistered version!", frm.sb.Items("List").Text)
               Finally
                   ResetRegistry()
               End Try
           End Sub)
    End Sub

    <Fact>
    Public Sub SavedKeysDecideTheLicenceType()
        ResetRegistry()
        Dim lstSeen As New List(Of String)
        ' The licence dialog of a registered copy: Exit closes it; Change license goes back to the key entry.
        Dim objDialog As New Answer("Registered Version", DialogResult.Cancel,
                                    Sub(f)
                                        Dim frm As fLicense = f
                                        lstSeen.Add(frm.txtEdition.Text & "|" & frm.txtLicenseKey.Text & "|" & frm.txtRegisteredUser.Text)
                                        If lstSeen.Count = 1 Then
                                            frm.cmdExit.PerformClick()
                                            lstSeen.Add("Closed " & Not frm.Visible)
                                        Else
                                            frm.cmdChangeLicense.PerformClick()
                                            lstSeen.Add(frm.lblTrialDays.Text & "|" & frm.frameLicenseTrial.Visible)
                                        End If
                                    End Sub)
        Ui(Sub()
               WithSettingsFile(
                   Sub()
                       ' A key ending EL: a registered enterprise licence, no trial status at the start.
                       Assert.Equal(LANG_LICENSE_APPLIED_SUCCESSFULLY, SaveKey("ABC-EL"))
                       Dim frm = StartProgram()
                       Assert.True(blnRegistered And IsEnterpriseLicense And Not IsExtendedTrial)
                       Assert.Equal("", frm.sb.Items("List").Text)
                       Assert.Equal("Enter a SharePoint site URL to proceed", frm.lblProgressMain.Text)
                       frm.LicenseInformationToolStripMenuItem.PerformClick()
                       frm.LicenseInformationToolStripMenuItem.PerformClick()
                       ' Any other key: a personal licence.
                       SaveKey("ABC-PL")
                       Reload()
                       Assert.True(blnRegistered And Not IsEnterpriseLicense)
                       ' A key ending DX: an extended trial of 15 days from its activation, not registered.
                       Assert.Equal(LANG_TRAIL_EXTENDED, SaveKey("ABC-DX"))
                       Reload()
                       Assert.True(Not blnRegistered And IsExtendedTrial And IsEnterpriseLicense And blnEval)
                       Assert.Equal(15, intRemainingdays)
                       objGlobalSettings.DateActivated = Today.AddDays(-15).ToString("yyyy-MM-dd")
                       objGlobalSettings.SaveSettings()
                       Reload()
                       Assert.False(blnEval)
                   End Sub)
           End Sub, objDialog)
        Assert.Equal({"Enterprise license|ABC-EL|user@example.com", "Closed True", "Enterprise license|ABC-EL|user@example.com", "You currently have an Enterprise License|True"}, lstSeen)
    End Sub

    <Fact>
    Public Sub ClosingKeepsTheLayoutForTheNextStart()
        ResetRegistry()
        Dim objLogin As New Answer("Connect to", DialogResult.Cancel,
                                   Sub(f)
                                       Dim frmLogin As login = f
                                       frmLogin.cbModes.SelectedIndex = 3
                                       frmLogin.UsernameTextBox.Text = "spuser"
                                       frmLogin.PasswordTextBox.Text = "Passw0rd!"
                                       frmLogin.cmdOK.PerformClick()
                                   End Sub) With {.Optional = True}
        Ui(Sub()
               Dim frm = StartProgram()
               frm.txtURL.Text = SiteUrl & "/Lists/Projects/AllItems.aspx"
               frm.cmdLoadURL.PerformClick()
               Pump()
               frm.Size = New Drawing.Size(1000, 700)
               frm.splitMain.SplitterDistance = 300
               frm.fps.ActiveSheet.Columns(0).Width = 150
               frm.Close()
               frm = StartProgram()
               Assert.Equal(New Drawing.Size(1000, 700), frm.Size)
               Assert.Equal(300, frm.splitMain.SplitterDistance)
               frm.txtURL.Text = SiteUrl & "/Lists/Projects/AllItems.aspx"
               frm.cmdLoadURL.PerformClick()
               Pump()
               Assert.Equal(150, frm.fps.ActiveSheet.Columns(0).Width)
           End Sub, objLogin)
    End Sub

End Class

Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Collections.ObjectModel

''' <summary>The start, the layout kept for the next start, and the trial rules the start rests on.</summary>
Public Class StartTests

    ''' <summary>Starts the program as its application framework does and shows the main window.</summary>
    Public Shared Function StartProgram() As fMain
        ' The application object is built directly and its startup hooks are called by reflection,
        ' so no framework run loop is entered.
        Dim objApp = New PeldeNor.SharePoint.DatabaseExporter.My.MyApplication
        ' An empty argument collection makes the start behave as a launch with no command line.
        CallPrivate(objApp, "OnStartup", New StartupEventArgs(New ReadOnlyCollection(Of String)(New List(Of String))))
        ' This must follow OnStartup, as in the framework's own order, because it is what assigns
        ' the main form.
        CallPrivate(objApp, "OnCreateMainForm")
        ' MainForm is a protected property of the application base class, hence the NonPublic and
        ' Instance lookup.
        Dim frm As fMain = objApp.GetType().GetProperty("MainForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(objApp)
        frm.Show()
        ' Pumping after Show lets the load handlers set labels and layout before the caller
        ' asserts.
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
               ' The URL frame stays enabled while trial days remain; the lapsed-trial test
               ' expects it disabled.
               Assert.True(frm.frameURL.Enabled)
           End Sub)
    End Sub

    ''' <summary>Reads the licence again from the settings file, as the start does.</summary>
    Private Shared Sub Reload()
        ' The settings must be read before subGetLicense, which works from them.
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
                   ' On a reset registry, the first Reload records today's date in yyyy-MM-dd
                   ' form.
                   Assert.Equal(Today.ToString("yyyy-MM-dd"), ReadSettingFromRegistry("", "FirstStart"))
                   WriteSettingToRegistry("", "FirstStart", Today.AddDays(-10).ToString("yyyy-MM-dd"))
                   Reload()
                   ' With a first start 10 days back, 30 - 10 = 20 days remain and the program is
                   ' still in evaluation.
                   Assert.Equal(20, intRemainingdays)
                   Assert.True(blnEval)
                   ' Past the trial the start disables the URL frame and says so.
                   WriteSettingToRegistry("", "FirstStart", "2000-01-01")
                   Dim frm = StartProgram()
                   Assert.False(frm.frameURL.Enabled)
                   Assert.Contains("You have 0 days left", frm.lblProgressMain.Text)
                   Assert.Equal("The trial period has lapsed! You need to register to use this application further!", frm.sb.Items("Fields").Text)
                   Assert.Equal("Unregistered version!", frm.sb.Items("List").Text)
               Finally
                   ' Resetting in Finally keeps the old date from reaching other tests even when
                   ' an assert fails.
                   ResetRegistry()
               End Try
           End Sub)
    End Sub

    <Fact>
    Public Sub ClosingKeepsTheLayoutForTheNextStart()
        ResetRegistry()
        Dim objLogin As New Answer("Connect to", DialogResult.Cancel,
                                   Sub(f)
                                       Dim frmLogin As login = f
                                       ' The enum value is used directly as the combo index for
                                       ' NTLM.
                                       frmLogin.cbModes.SelectedIndex = SPAuthenticationMode.NTLM
                                       frmLogin.UsernameTextBox.Text = "spuser"
                                       frmLogin.PasswordTextBox.Text = "Passw0rd!"
                                       frmLogin.cmdOK.PerformClick()
                                   End Sub) With {.Optional = True}
        Ui(Sub()
               Dim frm = StartProgram()
               ' The first round sets the layout. The second and third check that it survived a
               ' close and restart, including one restart after it was saved again.
               For intStart = 1 To 3
                   ' Retrieve the site, then open its list Projects from the tree.
                   frm.txtURL.Text = SiteUrl
                   frm.cmdLoadURL.PerformClick()
                   Pump()
                   ' NodeClick is private, so it is called by reflection. The root's first child
                   ' is the Projects list, and opening it fills the grid whose column width is
                   ' kept.
                   CallPrivate(frm, "NodeClick", frm.tvSites.Nodes(0).Nodes(0))
                   Pump()
                   If intStart = 1 Then
                       frm.Size = New Drawing.Size(1000, 700)
                       frm.splitMain.SplitterDistance = 300
                       frm.fps.ActiveSheet.Columns(0).Width = 150
                   Else
                       Assert.Equal(New Drawing.Size(1000, 700), frm.Size)
                       Assert.Equal(300, frm.splitMain.SplitterDistance)
                       Assert.Equal(150, frm.fps.ActiveSheet.Columns(0).Width)
                   End If
                   ' The close stores the layout, and the next StartProgram is expected to restore
                   ' it.
                   frm.Close()
                   frm = StartProgram()
               Next
           End Sub, objLogin)
    End Sub

End Class

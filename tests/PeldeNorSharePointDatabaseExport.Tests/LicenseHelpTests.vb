''' <summary>The licence dialog, the Help menu and the KB dialog.</summary>
Public Class LicenseHelpTests

    ''' <summary>The files and URLs handed to the system's opener since intFrom lines, once intCount have come.</summary>
    Private Shared Function Opened(ByVal intFrom As Integer, ByVal intCount As Integer) As String()
        ' Starting from an empty array means a list file that never appears still yields an empty
        ' result, not Nothing, so the caller's equality assertion fails cleanly.
        Dim strLines() As String = {}
        ' Polls up to 50 times with 100 ms pauses, about 5 seconds in all. It stops early once at
        ' least intCount new lines are present; otherwise it returns whatever it read last, which
        ' may be fewer.
        For intTry = 1 To 50
            ' Skip(intFrom) drops entries written before the test began. For example, a file of 3
            ' lines at the start that now holds 4 yields only the newest line.
            If File.Exists(OpenedListFile) Then strLines = File.ReadAllLines(OpenedListFile).Skip(intFrom).ToArray()
            If strLines.Length >= intCount Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return strLines
    End Function

    ''' <summary>
    ''' Returns 0 while the list file does not exist yet. Each test takes this count before acting,
    ''' so that Opened sees only that test's own entries.
    ''' </summary>
    Private Shared Function OpenedCount() As Integer
        Return If(File.Exists(OpenedListFile), File.ReadAllLines(OpenedListFile).Length, 0)
    End Function

    <Fact>
    Public Sub LicenceDialogShowsTrialAndRefusesActivationHere()
        ' The expected "30 days left" relies on no first start having been recorded before this
        ' test.
        ResetRegistry()
        Dim intFrom = OpenedCount()
        Dim lstSeen As New List(Of String)
        ' The dialog is found by its title text and driven by the lambda. lstSeen collects the
        ' labels in the order the steps run, and the assertion after Ui compares that order.
        Dim objDialog As New Answer("This product can be evaluated", DialogResult.Cancel,
                                    Sub(f)
                                        Dim frm As fLicense = f
                                        lstSeen.Add(frm.lblTrialDays.Text)
                                        frm.txtRegisteredEmail.Text = "user@example.com"
                                        ' With an email but no code, the form itself refuses and
                                        ' shows the required-fields warning.
                                        frm.cmdActivate.PerformClick()
                                        lstSeen.Add(frm.lblWarning.Text)
                                        ' The key goes to the licence server, which can't be reached here.
                                        frm.txtCode.Text = "ABCD-1234-EL"
                                        ' Once both fields are filled, the refusal shows a failure
                                        ' label as well as the warning.
                                        frm.cmdActivate.PerformClick()
                                        lstSeen.Add(frm.lblWarning.Text & "|" & frm.lblFailedMessage.Text)
                                        ' The page this opens is checked through Opened after Ui
                                        ' returns.
                                        frm.cmdBuyNow.PerformClick()
                                    End Sub)
        Ui(Sub()
               Dim frm = StartTests.StartProgram()
               frm.LicenseInformationToolStripMenuItem.PerformClick()
               ' Because activation failed, the registered flag stays False and the status bar
               ' keeps the unregistered text.
               Assert.False(blnRegistered)
               Assert.Equal("Unregistered version!", frm.sb.Items("List").Text)
           End Sub, objDialog)
        Assert.Equal({"You have 30 days left to evaluate the product.",
                      "Registered Email and license key are required fields!",
                      "Invalid License Information!|Possible Reason: Please check your internet connection!"}, lstSeen)
        Assert.Equal({PURCHASE_PAGE}, Opened(intFrom, 1))
    End Sub

    <Fact>
    Public Sub HelpMenuOpensManualAndPagesAndShowsAbout()
        Dim intFrom = OpenedCount()
        Dim objAbout As New Answer("About Database Exporter for SharePoint")
        Ui(Sub()
               Dim frm = StartTests.StartProgram()
               ' The four menu items before About each hand one entry to the opener, so Opened
               ' waits for 4. About shows a dialog instead.
               frm.HelpManualToolStripMenuItem.PerformClick()
               frm.ContactUsToolStripMenuItem.PerformClick()
               frm.PurchaseALicenseToolStripMenuItem.PerformClick()
               frm.VisitProductWebsiteToolStripMenuItem.PerformClick()
               frm.AboutThisProductToolStripMenuItem.PerformClick()
           End Sub, objAbout)
        Dim strOpened = Opened(intFrom, 4)
        ' The manual next to the program's assembly (xunit runs a shadow copy of it, so the shipped
        ' file is looked for in the build folder).
        Assert.StartsWith("%PDF", File.ReadAllText(Path.Combine(Path.GetDirectoryName(New Uri(GetType(fMain).Assembly.CodeBase).LocalPath), "OLAPStatisticsSP.pdf")))
        ' The opener runs apart from the program, so the order of its notes is not kept.
        Dim strExpected = {Path.Combine(Path.GetDirectoryName(GetType(fMain).Assembly.Location), "OLAPStatisticsSP.pdf"), "https://www.peldenor.example/contact/", PURCHASE_PAGE, HOME_PAGE}
        ' Sorting both sides makes the check independent of order, but the number of entries must
        ' still match.
        Assert.Equal(strExpected.OrderBy(Function(s) s), strOpened.OrderBy(Function(s) s))
        Assert.Contains("PeldeNor Database Exporter for SharePoint", objAbout.Seen(0))
        ' The bitness comes from IntPtr.Size: it is 8 in a 64-bit process, giving "64-bit".
        Assert.Contains("Version " & fncAppVersion() & " (" & If(IntPtr.Size = 8, "64-bit", "32-bit") & ")", objAbout.Seen(0))
    End Sub

    <Fact>
    Public Sub KBDialogShowsTheMessageAndOpensTheLink()
        Dim intFrom = OpenedCount()
        Dim strSuggestion As String = ""
        Dim objKB As New Answer("Attention Needed!", DialogResult.Cancel,
                                Sub(f)
                                    Dim frm As frmErrorKBDialog = f
                                    strSuggestion = frm.txtSuggestion.Text
                                    frm.cmdOpenKB.PerformClick()
                                End Sub)
        ' As mDBCode's handlers call it for a missing ACE provider, with their link.
        Dim strLink = "https://www.vendor.example/kb/the-microsoft-ace-oledb-12-0-provider-is-not-registered-on-the-local-machine-4-2/"
        ' Only the description and the link are checked afterwards, in the suggestion text and in
        ' the opener's list.
        Ui(Sub() ShowErrorPeldeNorKBSite(strLink, "The 'Microsoft.ACE.OLEDB.12.0' provider is not registered on the local machine.", 5, 220, "Initialize"), objKB)
        Assert.Contains("Exception Description: The 'Microsoft.ACE.OLEDB.12.0' provider is not registered on the local machine.", strSuggestion)
        Assert.Contains(strLink, strSuggestion)
        ' Exactly one entry, the link, is expected since intFrom.
        Assert.Equal({strLink}, Opened(intFrom, 1))
    End Sub

End Class

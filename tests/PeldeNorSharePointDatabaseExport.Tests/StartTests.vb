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

End Class

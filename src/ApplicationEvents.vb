Namespace My

    ''' <summary>
    ''' Startup runs before fMain is made: it reads the window layout, the all-users settings file
    ''' and the licence state that fMain_Load shows.
    ''' </summary>
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
10:         On Error GoTo L0
20:         objUISettings = New cUISettings
30:         objUISettings.ReadMainFormUIValues()
40:         objGlobalSettings = New cSettings
50:         objGlobalSettings.ReadSettings()
60:         mLicense.subGetLicense()
70:         Exit Sub
L0:
80:         subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "MyApplication.Startup")
        End Sub
    End Class
End Namespace

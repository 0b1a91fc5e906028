''' <summary>
''' The settings file shared by all users of the computer, kept in the common application data
''' folder (ProgramData on Windows, /usr/share under Mono on Linux). It holds the licence: key,
''' registered e-mail and activation date.
''' </summary>
Public Class cSettings

    Public LicenseKey As String = ""
    Public RegisteredEmail As String = ""
    Public DateActivated As String = ""

    Private Function SettingsFilePath() As String
        SettingsFilePath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PeldeNor", "DBES", "Settings.xml")
    End Function

    ''' <summary>
    ''' A missing file leaves every value empty (no licence saved yet).
    ''' </summary>
    Public Sub ReadSettings()
10:     On Error GoTo L0
20:     If Not System.IO.File.Exists(SettingsFilePath()) Then Exit Sub
        Dim objSettings As XElement
30:     objSettings = XElement.Load(SettingsFilePath())
40:     LicenseKey = CStr(objSettings.Element("LicenseKey"))
50:     RegisteredEmail = CStr(objSettings.Element("RegisteredEmail"))
60:     DateActivated = CStr(objSettings.Element("DateActivated"))
70:     Exit Sub
L0:
80:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cSettings.ReadSettings")
    End Sub

    ''' <summary>
    ''' Returns the path of the file written, or "" when it could not be written.
    ''' </summary>
    Public Function SaveSettings() As String
10:     On Error GoTo L0
        Dim strPath As String = SettingsFilePath()
20:     System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(strPath))
        Dim objSettings As New XElement("Settings", New XElement("LicenseKey", LicenseKey), New XElement("RegisteredEmail", RegisteredEmail), New XElement("DateActivated", DateActivated))
30:     objSettings.Save(strPath)
40:     Return strPath
L0:
50:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cSettings.SaveSettings")
60:     Return ""
    End Function

End Class

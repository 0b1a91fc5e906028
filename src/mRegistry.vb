' Stores and reads the program's settings as string values under one fixed root key in the current
' user's registry. WriteSettingToRegistry and ReadSettingFromRegistry build a path from an
' optional section name and pass it to the generic WriteToRegistry and ReadFromRegistry, which map
' a RegistryHive value onto its root key. Per-list field choices go under a subkey named by
' EncodeFolderPath from the list URL, so the write and the read must encode the same URL.
' DeleteRootKey removes the whole tree at once.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32
''' <summary>
''' All settings are kept under HKEY_CURRENT_USER\Software\PeldeNor\DBES, so they are per user.
''' </summary>
Module mRegistry

    ' Site URL / list name of the list whose chosen fields fMain last wrote (WriteFieldsToRegistry).
    Public strFullRegistryPath As String

    ''' <summary>
    ''' An empty section writes straight into the root key, and any other section becomes a child
    ''' key that WriteToRegistry creates on demand. Resume Next swallows errors and the Boolean from
    ''' WriteToRegistry is not passed on, so the caller cannot tell whether the write happened.
    ''' </summary>
    Public Sub WriteSettingToRegistry(ByVal strSection As String, ByVal strFieldName As String, ByVal strValue As String)
        '10
        On Error Resume Next
        '20
        Dim strPath As String
        '30
        If strSection = "" Then
            '40
            strPath = "Software\PeldeNor\DBES"
            '50
        Else
            '60
            strPath = "Software\PeldeNor\DBES\" + strSection
            '70
        End If

        '80
        WriteToRegistry(RegistryHive.CurrentUser, strPath, strFieldName, strValue)
        '90
        Err.Clear()
        '100
        Exit Sub
ErrorHandler:
        '110
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "WriteSettingToRegistry")
    End Sub

    ''' <summary>
    ''' The stored value is trimmed. A blank or whitespace-only value returns strDefault, so a
    ''' stored empty value cannot be told apart from a missing one.
    ''' </summary>
    Public Function ReadSettingFromRegistry(ByVal strSection As String, ByVal strFieldName As String, Optional ByVal strDefault As String = "") As String
        '10
        On Error GoTo ErrorHandler
        '20
        Dim strPath As String
        '30
        '40
        If strSection = "" Then
            '50
            strPath = "Software\PeldeNor\DBES"
            '60
        Else
            '70
            strPath = "Software\PeldeNor\DBES\" + strSection
            '80
        End If
        '90
        ReadSettingFromRegistry = Trim(ReadFromRegistry(RegistryHive.CurrentUser, strPath, strFieldName))
        '100
        If Trim(ReadSettingFromRegistry) = "" Then ReadSettingFromRegistry = strDefault
        '110
        Exit Function
ErrorHandler:
        '130
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ReadSettingFromRegistry")

    End Function

    ''' <summary>
    ''' DeleteSubKeyTree removes the root key together with every section and list subkey below it.
    ''' If the key does not exist, the call throws and control goes to the handler, which shows the
    ''' error report and leaves the result False.
    ''' </summary>
    Public Function DeleteRootKey() As Boolean
        '10
        On Error GoTo ErrorHandler
        '20
        Dim blnExists As Boolean = False
        '30
        Dim Key As String = "Software\PeldeNor\DBES"
        '40
        My.Computer.Registry.CurrentUser.DeleteSubKeyTree(Key)
        '45
        DeleteRootKey = True
        '50
        Exit Function
ErrorHandler:
        '60
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DeleteRootKey")
    End Function

    ''' <summary>
    ''' Backslash is the registry path separator, so each one becomes '*' and the whole path stays
    ''' in a single key name instead of nested keys; for example C:\Data\Lists becomes
    ''' c:*data*lists. Forward slashes in URLs are allowed in key names and are kept as they are.
    ''' </summary>
    Public Function EncodeFolderPath(ByVal strPath As String) As String
        EncodeFolderPath = LCase(Replace(strPath, "\", "*"))
    End Function

    Public Sub WriteFieldsToRegistry(ByVal strListURL As String, ByVal strFields As String)
        '10
        On Error Resume Next
        '20
        WriteToRegistry(RegistryHive.CurrentUser, "Software\PeldeNor\DBES\" + EncodeFolderPath(strListURL), "Fields", strFields)
        '30
        Err.Clear()
        '40
        Exit Sub
ErrorHandler:
        '50
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "WriteFieldsToRegistry")
    End Sub
    ''' <summary>
    ''' Uses the same encoding as WriteFieldsToRegistry, so only the same URL, apart from letter
    ''' case, finds the stored fields. Unlike ReadSettingFromRegistry, the value is not trimmed and
    ''' no default is applied, so a missing key or value comes back empty.
    ''' </summary>
    Public Function ReadFieldsFromRegistry(ByVal strListURL As String) As String
        '10
        On Error Resume Next
        '20
        ReadFieldsFromRegistry = ReadFromRegistry(RegistryHive.CurrentUser, "Software\PeldeNor\DBES\" + EncodeFolderPath(strListURL), "Fields")
        '30
        Exit Function
        '40
        Err.Clear()
        '50
        Exit Function
ErrorHandler:
        '60
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ReadFieldsFromRegistry")
    End Function

    ''' <summary>
    ''' Only the six hives in the Select are mapped. Any other value, such as DynData, leaves
    ''' ParentKey Nothing, so nothing is written and the result is False. SetValue picks the
    ''' registry value type from the runtime type of Value, and any exception, such as missing write
    ''' access, also yields False.
    ''' </summary>
    Public Function WriteToRegistry(ByVal ParentKeyHive As RegistryHive, ByVal SubKeyName As String, ByVal ValueName As String, ByVal Value As Object) As Boolean
        ' if successful returns true 
        ' ParentKey would usually be windows.My.Computer.Registry.CurrentUser 
        ' Value can be almost any value
        ' ParentKeyHive enumerations: ClassesRoot, CurrentConfig, CurrentUser, DynData, LocalMachine, PerformanceData, Users) 
        Dim objRegSubKey As RegistryKey
        Dim returnMessage = ""
        Dim ParentKey As RegistryKey = Nothing
        Try
            Select Case ParentKeyHive
                Case RegistryHive.ClassesRoot
                    ParentKey = Registry.ClassesRoot
                Case RegistryHive.CurrentConfig
                    ParentKey = Registry.CurrentConfig
                Case RegistryHive.CurrentUser
                    ParentKey = Registry.CurrentUser
                Case RegistryHive.LocalMachine
                    ParentKey = Registry.LocalMachine
                Case RegistryHive.PerformanceData
                    ParentKey = Registry.PerformanceData
                Case RegistryHive.Users
                    ParentKey = Registry.Users
            End Select
            ' If user assigned a parent key 
            If Not ParentKey Is Nothing Then
                ' Open the subkey 
                objRegSubKey = ParentKey.OpenSubKey(SubKeyName, True) ' open as writable 
                ' Create subkey if it doesn't exist 
                If objRegSubKey Is Nothing Then
                    ' CreateSubKey also creates any missing intermediate keys, so the first write
                    ' to a new section builds the whole path in one step.
                    objRegSubKey = ParentKey.CreateSubKey(SubKeyName)
                End If
                ' Set the value you wanted to set, return true to calling function 
                objRegSubKey.SetValue(ValueName, Value)
                objRegSubKey.Close()
                WriteToRegistry = True
            End If
        Catch exc As Exception
            WriteToRegistry = False
        End Try
        Return WriteToRegistry
    End Function

    ''' <summary>
    ''' A missing key or value gives an empty result without raising. An unmapped Hive leaves
    ''' ParentKey Nothing, and the exception that follows is caught, with its message put in
    ''' ErrInfo. With Option Strict Off, a non-string value is converted to text, so a DWORD of 5
    ''' comes back as "5".
    ''' </summary>
    Public Function ReadFromRegistry(ByVal Hive As RegistryHive, ByVal Key As String, ByVal ValueName As String, Optional ByRef ErrInfo As String = "") As String
        ' Error trapping: If you set string variable as ByRef in calling function then you can return 
        ' the error message from this function
        Dim ParentKey As RegistryKey = Nothing
        Dim rk As RegistryKey = Nothing
        Dim strVal As String = ""
        Select Case Hive
            Case RegistryHive.ClassesRoot
                ParentKey = Registry.ClassesRoot
            Case RegistryHive.CurrentConfig
                ParentKey = Registry.CurrentConfig
            Case RegistryHive.CurrentUser
                ParentKey = Registry.CurrentUser
            Case RegistryHive.LocalMachine
                ParentKey = Registry.LocalMachine
            Case RegistryHive.PerformanceData
                ParentKey = Registry.PerformanceData
            Case RegistryHive.Users
                ParentKey = Registry.Users
        End Select
        ' Open subkey 
        Try
            Try
                rk = ParentKey.OpenSubKey(Key)
                ' If SubKey exists... 
                If Not rk Is Nothing Then
                    ' Retrieve the value 
                    strVal = rk.GetValue(ValueName)
                    rk.Close()
                End If
            Catch exc As Exception
                ErrInfo = exc.Message
            End Try
        Finally
            ' Give option to return an error message to calling function via a string input parameter 
            If ErrInfo = "" And strVal = "" Then
                ErrInfo = "No value found for requested registry key"
            End If
        End Try
        Return strVal
    End Function
    ''' <summary>
    ''' Opens the key read-only just to test for it, then closes it at once. Nothing is caught here:
    ''' an unmapped Hive or an unreadable key raises to the caller instead of returning False.
    ''' </summary>
    Public Function KeyExists(ByVal Hive As RegistryHive, ByVal Key As String) As Boolean
        Dim ParentKey As RegistryKey = Nothing
        Dim rk As RegistryKey = Nothing
        Dim strKey As String = ""
        Select Case Hive
            Case RegistryHive.ClassesRoot
                ParentKey = Registry.ClassesRoot
            Case RegistryHive.CurrentConfig
                ParentKey = Registry.CurrentConfig
            Case RegistryHive.CurrentUser
                ParentKey = Registry.CurrentUser
            Case RegistryHive.LocalMachine
                ParentKey = Registry.LocalMachine
            Case RegistryHive.PerformanceData
                ParentKey = Registry.PerformanceData
            Case RegistryHive.Users
                ParentKey = Registry.Users
        End Select

        rk = ParentKey.OpenSubKey(Key)
        If Not rk Is Nothing Then
            rk.Close()
            Return True
        Else
            Return False
        End If
    End Function
End Module

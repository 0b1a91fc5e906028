''' <summary>
''' Holds the main window's size, state and splitter position plus three grid column widths. These
''' are loaded from and saved to the MainForm section through ReadSettingFromRegistry and
''' WriteSettingToRegistry.
''' </summary>
Public Class cUISettings

    Public MainForm_Width As Integer
    Public MainForm_Height As Integer
    Public MainForm_WindowState As Integer
    Public MainForm_Splitter As Integer
    Public MainForm_Col_FieldName As Integer
    Public MainForm_Col_DataType As Integer
    Public MainForm_Col_IncludeInStatistics As Integer

    Public Sub ReadMainFormUIValues()

        ' A failed read or conversion leaves that field unchanged and moves on to the next
        ' setting; the Err.Clear at the end hides any such failure from the caller.
        On Error Resume Next

        ' The defaults are strings, converted implicitly to Integer on assignment.
        MainForm_WindowState = ReadSettingFromRegistry("MainForm", "WindowState", "0")
        MainForm_Width = ReadSettingFromRegistry("MainForm", "Width", "895")
        MainForm_Height = ReadSettingFromRegistry("MainForm", "Height", "600")
        MainForm_Splitter = ReadSettingFromRegistry("MainForm", "Splitter", "250")

        MainForm_Col_FieldName = ReadSettingFromRegistry("MainForm", "Col_FieldName", "120")
        MainForm_Col_DataType = ReadSettingFromRegistry("MainForm", "Col_DataType", "85")
        MainForm_Col_IncludeInStatistics = ReadSettingFromRegistry("MainForm", "Col_IncludeInStatistics", "125")

        Err.Clear()

    End Sub

    Public Sub SaveMainFormUIValues()

        On Error Resume Next

        WriteSettingToRegistry("MainForm", "Width", MainForm_Width)
        WriteSettingToRegistry("MainForm", "Height", MainForm_Height)
        WriteSettingToRegistry("MainForm", "WindowState", MainForm_WindowState)
        WriteSettingToRegistry("MainForm", "Splitter", MainForm_Splitter)

        ' Zero widths are replaced with the same defaults the reader uses, so a column is never
        ' stored as width 0; size and splitter values are written unchanged.
        If MainForm_Col_FieldName = 0 Then MainForm_Col_FieldName = 120
        If MainForm_Col_DataType = 0 Then MainForm_Col_DataType = 85
        If MainForm_Col_IncludeInStatistics = 0 Then MainForm_Col_IncludeInStatistics = 125

        WriteSettingToRegistry("MainForm", "Col_FieldName", MainForm_Col_FieldName)
        WriteSettingToRegistry("MainForm", "Col_DataType", MainForm_Col_DataType)
        WriteSettingToRegistry("MainForm", "Col_IncludeInStatistics", MainForm_Col_IncludeInStatistics)

        Err.Clear()

    End Sub

End Class

Option Strict Off
Option Explicit On
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Microsoft.VisualBasic.CallType

''' <summary>
''' Holds one shared Outlook instance in objOutlook, which is created once and reused by every later call
''' in this module.
''' </summary>
Module modErrorHandling
    Public strErrorMessage As String
    Private objOutlook As Object

    ''' <summary>
    ''' strKBURL is used as given for both the link target and the link text, with no escaping, so it
    ''' should already be a plain URL. Any error is cleared before returning.
    ''' </summary>
    Public Function ShowHTML(ByVal strKBURL As String)
        '10
        '20
        On Error Resume Next
        '30
        Dim strHTML As String = "<html>"
        '40
        strHTML = strHTML + "<head>"
        '50
        strHTML = strHTML + "<title>Refer to KB article for more reference</title>"
        '60
        strHTML = strHTML + "</head>"
        '70
        strHTML = strHTML + "<body>"
        '80
        strHTML = strHTML + "<font face=""Arial"" size=""2""><b>Refer to this KB article for a possible fix:</b><br>"
        '90
        strHTML = strHTML + "<i><a target=""_blank"" href=""" + strKBURL + """>" & strKBURL & "</a></i></font>"
        '100
        strHTML = strHTML + "</body>"
        '110
        strHTML = strHTML + "</html>"
        '120
        ShowHTML = strHTML
        '130
        Err.Clear()
    End Function
    ''' <summary>
    ''' Builds a plain-text report from the values passed in and shows it in a modal dialog, so the
    ''' caller waits until the dialog closes. Err is cleared before the report is built, so details
    ''' of the original error must come in through the parameters; only its Source is read first.
    ''' </summary>
    Public Sub subGlobalErrorHandler(ByVal strErrorDescription As String, ByVal intErrorNumber As Long, ByVal intErrorLine As Integer, ByVal strSubRoutine As String)
        Const strSource As String = "subGlobalErrorHandler"
        ' Read before On Error, which clears the caller's error.
        Dim strErrorSource As String = Err.Source
        '10
        '20
        On Error GoTo ErrorHandler
        '30
        Err.Clear()
        '40
        Dim strErrorMessageGlobal As String = "Database Exporter for SharePoint" + fncAppVersion() + vbCrLf
        '50
        strErrorMessageGlobal = strErrorMessageGlobal + "At Line: " & intErrorLine & vbCrLf
        '60
        strErrorMessageGlobal = strErrorMessageGlobal + "In Function: " + strSubRoutine + vbCrLf
        '70
        strErrorMessageGlobal = strErrorMessageGlobal + "Source: " + strErrorSource + vbCrLf
        '80
        strErrorMessageGlobal = strErrorMessageGlobal + "Exception Number: " & intErrorNumber & vbCrLf
        '90
        strErrorMessageGlobal = strErrorMessageGlobal + "Exception Description: " + strErrorDescription + vbCrLf
        '100
        strErrorMessageGlobal = strErrorMessageGlobal + "OS:" + My.Computer.Info.OSVersion + " (" + My.Computer.Info.OSPlatform + ")" + vbCrLf + vbCrLf

        '110
        With frmErrorReport
            '120
            .lblBuild.Text = "Build " + fncAppVersion()
            '130
            .txtReport.Text = strErrorMessageGlobal
            '140
            .ShowDialog()
            '150
        End With
ExitHere:
        '160
        Exit Sub
' A failure while building or showing the report is cleared and dropped, so it never reaches the
' caller and never calls this handler again.
ErrorHandler:
        '170
        Err.Clear()
        '180
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Does nothing when no Outlook instance can be obtained. The draft is saved before it is
    ''' displayed, so it is still kept even if showing it fails.
    ''' </summary>
    Public Sub subOpenEmail(ByVal strToSend As String)
        '10
        '20
        On Error Resume Next
        '30
        Call subGetOutlook()
        ' Declared as Object so its members are resolved at run time under Option Strict Off.
        Dim objMailItem As Object
        '40
        If Not (objOutlook Is Nothing) Then
            '50
            objMailItem = objOutlook.CreateItem(0)
            '60
            With objMailItem
                '70
                .To = "error@vendor.example"
                '80
                .Subject = "Exception: Database Exporter for SharePoint " + fncAppVersion()
                '90
                .Body = strToSend
                '100
                On Error Resume Next
                '110
                .Save()
                '120
                .Display()
                '130
                Err.Clear()
                '140
            End With
            '150
            objMailItem = Nothing
            '190
        End If
        '200
        objMailItem = Nothing
    End Sub
    Public Function fncAppVersion() As String
        fncAppVersion = Application.ProductVersion
    End Function
    ''' <summary>
    ''' Returns "" until subGetOutlook has set objOutlook; this function never starts Outlook itself.
    ''' </summary>
    Public Function OutlookVersion() As String
        OutlookVersion = ""
        If Not (objOutlook Is Nothing) Then
            OutlookVersion = objOutlook.Version
        End If
    End Function
    ''' <summary>
    ''' The order matters. It first attaches to a running Outlook, then tries version-specific
    ''' ProgIDs from newest to oldest, then the version-independent ProgID, and finally early
    ''' binding. Each step runs only while objOutlook is still Nothing, and Resume Next turns a failed
    ''' attempt into a fall-through to the next one. Afterwards it makes sure at least one explorer
    ''' window exists and is active.
    ''' </summary>
    Public Sub subGetOutlook()
        '10
        On Error Resume Next
        '20
        strErrorMessage = "Attempting to start MS Outlook 2000 or later"
        '30
        If objOutlook Is Nothing Then
            '40
            objOutlook = GetObject(, "Outlook.Application")
            '50
            If objOutlook Is Nothing Then
                '60
                objOutlook = CreateObject("Outlook.Application.16")
                '70
                If objOutlook Is Nothing Then
                    '80
                    objOutlook = CreateObject("Outlook.Application.15")
                    '90
                    If objOutlook Is Nothing Then
                        '100
                        objOutlook = CreateObject("Outlook.Application.14")
                        '110
                        If objOutlook Is Nothing Then
                            '120
                            objOutlook = CreateObject("Outlook.Application.12")
                            '130
                            If objOutlook Is Nothing Then
                                '140
                                objOutlook = CreateObject("Outlook.Application.11")
                                '150
                                If objOutlook Is Nothing Then
                                    '160
                                    objOutlook = CreateObject("Outlook.Application.10")
                                    '170
                                    If objOutlook Is Nothing Then
                                        '180
                                        objOutlook = CreateObject("Outlook.Application.9")
                                        '190
                                        If objOutlook Is Nothing Then
                                            '200
                                            objOutlook = CreateObject("Outlook.Application")
                                            '210
                                            If objOutlook Is Nothing Then
                                                '220
                                            End If
                                            '230
                                        End If
                                        '240
                                    End If
                                    '250
                                End If
                                '260
                            End If
                            '270
                        End If
                        '280
                    End If
                    '290
                End If
                '300
            End If
            '310
        End If
        '320
        If objOutlook Is Nothing Then
            '330
            On Error Resume Next
            '340
            objOutlook = New Outlook.Application
            '350
        End If
        '360
        If Not (objOutlook Is Nothing) Then

            '370
            If objOutlook.ActiveExplorer Is Nothing Then
                '380
                If objOutlook.Explorers.Count = 0 Then
                    '390
                    objOutlook.Explorers.Add(objOutlook.GetNamespace("MAPI").GetDefaultFolder(6))
                    '400
                End If
                '410
                objOutlook.Explorers.Item(1).Activate()
                '420
            End If
            '430
            Err.Clear()
            '440
        End If
    End Sub
End Module

Public Class frmErrorKBDialog

    Public KB_URL As String

    Private Sub frmErrorKBDialog_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' The numbered lines let Erl tell subGlobalErrorHandler where the failure happened.
    ''' </summary>
    Sub HTMLFromString(strKBURL As String)
10:      On Error GoTo ErrorHandler
20:
30:
40:      wwwKB.DocumentText = ShowHTML(strKBURL)
         ' Mono's WebBrowser has no HTML engine on Linux and shows nothing: the link goes under the message.
45:      If Environment.OSVersion.Platform = PlatformID.Unix Then txtSuggestion.AppendText(vbCrLf & vbCrLf & "Refer to this KB article for a possible fix:" & vbCrLf & strKBURL)
50:      On Error Resume Next
60:      Exit Sub

ErrorHandler:
70:      subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmErrorKBDialog.PreviewHTML")
End Sub

    ''' <summary>
    ''' Errors from ExecuteShell, such as an empty or unopenable KB_URL, are swallowed and cleared,
    ''' so the Open KB button never raises one.
    ''' </summary>
    Private Sub openKBArticleInBrowser(strKBURL As String)
1:       On Error Resume Next
2:           ExecuteShell(strKBURL)
3:       Err.Clear()
    End Sub

    Private Sub cmdOpenKB_Click(sender As System.Object, e As System.EventArgs) Handles cmdOpenKB.Click

        openKBArticleInBrowser(KB_URL)

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        Me.Close()

    End Sub

End Class

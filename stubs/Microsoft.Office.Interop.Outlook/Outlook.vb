' Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook): Outlook is a host program
' that is not here. Only what modErrorHandling calls. CreateObject("Outlook.Application") finds the
' Application class by its ProgId. A mail item's Save writes the draft as an .eml file into the
' folder named by the environment variable OUTLOOK_DRAFTS_DIR (default: <temp>/OutlookDrafts).
Imports System.Diagnostics
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Outlook

    <ProgId("Outlook.Application")>
    Public Class Application
        Public ReadOnly Property Explorers As New Explorers

        ' The Outlook version this stands in for.
        Public ReadOnly Property Version As String = "16.0.0.0"

        Public Function ActiveExplorer() As Explorer
            Return Explorers.objActive
        End Function

        ' 0 (olMailItem) is the only kind the project makes.
        Public Function CreateItem(intItemType As Integer) As MailItem
            Return New MailItem
        End Function

        Public Function GetNamespace(strType As String) As [NameSpace]
            Return New [NameSpace]
        End Function
    End Class

    Public Class [NameSpace]
        ' 6 is olFolderInbox.
        Public Function GetDefaultFolder(intFolderType As Integer) As MAPIFolder
            Return New MAPIFolder
        End Function
    End Class

    Public Class MAPIFolder
    End Class

    Public Class Explorers
        Private ReadOnly lstExplorers As New List(Of Explorer)
        Friend objActive As Explorer

        Public ReadOnly Property Count As Integer
            Get
                Return lstExplorers.Count
            End Get
        End Property

        ' An explorer window on objFolder.
        Public Function Add(objFolder As MAPIFolder) As Explorer
            lstExplorers.Add(New Explorer(Me))
            Return lstExplorers(lstExplorers.Count - 1)
        End Function

        ' Counted from 1, as in Outlook.
        Default Public ReadOnly Property Item(intIndex As Integer) As Explorer
            Get
                Return lstExplorers(intIndex - 1)
            End Get
        End Property
    End Class

    Public Class Explorer
        Private ReadOnly objExplorers As Explorers

        Friend Sub New(objExplorers As Explorers)
            Me.objExplorers = objExplorers
        End Sub

        Public Sub Activate()
            objExplorers.objActive = Me
        End Sub
    End Class

    Public Class MailItem
        Private strFile As String

        Public Property [To] As String
        Public Property Subject As String
        Public Property Body As String

        ' Writes the draft; saving again overwrites the same file.
        Public Sub Save()
            If strFile Is Nothing Then
                Dim strFolder = Environment.GetEnvironmentVariable("OUTLOOK_DRAFTS_DIR")
                If String.IsNullOrEmpty(strFolder) Then strFolder = Path.Combine(Path.GetTempPath(), "OutlookDrafts")
                Directory.CreateDirectory(strFolder)
                strFile = Path.Combine(strFolder, "Draft " & DateTime.Now.ToString("yyyyMMdd-HHmmss-fff") & ".eml")
            End If
            File.WriteAllText(strFile, "To: " & [To] & vbCrLf & "Subject: " & Subject & vbCrLf &
                "Date: " & DateTime.UtcNow.ToString("r") & vbCrLf & "X-Unsent: 1" & vbCrLf & "MIME-Version: 1.0" & vbCrLf &
                "Content-Type: text/plain; charset=utf-8" & vbCrLf & vbCrLf & Body)
        End Sub

        ' Outlook shows the draft in its window; here the system's opener shows the saved file.
        Public Sub Display()
            Process.Start(strFile)
        End Sub
    End Class

End Namespace

''' <summary>
''' One site or list of the tree. Sites fill sName and sURL; lists also fill GUID (braced), Count
''' (items) and ListType (template number).
''' </summary>
Public Class cField
    Public sName As String = ""
    Public sURL As String = ""
    Public GUID As String = ""
    Public Count As Integer = 0
    Public ListType As Integer = 0
End Class

' Holds one SharePoint field's settings as plain public fields; FromSPField fills them from a CSOM
' Field, and cSharePointFields stores the objects in its dictionary.
Imports Microsoft.SharePoint.Client

Public Class cSharePointField
    Public Name As String
    Public Caption As String
    Public bReadOnly As Boolean
    Public FieldType As FieldType
    Public ColName As String
    Public Merge As Boolean
    Public Alternatives As Object
    Public Hidden As Boolean
    Public [Sealed] As Boolean
    Public IsSelected As Boolean

    ''' <summary>
    ''' Copies identity and flags only, and ColName receives the field Id in braced GUID form;
    ''' Merge, Alternatives and IsSelected keep their current values.
    ''' </summary>
    Public Sub FromSPField(ByVal objField As Field)

        On Error GoTo L0

        bReadOnly = objField.ReadOnlyField
        Caption = objField.Title
        FieldType = objField.FieldTypeKind
        ColName = objField.Id.ToString("B")
        Name = objField.InternalName
        Hidden = objField.Hidden
        [Sealed] = objField.Sealed

        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SPField.FromSPField")

    End Sub


End Class

' Keeps a set of cSharePointField objects keyed by internal name and converts it to and from two
' other forms. One is a four-column grid array (ToArray/FromArray); the other is a delimited
' string (ToStringRecord/FromString). FromArray replaces the whole set, while FromString adds to
' whatever is already present. FromArray can take another instance as the reference for field
' types.
Imports Microsoft.SharePoint.Client

Public Class cSharePointFields

    ''' <summary>
    ''' The key is the field's internal name, and every loader in this class skips a name that is
    ''' already present.
    ''' </summary>
    Public dicList As Dictionary(Of String, cSharePointField) = New Dictionary(Of String, cSharePointField)

    Public Function ToArray() As Object

        On Error GoTo L0

        ' Rows run from 0 to Count-1, with columns for caption, type, internal name and selected
        ' flag; an empty dictionary gives a zero-row array.
        Dim tArray(dicList.Count - 1, 3)
        Dim objField As cSharePointField
        Dim i As Integer

        For Each objField In dicList.Values
            ' Nothing entries are skipped without advancing i, which leaves unfilled rows at the
            ' end of the array.
            If objField IsNot Nothing Then
                tArray(i, 0) = objField.Caption
                tArray(i, 1) = objField.FieldType
                tArray(i, 2) = objField.Name
                ' CInt of a Boolean gives -1 for True and 0 for False.
                tArray(i, 3) = CInt(objField.IsSelected)

                'increment index
                i += 1
            End If
        Next

        Return tArray

        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cSPFields.ToArray")

    End Function

    ''' <summary>
    ''' Rebuilds the list from a grid array in the ToArray column layout. Only rows with a non-empty
    ''' name and a non-zero include flag are kept, and the first included row for a name wins.
    ''' A field of objAllSharePointFields keeps its own type: the grid's type name (e.g. Integer)
    ''' may not map back to it.
    ''' </summary>
    Public Sub FromArray(ByVal varArray As Object, ByVal objAllSharePointFields As cSharePointFields)

        On Error GoTo L0

        Dim objField As cSharePointField = Nothing
        Dim i As Integer
        Dim blnInclude As Boolean
        Dim sFieldName As String = ""
        Dim strFieldInternalName As String
        Dim sFieldCaption As String = ""

        ' Starts from empty, so fields that are missing from the grid or not included are dropped.
        dicList = New Dictionary(Of String, cSharePointField)

        For i = 0 To UBound(varArray, 1)

            ' Pumps the message queue on each row so the UI stays responsive on large grids.
            Application.DoEvents()

            strFieldInternalName = varArray(i, 2)

            If strFieldInternalName <> "" Then
                If Not dicList.ContainsKey(strFieldInternalName) Then
                    objField = New cSharePointField

                    With objField
                        ' An empty include cell counts as excluded, and the 0 is written back into
                        ' the caller's array.
                        If varArray(i, 3) = "" Then varArray(i, 3) = 0
                        ' Implicit conversion: 0 becomes False, and any other number, such as
                        ' ToArray's -1, becomes True.
                        blnInclude = varArray(i, 3)
                        If blnInclude Then
                            .Name = strFieldInternalName
                            .Caption = varArray(i, 0)
                            .FieldType = GetEquivalentSharePointDataType(varArray(i, 1))
                            If objAllSharePointFields.dicList.ContainsKey(strFieldInternalName) Then .FieldType = objAllSharePointFields.dicList(strFieldInternalName).FieldType
                            .IsSelected = blnInclude
                            If Not dicList.ContainsKey(strFieldInternalName) Then dicList.Add(strFieldInternalName, objField)
                        End If
                    End With

                End If
            End If
        Next

        objField = Nothing

        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cSPFields.SetArray")

    End Sub

    ''' <summary>
    ''' Serialises each field as Name;Caption;FieldType, with FieldType written as its integer
    ''' value, and joins the records with ':'. For example, fields (Amt, Amount, t1) and (Dt, Date,
    ''' t2) give Amt;Amount;t1:Dt;Date;t2, and an empty set gives an empty string.
    ''' </summary>
    Public Function ToStringRecord() As String

        On Error GoTo L0

        Dim objField As cSharePointField
        Dim sRecord As String
        Dim sArrayString As String = ""
        Dim lngIndex As Long = 0

        If dicList.Count > 0 Then
            For Each objField In dicList.Values
                If objField IsNot Nothing Then
                    With objField
                        sRecord = .Name & ";"
                        sRecord = sRecord & .Caption & ";"
                        sRecord = sRecord & .FieldType
                    End With

                    If sArrayString <> "" Then
                        sArrayString = sArrayString & ":" & sRecord
                    Else
                        sArrayString = sRecord
                    End If
                End If
            Next
        End If

        objField = Nothing

        ToStringRecord = sArrayString

        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cSPFields.ToString")

    End Function

    ''' <summary>
    ''' Parses the ToStringRecord format into dicList without clearing it and marks each parsed
    ''' field as selected. A record needs at least three ';' parts, so empty or short records are
    ''' skipped. A type part that CInt cannot convert sends control to the handler, leaving earlier
    ''' records added and later ones unread.
    ''' </summary>
    Public Sub FromString(ByVal StringToParse As String)

        On Error GoTo L0

        Dim varRecords As Object
        Dim varRecordParts As Object
        Dim varRecord As Object
        Dim objSPField As cSharePointField

        varRecords = Split(StringToParse, ":")

        For Each varRecord In varRecords

            varRecordParts = Split(varRecord, ";")

            If UBound(varRecordParts) > 1 Then
                objSPField = New cSharePointField

                With objSPField
                    .Name = varRecordParts(0)
                    .Caption = varRecordParts(1)
                    .IsSelected = True
                    .FieldType = CInt(varRecordParts(2))
                End With

                ' Existing entries win over parsed duplicates.
                If Not dicList.ContainsKey(objSPField.Name) Then dicList.Add(objSPField.Name, objSPField)
            End If
        Next

        objSPField = Nothing

        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cSPFields.SetString")

    End Sub

End Class

Imports Microsoft.SharePoint.Client

''' <summary>
''' One list item: the item's value of each field of the list, keyed by internal field name.
''' </summary>
Public Class cData

    Private dicValues As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

    ''' <summary>
    ''' Keeps the value of every field of objListFields that the item carries. Fields that were not
    ''' loaded with the item are left out and later written as DBNull.
    ''' </summary>
    Public Sub FromSharePointListItem(ByVal objItem As ListItem, ByVal objListFields As cSharePointFields)
10:     On Error GoTo L0

        Dim objField As cSharePointField
        Dim objValue As Object = Nothing

20:     dicValues.Clear()
30:     For Each objField In objListFields.dicList.Values
40:         If objItem.FieldValues.TryGetValue(objField.Name, objValue) Then
50:             dicValues(objField.Name) = objValue
60:         End If
70:     Next

80:     Exit Sub
L0:
90:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cData.FromSharePointListItem")
    End Sub

    ''' <summary>
    ''' Writes each selected field into its column (GetSQLFriendlyField) in the form the column's
    ''' kind (GetDBType) takes: dates as Date, Yes/No as Boolean, numbers as Double or Decimal
    ''' (currency), everything else as text. A missing or empty value is written as DBNull.
    ''' </summary>
    Public Sub ToRS(ByVal dr As DataRow, ByVal objSelectedFields As cSharePointFields)
10:     On Error GoTo L0

        Dim objField As cSharePointField
        Dim objValue As Object
        Dim strText As String

20:     For Each objField In objSelectedFields.dicList.Values
30:         If objField.IsSelected = True Then
40:             objValue = Nothing
50:             dicValues.TryGetValue(objField.Name, objValue)
60:             strText = GetTextValue(objValue)

70:             If strText = "" Then
80:                 dr(GetSQLFriendlyField(objField.Name)) = DBNull.Value
90:             Else
100:                Select Case GetDBType(objField.FieldType)
                        Case DBDataType.eDate
110:                        dr(GetSQLFriendlyField(objField.Name)) = CDate(objValue)
120:                    Case DBDataType.eBoolean
130:                        dr(GetSQLFriendlyField(objField.Name)) = CBool(objValue)
140:                    Case DBDataType.eDouble
150:                        dr(GetSQLFriendlyField(objField.Name)) = CDbl(objValue)
160:                    Case DBDataType.eCurrency
170:                        dr(GetSQLFriendlyField(objField.Name)) = CDec(objValue)
180:                    Case Else
190:                        dr(GetSQLFriendlyField(objField.Name)) = strText
200:                End Select
210:            End If
220:        End If
230:    Next

240:    Exit Sub
L0:
250:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cData.ToRS")
    End Sub

    ''' <summary>
    ''' Text of a SharePoint value: a lookup gives its text, a user the display name, a URL the
    ''' address, several values are joined with ";". Nothing gives "".
    ''' </summary>
    Private Function GetTextValue(ByVal objValue As Object) As String
10:     On Error GoTo L0

        Dim objPart As Object
        Dim strText As String = ""

20:     If objValue Is Nothing Then
30:         strText = ""
40:     ElseIf TypeOf objValue Is FieldUserValue Then
50:         strText = CType(objValue, FieldUserValue).LookupValue
60:     ElseIf TypeOf objValue Is FieldLookupValue Then
70:         strText = CType(objValue, FieldLookupValue).LookupValue
80:     ElseIf TypeOf objValue Is FieldUrlValue Then
90:         strText = CType(objValue, FieldUrlValue).Url
100:    ElseIf TypeOf objValue Is Array Then
110:        For Each objPart In objValue
120:            If strText = "" Then
130:                strText = GetTextValue(objPart)
140:            Else
150:                strText = strText & ";" & GetTextValue(objPart)
160:            End If
170:        Next
180:    Else
190:        strText = CStr(objValue)
200:    End If

210:    Return strText
L0:
220:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cData.GetTextValue")
    End Function

End Class

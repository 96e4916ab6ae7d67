Imports Renlavex.SharePointConnector.Data.TypeConversion
Imports Renlavex.SharePointConnector.Data
Imports System.Text.RegularExpressions

''' <summary>
''' This is a SharePoint specific type converter. It will automatically be used by the interop layer when type converting fields retrieved from SharePoint.
''' </summary>
''' <remarks></remarks>
Friend Class UserIdConverter
    Inherits IntTypeConverter

    ''' <summary>
    ''' Marker value handed back by ConvertFromDbFunction; ConvertToSharePoint recognises it and
    ''' asks for the user's lookup ID rather than a literal value.
    ''' </summary>
    Friend Enum UserIdentity
        UserID = 0
    End Enum

    ''' <summary>
    ''' This is a lookup field. In the CAML Query we need to specify that we are looking for the user id here.
    ''' e.g. Author.ID
    ''' </summary>
    ''' <param name="expression"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function CanConvertFromDbFunction(ByVal expression As String) As Boolean
        ' The name is upper-cased before matching, so FunctionNameUserId can only match if it is
        ' itself upper case. A Nothing name raises an exception here.
        Select Case expression.ToUpper
            Case FunctionNameUserId
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' This is a lookup field. In the CAML Query we need to specify that we are looking for the user id here.
    ''' e.g. Author.ID
    ''' </summary>
    ''' <param name="expression"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ConvertFromDbFunction(ByVal expression As String) As Object
        ' Same upper-case match as CanConvertFromDbFunction; any other name falls back to the
        ' integer converter.
        Select Case expression.ToUpper
            Case FunctionNameUserId
                Return UserIdentity.UserID
            Case Else
                Return MyBase.ConvertFromDbFunction(expression)
        End Select
    End Function

    ''' <summary>
    ''' This is a lookup field. It refers to a reference list. When CAML queries are parsed, this function will ensure that any values passed in are converted to their ID's in the reference list.
    ''' </summary>
    ''' <param name="val"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ConvertFromSystemType(ByVal val As Object) As Object
        ' A numeric string becomes an Integer user ID ("42" gives 42), any other non-empty string
        ' passes through unchanged, and an empty string becomes DBNull. Nothing is not a String,
        ' so it goes to the base converter.
        If TypeOf (val) Is String Then
            If Not String.IsNullOrEmpty(DirectCast(val, String)) Then
                Dim result As Integer
                If Integer.TryParse(DirectCast(val, String), result) Then
                    Return result 'They have passed in the userid directly
                Else
                    Return val
                End If
            Else
                Return DBNull.Value
            End If
        End If
        Return MyBase.ConvertFromSystemType(val)
    End Function

    ''' <summary>
    ''' This is a lookup field. In the back end this field refers to another table.
    ''' This function returns the user id that leads the value retrieved from SharePoint.
    ''' </summary>
    ''' <param name="val"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ConvertFromSharePoint(ByVal val As String) As Object
        If Not String.IsNullOrEmpty(val) Then
            Dim result As Integer

            ''This is a different value here which needs to be handled in a certain way.
            ''This is the format of the display value : <userid>;#<username>
            Dim userAndId As String() = Regex.Split(val, SharePointKeySeparator)

            ' Only the part before the separator is read, so "7;#name" gives 7.
            ' SharePointKeySeparator is treated as a regular expression pattern. A non-numeric ID
            ' or an empty value yields DBNull.
            If Integer.TryParse(userAndId(0), result) Then
                Return result
            End If
        End If
        Return DBNull.Value
    End Function

    ''' <summary>
    ''' This is a lookup field. When data is being inserted or updated in the back end table it will contain the key value in the reference table.
    ''' e.g. If "Use" refers to a table of { {1, John Smith}, {2, Jane Doe}, {3, The Boss} } we will be updating AUTHOR with a value of "1".
    ''' </summary>
    ''' <param name="row"></param>
    ''' <param name="val"></param>
    ''' <param name="columnName"></param>
    ''' <param name="strictMode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ConvertToSharePoint(ByVal row As System.Data.DataRow, ByVal val As Object, ByVal columnName As String, ByVal strictMode As Boolean) As SharePointCAMLField
        'The val is definatly the UserId
        If TypeOf (val) Is UserIdentity Then
            ' The user-ID marker maps to a reference to the lookup ID field, not to a value.
            Return New SharePointCAMLField(CamlFieldUserId, FieldNameMetaDataLookupID, False, False)
        ElseIf TypeOf (val) Is Integer Then
            'It can be the user Id, or an index for a lookup field
            If strictMode AndAlso DirectCast(val, Integer) < 0 Then
                ' Negative values are rejected only in strict mode; otherwise they fall through and
                ' are sent as an empty value.
                Throw SharepointConnectorException.Exception(String.Format("The value [{1}] for the lookup field [{0}] is invalid. Please specify a value from the reference table.", CStr(row(FieldNameSchemaColumnName)), columnName))
            End If
            ' The last-editor column is sent with FieldNameUser and both flags set, unlike other
            ' lookup columns.
            If columnName = FieldNameMetaDataLastEditor Then
                Return New SharePointCAMLField(CStr(val), FieldNameUser, True, True)
            Else
                ' Positive values are sent as the reference key (5 gives "5"); zero, and negative
                ' values outside strict mode, clear the lookup with an empty value.
                If DirectCast(val, Integer) > 0 Then
                    Return New SharePointCAMLField(CStr(val), True)
                Else
                    Return New SharePointCAMLField(String.Empty, True)
                End If
            End If
        Else
            ' Non-integer values are accepted only for the last-editor column, sent as their
            ' string form; any other column raises an error.
            If columnName = FieldNameMetaDataLastEditor Then
                Return New SharePointCAMLField(CStr(val), True)
            Else
                Throw SharepointConnectorException.Exception(String.Format("The value [{1}] for the lookup field [{0}] is invalid. Please specify a value from the reference table.", CStr(row(FieldNameSchemaColumnName)), columnName))
            End If
        End If
    End Function

    ''' <summary>
    ''' This adds the rows of information needed to reconstruct the back end table in the Modter. It needs to be forward and reverse engineered back to SQL Server.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetDSInfo(ByVal ds As DataTable)
        ' Adds one Int32 metadata row each for FieldNameUserId and FieldNameUser.
        For Each field In New String() {FieldNameUserId, FieldNameUser}
            Dim dr As DataRow = ds.NewRow
            dr.Item(FieldNameMetaDataSqlColumn) = field
            dr.Item(FieldNameMetaDataSqlType) = SharePointDbType.Integer_Int32
            dr.Item(FieldNameMetaDataSqlDataLength) = 0
            dr.Item(FieldNameMetaDataSharePointColumn) = field
            dr.Item(FieldNameMetadataSharePointDisplayName) = Nothing
            dr.Item(FieldNameMetaDataSharePointFieldType) = IntegerPrimaryFieldType
            ' This is a comparison, not an assignment: only the row named FieldNamePrimaryUserId
            ' is flagged as primary key.
            dr.Item(FieldNameMetaDataSharePointIsPrimarKey) = field = FieldNamePrimaryUserId
            dr.Item(FieldNameMetaDataSharePointStoredAsText) = True
            dr.Item(FieldNameMetaDataSharePointIsNullable) = False
            dr.Item(FieldNameMetaDataSharepointIsIndexed) = True
            dr.Item(FieldNameMetaDataSharepointUseDefault) = True
            dr.Item(FieldNameMetaDataSharepointIsInNewForm) = False
            dr.Item(FieldNameMetaDataSharepointIsInEditForm) = True
            dr.Item(FieldNameMetaDataSharepointHasLookupReference) = True
            dr.Item(FieldNameMetaDataSharePointIsDependentLookup) = False
            dr.Item(FieldNameMetaDataSharepointIsCalculated) = False
            dr.Item(FieldNameMetaDataSharepointKeyColumnType) = 0
            dr.Item(FieldNameMetaDataSharepointDataLength) = 0
            dr.Item(FieldNameMetaDataSharepointDefaultValue) = DBNull.Value
            dr.Item(FieldNameMetaDataSharepointIsReadOnly) = False
            dr.Item(FieldNameMetaDataSqlHasReferenceColumn) = Nothing
            dr.Item(FieldNameMetaDataSharePointChoices) = Nothing
            dr.Item(FieldNameMetaDataSharePointDisplayFormat) = Nothing
            ' The table must already define every metadata column set above, or setting an item
            ' raises an exception.
            ds.Rows.Add(dr)
        Next
    End Sub
End Class

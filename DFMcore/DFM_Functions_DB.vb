''' <summary>
''' Typed reads of DataRow fields. A column that is absent from the table or holds DBNull yields
''' the empty value ("", Nothing, 0 or False) instead of throwing, so files lacking a column
''' still load.
''' </summary>
Public Class DFM_Functions_DB

    ''' <summary>
    ''' Columns.Contains matches the name regardless of case, so "title" finds a column named
    ''' "Title". Any other value goes through CStr.
    ''' </summary>
    Public Function GetStringFieldFromRow(ByRef rowSource As DataRow, ByVal sFieldName As String) As String
        If rowSource.Table.Columns.Contains(sFieldName) = True Then
            If TypeOf rowSource.Item(sFieldName) Is DBNull Then
                Return ""
            Else
                Return CStr(rowSource.Item(sFieldName))
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Nothing for a DateTime is DateTime.MinValue, so callers must test for that value. A value
    ''' that CDate cannot convert, such as non-date text, still throws.
    ''' </summary>
    Public Function GetDateFieldFromRow(ByRef rowSource As DataRow, ByVal sFieldName As String) As DateTime
        If rowSource.Table.Columns.Contains(sFieldName) = True Then
            If TypeOf rowSource.Item(sFieldName) Is DBNull Then
                Return Nothing
            Else
                Return CDate(rowSource.Item(sFieldName))
            End If
        Else
            Return Nothing
        End If
    End Function

    Public Function GetDecimalFieldFromRow(ByRef rowSource As DataRow, ByVal sFieldName As String) As Decimal
        If rowSource.Table.Columns.Contains(sFieldName) = True Then
            If TypeOf rowSource.Item(sFieldName) Is DBNull Then
                Return 0
            Else
                Return CDec(rowSource.Item(sFieldName))
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' CInt rounds a fraction to the nearest even integer on a tie, so 2.5 gives 2 and 3.5 gives 4.
    ''' A value beyond the Integer range throws OverflowException.
    ''' </summary>
    Public Function GetIntegerFieldFromRow(ByRef rowSource As DataRow, ByVal sFieldName As String) As Integer
        If rowSource.Table.Columns.Contains(sFieldName) = True Then
            If TypeOf rowSource.Item(sFieldName) Is DBNull Then
                Return 0
            Else
                Return CInt(rowSource.Item(sFieldName))
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' CBool turns any nonzero number into True and parses the text "True" and "False". Other text
    ''' throws.
    ''' </summary>
    Public Function GetBooleanFieldFromRow(ByRef rowSource As DataRow, ByVal sFieldName As String) As Boolean
        If rowSource.Table.Columns.Contains(sFieldName) = True Then
            If TypeOf rowSource.Item(sFieldName) Is DBNull Then
                Return False
            Else
                Return CBool(rowSource.Item(sFieldName))
            End If
        Else
            Return False
        End If
    End Function

End Class

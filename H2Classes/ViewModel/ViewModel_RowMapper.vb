Imports System.Reflection
Imports SkClasses.Common.SkStringMath

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' Copies between a DataSet row and a model whose properties are named &lt;table&gt;_&lt;column&gt;
    ''' (Row_T030_設計書, Row_T031_設計書_積算): a property T031_A042_xxx takes the row's column A042_xxx,
    ''' or else the first column of code A042. Properties &lt;table&gt;_M900_&lt;key&gt; / _M015_&lt;key&gt; are
    ''' parameters (key=value;...) of the row's M900 / M015 column. Dictionary properties (T030_M015_dic追加項目) hold
    ''' no single column value and are left out.
    ''' </summary>
    Friend NotInheritable Class ViewModel_RowMapper

        ''' <summary>
        ''' Only the Shared methods are used, so the constructor is private and no instance can be
        ''' made.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Tries the exact column name first, then falls back to the code: for rest "A042_xxx" with
        ''' no such column, code is "A042" and the result is the first column, in table order, whose
        ''' name starts with "A042_"; Nothing when none matches.
        ''' </summary>
        Private Shared Function ColumnFor(ByVal table As DataTable, ByVal rest As String) As DataColumn
            If table.Columns.Contains(rest) Then Return table.Columns(rest)
            Dim code As String = rest.Substring(0, Math.Min(4, rest.Length))
            Return table.Columns.Cast(Of DataColumn)().FirstOrDefault(Function(c) c.ColumnName.StartsWith(code & "_"))
        End Function

        ''' <summary>
        ''' Finds the first column whose name starts with "M900_" or "M015_"; the parameter key
        ''' after it plays no part in the lookup.
        ''' </summary>
        Private Shared Function ParamColumn(ByVal table As DataTable, ByVal code As String) As DataColumn
            Return table.Columns.Cast(Of DataColumn)().FirstOrDefault(Function(c) c.ColumnName.StartsWith(code & "_"))
        End Function

        ''' <summary>
        ''' Keeps only writable, non-indexed, non-dictionary properties whose name after the prefix
        ''' starts with a letter, three digits and "_". For example, with prefix "T031_",
        ''' "T031_A042_xxx" qualifies through "A042_xxx".
        ''' </summary>
        Private Shared Function Props(ByVal model As Object, ByVal prefix As String) As IEnumerable(Of PropertyInfo)
            Return model.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance).
                         Where(Function(p) p.Name.StartsWith(prefix) AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0 AndAlso
                                           Not GetType(System.Collections.IDictionary).IsAssignableFrom(p.PropertyType) AndAlso
                                           System.Text.RegularExpressions.Regex.IsMatch(p.Name.Substring(prefix.Length), "^[A-Z]\d{3}_"))
        End Function

        ''' <summary>
        ''' A name starting with "M900_M_予備" is not a parameter, so it is mapped as a plain column
        ''' through ColumnFor.
        ''' </summary>
        Private Shared Function IsParam(ByVal rest As String) As Boolean
            Return (rest.StartsWith("M900_") OrElse rest.StartsWith("M015_")) AndAlso Not rest.StartsWith("M900_M_予備")
        End Function

        ''' <summary>The row's values into the model (prefix "T031_" etc.).</summary>
        Public Shared Sub RowToModel(ByVal row As DataRow, ByVal model As Object, ByVal prefix As String)
            ' Parameter keys are the text after the five-character column code. For example,
            ' "M015_abc" reads key "abc" from the column starting with "M015_".
            Dim sk As New SkStringData
            For Each p In Props(model, prefix)
                Dim rest As String = p.Name.Substring(prefix.Length)
                Dim value As Object = Nothing
                If IsParam(rest) Then
                    Dim col As DataColumn = ParamColumn(row.Table, rest.Substring(0, 4))
                    ' A missing or null column leaves the model's property as it was.
                    If col Is Nothing OrElse row.IsNull(col) Then Continue For
                    value = sk.PrmGet(row(col), rest.Substring(5))
                Else
                    Dim col As DataColumn = ColumnFor(row.Table, rest)
                    If col Is Nothing OrElse row.IsNull(col) Then Continue For
                    value = row(col)
                End If
                Try
                    ' Converts to the underlying type for Nullable properties. A failed cast,
                    ' format or overflow is ignored, so the property keeps its earlier value.
                    p.SetValue(model, Convert.ChangeType(value, If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)), Nothing)
                Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
                End Try
            Next
        End Sub

        ''' <summary>The model's values into the row (plain columns; parameter items into their M900/M015 text).</summary>
        Public Shared Sub ModelToRow(ByVal model As Object, ByVal row As DataRow, ByVal prefix As String)
            Dim sk As New SkStringData
            For Each p In Props(model, prefix)
                Dim rest As String = p.Name.Substring(prefix.Length)
                Dim value As Object = p.GetValue(model, Nothing)
                If IsParam(rest) Then
                    Dim col As DataColumn = ParamColumn(row.Table, rest.Substring(0, 4))
                    ' A Nothing value leaves the parameter text as it is rather than removing the
                    ' key.
                    If col Is Nothing OrElse value Is Nothing Then Continue For
                    ' A null parameter column is treated as empty text before the key=value pair
                    ' is set into it.
                    Dim text As String = If(row.IsNull(col), "", CStr(row(col)))
                    Dim newText As String = sk.PrmSet(text, rest.Substring(5) & "=" & CStr(value))
                    ' The column is written only when the parameter text really changed.
                    If newText <> text Then row(col) = newText
                Else
                    Dim col As DataColumn = ColumnFor(row.Table, rest)
                    ' Read-only columns are never written.
                    If col Is Nothing OrElse col.ReadOnly Then Continue For
                    If value Is Nothing Then
                        ' Nothing clears the column to DBNull, but only if it is not already null.
                        If Not row.IsNull(col) Then row(col) = DBNull.Value
                        Continue For
                    End If
                    Try
                        ' Converts to the column's own type. A value that cannot be converted
                        ' leaves the column unchanged, and an equal value is not rewritten.
                        Dim v As Object = Convert.ChangeType(value, col.DataType)
                        If row.IsNull(col) OrElse Not Object.Equals(row(col), v) Then row(col) = v
                    Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
                    End Try
                End If
            Next
        End Sub

    End Class

End Namespace

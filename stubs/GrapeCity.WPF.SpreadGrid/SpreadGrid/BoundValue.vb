' Part of the GrapeCity SpreadGrid stand-in: reads and writes a (dotted) property path on a bound row item.
Imports System.ComponentModel

Namespace GrapeCity.Windows.SpreadGrid

    Friend Module BoundValue

        ' The path "." is the item itself.
        Public Function Read(item As Object, path As String) As Object
            If path = "." Then Return item
            Dim cur = item
            For Each part In path.Split("."c)
                If cur Is Nothing Then Return Nothing
                Dim pd = TypeDescriptor.GetProperties(cur).Find(part, False)
                If pd Is Nothing Then Return Nothing
                cur = pd.GetValue(cur)
            Next
            Return cur
        End Function

        Public Sub Write(item As Object, path As String, value As Object)
            If path = "." Then Return
            Dim parts = path.Split("."c)
            Dim cur = item
            For i = 0 To parts.Length - 2
                If cur Is Nothing Then Return
                Dim p = TypeDescriptor.GetProperties(cur).Find(parts(i), False)
                If p Is Nothing Then Return
                cur = p.GetValue(cur)
            Next
            If cur Is Nothing Then Return
            Dim pd = TypeDescriptor.GetProperties(cur).Find(parts(parts.Length - 1), False)
            If pd Is Nothing OrElse pd.IsReadOnly Then Return
            If value IsNot Nothing AndAlso Not pd.PropertyType.IsInstanceOfType(value) Then
                Dim target = If(Nullable.GetUnderlyingType(pd.PropertyType), pd.PropertyType)
                If TypeOf value Is String AndAlso String.IsNullOrEmpty(CStr(value)) AndAlso target IsNot GetType(String) Then
                    value = Nothing
                Else
                    ' A value that Convert.ChangeType cannot convert throws here, out through the
                    ' cell's Value setter, whereas a WPF binding would not throw but would keep
                    ' the source unchanged or report a validation error.
                    value = Convert.ChangeType(value, target)
                End If
            End If
            pd.SetValue(cur, value)
        End Sub

    End Module

End Namespace

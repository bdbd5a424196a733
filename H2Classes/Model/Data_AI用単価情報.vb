Namespace H2Classes.Model
    ''' <summary>
    ''' One record of the AI unit-price file (基礎単価_AI用.txt, 006 Select_ViewModel_Data_基礎単価.CreateAI用単価情報):
    ''' コード, 名称, 規格, 単位, 単価, tab separated, taken from a unit-price row by its column codes (A001, A011,
    ''' A012, A014, C010 — the first column whose name starts with the code).
    ''' </summary>
    Public Class Data_AI用単価情報
        Private Shared ReadOnly Fields As String() = {"コード", "名称", "規格", "単位", "単価"}
        Private Shared ReadOnly Codes As String() = {"A001", "A011", "A012", "A014", "C010"}
        Private ReadOnly _values(Codes.Length - 1) As String

        Public Function GenerateHeader() As String
            Return String.Join(vbTab, Fields)
        End Function

        ''' <summary>Takes the values of one row; a missing or null column gives "".</summary>
        Public Sub SetData(ByVal dr As DataRow)
            For i As Integer = 0 To Codes.Length - 1
                _values(i) = ""
                For Each col As DataColumn In dr.Table.Columns
                    If col.ColumnName.StartsWith(Codes(i)) Then
                        If Not dr.IsNull(col) Then _values(i) = CStr(dr(col)).Replace(vbTab, " ")
                        Exit For
                    End If
                Next
            Next
        End Sub

        Public Function GenerateRecord() As String
            Return String.Join(vbTab, _values)
        End Function
    End Class
End Namespace

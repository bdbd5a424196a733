Namespace H2Classes.Model

    ''' <summary>One condition set of a unit-price table (条件): the condition names and values J1-J13, the construction-package codes K/R/Z/S, revision data and percentages, as the unit-price table jobs (007) read and write it.</summary>
    <Global.System.Serializable()>
    Partial Public Class JyokenClass

        ''' <summary>
        ''' Every property name must match an entry of CsvColumns exactly, because Get_SP_keisu,
        ''' CopyColumns and JyokenClassToCsv_Tab_改訂 find each property by that name through
        ''' reflection. A renamed property would make GetProperty return Nothing and those methods
        ''' fail. The Decimal columns read as 0 when Decimal.TryParse rejects their text.
        ''' </summary>
        Public Property k1_Percentage As Decimal
        Public Property k2_Percentage As Decimal
        Public Property k3_Percentage As Decimal
        Public Property kikai_Percentage As Decimal
        Public Property R1_Percentage As Decimal
        Public Property R2_Percentage As Decimal
        Public Property R3_Percentage As Decimal
        Public Property R4_Percentage As Decimal
        Public Property Roumu_Percentage As Decimal
        Public Property Z1_Percentage As Decimal
        Public Property Z2_Percentage As Decimal
        Public Property Z3_Percentage As Decimal
        Public Property Z4_Percentage As Decimal
        Public Property Zairyou_Percentage As Decimal
        Public Property S1_Percentage As Decimal
        Public Property S2_Percentage As Decimal
        Public Property S3_Percentage As Decimal
        Public Property Shijou_Percentage As Decimal
        ''' <summary>
        ''' Standard_price belongs to the header (鏡) and also goes with the percentages in the ratio
        ''' revision. So JyokenClassClone_年度改訂＿鏡 takes it from the old set, and
        ''' JyokenClassClone_年度改訂＿構成比 takes it from the new set.
        ''' </summary>
        Public Property Standard_price As Decimal
        Public Property J4_name As String
        Public Property J1_name As String
        Public Property Rem2 As String
        Public Property Tanka As String
        Public Property J1_data As String
        Public Property J3_data As String
        ''' <summary>
        ''' C_code_branch matches none of Is鏡, Is条件 or Is構成, so every year revision keeps the value
        ''' of the set that was cloned.
        ''' </summary>
        Public Property C_code_branch As String
        Public Property C_code As String
        Public Property J12_name As String
        Public Property J13_name As String
        Public Property J11_name As String
        Public Property J10_name As String
        Public Property J9_name As String
        Public Property J8_name As String
        Public Property J7_name As String
        Public Property J6_name As String
        Public Property J5_name As String
        Public Property J3_name As String
        Public Property J12_data As String
        Public Property J13_data As String
        Public Property J11_data As String
        Public Property J10_data As String
        Public Property J9_data As String
        Public Property J8_data As String
        Public Property J7_data As String
        Public Property J6_data As String
        Public Property J5_data As String
        Public Property J4_data As String
        Public Property J2_data As String
        Public Property J2_name As String
        Public Property Itiran As String
        Public Property C_Name As String
        Public Property K1_SP_code As String
        Public Property K2_SP_code As String
        Public Property K3_SP_code As String
        Public Property K4_SP_code As String
        Public Property K5_SP_code As String
        Public Property K6_SP_code As String
        Public Property K7_SP_code As String
        Public Property K8_SP_code As String
        Public Property K9_SP_code As String
        Public Property K10_SP_code As String
        Public Property R1_SP_code As String
        Public Property R2_SP_code As String
        Public Property R3_SP_code As String
        Public Property R4_SP_code As String
        Public Property R5_SP_code As String
        Public Property R6_SP_code As String
        Public Property R7_SP_code As String
        Public Property R8_SP_code As String
        Public Property R9_SP_code As String
        Public Property R10_SP_code As String
        Public Property Z1_SP_code As String
        Public Property Z2_SP_code As String
        Public Property Z3_SP_code As String
        Public Property Z4_SP_code As String
        Public Property Z5_SP_code As String
        Public Property Z6_SP_code As String
        Public Property Z7_SP_code As String
        Public Property Z8_SP_code As String
        Public Property Z9_SP_code As String
        Public Property Z10_SP_code As String
        Public Property S1_SP_code As String
        Public Property S2_SP_code As String
        Public Property S3_SP_code As String
        Public Property K1_name As String
        Public Property K2_name As String
        Public Property K3_name As String
        Public Property K4_name As String
        Public Property K5_name As String
        Public Property R1_name As String
        Public Property R2_name As String
        Public Property R3_name As String
        Public Property R4_name As String
        Public Property R5_name As String
        Public Property Z1_name As String
        Public Property Z2_name As String
        Public Property Z3_name As String
        Public Property Z4_name As String
        Public Property Z5_name As String
        Public Property S1_name As String
        Public Property S2_name As String
        Public Property S3_name As String

        ''' <summary>A copy of the condition set (all its values).</summary>
        Public Function JyokenClassClone(ByVal src As JyokenClass) As JyokenClass
            ' MemberwiseClone copies every String and Decimal value, and none of them can be
            ' changed in place, so the copy is independent of src. The method works only on src
            ' and never on the instance it is called on.
            If src Is Nothing Then Return Nothing
            Return CType(src.MemberwiseClone(), JyokenClass)
        End Function

        ''' <summary>Copies of every condition set of the list.</summary>
        Public Function JyokenClassClone_list(ByVal lst As IEnumerable(Of JyokenClass)) As List(Of JyokenClass)
            ' A Nothing list gives an empty list, while a Nothing element stays Nothing in the
            ' result.
            If lst Is Nothing Then Return New List(Of JyokenClass)
            Return lst.Select(Function(j) JyokenClassClone(j)).ToList()
        End Function

        ''' <summary>
        ''' The columns of one condition line of a construction-package table in its tab-separated form:
        ''' header (鏡: code, branch, name, list, price), the conditions J1-J13 (name, value), the package
        ''' codes and names K/R/Z/S and the percentages. Get_SP_keisu reads and JyokenClassToCsv_Tab_改訂 writes this order.
        ''' </summary>
        Public Shared Function CsvColumns() As String()
            ' Column positions are the file format: Get_SP_keisu assigns field i to column i, so a
            ' new column must go at the end or older lines shift. There are 102 columns, one per
            ' property. A line "A1<tab>2<tab>X" fills only C_code "A1", C_code_branch "2" and
            ' C_Name "X".
            Dim lst As New List(Of String) From {"C_code", "C_code_branch", "C_Name", "Itiran", "Tanka", "Standard_price", "Rem2"}
            ' The conditions alternate name and value: J1_name, J1_data, J2_name and so on, up to
            ' J13_data.
            For i = 1 To 13 : lst.Add("J" & i & "_name") : lst.Add("J" & i & "_data") : Next
            For Each k In {"K", "R", "Z"}
                ' For each of K, R and Z, all ten codes come first and then its five names, before
                ' the next letter starts.
                For i = 1 To 10 : lst.Add(k & i & "_SP_code") : Next
                For i = 1 To 5 : lst.Add(k & i & "_name") : Next
            Next
            ' Unlike K/R/Z, S alternates code and name: S1_SP_code, S1_name, S2_SP_code and so on.
            For i = 1 To 3 : lst.Add("S" & i & "_SP_code") : lst.Add("S" & i & "_name") : Next
            ' The percentages are the last 18 columns, starting at 0-based index 84 (7 header + 26
            ' conditions + 45 K/R/Z + 6 S).
            lst.AddRange({"k1_Percentage", "k2_Percentage", "k3_Percentage", "kikai_Percentage", "R1_Percentage", "R2_Percentage", "R3_Percentage", "R4_Percentage", "Roumu_Percentage",
                          "Z1_Percentage", "Z2_Percentage", "Z3_Percentage", "Z4_Percentage", "Zairyou_Percentage", "S1_Percentage", "S2_Percentage", "S3_Percentage", "Shijou_Percentage"})
            Return lst.ToArray
        End Function

        ''' <summary>
        ''' Only the columns that pred accepts are copied, by assigning each property of src to dst.
        ''' Both src and dst must be set, so callers check the source for Nothing first.
        ''' </summary>
        Private Shared Sub CopyColumns(ByVal src As JyokenClass, ByVal dst As JyokenClass, ByVal pred As Func(Of String, Boolean))
            For Each c In CsvColumns()
                If Not pred(c) Then Continue For
                Dim p = GetType(JyokenClass).GetProperty(c)
                p.SetValue(dst, p.GetValue(src, Nothing), Nothing)
            Next
        End Sub

        ''' <summary>
        ''' The header columns, C_code_branch excepted. C_Name is listed here because of its capital
        ''' N.
        ''' </summary>
        Private Shared Function Is鏡(ByVal c As String) As Boolean
            Return c = "C_code" OrElse c = "C_Name" OrElse c = "Itiran" OrElse c = "Tanka" OrElse c = "Standard_price" OrElse c = "Rem2"
        End Function

        ''' <summary>
        ''' Every condition column starts with "J", and no other column does.
        ''' </summary>
        Private Shared Function Is条件(ByVal c As String) As Boolean
            Return c.StartsWith("J") AndAlso (c.EndsWith("_name") OrElse c.EndsWith("_data"))
        End Function

        ''' <summary>
        ''' These are the K/R/Z/S codes and names: "J" names are left out by StartsWith, and C_Name
        ''' is not matched because EndsWith compares case-sensitively.
        ''' </summary>
        Private Shared Function Is構成(ByVal c As String) As Boolean
            Return c.EndsWith("_SP_code") OrElse (Not c.StartsWith("J") AndAlso c.EndsWith("_name"))
        End Function

        ''' <summary>Year revision: a copy of the new condition set with the header (鏡) of the old one.</summary>
        Public Function JyokenClassClone_年度改訂＿鏡(ByVal 新 As JyokenClass, ByVal 旧 As JyokenClass) As JyokenClass
            ' With 旧 Nothing the result is a plain copy of 新. When 旧 is given, 新 must not be
            ' Nothing, since CopyColumns would then write into Nothing.
            Dim ret = JyokenClassClone(新)
            If 旧 IsNot Nothing Then CopyColumns(旧, ret, AddressOf Is鏡)
            Return ret
        End Function

        ''' <summary>Year revision: a copy of the new condition set with the conditions (J1-J13) of the old one.</summary>
        Public Function JyokenClassClone_年度改訂_条件(ByVal 新 As JyokenClass, ByVal 旧 As JyokenClass) As JyokenClass
            Dim ret = JyokenClassClone(新)
            If 旧 IsNot Nothing Then CopyColumns(旧, ret, AddressOf Is条件)
            Return ret
        End Function

        ''' <summary>Year revision: a copy of the new condition set with the package codes and names (構成) of the old one.</summary>
        Public Function JyokenClassClone_年度改訂＿構成(ByVal 新 As JyokenClass, ByVal 旧 As JyokenClass) As JyokenClass
            Dim ret = JyokenClassClone(新)
            If 旧 IsNot Nothing Then CopyColumns(旧, ret, AddressOf Is構成)
            Return ret
        End Function

        ''' <summary>Year revision of the ratios only: a copy of the old condition set with the percentages and the standard price of the new one.</summary>
        Public Function JyokenClassClone_年度改訂＿構成比(ByVal 旧 As JyokenClass, ByVal 新 As JyokenClass) As JyokenClass
            ' The arguments come in the other order here: the old set is the base, and the new set
            ' supplies every _Percentage column and Standard_price.
            Dim ret = JyokenClassClone(旧)
            If 新 IsNot Nothing Then CopyColumns(新, ret, Function(c) c.EndsWith("_Percentage") OrElse c = "Standard_price")
            Return ret
        End Function

        ''' <summary>The condition set as one tab-separated line in the order of CsvColumns.</summary>
        Public Function JyokenClassToCsv_Tab_改訂(ByVal j As JyokenClass) As String
            ' Nothing values become empty fields and Decimals use ToString, so 12.5 is written as
            ' "12.5" and Get_SP_keisu reads it back through Decimal.TryParse.
            If j Is Nothing Then Return ""
            Return String.Join(vbTab, CsvColumns().Select(Function(c)
                                                              Dim v = GetType(JyokenClass).GetProperty(c).GetValue(j, Nothing)
                                                              Return If(v Is Nothing, "", v.ToString)
                                                          End Function))
        End Function

    End Class

End Namespace

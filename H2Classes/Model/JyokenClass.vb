Namespace H2Classes.Model

    ''' <summary>One condition set of a unit-price table (条件): the condition names and values J1-J13, the construction-package codes K/R/Z/S, revision data and percentages, as the unit-price table jobs (007) read and write it.</summary>
    <Global.System.Serializable()>
    Partial Public Class JyokenClass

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
        Public Property Standard_price As Decimal
        Public Property J4_name As String
        Public Property J1_name As String
        Public Property Rem2 As String
        Public Property Tanka As String
        Public Property J1_data As String
        Public Property J3_data As String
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
            If src Is Nothing Then Return Nothing
            Return CType(src.MemberwiseClone(), JyokenClass)
        End Function

        ''' <summary>Copies of every condition set of the list.</summary>
        Public Function JyokenClassClone_list(ByVal lst As IEnumerable(Of JyokenClass)) As List(Of JyokenClass)
            If lst Is Nothing Then Return New List(Of JyokenClass)
            Return lst.Select(Function(j) JyokenClassClone(j)).ToList()
        End Function

    End Class

End Namespace

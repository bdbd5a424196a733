Namespace H2Classes.ViewModel

    ''' <summary>
    ''' Folders of the program. getOEM_Registry_Name_Folder gives the program's data folder
    ''' (CommonApplicationData\CalvaNor\&lt;product name&gt;&lt;registry name&gt;), as the maintenance program
    ''' (003 ct_Renkei.getOEM_Registry_Name_Folder) builds it, for the given program kind (ProKubu).
    ''' </summary>
    Public Class ViewModel_Path

        ''' <summary>Product name of a program kind (ProKubu); codes not listed give "積算システム".</summary>
        Public Function getsystem_OEM_name(ByVal ProKubu As Integer) As String
            Select Case ProKubu
                Case 0, 11, 12 : Return "土木マスター７"
                Case 13 : Return "土木マスター８"
                Case 17 : Return "土木マスター１０"
                Case 14 : Return "建築マスター"
                Case 3 : Return "ピラミッド"
                Case 6 : Return "土木積算ＣＯＲＥ"
                Case 7 : Return "土木マスター５ＣＥＡＤ　広島市レンタル版"
                Case 9 : Return "ピラミッドＮＥＯ"
                Case 10 : Return "IPH積算システム"
                Case 15 : Return "ピラミッドⅡ"
                Case 16 : Return "土木マスター８ 業務委託版"
                Case 19 : Return "土木マスター１１"
                Case Else : Return "積算システム"
            End Select
        End Function

        ''' <summary>The data folder of the program kind (not created here).</summary>
        Public Function getOEM_Registry_Name_Folder(ByVal ProKubu As Integer) As String
            Dim registryName As String = SkProtection.SkProtection.SkProtection_GI.Instance.Registry_Name
            Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CalvaNor",
                                   getsystem_OEM_name(ProKubu) & registryName)
        End Function

    End Class

End Namespace

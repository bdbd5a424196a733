Namespace H2Classes.Model

    ''' <summary>
    ''' The value type of a construction-information item (Row_工事情報.工事情報_DataType), from the "型" of
    ''' its setting: 文字型, 数値型, or a 日付 type. Written from its user (002 Kihon_ViewModel.CyouhyouKoumoku).
    ''' </summary>
    Public Enum EnumKomokuDataType As Integer
        ''' <summary>文字型</summary>
        str = 1
        ''' <summary>数値型</summary>
        num = 2
        ''' <summary>日付 types</summary>
        day = 3
    End Enum

End Namespace

Namespace H2Classes.Model

    ''' <summary>
    ''' The section a construction-information item (Row_工事情報.工事情報_項目分類) comes from in a report
    ''' pattern's item settings ("セクション=環境設定" / "基本情報" / "追加項目"). Written from its users
    ''' (002 Kihon_ViewModel.CyouhyouKoumoku / .UpdateSekisan).
    ''' </summary>
    Public Enum EnumKomokuCategory As Integer
        ''' <summary>環境設定: the output company, address, name, telephone, fax and answerer.</summary>
        kankyou = 1
        ''' <summary>基本情報: fields of the design document, matched by field name.</summary>
        kihon = 2
        ''' <summary>追加項目: free items, kept by item name in the document's extra items.</summary>
        tuika = 3
        ''' <summary>The items that carry their own item name: the 追加項目.</summary>
        項目名があるもの = tuika
    End Enum

End Namespace

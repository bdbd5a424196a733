Namespace H2Classes.Model

    ''' <summary>Which programs show a setting item (the 表示区分 of a setting template and its rows).</summary>
    Public Enum Row_SetteiBase_表示モード
        ALL = 0
        完全のみ = 1
        完全だけ表示 = 2
        住支だけ表示 = 3
        表示しない = 4
    End Enum

End Namespace

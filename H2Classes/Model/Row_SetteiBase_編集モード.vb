Namespace H2Classes.Model

    ''' <summary>
    ''' Who may edit a setting item (the ユーザー編集不可 of a setting template), as 002's
    ''' Kihon_View_SekoPackageSettei_UC reads it: しない (anyone), 全部のみ許可 (only in Program_Mode 1),
    ''' 完全のみ許可 (not in the Program_Kubu 3, 9, 15, 18 programs), ユーザー編集不可 (only in Program_Mode 1
    ''' or in those programs), 常に編集不可 (nobody).
    ''' </summary>
    Public Enum Row_SetteiBase_編集モード
        しない = 0
        全部のみ許可 = 1
        完全のみ許可 = 2
        ユーザー編集不可 = 3
        常に編集不可 = 4
    End Enum

End Namespace

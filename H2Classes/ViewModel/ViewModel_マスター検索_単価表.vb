Namespace H2Classes.ViewModel

    ''' <summary>The master search over the 単価表 master (rows and entries as in ViewModel_マスター検索).</summary>
    Public Class ViewModel_マスター検索_単価表
        Inherits ViewModel_マスター検索
    End Class

End Namespace

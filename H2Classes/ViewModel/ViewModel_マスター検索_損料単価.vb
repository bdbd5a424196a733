Namespace H2Classes.ViewModel

    ''' <summary>The master search over the 損料単価 master (rows and entries as in ViewModel_マスター検索).</summary>
    Public Class ViewModel_マスター検索_損料単価
        Inherits ViewModel_マスター検索
    End Class

End Namespace

Namespace H2Classes.ViewModel

    ''' <summary>The master search over the user's 基礎単価 master (as the standard one).</summary>
    Public Class ViewModel_マスター検索_基礎単価_User
        Inherits ViewModel_マスター検索_基礎単価
    End Class

End Namespace

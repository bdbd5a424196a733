Option Strict Off
Option Explicit On

Partial Public Class H2_SP_Yobidashi

    ''' <summary>Line separator of the order-document condition text (PDF条件): its lines are joined by "[改行]".</summary>
    Friend Const strCellReturn As String = "[改行]"

    ''' <summary>Marker for "no condition left" in the PDF条件 work text (the rules test strPDF条件.Trim = "完了").</summary>
    Friend Const strKanryo As String = "完了"

    ''' <summary>Key of the print header ("名称／規格" and the table's name/spec) in the dictionary handed to the expense print view.</summary>
    Friend Const PrmKey_印刷ヘッダー As String = "印刷ヘッダー"

End Class

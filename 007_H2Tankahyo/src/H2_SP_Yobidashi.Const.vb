Option Strict Off
Option Explicit On

Partial Public Class H2_SP_Yobidashi

    ''' <summary>Line separator of the order-document condition text (PDF条件): its lines are joined by "[改行]".</summary>
    Friend Const strCellReturn As String = "[改行]"

    ''' <summary>Marker for "no condition left" in the PDF条件 work text (the rules test strPDF条件.Trim = "完了").</summary>
    Friend Const strKanryo As String = "完了"

    ''' <summary>Key of the print header ("名称／規格" and the table's name/spec) in the dictionary handed to the expense print view.</summary>
    Friend Const PrmKey_印刷ヘッダー As String = "印刷ヘッダー"

    ' The marker constants below are read by H2_SP_JyokenJIdo.条件比較専用のキーワード置換 only; no file held their values. They follow the
    ' bracketed markers the code's other literals use ("[,]", "[_]", "[:]", "[条件]" in View_Hosyu_Jyoken.HoseiCheckBox).

    ''' <summary>Separator in a combo entry's option text: the words after it must all appear in some chosen condition.</summary>
    Friend Const ComboHyoujiPlusStr As String = "[+]"

    ''' <summary>"And" separator inside a chosen condition (選択条件): the part before it is the choice proper.</summary>
    Friend Const strJohAndMark As String = "[&]"

    ''' <summary>Marker of the condition part of a choice (as the "[条件]" suffix View_Hosyu_Jyoken.HoseiCheckBox splits off).</summary>
    Friend Const strJohJoken As String = "[条件]"

    ''' <summary>The choice "none" (the code's choices read "なし").</summary>
    Friend Const strJyokenNashi1 As String = "なし"

    ''' <summary>Opening bracket closing the "none" choice's condition marker (the fourth bracket kind the code uses: ( （ [ 【).</summary>
    Friend Const strJyokenKakko4 As String = "【"

    ''' <summary>
    ''' Edition flag read by the list-definition maintenance window (View_Hosyu_kisoItiran: confirmed-cell colour, and
    ''' whether the master text is read when it opens). No file sets it, so it keeps its default False (the standard form).
    ''' </summary>
    Friend Shared gblnTORLARA As Boolean = False

End Class

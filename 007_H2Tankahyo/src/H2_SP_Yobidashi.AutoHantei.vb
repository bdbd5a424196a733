Option Strict Off
Option Explicit On

Imports H2Classes.Model

Partial Public Class H2_SP_Yobidashi

    ''' <summary>The choices of the condition at hand, kept by the 東京都 rule for its night-work checks (H2_SP_Yobidashi.HanteiTokyoSuido).</summary>
    Private Property 条件_追加_new As List(Of ListClass)


    ''' <summary>
    ''' Mode 自動積上_積上単価表_判定: settles the value of one condition of a unit-price table without opening the
    ''' condition window. The outside program hands the condition in dicNet under the names the per-orderer rules take
    ''' (条件_発注者, 区分, 条件タイトル, 条件タイトル_全, 歩掛年月, 条件項目リスト, 労務一括割増, 明細数量による確定, M900_表題,
    ''' 一覧のリスト, 一覧の基準, 一覧の指定コード, 単価表コード, 単価表名, 夜間割増引継, PDF条件, 数値入力値, 発注者条件,
    ''' 条件番号, 週休補正区分 and the serialized パラメータセンタ設定_優先順; pdf明細一覧 and pdf条件 come from M900_表題).
    ''' The orderer's rule (自動積上_積上単価表_判定_広島, _東京都, _東京その他, _東京都水道, _大阪, _枚方市, _神奈川, _川崎市,
    ''' _横浜市) decides first: "完了" means dicNet already holds "strJyokenti". On "継続" the value the rule found
    ''' (strGakusyuvalue) stands, or else the remaining choices go through the general matcher
    ''' H2_SP_JyokenJIdo.GetHacyuJyokenValue, and the result is stored as the 東京都 rule stores it: "strJyokenti",
    ''' "PDF条件_work" and "条件番号". Returns False when a rule failed ("").
    ''' </summary>
    Private Function 自動積上_積上単価表_判定(ByRef dicNet As Dictionary(Of String, Object)) As Boolean
        Dim skdic As New SkClasses.Common.Dictionary
        Try
            Dim str区分 As String = skdic.ValueGet(dicNet, "区分", "")
            Dim str条件_発注者 As String = skdic.ValueGet(dicNet, "条件_発注者", "")
            Dim str条件タイトル As String = skdic.ValueGet(dicNet, "条件タイトル", "")
            Dim str条件タイトル_全 As String = skdic.ValueGet(dicNet, "条件タイトル_全", "")
            Dim str歩掛年月 As String = skdic.ValueGet(dicNet, "歩掛年月", "")
            Dim str条件項目リスト As String = skdic.ValueGet(dicNet, "条件項目リスト", "")
            Dim str労務一括割増 As String = skdic.ValueGet(dicNet, "労務一括割増", "")
            Dim str明細数量による確定 As String = skdic.ValueGet(dicNet, "明細数量による確定", "")
            Dim strM900_表題 As String = skdic.ValueGet(dicNet, "M900_表題", "")
            Dim str一覧のリスト As String = skdic.ValueGet(dicNet, "一覧のリスト", "")
            Dim str一覧の基準 As String = skdic.ValueGet(dicNet, "一覧の基準", "")
            Dim str一覧の指定コード As String = skdic.ValueGet(dicNet, "一覧の指定コード", "")
            Dim str単価表コード As String = skdic.ValueGet(dicNet, "単価表コード", "")
            Dim str単価表名 As String = skdic.ValueGet(dicNet, "単価表名", "")
            Dim str夜間割増引継 As String = skdic.ValueGet(dicNet, "夜間割増引継", "")
            Dim strpdf条件 As String = skdic.ValueGet(dicNet, "PDF条件", "")
            Dim str数値入力値 As String = skdic.ValueGet(dicNet, "数値入力値", "")
            Dim str発注者条件 As String = skdic.ValueGet(dicNet, "発注者条件", "")
            Dim str週休補正区分 As String = skdic.ValueGet(dicNet, "週休補正区分", "")
            Dim intGyo_Jyoken As Integer = CInt(Val(skdic.ValueGet(dicNet, "条件番号", "0")))
            Dim strGakusyuvalue As String = ""

            ' As 自動積上_引継判定_明細一覧参照 reads them: the 明細一覧 and the PDF conditions stand in the title's M900.
            If String.IsNullOrWhiteSpace(strpdf条件) Then strpdf条件 = skData.PrmGet(strM900_表題, "pdf条件")
            Dim DicPdf明細一覧 As New Dictionary(Of String, Object)
            Dim str明細一覧 As String = skData.PrmGet(strM900_表題, "pdf明細一覧")
            If Not String.IsNullOrWhiteSpace(str明細一覧) Then
                Call skdic.dicserializeReverce(0, DicPdf明細一覧, str明細一覧)
            End If
            ' The caller hands the parameter-center settings as the other 自動積上 modes read them.
            Dim dicパラメータセンタ設定 As New Dictionary(Of String, Object)
            Call skdic.dicserializeReverce(0, dicパラメータセンタ設定, skdic.ValueGet(dicNet, "パラメータセンタ設定_優先順", ""))

            ' The shared state the rules and the matcher read.
            gstr条件_発注者 = str条件_発注者
            gstrM900_表題 = strM900_表題
            gstr単価表コード = str単価表コード
            gstr単価表名 = str単価表名
            gstrPDF条件_Work = strpdf条件

            ' The choices of the condition, one for each line in its position, with the notes the rules read (リスト名オリジナル,
            ' 明細数量による確定, 絞込文字, 単位).
            Dim lst As New List(Of ListClass)
            Call 自動積上_積上単価表判定_発注者リスト名(str条件項目リスト, str条件_発注者, str労務一括割増, lst)
            Dim intLstCnt As Integer = lst.Count
            Dim lstJyokenMeisai As New List(Of Jyoken_Meisai)

            Dim strRet As String = "継続"
            Select Case True
                Case str条件_発注者.Contains("広島")
                    strRet = 自動積上_積上単価表_判定_広島(dicNet, str条件_発注者, str条件タイトル, str歩掛年月, str条件項目リスト, str労務一括割増, str明細数量による確定, strM900_表題, str一覧のリスト, str一覧の基準, str単価表コード, str夜間割増引継, strpdf条件, str数値入力値, str発注者条件, str条件タイトル_全, strGakusyuvalue, intGyo_Jyoken, intLstCnt, DicPdf明細一覧, dicパラメータセンタ設定, lst)
                Case str条件_発注者.Trim = "東京都水道"
                    strRet = 自動積上_積上単価表_判定_東京都水道(dicNet, str条件_発注者, str条件タイトル, str歩掛年月, str条件項目リスト, str労務一括割増, str明細数量による確定, strM900_表題, str一覧のリスト, str一覧の基準, str単価表コード, str夜間割増引継, strpdf条件, str数値入力値, str発注者条件, str条件タイトル_全, strGakusyuvalue, intGyo_Jyoken, intLstCnt, DicPdf明細一覧, dicパラメータセンタ設定, str週休補正区分, lst)
                Case str条件_発注者.Trim = "東京都"
                    ' The 東京都 rule settles the value itself and stores it in dicNet.
                    Call 自動積上_積上単価表_判定_東京都(str条件項目リスト, str条件タイトル, lst, intGyo_Jyoken, intGyo_Jyoken, gdic設定, lstJyokenMeisai, dicNet)
                    Return True
                Case str条件_発注者.Contains("東京")
                    strRet = 自動積上_積上単価表_判定_東京その他(dicNet, str条件_発注者, str条件タイトル, str歩掛年月, str条件項目リスト, str労務一括割増, str明細数量による確定, strM900_表題, str一覧のリスト, str一覧の基準, str単価表コード, str夜間割増引継, strpdf条件, str数値入力値, str発注者条件, str条件タイトル_全, strGakusyuvalue, intGyo_Jyoken, intLstCnt, DicPdf明細一覧, dicパラメータセンタ設定, str週休補正区分, lst)
                Case str条件_発注者.Trim = "大阪府"
                    strRet = 自動積上_積上単価表_判定_大阪(dicNet, str条件_発注者, str条件タイトル, str歩掛年月, str条件項目リスト, str労務一括割増, str明細数量による確定, strM900_表題, str一覧のリスト, str一覧の基準, str一覧の指定コード, str単価表コード, str夜間割増引継, strpdf条件, str数値入力値, str発注者条件, str条件タイトル_全, strGakusyuvalue, intGyo_Jyoken, intLstCnt, DicPdf明細一覧, dicパラメータセンタ設定, lst, lstJyokenMeisai, str区分)
                Case str条件_発注者.StartsWith("枚方市")
                    strRet = 自動積上_積上単価表_判定_枚方市(dicNet, str条件_発注者, str条件タイトル, str歩掛年月, str条件項目リスト, str労務一括割増, str明細数量による確定, strM900_表題, str一覧のリスト, str一覧の基準, str一覧の指定コード, str単価表コード, str夜間割増引継, strpdf条件, str数値入力値, str発注者条件, str条件タイトル_全, strGakusyuvalue, intGyo_Jyoken, intLstCnt, DicPdf明細一覧, dicパラメータセンタ設定, lst, lstJyokenMeisai, str区分)
                Case str条件_発注者.Contains("神奈川")
                    strRet = 自動積上_積上単価表_判定_神奈川(dicNet, str条件_発注者, str条件タイトル, str歩掛年月, str条件項目リスト, str労務一括割増, str明細数量による確定, strM900_表題, str一覧のリスト, str一覧の基準, str単価表コード, str夜間割増引継, strpdf条件, str数値入力値, str発注者条件, str条件タイトル_全, strGakusyuvalue, intGyo_Jyoken, intLstCnt, DicPdf明細一覧, dicパラメータセンタ設定, lst)
                Case str条件_発注者.Contains("川崎市")
                    strRet = 自動積上_積上単価表_判定_川崎市(dicNet, str条件_発注者, str条件タイトル, str歩掛年月, str条件項目リスト, str労務一括割増, str明細数量による確定, strM900_表題, str一覧のリスト, str一覧の基準, str一覧の指定コード, str単価表コード, str夜間割増引継, strpdf条件, str数値入力値, str発注者条件, str条件タイトル_全, strGakusyuvalue, intGyo_Jyoken, intLstCnt, DicPdf明細一覧, dicパラメータセンタ設定, lst)
                Case str条件_発注者.Contains("横浜市")
                    strRet = 自動積上_積上単価表_判定_横浜市(dicNet, str条件_発注者, str条件タイトル, str歩掛年月, str条件項目リスト, str労務一括割増, str明細数量による確定, strM900_表題, str一覧のリスト, str一覧の基準, str一覧の指定コード, str単価表コード, str夜間割増引継, strpdf条件, str数値入力値, str発注者条件, str条件タイトル_全, strGakusyuvalue, intGyo_Jyoken, intLstCnt, DicPdf明細一覧, dicパラメータセンタ設定, lst)
            End Select

            If strRet = "完了" Then Return True
            If strRet = "" Then Return False

            ' 継続: a value the rule found (strGakusyuvalue) stands; otherwise the remaining choices go through the general matcher.
            Dim j As String = strGakusyuvalue
            If String.IsNullOrWhiteSpace(j) Then
                Dim jsd As New H2_SP_JyokenJIdo
                j = jsd.GetHacyuJyokenValue(gstr条件_発注者, gstr単価表名, gstrPDF条件_Work, gstrM900_表題, lst, intGyo_Jyoken, intGyo_Jyoken, str条件タイトル, gdic設定, lstJyokenMeisai)
            End If
            dicNet.Clear()
            dicNet.Add("strJyokenti", j)
            dicNet.Add("PDF条件_work", gstrPDF条件_Work)
            dicNet.Add("条件番号", intGyo_Jyoken)
            If Not String.IsNullOrWhiteSpace(str数値入力値) Then dicNet.Add("数値入力値", str数値入力値)
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 東京都 bureau-ordered tables (局別注), condition "夜間作業…補正/有無": settles the night-work choice from the order
    ''' document's conditions. The line of the document conditions (strpdf条件, lines joined by "[改行]") that names
    ''' 夜間作業 decides: a "なし" line ("夜間作業（２０時～６時）なし" reads as "補正なし(通常勤務時間帯)") picks the choice
    ''' of 条件_追加_new that reads なし/通常, any other picks the one that reads あり/夜間. Captionjyokensyo gets the
    ''' choice; False when the document does not name night work or no choice fits.
    ''' </summary>
    Private Function 自動積上_積上単価表判定_東京都局別注夜間条件判定(ByVal stropr As String, ByVal dicNet As Dictionary(Of String, Object),
                                                          ByRef Captionjyokensyo As String, ByVal str条件タイトル As String,
                                                          ByVal str条件 As String, ByVal strpdf条件 As String, ByVal str単価表コード As String,
                                                          ByVal dicパラメータセンタ設定 As Object, ByVal str条件_発注者 As String,
                                                          ByVal str歩掛年月 As Object) As Boolean
        Return 東京都局別注_夜間選択(strpdf条件, "夜間作業", Captionjyokensyo)
    End Function

    ''' <summary>
    ''' 東京都 bureau-ordered tables, condition "夜間割増…選択/有無": the same choice made from the document line that
    ''' names 夜間割増 (or 夜割).
    ''' </summary>
    Private Function 自動積上_積上単価表判定_東京都局別注夜割夜間割増(ByVal stropr As String, ByVal dicNet As Dictionary(Of String, Object),
                                                          ByRef Captionjyokensyo As String, ByVal str条件タイトル As String,
                                                          ByVal str条件 As String, ByVal strpdf条件 As String, ByVal str単価表コード As String,
                                                          ByVal dicパラメータセンタ設定 As Object, ByVal str歩掛年月 As Object) As Boolean
        If 東京都局別注_夜間選択(strpdf条件, "夜間割増", Captionjyokensyo) Then Return True
        Return 東京都局別注_夜間選択(strpdf条件, "夜割", Captionjyokensyo)
    End Function

    ''' <summary>The choice of 条件_追加_new the document line naming strKey implies (see the two checks above).</summary>
    Private Function 東京都局別注_夜間選択(ByVal strpdf条件 As String, ByVal strKey As String, ByRef Captionjyokensyo As String) As Boolean
        If 条件_追加_new Is Nothing OrElse 条件_追加_new.Count = 0 OrElse String.IsNullOrWhiteSpace(strpdf条件) Then Return False
        Dim f = Function(s As String) StrConv(StrConv(If(s, ""), VbStrConv.Wide), VbStrConv.Uppercase)
        For Each strLine In Split(strpdf条件, strCellReturn)
            strLine = Replace(strLine, "夜間作業（２０時～６時）なし", "補正なし(通常勤務時間帯)")
            Dim strW As String = f(strLine)
            If Not (strW.Contains(f(strKey)) OrElse strW.Contains(f("補正なし(通常勤務時間帯)"))) Then Continue For
            Dim blnNashi As Boolean = strW.Contains(f("なし")) OrElse strW.Contains(f("無し")) OrElse strW.Contains(f("通常"))
            For Each item In 条件_追加_new
                Dim strD As String = f(item.Disp)
                Dim blnItemNashi As Boolean = strD.Contains(f("なし")) OrElse strD.Contains(f("無し")) OrElse strD.Contains(f("通常"))
                If blnNashi = blnItemNashi AndAlso (blnNashi OrElse strD.Contains(f("あり")) OrElse strD.Contains(f("夜間"))) Then
                    Captionjyokensyo = item.Disp
                    Return True
                End If
            Next
        Next
        Return False
    End Function

End Class

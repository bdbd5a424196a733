' Builds the unit-price formula for the first title entry in two forms: as rows of panels inside a
' StackPanel, and as text. MakeShiki clears the panel and resets the 式 and 補正 entries. It then
' calls MakeShiki1 for the header row, MakeShiki2 once for each of K, R, Z and S that has a
' recalculated quantity, and MakeShiki3 and MakeShiki4 for the remaining rows, passing the shared
' dicShiki_Hosei_Moji to each. The finished text is then reduced to a half-width expression for
' Excel and stored in 式_Excel, in the first title's M900, and in the M900 section of T040_0.
Option Strict Off
Imports System.Windows.Controls

Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' 式のオブジェクト
    ''' </summary>
    Public Sub MakeShiki(ByVal stp As StackPanel,
                        ByVal lstTnkahyoHensu As List(Of Tankahyou_Hensu),
                        ByVal dicShiki_Hosei_Moji As Dictionary(Of String, String),
                        ByRef dicT040 As Dictionary(Of String, String),
                        ByRef lstTankahyoHyodai As List(Of Tankahyou_Hyodai),
                        ByVal dic設定 As Dictionary(Of String, Object))

        Dim strCnv As String = "_"

        Try
            ' Without a title entry there is nowhere to store the M900 results, so nothing is
            ' built and the panel is not even cleared.
            If lstTankahyoHyodai.Count = 0 Then
                Exit Sub
            End If

            '式の初期化
            If dicShiki_Hosei_Moji.ContainsKey("式") = False Then
                ' 式 and 補正 are emptied on every call so text from an earlier build never carries
                ' over; later steps index both keys directly and rely on them existing.
                dicShiki_Hosei_Moji.Add("式", "")
            Else
                dicShiki_Hosei_Moji("式") = ""
            End If

            If dicShiki_Hosei_Moji.ContainsKey("補正") = False Then
                dicShiki_Hosei_Moji.Add("補正", "")
            Else
                dicShiki_Hosei_Moji("補正") = ""
            End If

            '適用規格の置換処理
            If String.IsNullOrWhiteSpace(H2_SP_Yobidashi.gstrＩＣＴ活用規格) = False Then
                strCnv = Get規格間表示文字列(dic設定)

                ' A result that is whitespace but not empty, such as a single space, shows the
                ' standard name trimmed and otherwise unchanged; any other result is removed from
                ' the name wherever it occurs before bracketing.
                If String.IsNullOrWhiteSpace(strCnv) = True AndAlso String.IsNullOrEmpty(strCnv) = False Then
                    dicShiki_Hosei_Moji("補正") = "[" + H2_SP_Yobidashi.gstrＩＣＴ活用規格.Trim + "]"
                Else
                    dicShiki_Hosei_Moji("補正") = "[" + skData.skReplace(H2_SP_Yobidashi.gstrＩＣＴ活用規格, strCnv, "") + "]"
                End If

            End If

            If dic設定.ContainsKey("締固め後密度_値") = True AndAlso String.IsNullOrWhiteSpace(dic設定("締固め後密度_値")) = False Then
                ' Each setting with a non-blank value is appended as its own bracketed pair after
                ' any standard bracket, e.g. [締固め後密度=2.35].
                dicShiki_Hosei_Moji("補正") = dicShiki_Hosei_Moji("補正") & ("[" & "締固め後密度" & "=" & dic設定("締固め後密度_値") & "]")
            End If

            If dic設定.ContainsKey("路盤材ロス率_値") = True AndAlso String.IsNullOrWhiteSpace(dic設定("路盤材ロス率_値")) = False Then
                dicShiki_Hosei_Moji("補正") = dicShiki_Hosei_Moji("補正") & ("[" & "路盤材ロス率" & "=" & dic設定("路盤材ロス率_値") & "]")
            End If

            ' ContorolRemove strips every child after the first, and the first is removed here, so
            ' the panel is empty before new rows are added.
            If stp.Children.Count > 0 Then
                Call ContorolRemove(stp)
                stp.Children.RemoveAt(0)
            End If

            'フォントなど設定する前に全角に置換する
            Dim HukugenDic As New Dictionary(Of String, String)
            ' Values are read from a copy so the loop below can assign into dicShiki_Hosei_Moji
            ' without altering the collection it enumerates.
            For Each kvp In dicShiki_Hosei_Moji
                HukugenDic.Add(kvp.Key, kvp.Value)
            Next

            For Each kvp In HukugenDic
                ' Half-width / and * become ÷ and × for display; the Excel step further down maps
                ' them back.
                Dim strValue As String = skData.skReplace(kvp.Value, "/", "÷")
                strValue = skData.skReplace(strValue, "*", "×")
                dicShiki_Hosei_Moji(kvp.Key) = strValue
            Next

            ' The first row added gets a line break and an indent as its sign. Once any row is
            ' added, later rows get an indent followed by ＋, so the symbol rows read as a sum.
            Dim strSign As String = vbCrLf + "　　　　　　"

            Call MakeShiki1(stp, lstTnkahyoHensu, dicShiki_Hosei_Moji)

            For Each strKigou As String In Split("K,R,Z,S", ",")
                '再計算後の数量がある場合のみ計算式を出力する
                Dim strMoji As String = strKigou & "1r"
                ' For K the probe is K1r. A symbol whose value comes back empty adds no row and
                ' leaves the sign unchanged.
                If MakeShikiF1(strMoji, lstTnkahyoHensu, dicShiki_Hosei_Moji) <> "" Then
                    Call MakeShiki2(stp, strKigou, strSign, lstTnkahyoHensu, dicShiki_Hosei_Moji, dic設定)
                    dicShiki_Hosei_Moji("式") = dicShiki_Hosei_Moji("式") + vbCrLf
                    strSign = "　　　　　＋"
                End If
            Next

            Call MakeShiki3(stp, lstTnkahyoHensu, dicShiki_Hosei_Moji, dic設定)

            Call MakeShiki4(stp, lstTnkahyoHensu, dicShiki_Hosei_Moji)

            ' Half-width spaces are removed from 式 only after all rows are built, and 補正 is put in
            ' front afterwards on its own line.
            dicShiki_Hosei_Moji("式") = skData.skReplace(dicShiki_Hosei_Moji("式"), " ", "")

            If String.IsNullOrWhiteSpace(dicShiki_Hosei_Moji("補正")) = False Then
                dicShiki_Hosei_Moji("式") = dicShiki_Hosei_Moji("補正") + vbCrLf + dicShiki_Hosei_Moji("式")
            End If

            '文字列に変換する
            Dim sTanka As String = skData.KeywordHenkanToWord(dicShiki_Hosei_Moji("式"))
            ' sTanka was taken before this replacement, so it still holds カンマ tokens; only the
            ' stored 式 shows real commas.
            dicShiki_Hosei_Moji("式") = skData.skReplace(dicShiki_Hosei_Moji("式"), "カンマ", ",")

            'キーワードへ変換する
            Dim str As String = skData.KeywordHenkanToKey(sTanka)
            '積算単価＝を消す
            Dim trim As String = skData.skReplace(str, "積算単価＝", "=")
            '｛が複数ある時の処理
            If Split(trim, "｛").Count > 1 Then
                ' Only the text after the first ｛ and before the next ｝ is kept, which drops the
                ' 積算単価 header; for text shaped like X×｛A＋B｝ this leaves A＋B. With no ｛, the text
                ' up to the first ｝ is kept.
                trim = Split(trim, "｛")(1)
            End If
            trim = Split(trim, "｝")(0)
            ' Literal commas are deleted before カンマ tokens are turned into commas, so the only
            ' commas left come from カンマ.
            trim = skData.skReplace(trim, ",", "")

            '符号を半角に置換する
            trim = skData.skReplace(trim, "＋", "+")
            ' Full-width operators go back to the half-width forms Excel accepts, quotes become
            ' spaces and line breaks are dropped, giving a single line.
            trim = skData.skReplace(trim, "－", "-")
            trim = skData.skReplace(trim, "×", "*")
            trim = skData.skReplace(trim, "÷", "/")
            trim = skData.skReplace(trim, "カンマ", ",")
            trim = skData.skReplace(trim, "'", " ")
            trim = skData.skReplace(trim, vbCrLf, "")

            'Ｐがあれば表名・施工単位(Ｐ欄＝)を取得する
            Dim CalcPHantei0 = (From a As Tankahyou_Hensu In lstTnkahyoHensu
                                Where a.変数 = "P").ToList()

            ' The body is wrapped as =P*(body) only when exactly one P variable exists; a P of
            ' 1000 and a body of K1+R1 give =1000*(K1+R1). With no P or with several, the body has
            ' no leading =.
            If CalcPHantei0.Count = 1 Then
                trim = "=" & CalcPHantei0(0).値.ToString & "*" + "(" + trim + ")"
            End If
            Dim strCaution As String = ""

            ' For one specific 適用基準単価 value, a caution line goes in front of 式_Excel only;
            ' ConvSanofu is built from trim alone. If the key is absent, the indexer throws and
            ' control goes to the Catch before anything below is written.
            If dic設定("適用基準単価") = "川崎市" Then
                strCaution = "この発注者では、計算時の有効桁等の考え方がエクセルと異なるため、エクセルでの計算結果がシステム及び発注者の計算結果と異なることがあります。" + ControlChars.NewLine
            End If

            If dicShiki_Hosei_Moji.ContainsKey("式_Excel") = False Then
                dicShiki_Hosei_Moji.Add("式_Excel", strCaution + trim)
            Else
                dicShiki_Hosei_Moji("式_Excel") = strCaution + trim
            End If

            Dim ConvSanofu As String = skData.KeywordHenkanToWord(trim)

            ' The same two keys are written into the first title's M900 and, just below, into the
            ' M900 section nested in T040_0.
            lstTankahyoHyodai(0).M900 = skData.PrmSet(lstTankahyoHyodai(0).M900, "積算地区単価計算式" + "=" + sTanka)
            lstTankahyoHyodai(0).M900 = skData.PrmSet(lstTankahyoHyodai(0).M900, "積算地区単価計算式_Excel=" + ConvSanofu)

            ' T040_0 must already exist in dicT040. Its M900 section is read out of the
            ' tab-separated string, updated and stored back as M900=..., so the other fields are
            ' kept.
            Dim str_M900 As String = skData.PrmGet(dicT040("T040_0"), "M900", vbTab)
            str_M900 = skData.PrmSet(str_M900, "積算地区単価計算式" + "=" + sTanka)
            str_M900 = skData.PrmSet(str_M900, "積算地区単価計算式_Excel=" + ConvSanofu)
            dicT040("T040_0") = skData.PrmSet(dicT040("T040_0"), "M900=" + str_M900, vbTab)

        Catch ex As Exception
            ' Failures are logged as warnings and swallowed, so the caller can be left with a
            ' panel and dictionaries that are only partly rebuilt.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    ''' <summary>
    ''' Children is accessed late-bound on Object under Option Strict Off; anything whose type name
    ''' is not StackPanel is left alone.
    ''' </summary>
    Private Sub ContorolRemove(ByRef obj As Object)

        Try
            If obj.GetType().Name <> "StackPanel" Then
                Exit Sub
            End If

            If obj.Children.Count > 0 Then
                ' The loop runs Count - 1 times and always takes index 1, so every child except
                ' the first is cleared recursively and then removed. With 4 children, three passes
                ' remove the old children 1, 2 and 3, and the caller drops the first.
                For i As Integer = 1 To obj.children.count - 1
                    Call ContorolRemove(obj.Children(1))

                    obj.Children.removeat(1)
                Next
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the header row: the label 積算単価＝, the P text from MakeShikiF2, then the construction
    ''' unit and the opening ｛ that the symbol rows follow.
    ''' </summary>
    Private Sub MakeShiki1(ByVal stp As StackPanel,
                        ByVal lstTnkahyoHensu As List(Of Tankahyou_Hensu),
                        ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String))
        '積算単価＝（Ｐ欄÷Ａ0140の数量）×｛
        Try
            Dim stp実体 As StackPanel = New StackPanel
            Dim str01 As String
            MakeShikistpStyle(stp実体, "H")

            Call MakeShikiKigo(stp実体, "積算単価＝", dicShiki_Hosei_Moji)
            Call MakeShikiKigo(stp実体, MakeShikiF2("P", lstTnkahyoHensu), dicShiki_Hosei_Moji)

            '表代価作成管理テーブルから第2構成情報の形状を取得する
            Dim SK As New SkClasses.Common.SkStringMath.SkStringData

            '施工単位を表示するテキスト
            str01 = SK.PrmGet(H2_SP_Yobidashi.gdicT040("T040_0"), "A014", vbTab)

            ' The unit is read from A014 in the shared H2_SP_Yobidashi.gdicT040, not from the
            ' dicT040 passed to MakeShiki; a unit of m2 gives （円／m2）×｛.
            Call MakeShikiKigo(stp実体, "（円／" + str01 + "）×｛", dicShiki_Hosei_Moji)

            ' The row is attached to the outer panel only after all its pieces are added; if an
            ' exception occurs first, the row is never attached.
            stp.Children.Add(stp実体)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one row for a symbol: the sign text from the caller, then that symbol's terms from
    ''' MakeShiki00. str01 is ByRef but is not reassigned here, so the caller's sign changes only in
    ''' MakeShiki's own loop.
    ''' </summary>
    Private Sub MakeShiki2(ByVal stp As StackPanel, ByVal str As String, ByRef str01 As String,
                           ByVal lstTnkahyoHensu As List(Of Tankahyou_Hensu),
                           ByVal dicShiki_Hosei_Moji As Dictionary(Of String, String),
                           ByVal dic設定 As Dictionary(Of String, Object))

        Try
            Dim stp実体 As StackPanel = New StackPanel
            MakeShikistpStyle(stp実体, "H")

            Call MakeShikiKigo(stp実体, str01, dicShiki_Hosei_Moji)

            Call MakeShiki00(stp実体, str, lstTnkahyoHensu, dicShiki_Hosei_Moji, dic設定)

            stp.Children.Add(stp実体)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

End Class

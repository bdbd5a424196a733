' Fills blank-titled rows of lstJyokenMeisai with surcharge and correction condition names and
' their selected values. Each function gets a comma-separated list of names, from
' Hosei_Hantei_条件_Sub per row or from hosei_Hantei for the whole list. It writes each name that is
' not yet present into the first blank-titled row, then picks the row's 選択条件 either through set補正
' or from a carried-over value in dic設定. Jyoken_割増条件追加_挿入 runs only when a settings flag asks for
' it, scans up to index 20, tags rows 補正挿入=1 and moves intKaishigyo down by the rows it filled.
' Jyoken_割増条件追加 tags rows 補正挿入=0 and refuses the case where small-vehicle surcharges collide with
' a present line in the shared PDF condition text. It then hands back through intKaishigyo the
' highest row index it touched; both log any exception and return False.
Option Strict Off
Option Explicit On
Imports System.Linq
Imports System.Collections.Generic
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports H2CommonClassLibrary

Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' 行追加の構成
    ''' 割増条件追加挿入時の　挿入前に追加しないといけない条件
    ''' </summary>
    ''' <param name="intKaishigyo"></param>
    ''' <param name="lstJyokenMeisai"></param>
    ''' <param name="lstTankahyoMeisai"></param>
    ''' <param name="lstTankahyoHyodai"></param>
    ''' <param name="dic設定"></param>
    ''' <param name="str条件_発注者"></param>
    ''' <returns></returns>
    Public Function Jyoken_割増条件追加_挿入(ByRef intKaishigyo As Integer,
                                    ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                                    ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                    ByVal lstTankahyoHyodai As List(Of Tankahyou_Hyodai),
                                    ByVal dic設定 As Dictionary(Of String, Object),
                                    ByVal str条件_発注者 As String) As Boolean

        Try
            Dim intcnt As Integer
            Dim str条件Work As String = ""
            Dim strBiko As String = ""
            Dim strJyoken As String = ""
            Dim meisaino As Integer = 0   '条件名追加
            Dim kasenn As Boolean = False

            '割増条件追加 条件設定(条件編集画面から生成)　'書式：生ｺﾝ割増挿入=1
            If dic設定("生ｺﾝｸﾘｰﾄ割増自動設定機能使用フラグ").contains("生ｺﾝ割増挿入") = False Then Return True
            ' Treats intKaishigyo as one past the first index to scan and runs through index 20,
            ' so the list needs at least 21 entries and intKaishigyo at least 1; an index outside
            ' the list throws and the Catch returns False.
            For intcnt = intKaishigyo - 1 To 20
                Dim compMeisai_条件 As New Jyoken_Meisai

                compMeisai_条件 = lstJyokenMeisai(intcnt)

                '生ｺﾝ割増の有無は ３ｔ以上より下には適用しない
                str条件Work = Hosei_Hantei_条件_Sub(compMeisai_条件.タイトル, compMeisai_条件.選択条件, dic設定, str条件_発注者, strBiko, strJyoken)
                ' The first row that yields no names ends the whole scan, so later rows are never
                ' examined.
                If str条件Work.Trim = "" Then Exit For

                ' Names arrive comma-separated, and empty items from doubled or trailing commas
                ' are skipped below; "生ｺﾝ冬季割増,,生ｺﾝ山岳割増" splits into three items with an empty
                ' middle one.
                Dim strWord() As String = Split(str条件Work, ",")
                Dim strMTBIko As New SkStringData

                ' Counts rows filled for the current source row only, reset on each outer pass
                ' that derived names.
                meisaino = 0
                For Each str条件Work In strWord
                    If Not str条件Work = "" Then
                        ' Each name gets a fresh scan from the start row. A row already titled
                        ' with the name stops the scan without change; otherwise the first
                        ' blank-titled row receives it. Rows past that first blank row are not
                        ' checked for duplicates.
                        For Btn_intcnt = intKaishigyo - 1 To 20
                            Dim Btn_compMeisai_条件 As New Jyoken_Meisai
                            Btn_compMeisai_条件 = lstJyokenMeisai(Btn_intcnt)
                            '既に名称が作成されていたらexit for
                            If Not String.IsNullOrWhiteSpace(Btn_compMeisai_条件.タイトル) Then
                                If Btn_compMeisai_条件.タイトル = str条件Work Then
                                    Exit For
                                End If
                            End If
                            If Btn_compMeisai_条件.タイトル = "" Then
                                Btn_compMeisai_条件.タイトル = str条件Work
                                ' Records 補正挿入=1 in 備考 through PrmSet, keeping whatever else 備考
                                ' held.
                                Btn_compMeisai_条件.備考 = strMTBIko.PrmSet(Btn_compMeisai_条件.備考, "補正挿入=1")

                                ' Both sides are lower-cased and widened, so letter case and,
                                ' under a Japanese culture, half-width versus full-width spellings
                                ' compare equal: ｱｽﾌｧﾙﾄ夜間割増 and アスファルト夜間割増 pick the same branch.
                                ' Names with no Case leave 選択条件 untouched.
                                Select Case StrConv(LCase(str条件Work.Trim), VbStrConv.Wide) '名称で分岐
                                    Case StrConv(LCase("生コンクリート割増の有無".Trim), VbStrConv.Wide)
                                        Call set補正(Btn_compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("生コン小型車割増額(実数入力)".Trim), VbStrConv.Wide)
                                        Call set補正(Btn_compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("生コンその他割増額(実数入力)".Trim), VbStrConv.Wide)
                                        Call set補正(Btn_compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("ｱｽﾌｧﾙﾄ夜間割増".Trim), VbStrConv.Wide)
                                        ' For night surcharges, when 夜間割増引継フラグ is 引継する or
                                        ' 新規計上時のみ引継, the value in 夜間割増引継 is copied instead of
                                        ' being computed by set補正.
                                        If dic設定("夜間割増引継フラグ") = "引継する" Or dic設定("夜間割増引継フラグ") = "新規計上時のみ引継" Then
                                            Btn_compMeisai_条件.選択条件 = dic設定("夜間割増引継")
                                        Else
                                            Call set補正(Btn_compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                        End If
                                    Case StrConv(LCase("生ｺﾝ夜間割増".Trim), VbStrConv.Wide)
                                        If dic設定("夜間割増引継フラグ") = "引継する" Or dic設定("夜間割増引継フラグ") = "新規計上時のみ引継" Then
                                            Btn_compMeisai_条件.選択条件 = dic設定("夜間割増引継")
                                        Else
                                            Call set補正(Btn_compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                        End If
                                    Case StrConv(LCase("ｱｽﾌｧﾙﾄ小型車割増".Trim), VbStrConv.Wide)
                                        Call set補正(Btn_compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("砕石小型車割増".Trim), VbStrConv.Wide)
                                        Call set補正(Btn_compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("生ｺﾝ小型車割増".Trim), VbStrConv.Wide)
                                        Call set補正(Btn_compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("生ｺﾝ冬季割増".Trim), VbStrConv.Wide)
                                        Call set補正(Btn_compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("生ｺﾝ山岳割増".Trim), VbStrConv.Wide)
                                        Call set補正(Btn_compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("ラフテレーンクレーン賃料補正".Trim), VbStrConv.Wide)
                                        Call set補正(Btn_compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("クローラクレーン賃料補正".Trim), VbStrConv.Wide)
                                        Call set補正(Btn_compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("トラッククレーン賃料補正".Trim), VbStrConv.Wide)
                                        Call set補正(Btn_compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("賃料長期補正".Trim), VbStrConv.Wide)
                                        Call set補正(Btn_compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("タイヤ損耗費".Trim), VbStrConv.Wide)
                                        ' Tyre wear, work-volume and rebar corrections never go
                                        ' through set補正; they always copy their carried-over
                                        ' settings value.
                                        Btn_compMeisai_条件.選択条件 = dic設定("タイヤ損耗費引継")
                                    Case StrConv(LCase("施工量補正".Trim), VbStrConv.Wide)
                                        Btn_compMeisai_条件.選択条件 = dic設定("施工量補正引継")
                                    Case StrConv(LCase("鉄筋工補正".Trim), VbStrConv.Wide)
                                        Btn_compMeisai_条件.選択条件 = dic設定("鉄筋工補正引継")
                                    Case Else
                                        'ブランク
                                End Select

                                If Btn_compMeisai_条件.選択条件 = "<<ﾃﾞｰﾀ取得失敗>>" Then
                                    kasenn = False
                                Else
                                    kasenn = True
                                End If

                                ' Whatever branch ran, the row is made visible and stores the
                                ' trimmed name, while set補正 was given the untrimmed one.
                                Btn_compMeisai_条件.CbxDisp = "Visible"
                                Btn_compMeisai_条件.タイトル = str条件Work.Trim
                                meisaino = meisaino + 1

                                ' One row per name; leaving here moves on to the next name.
                                Exit For

                            End If
                        Next
                    End If
                Next

                ' Advances past as many rows as were just filled so they are not fed back into
                ' Hosei_Hantei_条件_Sub; changing the For variable in the body carries into the next
                ' step. Example: two names filled at intcnt 2 make the next pass run at 5.
                intcnt = intcnt + meisaino

            Next
            ' The caller's intKaishigyo moves down by meisaino as left by the last pass that
            ' derived names, not by the total over all passes.
            intKaishigyo = intKaishigyo + meisaino


            Return True


        Catch ex As Exception
            ' Any failure, such as a missing settings key or an index past the list, is written as
            ' a warning with event id 1 to both the event log and the file log, then reported as
            ' False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
#Region "条件挿入"
    ''' <summary>
    ''' 割増条件追加
    ''' </summary>
    ''' <param name="intKaishigyo"></param>
    ''' <param name="lstJyokenMeisai"></param>
    ''' <param name="lstTankahyoMeisai"></param>
    ''' <param name="lstTankahyoHyodai"></param>
    ''' <param name="dic設定"></param>
    ''' <param name="str条件_発注者"></param>
    ''' <returns></returns>
    Public Function Jyoken_割増条件追加(ByRef intKaishigyo As Integer,
                                    ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                                    ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                    ByVal lstTankahyoHyodai As List(Of Tankahyou_Hyodai),
                                    ByVal dic設定 As Dictionary(Of String, Object),
                                    ByVal str条件_発注者 As String) As Boolean

        Try
            Dim str条件Work As String = ""
            Dim water_check_flag As Boolean = False
            Dim kasenn As Boolean = False


            ' hosei_Hantei derives the names from the whole list; when it yields none, False is
            ' returned and intKaishigyo keeps the caller's value.
            str条件Work = hosei_Hantei(lstJyokenMeisai, lstTankahyoMeisai, dic設定, str条件_発注者)
            If str条件Work.Trim = "" Then Return False

            Dim StringDataWork As New SkStringData
            Dim meisaino As Integer = 0 '条件名追加

            ' From here intKaishigyo is a zero-based row index: -1 means no row was filled,
            ' otherwise it is the highest index touched.
            intKaishigyo = -1

            Dim strWord2 As String = ""
            Dim Asp夜間割増_Same As Integer = 0
            Dim Asp夜間割増_Nashi As Integer = 0
            Dim 小型車割増_Hantei As Integer = 0
            ' Drops blank items and rejoins the rest while counting names containing 小型車割増;
            ' "ｱｽﾌｧﾙﾄ小型車割増,,生ｺﾝ小型車割増" becomes "ｱｽﾌｧﾙﾄ小型車割増,生ｺﾝ小型車割増" with a count of 2.
            Dim strWord() As String = Split(str条件Work, ",")
            For Each JJ In strWord
                If Not String.IsNullOrWhiteSpace(JJ) Then
                    If JJ.Contains("小型車割増") Then
                        小型車割増_Hantei += 1
                    End If
                    If Not String.IsNullOrWhiteSpace(strWord2) Then strWord2 += ","
                    strWord2 += JJ
                End If
            Next JJ

            Dim strWord3() As String = Split(strWord2, ",")

            ' The shared work text is split on the [改行] marker; a line containing あり or 有 counts
            ' as present, otherwise one containing なし or 無 counts as absent.
            Dim strWord31() As String = Split(H2_SP_Yobidashi.gstrPDF条件_Work, "[改行]")
            For Each JJ As String In strWord31
                If Not String.IsNullOrWhiteSpace(JJ) Then
                    If JJ.Contains("あり") OrElse JJ.Contains("有") Then
                        Asp夜間割増_Same += 1
                    ElseIf JJ.Contains("なし") OrElse JJ.Contains("無") Then
                        Asp夜間割増_Nashi += 1
                    End If
                End If
            Next JJ
            ' More than one small-vehicle surcharge together with any present line cannot be
            ' settled, so the reason is recorded, the work text becomes 異常 and False is returned
            ' before any row changes. The example above plus a line reading 夜間割増あり takes this
            ' path.
            If 小型車割増_Hantei > 1 AndAlso Asp夜間割増_Same > 0 Then
                Dim dicOriginalConditions As New Dictionary
                ' Earlier reasons are kept, separated from the new one by [:].
                If Not String.IsNullOrWhiteSpace(H2_SP_Yobidashi.gstr失敗理由) Then
                    H2_SP_Yobidashi.gstr失敗理由 &= "[:]"
                End If
                H2_SP_Yobidashi.gstr失敗理由 &= "小型車割増確定不可 "
                H2_SP_Yobidashi.gstrPDF条件_Work = "異常"
                Return False
            End If

            For Each str条件Work In strWord3
                If Not String.IsNullOrWhiteSpace(str条件Work) Then
                    ' meisaino tracks the index of the row under examination, restarting at 0 for
                    ' each name.
                    meisaino = 0
                    For Each compMeisai_条件 As Jyoken_Meisai In lstJyokenMeisai
                        '既に名称が作成されていたらexit for
                        If Not String.IsNullOrWhiteSpace(compMeisai_条件.タイトル) Then
                            ' Any 損率補正 variant already present counts as the same condition, so a
                            ' second one is never added and the scan stops without change.
                            If compMeisai_条件.タイトル = str条件Work OrElse (str条件Work.Contains("損率補正") AndAlso compMeisai_条件.タイトル.Contains("損率補正")) Then
                                Exit For
                            End If
                        End If


                        ' A row qualifies when blank, or when its title differs from the name only
                        ' by surrounding spaces, since an exact match already left the loop.
                        If compMeisai_条件.タイトル = "" Or compMeisai_条件.タイトル.Trim = str条件Work.Trim Then
                            ' Keeps the highest row index filled or normalized in this call.
                            If intKaishigyo < meisaino Then intKaishigyo = meisaino
                            ' Only blank rows get a value here; a row matched after trimming keeps
                            ' its 選択条件 and just has its title normalized below.
                            If compMeisai_条件.タイトル = str条件Work Or compMeisai_条件.タイトル = "" Then

                                Select Case StrConv(LCase(str条件Work.Trim), VbStrConv.Wide)
                                    Case StrConv(LCase("１日未満補正".Trim), VbStrConv.Wide)
                                        Call set補正(compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("ｱｽﾌｧﾙﾄ夜間割増".Trim), VbStrConv.Wide)
                                        If dic設定("夜間割増引継フラグ") = "引継する" Or dic設定("夜間割増引継フラグ") = "新規計上時のみ引継" Then
                                            compMeisai_条件.選択条件 = dic設定("夜間割増引継")
                                        Else
                                            Call set補正(compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                        End If
                                    Case StrConv(LCase("生ｺﾝ夜間割増".Trim), VbStrConv.Wide)
                                        If dic設定("夜間割増引継フラグ") = "引継する" Or dic設定("夜間割増引継フラグ") = "新規計上時のみ引継" Then
                                            compMeisai_条件.選択条件 = dic設定("夜間割増引継")
                                        Else
                                            Call set補正(compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                        End If
                                    Case StrConv(LCase("ｱｽﾌｧﾙﾄ小型車割増".Trim), VbStrConv.Wide)
                                        Call set補正(compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("砕石小型車割増".Trim), VbStrConv.Wide)
                                        Call set補正(compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("生ｺﾝ小型車割増".Trim), VbStrConv.Wide)
                                        Call set補正(compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("生ｺﾝ冬季割増".Trim), VbStrConv.Wide)
                                        Call set補正(compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("生ｺﾝ山岳割増".Trim), VbStrConv.Wide)
                                        Call set補正(compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("ラフテレーンクレーン賃料補正".Trim), VbStrConv.Wide)
                                        Call set補正(compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("クローラクレーン賃料補正".Trim), VbStrConv.Wide)
                                        Call set補正(compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("トラッククレーン賃料補正".Trim), VbStrConv.Wide)
                                        Call set補正(compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("賃料長期補正".Trim), VbStrConv.Wide)
                                        Call set補正(compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("損率補正".Trim), VbStrConv.Wide)
                                        Call set補正(compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case StrConv(LCase("タイヤ損耗費".Trim), VbStrConv.Wide)
                                        compMeisai_条件.選択条件 = dic設定("タイヤ損耗費引継")
                                    Case StrConv(LCase("施工量補正".Trim), VbStrConv.Wide)
                                        compMeisai_条件.選択条件 = dic設定("施工量補正引継")
                                    Case StrConv(LCase("鉄筋工補正".Trim), VbStrConv.Wide)
                                        compMeisai_条件.選択条件 = dic設定("鉄筋工補正引継")
                                    ' After widening, this half-width spelling also matches the
                                    ' full-width 生コンクリート割増の有無.
                                    Case StrConv(LCase("生ｺﾝｸﾘｰﾄ割増の有無".Trim), VbStrConv.Wide)
                                        Call set補正(compMeisai_条件, lstTankahyoMeisai, str条件Work, dic設定, str条件_発注者, lstJyokenMeisai)
                                    Case Else
                                        'ブランク

                                End Select
                            End If


                            If compMeisai_条件.選択条件 = "<<ﾃﾞｰﾀ取得失敗>>" Then
                                kasenn = False
                            Else
                                kasenn = True
                            End If

                            compMeisai_条件.CbxDisp = "Visible"
                            compMeisai_条件.タイトル = str条件Work.Trim
                            ' Records 補正挿入=0 in 備考 through PrmSet, distinguishing these rows from
                            ' those filled by Jyoken_割増条件追加_挿入.
                            compMeisai_条件.備考 = StringDataWork.PrmSet(compMeisai_条件.備考, "補正挿入=0")
                            water_check_flag = True

                            Exit For

                        End If

                        ' Only rows that are skipped over advance the index.
                        meisaino = meisaino + 1

                    Next

                End If

            Next
            ' True only if at least one row was filled or normalized; False when every name was
            ' already present.
            Return water_check_flag

        Catch ex As Exception
            ' An exception here returns False even if earlier names already changed rows.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
#End Region


End Class

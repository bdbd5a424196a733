' Supplies helper logic for filling a printed report sheet: matching user aggregation categories
' on a row or its ancestors, applying template substitution rules to values, filtering rows by
' configured hierarchy level, filling footer properties, and writing header and other template
' items to a GcSpreadGrid sheet. G2_GetAtaiData_Tanhyou_Hyodai drives the sheet work. It walks the
' template items for one sheet and fetches each value through G2_SS_GetAtai. It then runs the
' value through keyword conversion, ChikanJyoho, _dic定数 and _dic追加項目, and hands the result to
' H2_Insatu_ViewModel.G2_SS_DispAtai. Most methods log exceptions to myEventlog and myFilelog and
' return False or an empty string, while SetHyomatuProperty and the section check rethrow after
' logging.
Imports System.ComponentModel
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath


Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable
    Implements INotifyPropertyChanged

    '**********************************************************************
    '　処理概要：明細ユーザー集計区分判定  区分キーにマッチしたら真
    '　戻り値　：True/False
    '**********************************************************************
    Private Function 明細ユーザー集計区分判定(ByVal dicRecValue As String, ByVal recU000_U040_Kijyun As Row_U000_U040, ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040), ByVal dicKaiso As Dictionary(Of Decimal, String), ByVal str区分キー As String, ByVal str区分除外キー As String) As Boolean

        ' SkString is used only for PrmGet lookups, which read named values such as 親レコードID out of
        ' record value strings.
        Dim SkString As New SkStringData

        Dim intParentId As Integer

        ' flgRtn is never changed, so it only supplies the False returned from the Catch.
        Dim flgRtn As Boolean = False

        Try

            ' The row's own category is checked first; a match ends the search without looking at
            ' any ancestor.
            If IsNothing(recU000_U040_Kijyun.U040_A040_明細ユーザー集計区分) = False Then
                If 明細ユーザー集計区分判定_sub(recU000_U040_Kijyun.U040_A040_明細ユーザー集計区分, str区分キー, str区分除外キー) Then
                    Return True
                End If
            End If


            ' A missing, non-numeric, zero or negative 親レコードID means there is no ancestor to
            ' inspect, so the result is False.
            If IsNumeric(SkString.PrmGet(dicRecValue, "親レコードID")) Then
                If CInt(SkString.PrmGet(dicRecValue, "親レコードID")) > 0 Then
                Else
                    Return False
                End If
                intParentId = SkString.PrmGet(dicRecValue, "親レコードID")
            Else
                Return False
            End If


            ' Ancestors are climbed while the parent row's 設計書階層カウントNo exceeds 99, and the parent
            ' id is used directly as an index into lstU000_U040_Kijyun, so ids must equal list
            ' positions. The loop ends on a match, on the first ancestor with a count of 99 or
            ' less, or when dicKaiso has no entry for the id.
            Do While lstU000_U040_Kijyun(intParentId).U000_L002_設計書階層カウントNo > 99

                If IsNothing(lstU000_U040_Kijyun(intParentId).U040_A040_明細ユーザー集計区分) = False Then
                    If 明細ユーザー集計区分判定_sub(lstU000_U040_Kijyun(intParentId).U040_A040_明細ユーザー集計区分, str区分キー, str区分除外キー) Then
                        Return True
                    End If
                End If

                ' dicKaiso is keyed by Decimal, and the Integer id widens for the lookup. The next
                ' parent id is read from that entry's value string.
                If dicKaiso.ContainsKey(intParentId) Then
                    intParentId = SkString.PrmGet(dicKaiso(intParentId), "親レコードID")
                Else
                    Exit Do
                End If

            Loop

            ' Reached when neither the row nor any ancestor inside the climbed range matched.
            Return False

        Catch ex As Exception
            ' An exception such as an out-of-range parent index is logged as a warning and counts
            ' as no match.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return flgRtn
        End Try

    End Function

    '**********************************************************************
    '　処理概要：明細ユーザー集計区分判定  区分キーにマッチしたら真
    '　戻り値　：True/False
    '**********************************************************************
    Private Function 明細ユーザー集計区分判定_sub(ByVal str明細ユーザー集計区分 As String, ByVal str区分キー As String, ByVal str区分除外キー As String) As Boolean

        Try


            ' Keys are comma-separated and blank entries are skipped. Matching uses substring
            ' Contains, not equality. Example: with category "土工X", keys "土工" and exclusion "X",
            ' the key matches, the exclusion also matches, and the result is False.
            For Each item_ In Split(str区分キー, ",")
                If String.IsNullOrWhiteSpace(item_) = False Then
                    If str明細ユーザー集計区分.Contains(item_) Then
                        ' Exclusions are checked only after an inclusion key matches. The first
                        ' matching key decides the result, so an exclusion hit returns False
                        ' without trying the remaining keys.
                        For Each item_ex In Split(str区分除外キー, ",")
                            If String.IsNullOrWhiteSpace(item_ex) = False Then
                                If str明細ユーザー集計区分.Contains(item_ex) Then
                                    Return False
                                End If
                            End If
                        Next
                        Return True
                    End If
                End If
            Next

            ' No key matched, which includes the case where str区分キー holds only blanks.
            Return False

        Catch ex As Exception
            ' For example, a Nothing category string makes Contains throw; this is logged and
            ' treated as no match.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rules are separated by [置換情報改行], and each rule's fields by [置換情報区切]: the source value, the
    ''' replacement, and an optional 明細区分. blnF is only ever set to True here, so the caller must
    ''' initialise it. Later matching rules overwrite strResult, so the last whole-value match wins,
    ''' while partial replacements build on the current strResult.
    ''' </summary>
    Friend Function ChikanJyoho(recTemplateKomokuProperty As TemplateKomokuProperty, strAtai As String,
                                strAtai_org As String, strMeisaikubun As String,
                                ByRef blnF As Boolean) As String

        Try
            Dim arrFiled As String() = Split(recTemplateKomokuProperty.置換情報, "[置換情報改行]")

            Dim strResult As String = strAtai

            For Each filed In arrFiled
                If String.IsNullOrWhiteSpace(filed) = False Then
                    Dim arrSub As String() = Split(filed, "[置換情報区切]")
                    ' The message does not stop processing. The entry is still evaluated below,
                    ' where reading arrSub(1) throws and the Catch returns an empty string.
                    If arrSub.Count < 2 Then
                        MessageBox.Show("置換情報が不正です→" & recTemplateKomokuProperty.フィールド名 & " 置換情報:" & recTemplateKomokuProperty.置換情報)
                    End If

                    ' Rules with two fields apply to every row. A rule with exactly three fields
                    ' applies only when its trimmed third field equals the trimmed 明細区分.
                    If arrSub.Count <> 3 OrElse Trim(arrSub(2)) = Trim(strMeisaikubun) Then

                        '項目名　（　明細⇒エクセル　共通）
                        '　第一パラメーター：データベース上の値
                        '　第二パラメーター：置換後変数
                        '　第三パラメーター：明細区分

                        If "金額　数量　単価　表題合計　表題単位当　表題数量".Contains(recTemplateKomokuProperty.項目名) AndAlso
                            IsNumeric(strAtai) And IsNumeric(arrSub(0)) Then

                            ' For the numeric item names listed above, values are compared as
                            ' Decimal, so a value of "100.00" matches a rule source of "100". The
                            ' item-name test is a substring check against that list string.
                            If CDec(strAtai) = CDec(arrSub(0)) Then
                                blnF = True
                                strResult = arrSub(1)
                            End If

                        End If

                        ' With the [部分置換] marker, the trimmed source is searched for in strAtai
                        ' but replaced inside strResult. Example: value "第1工区" and rule "[部分置換]工区"
                        ' → "区域" give "第1区域".
                        If arrSub(0).Contains("[部分置換]") Then
                            Dim strBefore As String = Replace(arrSub(0), "[部分置換]", "")

                            If Trim(strAtai).Contains(Trim(strBefore)) Then
                                blnF = True
                                strResult = Replace(strResult, Trim(strBefore), Trim(arrSub(1)))
                            End If

                        ElseIf StrConv(Trim(strAtai), VbStrConv.Wide) = StrConv(Trim(arrSub(0)), VbStrConv.Wide) Then

                            ' A whole-value match compares both sides after trimming and
                            ' converting to full-width, so half-width "ABC" matches full-width
                            ' "ＡＢＣ".
                            blnF = True
                            strResult = arrSub(1)

                        ElseIf StrConv(Trim(strAtai_org), VbStrConv.Wide) = StrConv(Trim(arrSub(0)), VbStrConv.Wide) Then

                            ' As a fallback, strAtai_org is compared the same way; callers in this
                            ' file pass the same string for both arguments.
                            blnF = True
                            strResult = arrSub(1)
                        End If

                    End If
                End If
            Next

            ' Returns strAtai unchanged when no rule fired.
            Return strResult

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' On an exception the result is an empty string, not the input. Callers in this file
            ' apply the result only when blnF is True.
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Overload for callers that only need the substituted value and not whether a rule fired.
    ''' </summary>
    Private Function ChikanJyoho(recTemplateKomokuProperty As TemplateKomokuProperty, strAtai As String,
                                strAtai_org As String, strMeisaikubun As String) As String
        Dim blnF = False

        Return ChikanJyoho(recTemplateKomokuProperty, strAtai, strAtai_org, strMeisaikubun, blnF)
    End Function

    '**********************************************************************
    '　処理概要：ロジック　レベル判定
    '　引数　　：　strLevel_Cokuko   直工
    '　　　　　：　strLevel_Keihi 　 経費
    '　　　　　：　strLevel_Cokuko_開始 　直工(開始) 
    '　　　　　：　strLevel_Keihi_開始  経費(開始)
    '　備考　　：①テンプレートで指定された階層レベルに合致した価格を返します。
    '　　　　　：②明細種別ごとに項目の指定文字列が異なります。
    '　　　　　：　直工「直工」　　　　　経費「経費」　　　　　経費積上「経費積上」
    '　　　　　：　例）テンプレートの設定で直工中項目までの概算数量調書
    '　　　　　：　　　直工の項目へ設定される値は　→　[直工][:][中項目]
    '　　　　　：　　　経費の項目へ設定される値は　→　[経費][:][直工][:]　※直工は空白
    '　　　　　：　　　＊直工・経費積上のときの違い・・・テンプレート[明細種別]が直工のとき　→　[直工][:][]
    '　　　　　：　　　　　　　　　　　　　　　　　　　テンプレート[明細種別]が経費のとき　　→　[経費][:][]
    '　　　　　：　　　　　　　　　　　　　　　　　　　⇒最下層の明細で指定レベルの明細区分を返す
    '**********************************************************************
    Private Function LevelHantei(ByVal intKey As Integer, ByVal strLevel_Cokuko As String, ByVal strLevel_Keihi As String, ByVal strLevel_Cokuko_開始 As String, ByVal strLevel_Keihi_開始 As String,
                                 ByVal strValue As String, ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040), ByVal recTemplateProperty As TemplateProperty) As Boolean

        Try

            Dim SkString As New SkStringData

            Dim dic As New SkClasses.Common.Dictionary
            Dim strLevel As String = ""
            Dim intStart As Integer = 0

            ' 直工 is tested before 経費, so a type containing both is treated as 直工. A type
            ' containing neither leaves strLevel empty and intStart at 0.
            If SkString.PrmGet(strValue, "明細種別").Contains("直工") Then   '直工判定
                strLevel = strLevel_Cokuko
                ' A non-numeric start level becomes 0, which disables the later exclusion of
                ' shallower levels; the numeric string converts implicitly.
                If IsNumeric(strLevel_Cokuko_開始) Then
                    intStart = strLevel_Cokuko_開始
                Else
                    intStart = 0
                End If
            ElseIf SkString.PrmGet(strValue, "明細種別").Contains("経費") Then   '経費判定
                ' Only 経費積上 uses the expense level settings; any other 経費 type passes
                ' unconditionally.
                If SkString.PrmGet(strValue, "明細種別").Contains("経費積上") Then   '経費積上（通常はこの明細種別）
                    strLevel = strLevel_Keihi
                    If IsNumeric(strLevel_Keihi_開始) Then
                        intStart = strLevel_Keihi_開始
                    Else
                        intStart = 0
                    End If
                Else                                                             '経費算入
                    '経費算入はこのメソッドとは別処理
                    Return True
                End If
            End If

            ' For a 内訳表 level setting, the parent row, indexed by its id in lstU000_U040_Kijyun,
            ' must have 区分 "A".
            If IsNumeric(SkString.PrmGet(strValue, "親レコードID")) Then
                If strLevel.Contains("内訳表") Then
                    If lstU000_U040_Kijyun(SkString.PrmGet(strValue, "親レコードID")).U040_A006_区分 <> "A" Then
                        Return False
                    End If
                End If
            End If

            ' strLevel is underscore-separated. The first part is the level number, or a
            ' non-numeric word such as 明細種類, and later parts are options such as のみ or allowed
            ' 明細種類 values.
            Dim x() As String = Split(strLevel, "_")
            Dim strLevelID As String = x(0)

            ' A non-numeric 階層の深さ fails the implicit conversion, and the Catch returns False.
            Dim intLevel As Integer = SkString.PrmGet(strValue, "階層の深さ")

            ' When the level setting starts with 明細種類, the row's 明細種類 at its own depth must equal
            ' one of the underscore parts. Example: depth 2 and "A[:]x[明細種類]B[:]y" give "B".
            If (strLevel_Cokuko.StartsWith("明細種類") AndAlso SkString.PrmGet(strValue, "明細種別").Contains("直工")) OrElse
                (strLevel_Keihi.StartsWith("明細種類") AndAlso SkString.PrmGet(strValue, "明細種別").Contains("経費")) Then
                Dim MeisaiKomikubun As String = ""
                If String.IsNullOrWhiteSpace(SkString.PrmGet(strValue, "明細種類")) = False Then
                    If Split(SkString.PrmGet(strValue, "明細種類"), "[明細種類]").Count >= intLevel Then
                        MeisaiKomikubun = Split(SkString.PrmGet(strValue, "明細種類"), "[明細種類]")(intLevel - 1)
                        MeisaiKomikubun = Split(MeisaiKomikubun, "[:]")(0)

                    End If
                End If

                ' A non-blank 帳票出力明細種類 in the intKey row's 予備2 overrides the derived 明細種類.
                If String.IsNullOrWhiteSpace(SkString.PrmGet(lstU000_U040_Kijyun(intKey).U040_M900_M_予備2, "帳票出力明細種類")) = False Then

                    MeisaiKomikubun = SkString.PrmGet(lstU000_U040_Kijyun(intKey).U040_M900_M_予備2, "帳票出力明細種類")

                End If

                Dim blnExit As Boolean = False
                For Each item_ As String In Split(strLevel, "_")
                    If item_.Trim = MeisaiKomikubun.Trim Then
                        blnExit = True
                    End If
                Next
                If blnExit = False Then
                    Return False
                End If
            End If

            Dim strParentId As String = strLevelID


            ' A non-numeric first part, such as 明細種類, skips the depth rules and accepts the row.
            If IsNumeric(strParentId) Then

                ' The のみ option accepts only the exact depth. With "3_のみ", depth 3 gives True, and
                ' depths 2 and 4 give False.
                If Split(strLevel, "_").Count > 1 AndAlso Split(strLevel, "_")(1).Contains("のみ") Then
                    If intLevel = CInt(strParentId) Then
                        Return True
                    Else
                        Return False
                    End If
                End If

                '指定レベルより深いレベルはスキップ（まだ先へはすすむ）
                If intLevel > CInt(strParentId) Then
                    ' Example: with level "3", a row at depth 4 is rejected.
                    Return False
                End If

                '開始から上位は除外
                If intStart > intLevel Then

                    ' Rows shallower than the start level pass only as total rows, meaning a
                    ' non-blank 合計行. Example: with start 2 and depth 1, the result is True only
                    ' for a total row.
                    If String.IsNullOrWhiteSpace(SkString.PrmGet(strValue, "合計行")) Then
                        Return False
                    End If
                    Return True

                End If

            Else

                Return True

            End If

            ' A depth between the start level and the configured level is accepted.
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' An exception excludes the row.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Index 0 of lstHyomatuProperty receives the 基準 data and index 1 the 対象 data, each only when
    ''' its record is not Nothing. When RecT000_T040_Taisyo is set, the list needs at least two
    ''' entries.
    ''' </summary>
    Private Function SetHyomatuProperty(dicKaisoValue As String, lstU000_U040_Kijyun As List(Of Row_U000_U040), lstU000_U040_Taisyo As List(Of Row_U000_U040), RecT000_T040_Kijyun As Row_U000_U040, RecT000_T040_Taisyo As Row_U000_U040, RecT000_T040_Hyodai_Kijyun As Row_U000_U040, RecT000_T040_Hyodai_Taisyo As Row_U000_U040, lstTemplateKomokuProperty As List(Of TemplateKomokuProperty), ByRef lstHyomatuProperty As List(Of HyomatuProperty)) As Boolean
        Try

            If IsNothing(RecT000_T040_Kijyun) = False Then
                SetHyomatuProperty_Sub(
                    dicKaisoValue:=dicKaisoValue, lstT000_T040:=lstU000_U040_Kijyun, RecT000_T040:=RecT000_T040_Kijyun, RecT000_T040_Hyodai:=RecT000_T040_Hyodai_Kijyun, lstTemplateKomokuProperty:=lstTemplateKomokuProperty, recHyomatuProperty:=lstHyomatuProperty(0))
            End If
            If IsNothing(RecT000_T040_Taisyo) = False Then

                SetHyomatuProperty_Sub(
                    dicKaisoValue:=dicKaisoValue, lstT000_T040:=lstU000_U040_Taisyo, RecT000_T040:=RecT000_T040_Taisyo, RecT000_T040_Hyodai:=RecT000_T040_Hyodai_Taisyo, lstTemplateKomokuProperty:=lstTemplateKomokuProperty, recHyomatuProperty:=lstHyomatuProperty(1))
            End If

            Return True
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            ' Exceptions are logged here and then rethrown, so the caller sees the original
            ' exception. A sub-step that returns False is not reported.
            Throw

        End Try
    End Function

    Private Function SetHyomatuProperty_Sub(dicKaisoValue As String, lstT000_T040 As List(Of Row_U000_U040), RecT000_T040 As Row_U000_U040, RecT000_T040_Hyodai As Row_U000_U040, lstTemplateKomokuProperty As List(Of TemplateKomokuProperty), ByRef recHyomatuProperty As HyomatuProperty) As Boolean

        Try

            Dim skString As New SkStringData

            ' The header amounts are copied only when a 表題 record exists. Reading .Value on an
            ' empty nullable field throws, which reaches the Catch below.
            If IsNothing(RecT000_T040_Hyodai) = False Then

                recHyomatuProperty.表題金額 = RecT000_T040_Hyodai.U040_C014_表題合計_経費明細_最低制限価格_調整金額.Value
                recHyomatuProperty.表題単位 = RecT000_T040_Hyodai.U040_A014_単位
                recHyomatuProperty.表題算定数量 = RecT000_T040_Hyodai.U040_C013_表題数量_経費明細_最低制限価格_調整率.Value
                recHyomatuProperty.表題単位当金額 = RecT000_T040_Hyodai.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.Value

            End If

            ' 選択条件文字列 is reset to empty on every call.
            recHyomatuProperty.選択条件文字列 = ""

            Dim cls = New Innsatu_ViewModel

            ' The footer name is the text after the first underscore of a 表末 item's formula, so
            ' "表末テキスト_合計" gives "合計". If several items match, the last one wins.
            For Each recTemplateKomokuProperty In lstTemplateKomokuProperty
                If recTemplateKomokuProperty.セクション.Contains("表末") Then
                    If recTemplateKomokuProperty.項目計算式.Contains("表末テキスト_") Then
                        recHyomatuProperty.表末名称 = Split(recTemplateKomokuProperty.項目計算式, "_")(1)
                    End If
                End If
            Next

            Return True
        Catch ex As Exception
            ' Unlike the wrapper, this reports the failure to the user and returns False instead
            ' of rethrowing.
            MessageBox.Show("表末プロパティーの設定に失敗しました。")

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)


            Return False
        End Try
    End Function

    ''' <summary>
    ''' 単価版用の値取得処理
    ''' 表題の値を取得する
    ''' </summary>
    Public Function G2_GetAtaiData_Tanhyou_Hyodai(intSheetNo As Integer, ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
                                                  recTemplateProperty As TemplateProperty,
                                                  lstTemplateKomokuProperty As List(Of TemplateKomokuProperty),
                                                  lstHyomatuProperty As List(Of HyomatuProperty),
                                                  recT000_T040_Hyodai As Row_U000_U040,
                                                  recT000_T040_Hyodai_1 As Row_U000_U040,
                                                  lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                                  lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                                  TblU000_U040 As DataTable,
                                                  ByRef intTop As Integer, strRecValue As String,
                                                  intClear As Integer,
                                                  ByRef strKomoku As String) As Boolean

        Try

            ' intRowX_Template stays 1 for every item drawn.
            Dim intRowX_Template As Integer = 1
            Dim blnFlg As Boolean

            Dim clsInsatu_ViewModel As New H2_Insatu_ViewModel

            For Each recTemplateKomokuProperty In lstTemplateKomokuProperty

                ' The section is matched by wrapping it in brackets and searching the list string,
                ' and the item must belong to the requested sheet.
                If "[表題] [任意項目]　[基本情報]　[環境設定]　[追加項目]".Contains("[" & recTemplateKomokuProperty.セクション & "]") And
                    intSheetNo = recTemplateKomokuProperty.エクセルシート番号 Then
                Else
                    Continue For
                End If

                Dim strHyoji As String = ""
                Dim intTemplate_Width As Integer = 0
                Dim intTemplate_Height As Integer = 0
                Dim intTemplate_X As Integer = 0
                Dim intTemplate_Y As Integer = 0
                Dim strDicValue = New SkStringData

                ' Items whose 出力指定 is False are not written.
                If recTemplateKomokuProperty.出力指定 AndAlso recTemplateKomokuProperty.エクセルシート番号 = intSheetNo Then
                Else
                    Continue For
                End If

                ' When intClear is 1, each item position is written with an empty value instead of
                ' fetched data; any other value fetches and processes real data.
                If intClear = 1 Then

                    strHyoji = ""

                    'テンプレートサイズを取得する。
                    clsInsatu_ViewModel.TemplateSize(intSheetNo, recTemplateProperty, intTemplate_Width, intTemplate_Height, intTemplate_X, intTemplate_Y)

                    'シートへ指定された値を表示する。
                    If clsInsatu_ViewModel.G2_SS_DispAtai(recTemplateKomokuProperty, intTop, intTemplate_Width, CInt(intRowX_Template), GcSp, strHyoji, intClear, strKomoku, _dic定数) = False Then

                        ' The thrown exception is caught by the outer Catch, which logs it and
                        ' returns False, so no later items are written.
                        MessageBox.Show("値の表示に失敗しました。 ⇒　テンプレートID：" & recTemplateKomokuProperty.テンプレートID & "　項目ID：" & recTemplateKomokuProperty.項目ID & "　項目名：" & recTemplateKomokuProperty.項目名 & "　座標：" & recTemplateKomokuProperty.座標)
                        Throw New Exception("値の表示に失敗しました。 ⇒　テンプレートID：" & recTemplateKomokuProperty.テンプレートID & "　項目ID：" & recTemplateKomokuProperty.項目ID & "　項目名：" & recTemplateKomokuProperty.項目名 & "　座標：" & recTemplateKomokuProperty.座標)
                    End If

                    '★★★　value_取得
                Else

                    '値の取得時に計算式を処理
                    If G2_SS_GetAtai(recTemplateProperty, recTemplateKomokuProperty, lstHyomatuProperty,
                                     recT000_T040_Hyodai,
                                     recT000_T040_Hyodai_1,
                                     lstU000_U040_Kijyun,
                                     lstU000_U040_Taisyo,
                                     TblU000_U040,
                                     strHyoji, strRecValue, 0) = False Then
                        ' A failed fetch aborts the whole sheet the same way, after logging.
                        Throw New Exception(recTemplateKomokuProperty.テーブルID & " 値の取得に失敗しました。")
                    End If

                    ' Processing order matters because each later step can overwrite the earlier
                    ' ones: keyword conversion, substitution rules, the 経費 constant, company-name
                    ' suppression, then the 追加項目 override.
                    If strHyoji IsNot Nothing Then

                        strHyoji = strDicValue.KeywordHenkanToKey(strHyoji)
                        blnFlg = False

                        '置換情報によりテンプレート　＝＞　エクセル
                        If recTemplateKomokuProperty.置換情報.Length > 0 Then

                            ' The substitution result replaces strHyoji only when a rule fired, so
                            ' an unmatched value keeps its converted form.
                            Dim strNew As String = ChikanJyoho(recTemplateKomokuProperty:=recTemplateKomokuProperty, strAtai:=strHyoji, strAtai_org:=strHyoji, strMeisaikubun:=strDicValue.PrmGet(strRecValue, "明細種別"), blnF:=blnFlg)
                            If blnFlg Then strHyoji = strNew
                        End If


                        '通常経費項目
                        Dim strKeihimeisaikomoku = ""
                        ' strKeihimeisaikomoku is empty, so the lookup key is always "経費置換情報_". It
                        ' applies only to 経費 rows where no substitution rule fired.
                        If (blnFlg = False) AndAlso strDicValue.PrmGet(strRecValue, "明細種別").Contains("経費") AndAlso _dic定数.ContainsKey("経費置換情報_" & strKeihimeisaikomoku) Then
                            strHyoji = _dic定数("経費置換情報_" & strKeihimeisaikomoku)
                        End If


                        ' AndAlso limits the constant lookup to the 出力会社名 item, but for that item
                        ' "出力会社名出力指定" must exist in _dic定数, or the indexer throws and the sheet
                        ' returns False.
                        If recTemplateKomokuProperty.項目名 = "出力会社名" AndAlso _dic定数("出力会社名出力指定") = "無効にする" Then
                            strHyoji = ""
                        End If

                        If "[追加項目]".Contains("[" & recTemplateKomokuProperty.セクション & "]") AndAlso
                            intSheetNo = recTemplateKomokuProperty.エクセルシート番号 Then

                            ' A 追加項目 value from _dic追加項目 replaces whatever the earlier steps
                            ' produced.
                            If _dic追加項目.ContainsKey(recTemplateKomokuProperty.項目名) Then
                                strHyoji = strDicValue.PrmGet(_dic追加項目(recTemplateKomokuProperty.項目名), "項目値")
                            End If

                        End If

                        'テンプレートサイズを取得する。
                        clsInsatu_ViewModel.TemplateSize(intSheetNo, recTemplateProperty, intTemplate_Width, intTemplate_Height, intTemplate_X, intTemplate_Y)

                        'シートへ指定された値を表示する。

                        If clsInsatu_ViewModel.G2_SS_DispAtai(recTemplateKomokuProperty, intTop, intTemplate_Width, CInt(intRowX_Template), GcSp, strHyoji, intClear, strKomoku, _dic定数) = False Then

                            ' A display failure shows a message and then aborts through the outer
                            ' Catch, like the clearing branch.
                            MessageBox.Show("値の表示に失敗しました。 ⇒　テンプレートID：" & recTemplateKomokuProperty.テンプレートID & "　項目ID：" & recTemplateKomokuProperty.項目ID & "　項目名：" & recTemplateKomokuProperty.項目名 & "　座標：" & recTemplateKomokuProperty.座標)
                            Throw New Exception("値の表示に失敗しました。 ⇒　テンプレートID：" & recTemplateKomokuProperty.テンプレートID & "　項目ID：" & recTemplateKomokuProperty.項目ID & "　項目名：" & recTemplateKomokuProperty.項目名 & "　座標：" & recTemplateKomokuProperty.座標)
                        End If


                    End If

                End If
            Next

            ' Reached only when every selected item on the sheet was displayed.
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Any exception, including the ones thrown above, is logged and turned into False for
            ' the caller.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The Select Case branches take no action, so every section returns -1. Exceptions are logged
    ''' and then rethrown to the caller.
    ''' </summary>
    Private Function G2_GetAtaiData_Section_SyuturyokuHantei(recTemplateProperty As TemplateProperty, recTemplateKomokuProperty As TemplateKomokuProperty, recTbl As Row_U000_U040, recTbl_1 As Row_U000_U040) As Integer
        Try

            'データの有無判定
            '対象範囲SWはクリアする。
            Select Case recTemplateKomokuProperty.セクション
                Case "表題"
                    If recTemplateProperty.表題出力条件 = LCase("対象表") Then
                    End If

                Case "明細"

                Case "表末1"

                Case "表末2"

                Case "表末3"

                Case "表末4"

                Case "表末5"

                Case "表題明細1"

                Case "表題明細2"

                Case "表題明細3"

                Case "表題明細4"

            End Select

            Return -1

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Throw
        End Try

    End Function

End Class

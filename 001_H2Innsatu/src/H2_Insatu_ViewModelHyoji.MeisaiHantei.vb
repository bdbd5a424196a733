' Decides, for the print view model, whether a detail record and a footer section are written to a
' report. MeisaisyuturyokuHantei runs a chain of filters keyed on the template's report kind (帳票種類
' 1, 2 or 3), the record key and settings read from the template's 定義情報. It returns 1 to print and
' -1 to skip, and along the way it fills the caller's ByRef base and target U040 rows and the 基準枠
' value. 表末出力判定 checks whether a kind-2 template has a footer item on the correct side of the
' 出力範囲2 start row for the given code. Both helpers log exceptions and return a result instead of
' throwing.
Option Explicit On
Imports System.ComponentModel
Imports H2.H2_Kihon_Functions
Imports H2.H2_Shinsei_Functions
Imports H2.Kobetu
Imports GrapeCity.Documents.Excel
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.Extensions
Imports H2.H2_Select_Functions
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports H2.H2_Insatu_Functions
Imports H2.Kobetu.H2_Insatu_ViewModel
Imports HLib
Imports H2Classes.Global
Imports SkClassesInterface.Common
Imports SkClasses.Protection
Imports GrapeCity.Documents.Text
Imports GrapeCity.Documents.Excel.Drawing
Imports GrapeCity.Documents.Excel.Charts
Imports SkClasses.Common.SkLog
Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, INotifyPropertyChanged

#Region "private関数"

    ''' <summary>
    ''' 見積書を出力する特例判定
    ''' </summary>
    Private Function MeisaisyuturyokuHantei(ByVal strDicRecValue As String, ByVal intKey As Integer, ByRef intKijyunWaku As Integer, ByVal recTemplateProperty As TemplateProperty, ByRef strLevel_Cyokuko As String, ByRef strLevel_Keihi As String, ByRef strLevel_Cyokuko_開始 As String, ByRef strLevel_Keihi_開始 As String, ByVal strValue As String, ByVal lstU000_U040_Kijyun As List(Of H2Classes.Model.Row_U000_U040), ByRef recU000_U040_Kijyun As H2Classes.Model.Row_U000_U040, ByVal lstU000_U040_Taisyo As List(Of H2Classes.Model.Row_U000_U040), ByRef recU000_U040_Taisyo As H2Classes.Model.Row_U000_U040, ByVal dicL002_L003 As Dictionary(Of Integer, Integer)) As Integer

        ' Checks run in order and the first failing one returns. ByRef outputs set later
        ' (intKijyunWaku and the two U040 rows) therefore keep the caller's values when an early
        ' check hides the row. Any exception, such as an index outside a U040 list or a
        ' non-numeric key, is logged and also ends in -1.
        Try

            Dim WK As New SkStringMath.SkStringData

            '見積は全て出力
            If recTemplateProperty.帳票種類 = 1 Then
                '非表示業務は出力しない
                If LevelHantei(intKey, strLevel_Cyokuko, strLevel_Keihi, strLevel_Cyokuko_開始, strLevel_Keihi_開始, strValue, lstU000_U040_Kijyun, recTemplateProperty) = False Then
                    ' For estimates (kind 1) the level check comes first, and a False result hides
                    ' the row before any other filter runs.
                    Return -1
                End If
            End If

            ' 特殊な様式 is read once here and compared below against one fixed style text.
            Dim strtokusyu As String = WK.PrmGet(recTemplateProperty.定義情報, "特殊な様式")

            '表題数量が1(-1)の場合に明細を出力しない 名称に明細表を含む場合
            If IsNumeric(WK.PrmGet(strValue, "親レコードID")) = True Then
                If strtokusyu = "名称に明細表が含まれる場合に出力_明細表は表末2を出力しない" Then
                    ' Only keys of the form 12xxxxxx pass these three tests. For example, 12000000
                    ' \ 10000000 = 1 and (12000000 Mod 10000000) \ 1000000 = 2. A parent 表題数量 of 1
                    ' then hides the row.
                    If intKey > 10000000 Then
                        If intKey \ 10000000 = 1 Then
                            If (intKey Mod 10000000) \ 1000000 = 2 Then
                                If lstU000_U040_Kijyun(CType(WK.PrmGet(strValue, "親レコードID"), Integer)).U040_C013_表題数量_経費明細_最低制限価格_調整率 = 1 Then
                                    Return -1
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            '#15568 非表示は表示しない
            If WK.PrmGet(strValue, "明細種別") = "経費明細" Then
                ' Trim lets padded names such as ' 非表示 ' match as well.
                If Trim(WK.PrmGet(strValue, "レベル１名称")) = "非表示" Then
                    Return -1
                End If

            End If

            ' 基準枠 from the constants dictionary is used when numeric, else 1. It is assigned for
            ' every row reaching this point, including rows rejected by later checks.
            Dim dic As New Dictionary
            If IsNumeric(dic.ValueGet(_dic定数, "基準枠", "")) = True Then
                intKijyunWaku = CType(dic.ValueGet(_dic定数, "基準枠", ""), Integer)
            Else
                intKijyunWaku = 1
            End If

            ' Negative keys skip all record lookups, so both ByRef rows keep the values the caller
            ' passed in.
            If intKey >= 0 Then

                ' Keys below 100000 are direct indexes into the base list. The target index comes
                ' from dicL002_L003, and -1 (no mapping) sets the target record to Nothing.
                If intKey < 100000 Then
                    Dim lngCountKijyun As Integer = intKey
                    Dim lngCountTaisyo As Integer
                    If dicL002_L003.ContainsKey(intKey) = True Then
                        lngCountTaisyo = dicL002_L003(intKey)
                    Else
                        lngCountTaisyo = -1
                    End If

                    ' An empty list leaves the ByRef record untouched rather than clearing it.
                    If lstU000_U040_Kijyun.Count > 0 Then
                        If lngCountKijyun < 0 Then
                            recU000_U040_Kijyun = Nothing
                        Else
                            recU000_U040_Kijyun = lstU000_U040_Kijyun(lngCountKijyun)
                        End If
                    End If


                    If lstU000_U040_Taisyo.Count > 0 Then
                        If lngCountTaisyo < 0 Then
                            recU000_U040_Taisyo = Nothing
                        Else
                            recU000_U040_Taisyo = lstU000_U040_Taisyo(lngCountTaisyo)
                        End If

                    End If

                    ' The parent ID is read from strDicRecValue here, not from strValue as in the
                    ' earlier checks.
                    Dim strOya As String = WK.PrmGet(strDicRecValue, "親レコードID")

                    If IsNumeric(strOya) Then

                        ' Construction-package filtering applies only when the parent's 明細ID
                        ' starts with B3 and the 出力範囲2 condition names 施工パッケージ(その他非表示).
                        If lstU000_U040_Kijyun(CType(strOya, Integer)).U040_A001_明細ID.StartsWith("B3") Then

                            If WK.PrmGet(recTemplateProperty.定義情報, "出力範囲2の出力条件").Contains("施工パッケージ(その他非表示)") Then

                                Dim _Cmn関数 As New H2_Insatu_Kansu

                                Dim strSPkubun As String = _Cmn関数.M900から値の取り出し(recU000_U040_Kijyun, "SPkubun", "")

                                If Trim(strSPkubun) <> "" Then

                                    ' This is a case-insensitive substring test on the joined
                                    ' list, so 'kxr' matches, and so does a fragment such as 'Xr'.
                                    If LCase("KXr RXr ZXr QXr XXr").Contains(LCase(strSPkubun)) Then

                                        Return -1

                                    End If

                                End If

                            End If

                        End If

                    End If

                Else

                    ' Keys of 100000 and above take their record number from the row data: reckey
                    ' for estimates, 親レコードID otherwise. A non-numeric value throws, and the Catch
                    ' hides the row.
                    Dim lngCount As Integer = -1
                    If recTemplateProperty.帳票種類 = 1 Then
                        lngCount = CType(WK.PrmGet(strValue, "reckey"), Integer)
                    Else
                        lngCount = CType(WK.PrmGet(strValue, "親レコードID"), Integer)
                    End If

                    If lstU000_U040_Kijyun.Count > 0 Then
                        recU000_U040_Kijyun = lstU000_U040_Kijyun(lngCount)
                    End If

                    '2019/05/16 一覧表のレコード番号不正の補正
                    If lstU000_U040_Taisyo.Count > 0 Then
                        ' A key missing from dicL002_L003 throws and hides the row. The target
                        ' list is indexed with the mapped value.
                        If dicL002_L003(lngCount) > -1 Then
                            recU000_U040_Taisyo = lstU000_U040_Taisyo(dicL002_L003(lngCount))
                        End If
                    End If

                    '#15046 一覧表の小計行を表示しない
                    Dim strCOUNT_START_行を表示しない As String = WK.PrmGet(recTemplateProperty.定義情報, "算定数1の時表末1(合計行)を表示しない")
                    ' Only the exact key 11000000 is affected. The setting is compared
                    ' case-insensitively, so 'TRUE' also enables it.
                    If intKey = 11000000 AndAlso recTemplateProperty.帳票種類 = 2 AndAlso LCase(strCOUNT_START_行を表示しない) = LCase("True") Then
                        If recU000_U040_Kijyun.U040_C013_表題数量_経費明細_最低制限価格_調整率 = 1 Then
                            Return -1
                        End If
                    End If

                End If

            End If
            '見積以外は対象
            If recTemplateProperty.帳票種類 = 1 Then

                '#11991 型式の書式を変更 2023/11/28
                Dim strType As String = WK.PrmGet(recTemplateProperty.定義情報, "特殊な様式")

                ' Wrapping both sides in brackets makes this an exact comparison, because '[単価契約]'
                ' contains '[X]' only when X is 単価契約.
                If "[単価契約]".Contains("[" & strType & "]") Then
                    'Type選択
                    If WK.PrmGet(strValue, "明細種別") = "直工積上" Then

                        ' A missing base record counts as not 単価契約, so direct-cost rows without
                        ' one are hidden.
                        If recU000_U040_Kijyun Is Nothing OrElse recU000_U040_Kijyun.U040_A040_明細ユーザー集計区分 <> "単価契約" Then
                            Return -1
                        End If

                    End If

                End If

            End If


            '単価表は対象外
            If recTemplateProperty.帳票種類 = 3 Then
                ' Any 区分 not listed below keeps 'False' and is hidden.
                Dim strOutput As String = "False"
                ' If the base record is Nothing here, the access throws and the Catch returns -1.
                Select Case recU000_U040_Kijyun.U040_A006_区分

                    Case "A"
                        strOutput = WK.PrmGet(recTemplateProperty.定義情報, "内訳書を出力する")
                    Case "B"
                        strOutput = WK.PrmGet(recTemplateProperty.定義情報, "標準単価表を出力する")
                    Case "C"
                        strOutput = WK.PrmGet(recTemplateProperty.定義情報, "特別単価表を出力する")
                    Case "J"
                        strOutput = WK.PrmGet(recTemplateProperty.定義情報, "機械運転単価表を出力する")
                    Case "D"
                        strOutput = WK.PrmGet(recTemplateProperty.定義情報, "標準基礎単価を出力する")
                    Case "E"
                        strOutput = WK.PrmGet(recTemplateProperty.定義情報, "特殊基礎単価を出力する")
                    Case "H"
                        strOutput = WK.PrmGet(recTemplateProperty.定義情報, "標準損料単価を出力する")
                    Case "I"
                        strOutput = WK.PrmGet(recTemplateProperty.定義情報, "特殊損料単価を出力する")
                End Select

                ' User kind 'O' replaces the per-区分 setting with 専用単価を出力する, whatever the 区分.
                If recU000_U040_Kijyun.U040_A003_ユーザー_標準ユーザー = "O" Then
                    strOutput = "False"
                    strOutput = WK.PrmGet(recTemplateProperty.定義情報, "専用単価を出力する")
                End If

                ' This is a case-sensitive substring check, so a setting containing 'True' prints
                ' the row while 'true' does not.
                If strOutput.Contains("True") = False Then
                    '出力しない
                    Return -1
                End If

            End If

            ' Reached only when every applicable filter passed.
            Return 1

        Catch ex As Exception
            ' The error is logged as a warning to both the event log and the file log, then
            ' execution falls through to -1.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

        Return -1

    End Function

    ''' <summary>
    ''' 表末が存在するか判定
    ''' </summary>
    Private Function 表末出力判定(ByVal intdicRec_key As Integer, ByVal recTemplateProperty As TemplateProperty, ByVal lstTemplateKomokuProperty As List(Of TemplateKomokuProperty), ByVal strCode As String) As Boolean

        ' Starts as True, so keys below 10000000, other report kinds and templates without 出力範囲2
        ' report that the footer exists.
        Dim bolNaiyou As Boolean = True

        Try
            Dim WK2 As New H2_Insatu_ViewModel

            If intdicRec_key >= 10000000 Then

                If recTemplateProperty.帳票種類 = 2 Then

                    If Not String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲2) Then
                        Dim saisyu As Integer = 0
                        Dim kaisi As Integer = 0
                        ' Only the first cell of 出力範囲2 is parsed. kaisi receives the value that
                        ' footer item rows are compared against below.
                        WK2.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2, ":")(0), saisyu, kaisi)

                        ' From here the result is False unless a matching footer item is found.
                        bolNaiyou = False

                        ' / binds tighter than Mod, so the key is divided as a floating value,
                        ' reduced Mod 10, then rounded by CInt. For example, 12000000 gives 12 Mod
                        ' 10 = 2, which selects section 表末2. 12600000 gives 2.6, which rounds to
                        ' 3.
                        Dim intCount As Integer = CInt(intdicRec_key / 1000000 Mod 10)

                        '表末２の行数を取得
                        For Each item As TemplateKomokuProperty In lstTemplateKomokuProperty

                            If item.セクション = "表末" & intCount.ToString Then
                                ' The row is parsed after the two checks below, so a coordinate with
                                ' no numeric part after ":" is skipped.
                                If Split(item.座標, ":").Count = 2 Then
                                    If IsNumeric(Split(item.座標, ":")(1)) Then
                                        Dim intGyou As Integer = CType(Split(item.座標, ":")(1), Integer)
                                        ' B3K codes need a footer row after the start row, and all
                                        ' other codes need one at or before it. With kaisi 10, row
                                        ' 12 counts only for B3K and row 8 only for the rest. A
                                        ' code of exactly 'B3K' has length 3, so it takes the
                                        ' other branch.
                                        If strCode.Length > 3 AndAlso strCode.Substring(0, 3) = "B3K" Then
                                            If intGyou > kaisi Then
                                                bolNaiyou = True
                                                Exit For
                                            End If
                                        Else
                                            If intGyou <= kaisi Then
                                                bolNaiyou = True
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next

                    End If
                End If
            End If

        Catch ex As Exception
            ' On an error the current bolNaiyou is returned, which is False if the failure came
            ' after the reset above.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

        Return bolNaiyou

    End Function


#End Region
End Class

' Pulls a numeric input value for a calculator-entry item out of order-document condition text,
' with separate matching rules for Yokohama, for Tokyo and others, and for Osaka. It also converts
' tab-separated condition comparison files into a numbered CSV. Each matcher takes the PDF
' condition text, whose lines are separated by the "[改行]" marker, and a candidate list whose first
' entry gives the default learned value. Results go back through ByRef parameters and progress is
' appended to gstr自動確定ログ. Every method logs an exception to both the event log and the file log
' and returns False. The conversion entry point sends each matching file in one folder through the
' two-argument overload into a single CSV, then ends the process.
Imports System.Data.SqlClient
Imports SkClasses
Imports H2Classes

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable

    'イベントログ書き込み用

#Region "自動積上"

#Region "特殊処理"
    ''' <summary>
    ''' Uses only the first condition line. The value comes from the condition-list lookup and is
    ''' cleared when it is not numeric, or when both units are known and still differ. A millimetre
    ''' condition against a centimetre list title is rescaled first. True is returned even after
    ''' clearing, so callers must check str数値入力値 rather than the result.
    ''' </summary>
    Private Function 自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_横浜市(strpdf条件 As String, str条件タイトル As String, ByRef str数値入力値 As String, ByRef lst As List(Of ListClass), ByRef strGakusyuvalue As String, ByRef str発注者条件 As String, ByRef str発注者名_条件 As String) As Boolean
        Try
            Dim CJ = New H2_SP_JyokenJIdo() '条件辞書再取得判定用
            Dim clsKensaku = New ViewModel.ViewModel_Kensaku

            ' The default learned value is the first candidate's Name; an empty lst throws here,
            ' and the catch returns False.
            strGakusyuvalue = lst(0).Name

            ' Only the first line before the "[改行]" marker is used.
            Dim str発注者条件_抽出 = Split(strpdf条件, "[改行]")(0)
            str発注者条件_抽出 = clsKensaku.get発注書_条件リスト(str発注者名_条件, str発注者条件_抽出, str条件タイトル, "", gdic設定, str数値入力値)


            ' Non-numeric output is blanked so callers see an empty value rather than text.
            If Not IsNumeric(str数値入力値) Then
                gstr自動確定ログ += vbTab + "⑥自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_横浜　数値取り出し[,]" + "失敗"
                str数値入力値 = ""
            End If

            Dim str発注者条件_単位 = clsKensaku.MojiSeiri_Itigenka_単位抽出(str発注者条件_抽出)
            Dim strlstタイトル_単位 = clsKensaku.MojiSeiri_Itigenka_単位抽出(lst(0).Disp)

            ' Units are compared as full-width strings. Example: "150" with a ｍｍ condition and a
            ' ｃｍ list title gives 150 / 10 = 15, stored back as "15". The unit is then made equal
            ' so the mismatch check below passes.
            If IsNumeric(str数値入力値) AndAlso str発注者条件_単位 = "ｍｍ" AndAlso strlstタイトル_単位 = "ｃｍ" Then
                '[横浜市]数値入力 単位違対応
                str数値入力値 = str数値入力値 / 10
                str発注者条件_単位 = strlstタイトル_単位

            End If

            ' Success is logged before the unit check, so one call can log both success and the
            ' unit-mismatch failure.
            gstr自動確定ログ += vbTab + "⑥自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_横浜[,]" + "成功"

            ' The value is dropped only when both units are present and differ; if either side has
            ' no unit, it is kept.
            If Not String.IsNullOrWhiteSpace(str発注者条件_単位) AndAlso Not String.IsNullOrWhiteSpace(strlstタイトル_単位) AndAlso str発注者条件_単位 <> strlstタイトル_単位 Then
                '単位用タイトル不一致封じ
                gstr自動確定ログ += vbTab + "⑥自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_横浜　単位違[,]" + "失敗"
                str数値入力値 = ""
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Normalizes the first condition line and the title in the same way, then tries three sources
    ''' for a number, stopping at the first hit. These are the text after the title (and after "="
    ''' if present), the symbol-stripped line, and a single number extracted from it. If all three
    ''' fail, True is still returned and str数値入力値 keeps the caller's value.
    ''' </summary>
    Private Function 自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_東京都その他(strpdf条件 As String, str条件タイトル As String, ByRef str数値入力値 As String, ByRef lst As List(Of ListClass), ByRef strGakusyuvalue As String, ByRef str発注者条件 As String, ByRef str発注者名_条件 As String) As Boolean
        Try
            Dim CJ = New H2_SP_JyokenJIdo() '条件辞書再取得判定用
            Dim clsKensaku = New ViewModel.ViewModel_Kensaku

            strGakusyuvalue = lst(0).Name

            Dim str積上単価表抽出条件 = Split(strpdf条件, "[改行]")(0)


            Dim str仮項目 = str積上単価表抽出条件
            Dim str仮条件タイトル = str条件タイトル

            '対応_余計な()の対応
            str仮項目 = clsKensaku.名称_カッコ内文字削除(str仮項目, "")
            str仮条件タイトル = clsKensaku.名称_カッコ内文字削除(str仮条件タイトル, "")

            '一元化
            str仮項目 = clsKensaku.MojiSeiri_Itigenka(str仮項目)
            str仮条件タイトル = clsKensaku.MojiSeiri_Itigenka(str仮条件タイトル)

            str仮項目 = skData.skReplace(str仮項目, "の入力", "")
            ' "の入力" is removed before "入力" so the particle does not stay stuck to the item text.
            str仮条件タイトル = skData.skReplace(str仮条件タイトル, "の入力", "")

            str仮項目 = skData.skReplace(str仮項目, "入力", "")
            str仮条件タイトル = skData.skReplace(str仮条件タイトル, "入力", "")

            ' Only the title part before the full-width colon is matched; a title without a colon
            ' is used whole.
            If str仮項目.Contains(Split(str仮条件タイトル, "：")(0)) Then
                'タイトル削除
                str仮項目 = skData.skReplace(str仮項目, Split(str仮条件タイトル, "：")(0), "")
                'イコール指定対応
                str仮項目 = skData.KeywordHenkanToKey(str仮項目) 'keyワード変換
                ' Exactly one "=" means key=value, and the right side is kept; text with no "=" or
                ' with several passes through unchanged.
                If Split(str仮項目, "=").Count = 2 Then
                    str仮項目 = Split(str仮項目, "=")(1)
                End If
                str仮項目 = clsKensaku.MojiSeiri_Itigenka_単位削除(StrConv(str仮項目, VbStrConv.Wide))
                '単価表抜き出し項目に数字が入っていた場合、そのまま返す
                If Not String.IsNullOrWhiteSpace(str仮項目) Then
                    str仮項目 = skData.skReplace(StrConv(str仮項目, VbStrConv.Narrow), "_", "")
                    If IsNumeric(str仮項目) Then
                        str数値入力値 = StrConv(str仮項目, VbStrConv.Narrow)
                        ' On success the learned value switches from Name to the original name of
                        ' the first candidate.
                        strGakusyuvalue = getLstオリジナル名称(lst(0))
                        Return True
                    End If
                End If
            End If


            '初期化

            Dim str単価表抽出条件_単位削除 = clsKensaku.記号除去(str仮項目)
            str単価表抽出条件_単位削除 = clsKensaku.MojiSeiri_Itigenka_単位(str単価表抽出条件_単位削除)

            ' The second try runs whether or not the title matched above, on symbol-stripped,
            ' unit-normalized text.
            If IsNumeric(str単価表抽出条件_単位削除) Then
                str数値入力値 = StrConv(str単価表抽出条件_単位削除, VbStrConv.Narrow)
                strGakusyuvalue = getLstオリジナル名称(lst(0))

                Return True
            End If

            '単価表抽出条件に数字が入っていない場合

            Dim xarr数値() As String = {}
            clsKensaku.数値取り出し(str単価表抽出条件_単位削除, xarr数値)

            ' The third try accepts only a single extracted number; two or more are ambiguous and
            ' nothing is set.
            If xarr数値.Count = 1 AndAlso IsNumeric(xarr数値(0)) Then
                '単価表抽出条件に複数の数字が入っていない場合

                str数値入力値 = StrConv(xarr数値(0), VbStrConv.Narrow)
                strGakusyuvalue = getLstオリジナル名称(lst(0))

                Return True

            End If


            ' Reaching here means no number was found, yet the result is still True.
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Scans condition lines for "item[イコール]value" pairs. The first line whose value starts with a
    ''' number and whose title passes the _sub check and the unit check is stored in str発注者条件, its
    ''' leading number goes to str数値入力値, and the scan stops. If no line qualifies, nothing is set
    ''' and True is returned.
    ''' </summary>
    Private Function 自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_大阪(strpdf条件 As String, str条件タイトル As String, str条件_発注者 As String, ByRef str数値入力値 As String, ByRef lst As List(Of ListClass), ByRef strGakusyuvalue As String, ByRef str発注者条件 As String, str条件タイトル_全 As String) As Boolean
        Try
            Dim CJ = New H2_SP_JyokenJIdo() '条件辞書再取得判定用
            Dim clsKensaku = New ViewModel.ViewModel_Kensaku

            strGakusyuvalue = lst(0).Name
            '************************************************

            ''   「チェック_検収書項目に「発注者」がある場合にチェック
            ''   [発注者]= 60　でとってくる
            ''   削孔長_削孔長　[発注者]=60　とかで判定
            ''   Ｈ１．２．特記　４．対象工作物　（３） 　鋼材の長さ ｍ　[発注者]= 3　※　単位判定も追加？

            Dim flg有効Title = False

            For Each strpdf条件_行 In Split(strpdf条件, "[改行]")
                ' This test does not depend on the line, so for candidates whose Disp lacks the
                ' "#" or "*#" prefix every line is skipped.
                If lst(0).Disp.StartsWith("#") OrElse lst(0).Disp.StartsWith("*#") Then
                    ' Exactly one marker is required; lines without it or with several are
                    ' ignored.
                    If Split(strpdf条件_行, "[イコール]").Count = 2 Then
                        ' Widening also turns the marker into its full-width form, so the next
                        ' line restores it before splitting.
                        Dim str比較_単位 As String = StrConv(StrConv(strpdf条件_行, VbStrConv.Wide), VbStrConv.Uppercase) 'Strings Split する[イコール]用
                        str比較_単位 = skData.skReplace(str比較_単位, "［イコール］", "[イコール]")

                        If Split(Split(str比較_単位, "[イコール]")(1).Trim, "　").Count > 1 Then
                            str比較_単位 = Split(str比較_単位, "[イコール]")(1).Trim
                            Dim n空白位置 = str比較_単位.IndexOf("　")
                            If n空白位置 > 0 Then
                                str比較_単位 = str比較_単位.Substring(n空白位置).Trim
                            End If
                        End If

                        ' The number must follow the marker directly. "60 m" yields "60", but a
                        ' leading space yields an empty first token and the line is skipped.
                        If IsNumeric(Split(StrConv(Split(strpdf条件_行, "[イコール]")(1), VbStrConv.Narrow), " ")(0)) Then
                            'マスター側項目名_抽出条件　（pdf条件からマスターの　項目名を　抽出） 
                            Dim sトピック判定順 = New String() {"削孔長_削孔長", "鋼材の長_鋼材の長", "入力_入力", "数量_数量", "質量(Kg_質量(Kg", "質量_質量", "長_長", "径_径", "使用量_使用量", "日数_日数", "月数_月数", "本数_本数", "運転時間_運転時間", "個数_個数", "面積_面積", "設計数量_設計数量", "距離_距離", "施工量_施工量", "回数_回数"}
                            自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_sub(lst, sトピック判定順, str条件タイトル, str比較_単位, str条件タイトル_全, strpdf条件, str発注者条件, str数値入力値, flg有効Title)

                            'H30.2.6　条件項目リスト　単位判定追加
                            '条件項目リスト　までとったら大体いけるなあ

                            Dim cls = New SkClasses.Common.SkStringMath.SkStringMath
                            ' The library unit is the "単位" parameter in the first candidate's
                            ' Biko, and a blank unit skips this check. "￥／" becomes "円／" so
                            ' per-yen titles compare in the library's form.
                            Dim strライブラリタイトル設定単位 = skData.MojiSeiri_Itigenka_単位(skData.PrmGet(lst(0).Biko, "単位")).Trim
                            Dim strpdf積上単価タイトル = skData.skReplace(str比較_単位, "￥／", "円／")
                            strpdf積上単価タイトル = skData.MojiSeiri_Itigenka_単位(strpdf積上単価タイトル).Trim
                            If Not String.IsNullOrWhiteSpace(strライブラリタイトル設定単位) AndAlso Not strpdf積上単価タイトル.Contains(strライブラリタイトル設定単位) Then
                                ' As an exception, a library unit of "層仕上げ" is accepted when the
                                ' PDF text merely contains "層".
                                If strライブラリタイトル設定単位 = "層仕上げ" AndAlso strpdf積上単価タイトル.Contains("層") Then
                                    '自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定　単位“層仕上げ”　対応
                                    '互換性の危険性はあり
                                Else
                                    flg有効Title = False
                                End If
                            End If

                        End If

                        If flg有効Title Then

                            gstr自動確定ログ += vbTab + "⑨=自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_大阪[,]" + "成功"

                            ' The original line is stored, and the value is taken from it the same
                            ' way as in the numeric test above.
                            str発注者条件 = strpdf条件_行

                            str数値入力値 = Split(StrConv(Split(strpdf条件_行, "[イコール]")(1), VbStrConv.Narrow), " ")(0)


                            Exit For

                        End If
                    End If
                End If
            Next


            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Converts every "条件_*.txt" in a fixed working folder into the same DeepMatcherJP.csv in that
    ''' folder, so ids continue across files. It then shows the file count and ends the process once
    ''' the box is closed.
    ''' </summary>
    Private Function AI用データ変換() As Boolean
        Try

            Dim str作業folder = "C:\Users\devuser\Desktop\自動計上改善\"
            Dim files条件_txt = System.IO.Directory.GetFiles(str作業folder, "条件_*.txt")

            For Each strFromFullPath In files条件_txt
                Dim strToFullpath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(strFromFullPath), "DeepMatcherJP.csv")
                AI用データ変換(strFromFullPath, strToFullpath)
            Next

            System.Windows.Forms.MessageBox.Show(files条件_txt.Count & "件の変換を終わりました。")
            Environment.Exit(0) ' (End is not allowed in a library; this ends the process the same way)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads a tab-separated source whose first non-blank line is a header and appends
    ''' comma-separated rows with the columns of strTitle. Ids continue from the last id already in
    ''' the target.
    ''' </summary>
    Private Function AI用データ変換(Optional strFromFullPath As String = "C:\Work\条件突合.txt", Optional strToFullpath As String = "C:\Work\条件突合.csv") As Boolean
        Try
            Dim str条件突合 = ""
            Dim cST = New SkClasses.Common.SkFile.SkFile

            Dim str専有_変換元 = ""
            cST.Textfile_Input(strFromFullPath, str専有_変換元)

            Dim strTitle = "id,label,left_A1,left_A2,right_A1,right_A2" '"id,判定,条件タイトル,条件項目リスト,PDF条件_work,PDF条件項目値" たす
            ' The mapping is positional: the n-th name here is the source header looked up for the
            ' n-th output column.
            Dim strFromTitle対応表 = "id,判定,条件タイトル,条件項目リスト,PDF条件_work,PDF条件項目値"
            Dim nCount読み込み = 0

            ' To resume the id, the first field of the last line is tried, then the second-last,
            ' then the third-last, so trailing blank lines do not hide it. Example: a target
            ' ending "120,1,..." plus CRLF has an empty last line, the second-last gives 120, and
            ' the next row gets id 121.
            If System.IO.File.Exists(strToFullpath) Then
                Dim str終端data = ""
                cST.Textfile_Input(strToFullpath, str終端data)

                If Not String.IsNullOrWhiteSpace(str終端data) AndAlso Split(str終端data, vbCrLf).Count > 1 AndAlso IsNumeric(Split(Split(str終端data, vbCrLf)(Split(str終端data, vbCrLf).Count - 1), ",")(0)) Then
                    nCount読み込み = Split(Split(str終端data, vbCrLf)(Split(str終端data, vbCrLf).Count - 1), ",")(0)
                ElseIf Not String.IsNullOrWhiteSpace(str終端data) AndAlso Split(str終端data, vbCrLf).Count > 2 AndAlso IsNumeric(Split(Split(str終端data, vbCrLf)(Split(str終端data, vbCrLf).Count - 2), ",")(0)) Then
                    nCount読み込み = Split(Split(str終端data, vbCrLf)(Split(str終端data, vbCrLf).Count - 2), ",")(0)
                ElseIf Not String.IsNullOrWhiteSpace(str終端data) AndAlso Split(str終端data, vbCrLf).Count > 3 AndAlso IsNumeric(Split(Split(str終端data, vbCrLf)(Split(str終端data, vbCrLf).Count - 3), ",")(0)) Then
                    nCount読み込み = Split(Split(str終端data, vbCrLf)(Split(str終端data, vbCrLf).Count - 3), ",")(0)
                End If

            Else
                ' A new file gets the header with no trailing break, because every row is appended
                ' with a leading vbCrLf.
                cST.Textfile_Append(strToFullpath, strTitle)
            End If

            ' strx(k) holds the index of the source tab column read for output column k.
            Dim strx() As String = New String(Split(strTitle, ",").Count - 1) {} 'FromTitleに対するToTitle番号
            For Each str専有_変換元_行 In Split(str専有_変換元, vbCrLf)
                If String.IsNullOrWhiteSpace(str専有_変換元_行) Then Continue For
                ' str条件突合 only records that the header has been seen, and the header line itself
                ' is not written out.
                If String.IsNullOrWhiteSpace(str条件突合) Then
                    str条件突合 = str専有_変換元_行 '１行目
                    Dim str変換元_項目 = Split(str専有_変換元_行, vbTab)
                    For n As Integer = 0 To Split(strFromTitle対応表, ",").Count - 1
                        If n = 0 Then
                            '定型
                            strx(n) = n.ToString
                        Else
                            ' The label always comes from source column 13, whatever the header
                            ' says.
                            If n = 1 Then
                                '定型
                                strx(n) = CStr(13)
                            Else
                                ' Every other column is matched by its trimmed header name, and
                                ' the first match wins.
                                For nt As Integer = 0 To str変換元_項目.Count - 1 'FromTitle
                                    If Split(strFromTitle対応表, ",")(n).Trim = str変換元_項目(nt).Trim Then
                                        strx(n) = nt.ToString
                                        Exit For
                                    End If
                                Next
                                ' An unmatched name only shows a warning, and the conversion goes
                                ' on with that entry unset.
                                If String.IsNullOrWhiteSpace(strx(n)) Then
                                    System.Windows.Forms.MessageBox.Show("タイトルの指定が不正です。" + vbCrLf + "FromTitle対応表=" + strFromTitle対応表 & n & "番目")
                                End If
                            End If
                        End If
                    Next

                Else
                    Dim strToData = ""
                    For k As Integer = 0 To strx.Count - 1
                        If k = 0 Then
                            ' The counter is raised before writing, so ids start at the last
                            ' existing id + 1, or at 1 for a new file.
                            nCount読み込み += 1
                            strToData = nCount読み込み
                            Continue For
                        Else
                            strToData += ","
                        End If
                        Dim str変換データ = Split(str専有_変換元_行, vbTab)(strx(k))
                        ' In the label column "正" becomes 1 and "誤" becomes 0; any other text
                        ' shows a warning and is written as-is.
                        If k = 1 Then
                            If str変換データ.Trim = "正" Then
                                str変換データ = "1"
                            ElseIf str変換データ.Trim = "誤" Then
                                str変換データ = "0"
                            Else
                                System.Windows.Forms.MessageBox.Show("判定不正 →" + str専有_変換元_行)
                            End If
                        End If

                        strToData += str変換データ
                    Next

                    ' Each row is appended as soon as its line is read, so rows already written
                    ' remain if a later line throws.
                    cST.Textfile_Append(strToFullpath, vbCrLf + strToData)
                End If
            Next

            Return True
        Catch ex As Exception
            ' Failures here are logged; the caller only sees False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

#End Region

#End Region

End Class

' Four issuer-specific routines (横浜市, 川崎市, 神奈川県_ARIC, 東京都) turn a PDF condition string made of
' lines separated by the literal marker "[改行]" into the selection value for one condition title.
' Each routine picks a target line, asks ViewModel_Kensaku.get発注書_条件リスト for the matching
' order-sheet value, and applies its own rewrites or shortcuts. It then normally passes the value
' to GetHacyuJyokenValue_sub and returns that result. strPDF条件 is ByRef: the 横浜市 and 神奈川県_ARIC
' routines write a shortened string back, and 神奈川県_ARIC writes "異常" when no value is found. An
' empty return covers a normal finish, a lookup miss and a logged exception alike. The routines
' read shared state from H2_SP_Yobidashi (gdic設定, gstr単価表コード, gstrPDF条件_Work, gstrPDF条件_表示,
' glstJyokenMeisai).
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Windows
Imports H2.Tankahyo.H2_MenuActivate
Imports H2Classes.Model
Imports SkClasses.Common

Partial Public Class H2_SP_JyokenJIdo


    '20180124

    ''' <summary>
    ''' 横浜市
    ''' </summary>
    ''' <param name="str発注者_条件"></param>
    ''' <param name="strTankahyoMei"></param>
    ''' <param name="strPDF条件">PDF条件文字列</param>
    ''' <param name="strM900_表題">選択した単価表コードを持つM900の表題</param>
    ''' <param name="lstCombo"></param>
    ''' <param name="intCurrentGyo"></param>
    ''' <param name="intGyo_JyokenOld_自動積上"></param>
    ''' <param name="SentakuJyokenTitle"></param>
    ''' <param name="lstJeokenMeisai"></param>
    ''' <param name="intGyo_Jyoken">選択した条件の行目</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetHacyuJyokenValue_横浜市(ByVal str発注者_条件 As String, ByVal strTankahyoMei As String, ByRef strPDF条件 As String, ByVal strM900_表題 As String, ByVal lstCombo As List(Of ListClass), ByVal intCurrentGyo As Integer, ByVal intGyo_JyokenOld_自動積上 As Integer, ByVal SentakuJyokenTitle As String, ByRef lstJeokenMeisai As List(Of Jyoken_Meisai), ByVal intGyo_Jyoken As Integer, ByVal dic設定 As Dictionary(Of String, Object)) As String
        Try
            Dim myKensaku As New H2Classes.ViewModel.ViewModel_Kensaku

            ' Holds the PDF line actually used for the lookup. It starts as the first line and is
            ' switched to the second line only in the 運搬距離 DID case below.
            Dim strPDF対象条件 As String = ""
            'まず、PDFから該当条件のPDF文字列を算出する

            '条件は完全に一致することは無いはずなので、キー部分で一致したモノを採用する

            Dim strPDF条件リスト As String()
            Dim strPDF対象条件2nd As String = Nothing
            ' VB Split on the literal "[改行]" marker returns at least one element, so index 0
            ' exists; "A[改行]B" gives {"A","B"}.
            strPDF条件リスト = Split(strPDF条件, "[改行]")
            strPDF対象条件 = strPDF条件リスト(0)

            Dim skM As New SkStringMath.SkStringMath

            Dim str工種分類 As String = ""

            ' The first lookup uses only the first PDF line. str工種分類 is passed in here and later
            ' handed to GetHacyuJyokenValue_sub.
            Dim GetStr = myKensaku.get発注書_条件リスト(str発注者_条件, strPDF対象条件, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str工種分類)

            ' When the first combo entry is worded with "1層当り平均仕上り厚" but the looked-up value says
            ' only "仕上厚", the value is reworded to match the combo text. It is left alone if it
            ' already contains "1層当り" with either a full-width or half-width digit.
            If lstCombo.Count > 0 AndAlso lstCombo(0).Disp.Contains("1層当り平均仕上り厚") AndAlso GetStr.Contains("仕上厚") AndAlso Not GetStr.Contains("１層当り") AndAlso Not GetStr.Contains("1層当り") Then
                GetStr = skData.skReplace(GetStr, "仕上厚", "1層当り平均仕上り厚")
            End If


            '2023/10/26横浜市の工種、条件等に日本語表記のローマ数字にする
            If SentakuJyokenTitle.Contains("鋼矢板") AndAlso GetStr.Contains("型") Then
                ' The whole value is lowercased and then widened to full-width, so "IV型" becomes
                ' "ｉｖ型" and then "ⅳ型". Order matters: "ｉｖ型" and "ｉｘ型" must be replaced before "ｖ型"
                ' and "ｘ型", or "ｉｘ型" would end up as "ｉⅹ型".
                GetStr = GetStr.ToLower
                GetStr = StrConv(GetStr, VbStrConv.Wide)
                GetStr = skData.skReplace(GetStr, "ｉｖ型", "ⅳ型")
                GetStr = skData.skReplace(GetStr, "ｖ型", "ⅴ型")
                GetStr = skData.skReplace(GetStr, "ｖｌ型", "ⅴｌ型")
                GetStr = skData.skReplace(GetStr, "ｖｉ型", "ⅵ型")
                GetStr = skData.skReplace(GetStr, "ｖｉｌ型", "ⅵｌ型")
                GetStr = skData.skReplace(GetStr, "ｖｉｉ型", "ⅶ型")
                GetStr = skData.skReplace(GetStr, "ｖｉｉｉ型", "ⅷ型")
                GetStr = skData.skReplace(GetStr, "ｉｘ型", "ⅸ型")
                GetStr = skData.skReplace(GetStr, "ｘ型", "ⅹ型")
            End If

            ' The code-specific rewrites below run only when combo entries exist and the lookup
            ' returned something.
            If lstCombo.Count > 0 AndAlso Not String.IsNullOrWhiteSpace(GetStr) Then

                '20220929 バイト数の記載を○mm超と変更する
                '橋りょう添接板音波探傷試験
                If H2_SP_Yobidashi.gstr単価表コード.StartsWith("B3K") AndAlso (H2_SP_Yobidashi.gstr単価表コード.Contains("422510") OrElse H2_SP_Yobidashi.gstr単価表コード.Contains("422520")) AndAlso GetStr.Contains("各種") AndAlso (GetStr.Contains("-") OrElse GetStr.Contains("－")) Then
                    '(4)バイト数規格区分を　各種　から　150mm以下　に修正する場合
                    '(6)最大寸法を　500mm以下　から　5-500mm以下　に修正する場合  (4)質量規格区分を　各種　から　1-100kg未満　に修正する場合
                    GetStr = Regex.Replace(GetStr, "\d{1,5}[-－]\d{1,5}mm以下",
                                        Function(m) m.Value.Replace("-", "mm超").Replace("－", "mm超"))
                    ' The first regex turns a range such as "5-500mm以下" into "5mm超500mm以下". This
                    ' one turns "1-100kg未満" into "1kg以上100kg未満". Either the half-width or the
                    ' full-width hyphen is accepted.
                    GetStr = Regex.Replace(GetStr, "\d{1,5}[-－]\d{1,5}kg未満",
                                        Function(m) m.Value.Replace("-", "kg以上").Replace("－", "kg以上"))

                    '20220608
                    '運搬
                ElseIf H2_SP_Yobidashi.gstr単価表コード.StartsWith("B3K") AndAlso H2_SP_Yobidashi.gstr単価表コード.Contains("210110") AndAlso SentakuJyokenTitle = "運搬距離" Then
                    ' The DID handling applies only when the PDF condition contains the tab marker
                    ' and lists both the DID区間有 and DID区間無 variants.
                    If strPDF条件.Contains("[タブ]") Then
                        If strPDF条件.Contains("DID区間有") AndAlso strPDF条件.Contains("DID区間無") Then
                            Dim DID = ""

                            ' Scans condition rows up to and including the current row and stops
                            ' at the first title containing "DID区間の有無". The selected text is
                            ' reduced to "有" or "無"; if it contains neither, DID keeps the full
                            ' selected text.
                            For i = 0 To lstJeokenMeisai.Count - 1
                                If i > intCurrentGyo Then Exit For
                                If lstJeokenMeisai(i).タイトル.Contains("DID区間の有無") Then
                                    DID = lstJeokenMeisai(i).選択条件
                                    If DID.Contains("有") Then
                                        DID = "有"
                                    ElseIf DID.Contains("無") Then
                                        DID = "無"
                                    End If
                                    Exit For
                                End If
                            Next

                            ' If the first-line value does not mention the chosen DID variant, the
                            ' second PDF line is tried. Example: lines {"…DID区間無…","…DID区間有…"}
                            ' with DID="有" reruns the lookup on the second line.
                            If Not String.IsNullOrWhiteSpace(DID) AndAlso strPDF条件リスト.Length > 1 AndAlso Not GetStr.Contains("DID区間" & DID) Then
                                strPDF対象条件2nd = strPDF条件リスト(1)
                                If Not String.IsNullOrWhiteSpace(strPDF対象条件2nd) AndAlso strPDF対象条件2nd.Contains("DID区間" & DID) Then

                                    GetStr = myKensaku.get発注書_条件リスト(str発注者_条件, strPDF対象条件2nd, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str工種分類)
                                    strPDF対象条件 = strPDF対象条件2nd
                                    ' Join with start index 1 drops the first line, so the
                                    ' caller's strPDF条件 continues from the line just used.
                                    strPDF条件 = String.Join("[改行]", strPDF条件リスト, 1, strPDF条件リスト.Length - 1)
                                End If
                            End If
                        End If
                    End If
                End If


            End If

            ' A PDF condition that is empty or only "完了", combined with an empty value, is the
            ' normal end and returns "" without a message.
            If String.IsNullOrWhiteSpace(strPDF条件) OrElse strPDF条件.Trim = "完了" Then
                If String.IsNullOrWhiteSpace(GetStr) Then
                    '正常終了
                    Return ""
                End If
            End If
            ' The value is empty while PDF conditions remain. The numeric prefix of the message
            ' ("12", "13" or "14") identifies which routine failed.
            If String.IsNullOrWhiteSpace(GetStr) Then
                '対象PDFの条件にヒットしない。本来はありえない動作
                MessageBox.Show("12条件選択値が抽出できません")
                Return ""
            End If

            Dim strWork As String = ""

            ' GetStr is passed as the selected value and strPDF対象条件 as the PDF line it came from.
            ' The result of GetHacyuJyokenValue_sub is returned unchanged.
            strWork = Me.GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題, lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, GetStr, lstJeokenMeisai, str工種分類, dic設定, strPDF対象条件)


            Return strWork


        Catch ex As Exception
            ' Any exception is logged at warning level to both the event log and the file log. The
            ' routine returns "", which looks the same to the caller as a lookup miss.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' 川崎市
    ''' </summary>
    ''' <param name="str発注者_条件"></param>
    ''' <param name="strTankahyoMei"></param>
    ''' <param name="strPDF条件">PDF条件文字列</param>
    ''' <param name="strM900_表題">選択した単価表コードを持つM900の表題</param>
    ''' <param name="lstCombo"></param>
    ''' <param name="intCurrentGyo"></param>
    ''' <param name="intGyo_JyokenOld_自動積上"></param>
    ''' <param name="SentakuJyokenTitle"></param>
    ''' <param name="lstJeokenMeisai"></param>
    ''' <param name="intGyo_Jyoken">選択した条件の行目</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetHacyuJyokenValue_川崎市(ByVal str発注者_条件 As String, ByVal strTankahyoMei As String, ByRef strPDF条件 As String, ByVal strM900_表題 As String, ByVal lstCombo As List(Of ListClass),
                                                             ByVal intCurrentGyo As Integer, ByVal intGyo_JyokenOld_自動積上 As Integer, ByVal SentakuJyokenTitle As String, ByRef lstJeokenMeisai As List(Of Jyoken_Meisai), ByVal intGyo_Jyoken As Integer, ByVal dic設定 As Dictionary(Of String, Object)) As String
        ' Same flow as 横浜市 but without the wording rewrites or DID handling. It always looks up
        ' the first PDF line and never changes strPDF条件.
        Try
            Dim myKensaku As New H2Classes.ViewModel.ViewModel_Kensaku

            Dim strPDF対象条件 As String = ""
            'まず、PDFから該当条件のPDF文字列を算出する

            '条件は完全に一致することは無いはずなので、キー部分で一致したモノを採用する

            strPDF対象条件 = Split(strPDF条件, "[改行]")(0)
            Dim str工種分類 As String = ""

            Dim GetStr = myKensaku.get発注書_条件リスト(str発注者_条件, strPDF対象条件, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str工種分類)

            If String.IsNullOrWhiteSpace(strPDF条件) OrElse strPDF条件.Trim = "完了" Then
                If String.IsNullOrWhiteSpace(GetStr) Then

                    '正常終了
                    Return ""
                End If
            End If
            If String.IsNullOrWhiteSpace(GetStr) Then
                '対象PDFの条件にヒットしない。本来はありえない動作
                MessageBox.Show("13条件選択値が抽出できません" & strPDF条件 & "  " & GetStr)
                Return ""
            End If

            Dim strWork As String = ""

            strWork = Me.GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題, lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, GetStr, lstJeokenMeisai, str工種分類, dic設定, strPDF対象条件)

            Return strWork


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' 神奈川県
    ''' </summary>
    ''' <param name="str発注者_条件"></param>
    ''' <param name="strTankahyoMei"></param>
    ''' <param name="strPDF条件">PDF条件文字列</param>
    ''' <param name="strM900_表題">選択した単価表コードを持つM900の表題</param>
    ''' <param name="lstCombo"></param>
    ''' <param name="intCurrentGyo"></param>
    ''' <param name="intGyo_JyokenOld_自動積上"></param>
    ''' <param name="SentakuJyokenTitle"></param>
    ''' <param name="lstJeokenMeisai"></param>
    ''' <param name="intGyo_Jyoken">選択した条件の行目</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetHacyuJyokenValue_神奈川県_ARIC(ByVal str発注者_条件 As String, ByVal strTankahyoMei As String, ByRef strPDF条件 As String, ByVal strM900_表題 As String, ByVal lstCombo As List(Of ListClass),
                                                             ByVal intCurrentGyo As Integer, ByVal intGyo_JyokenOld_自動積上 As Integer, ByVal SentakuJyokenTitle As String, ByRef lstJeokenMeisai As List(Of Jyoken_Meisai), ByVal intGyo_Jyoken As Integer, ByVal dic設定 As Dictionary(Of String, Object)) As String
        ' Instead of always using the first PDF line, this routine moves the line relevant to the
        ' title to the front, uses it as both the display string and the lookup key, and
        ' afterwards removes it from strPDF条件.
        Try
            Dim myKensaku As New H2Classes.ViewModel.ViewModel_Kensaku

            Dim str工種分類2 As String = ""

            ' A List is used so that lines can be removed and reinserted at the front. Lines are
            ' matched by ")" followed by a keyword, i.e. the text right after a closing
            ' parenthesis.
            Dim PDF条件リスト = Split(strPDF条件, "[改行]").ToList

            Dim strピックアップ工種 As String = Nothing
            Dim str生コン規格 As String = Nothing

            ' Select Case True runs only the first case whose condition holds. Each case aims to
            ' leave the relevant line at index 0.
            Select Case True
                ' For 目地板の種類 the ")目地板の計上" line is only removed, not moved to the front. Whatever
                ' line is first afterwards becomes the key, and the removed line is also dropped
                ' from the strPDF条件 written back.
                Case SentakuJyokenTitle.StartsWith("目地板の種類")
                    For i = 0 To PDF条件リスト.Count - 1
                        If PDF条件リスト(i).Contains(")目地板の計上") Then
                            strピックアップ工種 = PDF条件リスト(i)
                            Exit For
                        End If
                    Next
                    If Not String.IsNullOrWhiteSpace(strピックアップ工種) Then
                        PDF条件リスト.Remove(strピックアップ工種)
                    End If
                ' The ")ｺﾝｸﾘｰﾄの計上" line is dropped, then the first ")規格区分" line is moved to the
                ' front. strピックアップ工種 is reset in between so that the second search starts clean.
                Case SentakuJyokenTitle.StartsWith("ｺﾝｸﾘｰﾄ規格")
                    For i = 0 To PDF条件リスト.Count - 1
                        If PDF条件リスト(i).Contains(")ｺﾝｸﾘｰﾄの計上") Then
                            strピックアップ工種 = PDF条件リスト(i)
                            Exit For
                        End If
                    Next
                    If Not String.IsNullOrWhiteSpace(strピックアップ工種) Then
                        PDF条件リスト.Remove(strピックアップ工種)
                    End If
                    strピックアップ工種 = Nothing
                    For i = 0 To PDF条件リスト.Count - 1
                        If PDF条件リスト(i).Contains(")規格区分") Then
                            strピックアップ工種 = PDF条件リスト(i)
                            Exit For
                        End If
                    Next
                    If Not String.IsNullOrWhiteSpace(strピックアップ工種) Then
                        PDF条件リスト.Remove(strピックアップ工種)
                        PDF条件リスト.Insert(0, strピックアップ工種)
                    End If
                ' A ")生ｺﾝｸﾘｰﾄの規格" line ends the scan immediately. A ")生ｺﾝｸﾘｰﾄの計上" line is
                ' remembered, and if it says "計上しない" the scan also ends with no specification
                ' line. A 計上 line appearing after the 規格 line is never seen.
                Case SentakuJyokenTitle.StartsWith("生ｺﾝｸﾘｰﾄ規格")
                    For i = 0 To PDF条件リスト.Count - 1
                        If PDF条件リスト(i).Contains(")生ｺﾝｸﾘｰﾄの規格") Then
                            strピックアップ工種 = PDF条件リスト(i)
                            Exit For
                        ElseIf PDF条件リスト(i).Contains(")生ｺﾝｸﾘｰﾄの計上") Then
                            str生コン規格 = PDF条件リスト(i)
                            If PDF条件リスト(i).Contains("計上しない") Then
                                strピックアップ工種 = ""
                                Exit For
                            End If
                        End If
                    Next
                    ' With neither line found the routine returns "" and strPDF条件 is untouched.
                    ' Example: {"(1)生ｺﾝｸﾘｰﾄの計上 計上しない","(2)X"} removes the 計上 line and, since no 規格
                    ' line was picked, reinserts it at the front as the key.
                    If String.IsNullOrWhiteSpace(str生コン規格) Then
                        If Not String.IsNullOrWhiteSpace(strピックアップ工種) Then
                            '選択文字列が生コン規格の場合があるため処理を継続する
                        Else
                            Return ""
                        End If
                    Else
                        PDF条件リスト.Remove(str生コン規格)
                    End If
                    If String.IsNullOrWhiteSpace(strピックアップ工種) Then
                        PDF条件リスト.Insert(0, str生コン規格)
                    Else
                        PDF条件リスト.Remove(strピックアップ工種)
                        PDF条件リスト.Insert(0, strピックアップ工種)
                    End If
                ' A missing ")長期割引単価区分" line returns "" immediately without touching strPDF条件.
                Case SentakuJyokenTitle.StartsWith("賃料長期補正")
                    For i = 0 To PDF条件リスト.Count - 1
                        If PDF条件リスト(i).Contains(")長期割引単価区分") Then
                            strピックアップ工種 = PDF条件リスト(i)
                            Exit For
                        End If
                    Next
                    If String.IsNullOrWhiteSpace(strピックアップ工種) Then
                        '共通説明から選択された項目は、PDFの検索工種及び前後工種の特殊工種にないことが多い
                        Return ""
                    Else
                        PDF条件リスト.Remove(strピックアップ工種)
                        PDF条件リスト.Insert(0, strピックアップ工種)
                    End If
                ' This is an exact title match, and the ")材料 " keyword includes a trailing space.
                ' The flow matches the 生ｺﾝｸﾘｰﾄ case, except there is no "計上しない" early stop.
                Case SentakuJyokenTitle = "材料"
                    For i = 0 To PDF条件リスト.Count - 1
                        If PDF条件リスト(i).Contains(")材料規格の選択") Then
                            strピックアップ工種 = PDF条件リスト(i)
                            Exit For
                        ElseIf PDF条件リスト(i).Contains(")材料 ") Then
                            str生コン規格 = PDF条件リスト(i)
                        End If
                    Next
                    If String.IsNullOrWhiteSpace(str生コン規格) Then
                        If Not String.IsNullOrWhiteSpace(strピックアップ工種) Then
                            '選択文字列が生コン規格の場合があるため処理を継続する
                        Else
                            Return ""
                        End If
                    Else
                        PDF条件リスト.Remove(str生コン規格)
                    End If
                    If String.IsNullOrWhiteSpace(strピックアップ工種) Then
                        PDF条件リスト.Insert(0, str生コン規格)
                    Else
                        PDF条件リスト.Remove(strピックアップ工種)
                        PDF条件リスト.Insert(0, strピックアップ工種)
                    End If
                ' Same pattern as 生ｺﾝｸﾘｰﾄ規格, using ")規格区分" as the specification line and ")砕石の計上"
                ' as the fallback line.
                Case SentakuJyokenTitle.StartsWith("砕石の種類")
                    For i = 0 To PDF条件リスト.Count - 1
                        If PDF条件リスト(i).Contains(")規格区分") Then
                            strピックアップ工種 = PDF条件リスト(i)
                            Exit For
                        ElseIf PDF条件リスト(i).Contains(")砕石の計上") Then
                            str生コン規格 = PDF条件リスト(i)
                            If PDF条件リスト(i).Contains("計上しない") Then
                                strピックアップ工種 = ""
                                Exit For
                            End If
                        End If
                    Next
                    If String.IsNullOrWhiteSpace(str生コン規格) Then
                        If Not String.IsNullOrWhiteSpace(strピックアップ工種) Then
                            '選択文字列が生コン規格の場合があるため処理を継続する
                        Else
                            Return ""
                        End If
                    Else
                        PDF条件リスト.Remove(str生コン規格)
                    End If
                    If String.IsNullOrWhiteSpace(strピックアップ工種) Then
                        PDF条件リスト.Insert(0, str生コン規格)
                    Else
                        PDF条件リスト.Remove(strピックアップ工種)
                        PDF条件リスト.Insert(0, strピックアップ工種)
                    End If
                ' Other titles move the first line containing ")" plus the title to the front. If
                ' none matches, the order is left as it was.
                Case Else
                    For i = 0 To PDF条件リスト.Count - 1
                        If PDF条件リスト(i).Contains(")" & SentakuJyokenTitle) Then
                            strピックアップ工種 = PDF条件リスト(i)
                            Exit For
                        End If
                    Next
                    If Not String.IsNullOrWhiteSpace(strピックアップ工種) Then
                        PDF条件リスト.Remove(strピックアップ工種)
                        PDF条件リスト.Insert(0, strピックアップ工種)
                    End If
            End Select

            ' The front line becomes the display string and the lookup key. If every line was
            ' removed, it stays "" and the lookup runs on an empty key.
            If PDF条件リスト.Count > 0 Then
                '表示用文字列を取得
                str工種分類2 = PDF条件リスト(0)
            End If

            Dim str工種分類 As String = str工種分類2
            ' Here GetStr keeps the raw PDF line and the lookup result goes into str. The roles
            ' are reversed compared with the other routines, which is why GetStr is passed last to
            ' GetHacyuJyokenValue_sub.
            Dim GetStr As String = str工種分類2

            '20231018
            '表示用文字列から入力値を取得
            Dim str = myKensaku.get発注書_条件リスト(str発注者_条件, str工種分類2, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str工種分類)

            ' Writes a trace line with the title, PDF line, looked-up value and str工種分類 under the
            ' Error entry type. The null-conditional operator skips it when myFilelog is Nothing.
            myFilelog?.Append($"[GetHacyuJyokenValue_神奈川県_ARIC],{1},SentakuJyokenTitle={SentakuJyokenTitle},PDF対象条件={GetStr},選択値={str},実数入力値={str工種分類}", EventLogEntryType.Error, 0)

            If String.IsNullOrWhiteSpace(strPDF条件) OrElse strPDF条件.Trim = "完了" Then
                If String.IsNullOrWhiteSpace(str) Then
                    '正常終了
                    Return ""
                End If
            End If
            ' A miss shows no message here. Instead the caller's strPDF条件 is set to "異常" so that
            ' the failure is visible after return.
            If String.IsNullOrWhiteSpace(str) Then
                strPDF条件 = "異常"
                Return ""
            End If

            ' str, the looked-up value, goes in the value position and GetStr, the PDF line, goes
            ' in the final position.
            Dim strWork As String = Me.GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題, lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, str, lstJeokenMeisai, str工種分類, dic設定, GetStr)

            ' The list is not modified between taking index 0 and this check, so for a non-empty
            ' list the first branch is taken. Removing str工種分類2 removes its first occurrence,
            ' which is index 0.
            Dim strPDFRemove As String = ""

            '2023/10/03 工種がピックアップされた場合、一意となるためにPDF条件から削除する

            If PDF条件リスト.Count > 0 AndAlso str工種分類2 = PDF条件リスト(0) Then
                'USE
                PDF条件リスト.Remove(str工種分類2)
                ' Example: {"(2)規格区分 A","(1)X"} becomes "(1)X", so the next call picks from the
                ' remaining lines. Lines dropped in the Select Case are also absent from the
                ' result.
                strPDFRemove = String.Join("[改行]", PDF条件リスト)
            Else
                'UNUSE
                strPDFRemove = strPDF条件
            End If

            '●●● お気に入りの場合もしくはPDF条件[タブ]前が存在しない場合がある→対応せず（UNUSEの場合でPDF条件が先頭工種のみの場合は残る）

            strPDF条件 = strPDFRemove


            ' strPDF条件 has already been replaced by the shortened list before this value is
            ' returned.
            Return strWork


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' 東京都
    ''' </summary>
    ''' <param name="str発注者_条件"></param>
    ''' <param name="strTankahyoMei"></param>
    ''' <param name="strPDF条件">PDF条件文字列</param>
    ''' <param name="strM900_表題">選択した単価表コードを持つM900の表題</param>
    ''' <param name="lstCombo"></param>
    ''' <param name="intCurrentGyo"></param>
    ''' <param name="intGyo_JyokenOld_自動積上"></param>
    ''' <param name="SentakuJyokenTitle"></param>
    ''' <param name="lstJeokenMeisai"></param>
    ''' <param name="intGyo_Jyoken">選択した条件の行目</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetHacyuJyokenValue_東京都(ByVal str発注者_条件 As String, ByVal strTankahyoMei As String, ByRef strPDF条件 As String, ByVal strM900_表題 As String, ByVal lstCombo As List(Of ListClass),
                                                             ByVal intCurrentGyo As Integer, ByVal intGyo_JyokenOld_自動積上 As Integer, ByVal SentakuJyokenTitle As String, ByRef lstJeokenMeisai As List(Of Jyoken_Meisai), ByVal intGyo_Jyoken As Integer, ByVal dic設定 As Dictionary(Of String, Object)) As String
        ' The 東京都 PDF lines start with a letter code. The routine maps the title to that code,
        ' picks the PDF line with that first character, and may return "実数入力:" values directly
        ' without calling GetHacyuJyokenValue_sub.
        Try
            Dim myKensaku As New H2Classes.ViewModel.ViewModel_Kensaku
            ' w supplies the 東京都 title mapping and the 歩車道境界ブロック check used below.
            Dim w As New H2_ViewModelClass

            Dim strPDF対象条件 As String = ""
            '①	"東京_条件対応表タイトル"として、項目を定義しておく項目となる。
            '②	1行目に西暦
            '③	2行目に　A1.1772	等紐づくべき"発注書_条件リスト"の条件値が入る。
            '④	3行目以降に単価表の入力値に対応して　A～Z	の記号が入る。
            '       表示は上と対応してるが、東京都単価表リストの選択された単価表から
            '           Rowの"東京都_条件対応表タイトル"にあたる単価表タイトルの
            '           Col0の記号(アルファベット)で何行目が対象から特定し
            '           この行のCol1の値を対象とする。

            Dim dicJyoken As New SkClasses.Common.Dictionary

            '2023/9/11
            '継続条件
            Dim DokujiJyoken As Boolean = True
            ' NDFlg marks a value deliberately blanked below, so the later empty-value path
            ' returns "" without showing the "14" message.
            Dim NDFlg As Boolean = False


            '条件は完全に一致することは無いはずなので、キー部分で一致したモノを採用する。
            strPDF対象条件 = Split(strPDF条件, "[改行]")(0)

            Dim str工種分類 As String = ""

            ' When the mapped title equals the selected title, no separate 東京都 title exists for it
            ' and DokujiJyoken becomes False.
            Dim strJyokenTitle As String = w.get_東京都条件対応_タイトル(SentakuJyokenTitle, intGyo_Jyoken, H2_SP_Yobidashi.glstJyokenMeisai)

            If strJyokenTitle = SentakuJyokenTitle Then
                DokujiJyoken = False
            End If

            ' A mapped title longer than two characters whose first character passes
            ' skData.Isアルファベット is cut to that one character. A two-character title is left whole
            ' and so can never equal the one-character prefix compared below.
            If strJyokenTitle.Length > 2 AndAlso skData.Isアルファベット(strJyokenTitle.Substring(0, 1)) Then
                strJyokenTitle = strJyokenTitle.Substring(0, 1)
            End If

            ' There is no Exit For, so the last line starting with the code wins. If none starts
            ' with it, the first PDF line stays selected.
            For Each s In Split(strPDF条件, "[改行]")
                If s.Length > 1 AndAlso s.Substring(0, 1) = strJyokenTitle Then
                    strPDF対象条件 = s
                End If
            Next


            Dim GetStr = myKensaku.get発注書_条件リスト(str発注者_条件, strPDF対象条件, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str工種分類)

            ' If the looked-up value starts with a different character from the code, the first
            ' line of gstrPDF条件_Work starting with the code replaces it.
            If GetStr.Length > 1 AndAlso GetStr.Substring(0, 1) <> strJyokenTitle Then

                Dim flg As Boolean = False
                For Each s In Split(H2_SP_Yobidashi.gstrPDF条件_Work, "[改行]")
                    If Not String.IsNullOrWhiteSpace(s) AndAlso s.Length > 0 AndAlso s.Substring(0, 1) = strJyokenTitle Then
                        GetStr = s
                        flg = True
                        Exit For
                    End If
                Next

                If flg = False Then
                    ' The Like pattern matches a letter, then a digit, then anything, e.g. "B1.2".
                    ' For an independent condition whose value still looks like another code's
                    ' entry, the value is cleared and NDFlg is set.
                    If DokujiJyoken = True AndAlso GetStr Like "[A-Z]#*" AndAlso Not String.IsNullOrWhiteSpace(strJyokenTitle) AndAlso skData.Isアルファベット(strJyokenTitle) Then

                        GetStr = ""
                        NDFlg = True
                    End If
                End If
            End If

            '20220202 項目が個別にある場合（頭文字が同じで複数項目がある場合の対応）

            If Not H2_SP_Yobidashi.gdic設定.ContainsKey("東京都_条件対応表") Then
                If SentakuJyokenTitle.Length > 1 Then
                    Dim 項目名_検索 As String = SentakuJyokenTitle.Substring(0, 1)
                    If 項目名_検索 = "(" AndAlso skData.Isアルファベット(SentakuJyokenTitle.Substring(1, 1)) Then
                        項目名_検索 = StrConv(StrConv(SentakuJyokenTitle.Substring(1, 1), VbStrConv.Narrow), VbStrConv.Uppercase)
                    End If
                    ' If the value starts with another character, the last PDF line starting with
                    ' the search letter is used, trimmed.
                    If GetStr.Length > 0 AndAlso GetStr.Substring(0, 1) <> 項目名_検索 Then
                        For Each s In Split(strPDF条件, "[改行]")
                            If s.Length > 0 AndAlso s.Substring(0, 1) = 項目名_検索 Then
                                GetStr = s.Trim
                            End If
                        Next
                    End If
                End If
            End If

            '2022/10/13
            'コンクリ防護柵 現場打ちの注意文追加
            If w.歩車道境界ブロック_判定(H2_SP_Yobidashi.gstr単価表コード, lstJeokenMeisai) Then
                ' For the 歩車道境界ブロック case, the number is the second "_" piece after "実数入力_".
                ' Example: "…m当たり実数入力_X_2.5_Y" gives {"X","2.5","Y"} and returns "実数入力:2.5". At
                ' least three pieces and a numeric second piece are required; otherwise "" is
                ' returned.
                If SentakuJyokenTitle.Contains("m当たり") Then
                    If Split(SentakuJyokenTitle, "実数入力_").Count > 1 AndAlso Split(Split(SentakuJyokenTitle, "実数入力_")(1), "_").Count > 2 AndAlso IsNumeric(Split(Split(SentakuJyokenTitle, "実数入力_")(1), "_")(1)) Then
                        str工種分類 = Split(Split(SentakuJyokenTitle, "実数入力_")(1), "_")(1)

                        GetStr = "実数入力:" & str工種分類

                        '正常終了
                        Return GetStr
                    Else
                        Return ""
                    End If
                ElseIf SentakuJyokenTitle.Contains("個当り") Then
                    If Split(SentakuJyokenTitle, "実数入力_").Count > 1 AndAlso Split(Split(SentakuJyokenTitle, "実数入力_")(1), "_").Count > 2 AndAlso IsNumeric(Split(Split(SentakuJyokenTitle, "実数入力_")(1), "_")(1)) Then
                        ' Unlike the m当たり branch, an already non-empty str工種分類 is kept rather than
                        ' replaced by the title's number.
                        If String.IsNullOrWhiteSpace(str工種分類) Then
                            str工種分類 = Split(Split(SentakuJyokenTitle, "実数入力_")(1), "_")(1)

                        End If
                        GetStr = "実数入力:" & str工種分類
                        '正常終了
                        Return GetStr
                    Else
                        Return ""
                    End If
                End If
            End If

            ' When the display PDF text mentions neither 施工量区分 nor 施工量補正, the "施工量補正初期値" setting
            ' is used. For "label:value" the part after the colon is taken, so "x:1.2" returns
            ' "実数入力:1.2". A non-numeric setting falls through.
            If SentakuJyokenTitle.Contains("施工量補正") Then
                If Not String.IsNullOrWhiteSpace(H2_SP_Yobidashi.gstrPDF条件_表示) Then
                    If Not H2_SP_Yobidashi.gstrPDF条件_表示.Contains("施工量区分") AndAlso Not H2_SP_Yobidashi.gstrPDF条件_表示.Contains("施工量補正") Then
                        Dim sEx As String = ""
                        If Split(dicJyoken.ValueGet(dic設定, "施工量補正初期値", ""), ":").Count = 2 Then
                            sEx = Split(dicJyoken.ValueGet(dic設定, "施工量補正初期値", ""), ":")(1)
                        Else
                            sEx = dicJyoken.ValueGet(dic設定, "施工量補正初期値", "")
                        End If

                        If IsNumeric(sEx) Then
                            GetStr = "実数入力:" & sEx

                            '正常終了
                            Return GetStr
                        End If
                    End If
                End If
            End If
            ' The text after the code is read as a number. Example with code "B": "B1.3" gives 1.3
            ' and picks the combo entry containing 標準以外 and 1.3. "B0" or "B1" picks the first
            ' entry containing 標準 but not 外, and other numbers return "実数入力:" plus the number if
            ' any entry contains 実数入力.
            If SentakuJyokenTitle.Contains("賃料補正") Then
                If Not String.IsNullOrWhiteSpace(strJyokenTitle) Then
                    If GetStr.StartsWith(strJyokenTitle) Then
                        Dim sEx As String = GetStr.Substring(strJyokenTitle.Length)
                        If IsNumeric(sEx) Then
                            ' If no combo entry matches, processing continues with GetStr
                            ' unchanged. CDec makes "1.30" equal 1.3D.
                            Select Case CDec(sEx)
                                Case 0, 1
                                    For Each cml_WK In lstCombo
                                        If cml_WK.Name.Contains("標準") AndAlso Not cml_WK.Name.Contains("外") Then
                                            GetStr = cml_WK.Name
                                            '正常終了
                                            Return GetStr
                                        End If
                                    Next
                                Case 1.3D
                                    For Each cml_WK In lstCombo
                                        If cml_WK.Name.Contains("標準以外") AndAlso cml_WK.Name.Contains("1.3") Then
                                            GetStr = cml_WK.Name
                                            '正常終了
                                            Return GetStr
                                        End If
                                    Next
                                Case Else
                                    For Each cml_WK In lstCombo
                                        If cml_WK.Name.Contains("実数入力") Then
                                            GetStr = "実数入力:" & sEx
                                            '正常終了
                                            Return GetStr
                                        End If
                                    Next
                            End Select
                        End If
                    End If
                End If
            End If

            ' Unlike the other routines, "完了" is not treated as a finished PDF condition here.
            If String.IsNullOrWhiteSpace(strPDF条件) AndAlso String.IsNullOrWhiteSpace(GetStr) Then
                '正常終了
                Return ""
            End If
            ' This path is also reached on purpose when NDFlg was set; only an unexpected miss
            ' shows the message.
            If String.IsNullOrWhiteSpace(GetStr) Then
                '対象PDFの条件にヒットしない。本来はありえない動作
                If NDFlg = False Then
                    MessageBox.Show("14条件選択値が抽出できません")
                End If

                Return ""
            End If

            Dim strWork As String = ""

            ' strPDF対象条件 is the line chosen by letter code, or the first PDF line if no line
            ' matched.
            strWork = Me.GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題, lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, GetStr, lstJeokenMeisai, str工種分類, dic設定, strPDF対象条件)


            Return strWork


        Catch ex As Exception
            ' Exceptions are logged the same way as in the other routines and return "".
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function

End Class

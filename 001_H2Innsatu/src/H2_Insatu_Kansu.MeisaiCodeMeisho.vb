Option Explicit On


Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports SkStringMath = SkClasses.Common.SkStringMath
Imports SkClasses.Common.SkLog
Imports SkClasses.WPF.Design
Imports H2.Kihon.Kansu
Imports SkClasses.Common.file
Imports SkClasses.Common.SkDateTime

Imports H2Classes.ViewModel
Imports H2Classes.Model
Imports H2Classes.WPF.Design
Imports H2Classes.Win.SKPDFViewer
Imports H2.Insatu.Kansu.H2_Insatu_Kansu

Partial Public Class H2_Insatu_Kansu
    Implements IDisposable


#Region "内訳書／項目一覧 -> 明細"

#Region "枠で運用した旧バージョンの関数の統合"

#Region "内訳書／項目一覧.明細.係数付き"
    ''' <summary>
    ''' 指定のわく内訳書／項目一覧.明細.原価を処理する関数
    ''' </summary>
    ''' <param name="rec">処理対象のレコード情報（内訳書／項目一覧.明細）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_明細被集対象12_係数付き_枠(ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal recTemplateProperty As TemplateProperty, ByVal stringFormat As String, ByRef strAtai As String) As Boolean
        ' The template string is built first by 項目計算_標準_明細被集対象12_枠 and must contain the "_係数_"
        ' placeholder. The rest of the method only replaces that placeholder, with " *
        ' <coefficient> " or with nothing. The Boolean result of that first call is not checked,
        ' so strAtai keeps whatever it filled in.
        Try

            項目計算_標準_明細被集対象12_枠(rec, rec_2, recTemplateProperty, strAtai)

            ' 係数_枠1_枠2 fills spv from the two frame records. An empty spv means there is no
            ' coefficient, and the placeholder is simply removed.
            Dim spv As String = ""
            係数_枠1_枠2(rec, rec_2, spv)

            If spv <> "" Then
                Dim dlbSiyou As Decimal
                Dim SuchiHousiki As String = ""
                Dim SyouSuSiyou As Integer
                ' A coefficient that does not parse as Decimal also removes the placeholder (see
                ' the Else branch), so strAtai never keeps "_係数_" when this succeeds.
                If Decimal.TryParse(spv, dlbSiyou) = True Then
                    ' A trailing "%" marks percentage output. The "%" is remembered in
                    ' SuchiHousiki and stripped from the format, so the decimal count below is
                    ' taken from the numeric part only. For example, "0.0%" becomes "0.0".
                    If stringFormat.EndsWith("%") Then
                        SuchiHousiki = "%"
                        stringFormat = stringFormat.TrimEnd(CChar("%"))
                    End If
                    ' The allowed decimals are the characters after the first "." in the format.
                    ' "#,##0.00" gives 2, and "0" gives 0.
                    If stringFormat.IndexOf(".") < 0 Then
                        SyouSuSiyou = 0
                    Else
                        SyouSuSiyou = stringFormat.Substring(stringFormat.IndexOf(".") + 1).Length
                    End If
                    Dim syousuiti As Integer

                    Dim skmath As New SkStringMath.SkStringMath
                    If SuchiHousiki = "%" Then
                        ' In percentage mode the value is scaled before its decimals are counted,
                        ' so 0.5 becomes 50 and is later printed with "%".
                        dlbSiyou *= 100
                    End If
                    ' Splitting the value's text on "." counts the decimals the value actually
                    ' carries. "1.25" splits into two parts, so syousuiti is 2, while "3" splits
                    ' into one part, so syousuiti is 0.
                    Dim filed() As String = New String(CType(dlbSiyou.ToString, Char())).Split(CChar("."))
                    Select Case filed.Length
                        Case 1
                            Dim length_zensx = filed(0).Length
                            syousuiti = 0
                        Case 2
                            Dim length_zensx = filed(0).Length
                            syousuiti = filed(1).Length
                        Case Else
                            syousuiti = 0
                    End Select
                    Dim tmp As String = ""
                    ' If the value has more decimals than the format allows, it is printed raw so
                    ' no digits are cut. With value 1.25 and format "0.0", 2 > 1 gives " * 1.25 ".
                    ' With value 1.5 and format "0.00", the value goes through StrSuti with
                    ' "{0:N2}".
                    If syousuiti > SyouSuSiyou Then
                        tmp = " * " & dlbSiyou & SuchiHousiki & " "
                    Else
                        tmp = " * " & skmath.StrSuti("{0:N" & SyouSuSiyou & "}" & SuchiHousiki, dlbSiyou) & " "
                    End If

                    ' Only the placeholder text is replaced; the rest of strAtai from the first
                    ' call stays as it was.
                    strAtai = strAtai.Replace("_係数_", tmp)
                Else
                    strAtai = strAtai.Replace("_係数_", "")
                End If
            Else
                strAtai = strAtai.Replace("_係数_", "")
            End If

        Catch ex As Exception
            ' All failures are logged as warnings to both the event log and the file log. Unlike
            ' most methods here, strAtai is not reset to a fallback; it keeps whatever was set
            ' before the exception.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

#End Region

#Region "内訳書／項目一覧.明細.グループ金額合計まるめ"
    ''' <summary>
    ''' 指定のわく内訳書／項目一覧.明細.グループ金額合計を処理する関数
    ''' </summary>
    ''' <param name="strAtai">値の戻し先</param>
    ''' <param name="strRecValue">処理対象のデータ（M900_定義情報）</param>
    ''' <param name="RecTemplateKomokuProperty">処理対象テンプレート定義（K001_項目表示テンプレート データ項目定義）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_グループ金額合計(ByRef strAtai As String, ByVal strRecValue As String, ByVal RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        ' The key name used to pick the group total out of the parameter string strRecValue.
        Const strField As String = "グループ金額合計"
        Try
            ' skdata.PrmGet reads the "グループ金額合計" entry from the M900 parameter text.
            strAtai = skdata.PrmGet(strRecValue, strField)
            ' Only numeric text is passed to 数値項目_小数桁合わせ with the "金額" kind and the template item
            ' definition. Non-numeric text, including an empty entry, is returned unchanged.
            If IsNumeric(strAtai) Then
                strAtai = 数値項目_小数桁合わせ("金額", strAtai, RecTemplateKomokuProperty)
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

#End Region

#End Region

#Region "内訳書／項目一覧.明細.複数枠対応"
    ''' <summary>  '項目計算_標準_明細被集計パーセント_枠
    ''' 指定のわく内訳書／項目一覧.明細.被集計パーセント を処理する関数
    ''' </summary>
    ''' <param name="rec">処理対象のレコード情報（内訳書／項目一覧.明細）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_明細被集計パーセント_枠(ByVal rec As Row_U000_U040,
                                        ByVal rec_2 As Row_U000_U040,
                                        ByVal lstHyomatuProperty As List(Of HyomatuProperty),
                                        ByRef strAtai As String,
                                        ByVal RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        Try


            ' When the constant "金抜き出力指定" exists and its trimmed value is anything other than
            ' "しない", the method returns success at once. strAtai is then left exactly as the
            ' caller passed it.
            If _dic定数.ContainsKey("金抜き出力指定") = True AndAlso Trim(_dic定数("金抜き出力指定")) <> "しない" Then
                Return True
            End If
            Dim sk As New SkStringMath.SkStringData
            Dim txt As String = ""
            ' Frame 1's text is built only for a positive 係数. A zero or negative coefficient
            ' leaves txt empty.
            If rec.U040_C020_係数 > 0 Then
                txt = M900から値の取り出し(rec, "諸雑費対象額", "")
                ' A numeric 諸雑費対象額 becomes "<amount>×<coefficient*100>%". For example, a
                ' coefficient of 0.5 gives "…×50%". A non-numeric value from M900 is kept as raw
                ' text with no percentage attached.
                If IsNumeric(txt) Then
                    txt = 数値項目_小数桁合わせ("金額", txt, RecTemplateKomokuProperty) +
                        "×" + CStr(Convert.ToDouble(rec.U040_C020_係数 * 100)) + "%"
                End If
            End If
            Dim txt_2 As String = ""
            ' Frame 2 goes through the same steps with its own record. The two frames are computed
            ' independently before one of them is chosen.
            If rec_2.U040_C020_係数 > 0 Then
                txt_2 = M900から値の取り出し(rec_2, "諸雑費対象額", "")
                If IsNumeric(txt_2) Then
                    txt_2 = 数値項目_小数桁合わせ("金額", txt_2, RecTemplateKomokuProperty) +
                        "×" + CStr(Convert.ToDouble(rec_2.U040_C020_係数 * 100)) + "%"
                End If
            End If
            ' 基準枠による分岐_文字 chooses between the frame 1 and frame 2 texts; all the frame-pair
            ' methods below use the same chooser.
            strAtai = 基準枠による分岐_文字(txt, txt_2)

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

#End Region

#Region "内訳書／項目一覧.明細.複数枠対応"
    ''' <summary>
    ''' 指定のわく内訳書／項目一覧.明細.歩掛年月 を処理する関数
    ''' </summary>
    ''' <param name="rec">処理対象のレコード情報（内訳書／項目一覧.明細）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_明細歩掛年月_枠(ByVal rec As Row_U000_U040, ByVal rec2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String, ByVal RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        Try
            ' Both frames' 対象年月日 are read through DBフィールドから値の取り出し, and one of them is chosen
            ' before any date formatting happens.
            Dim 値1 As String = DBフィールドから値の取り出し(rec, rec.U040_D000_対象年月日)
            Dim 値2 As String = DBフィールドから値の取り出し(rec2, rec2.U040_D000_対象年月日)
            Dim skDate As New SkStringMath.SkStringMath
            Dim sk As New SkStringMath.SkStringData
            strAtai = 基準枠による分岐_文字(値1, 値2)

            ' Formatting applies only when the template type's first "_"-separated part is
            ' "日付文字型". For any other type, the chosen value is returned as read.
            If Split(RecTemplateKomokuProperty.型, "_")(0) = "日付文字型" Then
                ' An optional second part of the type, as in "日付文字型_xxx", is passed to sk.日付文字列 as
                ' the format name along with the current value.
                If Split(RecTemplateKomokuProperty.型, "_").Count > 1 Then
                    Dim name As String = Split(RecTemplateKomokuProperty.型, "_")(1)
                    sk.日付文字列(name, strAtai)
                End If

                ' The field name is converted to full-width before the search, so the match also
                ' works when half-width characters were used in it. Because `And` is used, both
                ' conditions are always evaluated.
                If IsDate(strAtai) And (StrConv(RecTemplateKomokuProperty.フィールド名, VbStrConv.Wide, 0).Contains("四月始和暦年度")) Then
                    strAtai = skDate.Date_Time("四月始和暦年度", strAtai)
                    ' Fiscal-year output that falls in the 昭和, 大正 or 明治 eras is blanked, so only
                    ' later eras are printed.
                    If strAtai.Contains("昭和") Or strAtai.Contains("大正") Or strAtai.Contains("明治") Then
                        strAtai = ""
                    End If
                ElseIf IsDate(strAtai) Then
                    ' Other parsable dates are printed as era, year and month using the "ggyy年MM月"
                    ' pattern.
                    strAtai = skDate.Date_Time("ggyy年MM月", CDate(strAtai))
                End If
            End If

        Catch ex As Exception
            ' On failure the template's own value strValue becomes the output. The frame-pair
            ' methods below share this fallback.
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

#End Region

#Region "内訳書／項目一覧.明細.複数枠対応"
    ''' <summary>
    ''' 指定のわく内訳書／項目一覧.明細.コード を処理する関数
    ''' </summary>
    ''' <param name="rec">処理対象のレコード情報（内訳書／項目一覧.明細）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_明細コード_枠(ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        ' All the work is delegated to the four-argument 明細コード_枠 overload. This wrapper only adds
        ' the fallback to strValue and the logging on exceptions.
        Try
            明細コード_枠(rec, rec_2, strValue, strAtai)
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

#End Region

#Region "内訳書／項目一覧.明細.複数枠対応"
    ''' <summary>
    ''' 指定のわく内訳書／項目一覧.明細.区分 を処理する関数
    ''' </summary>
    ''' <param name="rec">処理対象のレコード情報（内訳書／項目一覧.明細）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_明細区分_枠(ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        Try
            ' 区分 is read from each frame and one is chosen; no further formatting is applied.
            Dim 値1 As String = DBフィールドから値の取り出し(rec, rec.U040_A006_区分)
            Dim 値2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_A006_区分)
            strAtai = 基準枠による分岐_文字(値1, 値2)

        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

#End Region

#Region "内訳書／項目一覧.明細.複数枠対応"
    ''' <summary>
    ''' 指定のわく内訳書／項目一覧.明細.予備項目から明細規格を取り出す
    ''' </summary>
    ''' <param name="rec">処理対象のレコード情報（内訳書／項目一覧.明細）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_明細予備_取り出し_枠(ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        Try
            ' 予備2 holds a parameter string. strValue, the template's value, is used as the key, so
            ' the template decides which entry is pulled out of each frame's 予備2.
            Dim 値1 As String = DBフィールドから値の取り出し(rec, rec.U040_M900_M_予備2)
            Dim 値2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_M900_M_予備2)
            Dim sk As New SkStringMath.SkStringData
            Dim txtRec As String = sk.PrmGet(値1, strValue)
            Dim txtRec_2 As String = sk.PrmGet(値2, strValue)
            strAtai = 基準枠による分岐_文字(txtRec, txtRec_2)
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

#End Region

#Region "内訳書／項目一覧.明細.複数枠対応"
    ''' <summary>
    ''' 指定のわく内訳書／項目一覧.明細.付替用コード を処理する関数
    ''' </summary>
    ''' <param name="rec">処理対象のレコード情報（内訳書／項目一覧.明細）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_明細付替コード(ByVal rec As Row_U000_U040,
                                  ByVal rec_2 As Row_U000_U040,
                                  ByVal strValue As String,
                                  ByRef strAtai As String) As Boolean

        Try

            Dim 値1 As String = ""
            ' A frame whose カウントID is Nothing contributes an empty string instead of being looked
            ' up in M900.
            If rec.U040_A000_カウントID IsNot Nothing Then
                値1 = M900から値の取り出し(rec, "ｺｰﾄﾞ_編集", "")
            End If

            Dim 値2 As String = ""
            If rec_2.U040_A000_カウントID IsNot Nothing Then
                値2 = M900から値の取り出し(rec_2, "ｺｰﾄﾞ_編集", "")
            End If

            strAtai = 基準枠による分岐_文字(値1, 値2)
            ' The text "直接工事費" is removed wherever it appears in the chosen code, not only when it
            ' is the whole value.
            strAtai = strAtai.Replace("直接工事費", "")
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

#End Region

#Region "広島市上水ちょい変わり"
    ' 広島市上水仕様
    ' （コード、ｺｰﾄﾞ_編集は直工）
    ' コードは費目が第SAの場合のみ
    ' 区分が提供品（D）の場合のコードは管材単価計算書掛け率コード
    Private Function 項目計算_quaradex_明細コード_枠(ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        Try

            Dim 明細区分 As String = DBフィールドから値の取り出し(rec, rec.U040_A006_区分)
            Dim 明細区分_2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_A006_区分)
            Dim 値1 As String = 基準枠による分岐_文字(明細区分, 明細区分_2)

            ' For 区分 D or E, the output comes from 明細ユーザー集計区分, a ";"-separated list. Here the code
            ' path is not used.
            If 値1 = "D" OrElse 値1 = "E" Then
                Dim 枠_編集 As String = rec.U040_A040_明細ユーザー集計区分
                Dim 枠_編集_2 As String = rec_2.U040_A040_明細ユーザー集計区分
                Dim 値2 As String = 基準枠による分岐_文字(枠_編集, 枠_編集_2)
                ' An empty or missing 集計区分 on the chosen frame gives an empty result and success.
                If String.IsNullOrEmpty(値2) Then
                    strAtai = ""
                    Return True
                End If
                Dim 値_list As String() = 値2.Split(";")
                ' Entries must match exactly. "労務費;支給管材費" gives "管材費", but an entry such as "管材費A"
                ' does not match, so the result is empty.
                If Array.IndexOf(値_list, "管材費") > -1 Or Array.IndexOf(値_list, "支給管材費") > -1 Then
                    strAtai = "管材費"
                    Return True
                End If
                strAtai = ""
                Return True
            End If

            明細コード_枠("", rec, rec_2, strValue, strAtai)
            ' Codes starting with "第SA" or "第AMA" in any letter case are kept; every other code is
            ' blanked. The empty If branch is the keep case.
            If strAtai.StartsWith("第SA", StringComparison.OrdinalIgnoreCase) Or strAtai.StartsWith("第AMA", StringComparison.OrdinalIgnoreCase) Then
            Else
                strAtai = ""
            End If

        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' オリジナルコード表示
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    Private Function 項目計算_標準_明細オリジナルコード_枠(ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        Try
            Dim 値1 As String = ""
            Dim 値2 As String = ""
            ' getコード is called with an empty second argument for each frame that has a カウントID; the
            ' 親コード method passes "ユーザーID" instead.
            If rec.U040_A000_カウントID IsNot Nothing Then
                値1 = getコード(rec, "")
            End If
            If rec_2.U040_A000_カウントID IsNot Nothing Then
                値2 = getコード(rec_2, "")
            End If
            strAtai = 基準枠による分岐_文字(値1, 値2)
            ' As with the other code outputs, "直接工事費" is removed from the chosen code.
            strAtai = strAtai.Replace("直接工事費", "")

        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function
#End Region

#Region "内訳書／項目一覧.明細.複数枠対応"
    ''' <summary>
    ''' 指定のわく内訳書／項目一覧.明細.親コード を処理する関数
    ''' </summary>
    ''' <param name="rec">処理対象のレコード情報（内訳書／項目一覧.明細）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_明細親コード_枠(ByVal rec As Row_U000_U040,
                                    ByVal rec_2 As Row_U000_U040,
                                    ByVal lstU000_U040_Waku_1 As List(Of Row_U000_U040),
                                    ByVal lstU000_U040_Waku_2 As List(Of Row_U000_U040),
                                    ByVal strRecValue As String,
                                    ByVal strValue As String,
                                    ByRef strAtai As String) As Boolean

        Try
            Dim 値1 As String = ""
            Dim 値2 As String = ""
            ' "親レコードID" is converted with CInt and used as a position in lstU000_U040_Waku_1, not
            ' searched for as an ID. Text that is not numeric, or a position outside the list,
            ' throws and falls back to strValue.
            Dim strOyaRecNo_1 As Integer = CInt(New SkStringMath.SkStringData().PrmGet(strRecValue, "親レコードID"))
            If lstU000_U040_Waku_1(strOyaRecNo_1).U040_A000_カウントID IsNot Nothing Then
                値1 = getコード(lstU000_U040_Waku_1(strOyaRecNo_1), "ユーザーID")
            End If
            ' Frame 2's parent is its line with the same 設計書階層カウントNo, as the frames are paired.
            Dim recOya_2 As Row_U000_U040 = lstU000_U040_Waku_2.FirstOrDefault(Function(r) r.U000_L002_設計書階層カウントNo.HasValue AndAlso r.U000_L002_設計書階層カウントNo.Equals(lstU000_U040_Waku_1(strOyaRecNo_1).U000_L002_設計書階層カウントNo))
            ' If frame 2 has no line with the same hierarchy number, or that line has no カウントID,
            ' 値2 stays empty and only frame 1's code is available to the chooser.
            If recOya_2 IsNot Nothing AndAlso recOya_2.U040_A000_カウントID IsNot Nothing Then
                値2 = getコード(recOya_2, "ユーザーID")
            End If
            strAtai = 基準枠による分岐_文字(値1, 値2)
            ' "直接工事費" is removed from the parent code the same way as from the line codes.
            strAtai = strAtai.Replace("直接工事費", "")

        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

#End Region

#Region "内訳書／項目一覧.明細.複数枠対応"
    ''' <summary>
    ''' 指定のわく内訳書／項目一覧.明細.コード官庁用 を処理する関数
    ''' </summary>
    ''' <param name="rec">処理対象のレコード情報（内訳書／項目一覧.明細）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_明細コード官庁用_枠(ByVal rec As Row_U000_U040,
                                       ByVal rec_2 As Row_U000_U040,
                                       ByVal strValue As String,
                                       ByRef strAtai As String) As Boolean

        Dim sk As New SkStringMath.SkStringData

        ' This is the same delegation as the quaradex variant, but "ACE" is passed as the first
        ' argument where that variant passes an empty string.
        Try
            明細コード_枠("ACE", rec, rec_2, strValue, strAtai)
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

#End Region

#Region "内訳書／項目一覧.明細.複数枠対応"
    ''' <summary>
    ''' 指定のわく内訳書／項目一覧.明細.名称 を処理する関数
    ''' </summary>
    ''' <param name="rec">処理対象のレコード情報（内訳書／項目一覧.明細）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_明細名称_枠(ByVal rec As Row_U000_U040,
                                ByVal rec_2 As Row_U000_U040,
                                ByVal strValue As String,
                                ByRef strAtai As String) As Boolean

        Try

            '成形-定数.xltxでは置換_名称 00番風呂用換気扇設置などの利用方法を採っている。
            If strValue.Contains("置換_") Then
                strAtai = Replace(strValue, "置換_", "")
                Return True
            End If

            Dim sk As New SkStringMath.SkStringMath
            Dim prm(2) As String
            Dim out As New H2Classes.Model.Row_U000_U040
            ' This method picks the name itself instead of using 基準枠による分岐_文字. When 印刷変数_枠() is 1
            ' and the names differ, frame 1 wins unless its name is empty. In all other cases
            ' frame 2's name is used.
            If 印刷変数_枠() = 1 Then
                If rec_2.U040_A011_名称 <> rec.U040_A011_名称 Then
                    ' In VB, comparing a String with Nothing using "=" treats Nothing and ""
                    ' alike, so an empty frame 1 name also falls back to frame 2.
                    If rec.U040_A011_名称 = Nothing Then
                        out = rec_2
                    Else
                        out = rec
                    End If
                Else
                    out = rec_2
                End If
            Else
                out = rec_2
            End If
            strAtai = out.U040_A011_名称

        Catch ex As Exception

            'リターン値の補正
            strAtai = strValue

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

#End Region

#Region "内訳書／項目一覧.明細.複数枠対応"
    ''' <summary>
    ''' 指定のわく内訳書／項目一覧.明細.名称 を処理する関数
    ''' 交通誘導警備員の名称部分をカラに
    ''' </summary>
    ''' <param name="rec">処理対象のレコード情報（内訳書／項目一覧.明細）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_明細名称_枠_交通誘導警備員は空白(ByVal rec As Row_U000_U040,
                                ByVal rec_2 As Row_U000_U040,
                                ByVal strValue As String,
                                ByRef strAtai As String) As Boolean

        Try
            Dim strName As String = ""
            ' A failure in the name step returns False at once, and strAtai stays as the caller
            ' passed it.
            If Not 項目計算_標準_明細名称_枠(rec, rec_2, strValue, strName) Then
                Return False
            End If
            ' The name is blanked if "交通誘導警備員" appears anywhere in it, not only when it is the
            ' entire name.
            If strName.Contains("交通誘導警備員") Then
                strAtai = ""
            Else
                strAtai = strName
            End If

        Catch ex As Exception

            'リターン値の補正
            strAtai = strValue

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function
#End Region

#Region "内訳書／項目一覧.労務補正_夜間等のテキストを付与する"
    ''' <summary>
    ''' 項目計算_標準_明細名称_枠(・・・)を呼出後、戻り値に労務補正_夜間等のテキストを付与する
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    Private Function 項目計算_標準_明細名称_労務補正付き(ByVal rec As Row_U000_U040,
                                ByVal rec_2 As Row_U000_U040,
                                       ByVal strValue As String,
                                       ByRef strAtai As String) As Boolean

        Try
            項目計算_標準_明細名称_枠(rec, rec_2, strValue, strAtai)

            '項目計算_標準_明細規格_枠(・・・)の計算結果で労務補正の有無を判別

            Dim 規格 As String = ""
            項目計算_標準_明細規格_枠(rec, rec_2, strValue, 規格)
            ' Without the constant "規格_労務（夜間等）補正", the plain name is returned.
            If _dic定数.ContainsKey("規格_労務（夜間等）補正") Then
                'dic定数の値は「割増=：」のように定義されており

                Dim str As String() = _dic定数("規格_労務（夜間等）補正").ToString.Split(";")
                For Each s As String In str
                    Dim strR As String() = s.Split("=")
                    If strR.Length = 2 Then
                        If 規格.StartsWith(strR(1)) Then
                            strAtai = strAtai & "　" & "(" & strR(1).Replace("：", "") & ")"
                            Exit For
                        End If
                    End If
                Next
            End If

        Catch ex As Exception

            'リターン値の補正
            strAtai = strValue

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function
#End Region
#Region "内訳書／項目一覧.明細.複数枠対応"
    ''' <summary>
    ''' 指定のわく内訳書／項目一覧.明細.名称 を処理する関数
    ''' </summary>
    ''' <param name="rec">処理対象のレコード情報（内訳書／項目一覧.明細）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_明細名称官庁用_枠(ByVal rec As Row_U000_U040,
                                    ByVal rec_2 As Row_U000_U040,
                                    ByVal strValue As String,
                                    ByRef strAtai As String) As Boolean

        '成形-定数.xltxでは置換_名称 00番風呂用換気扇設置などの利用方法を採っている。
        If strValue.Contains("置換_") Then
            ' The "置換_" shortcut is checked before the Try, so it works even when the records
            ' cannot be read.
            strAtai = Replace(strValue, "置換_", "")
            Return True
        End If

        Dim sk As New SkStringMath.SkStringMath

        Try
            Dim 値1 As String = DBフィールドから値の取り出し(rec, rec.U040_A011_名称)
            Dim 値2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_A011_名称)

            ' Unlike 項目計算_標準_明細名称_枠, the general chooser picks the name here, and the result then
            ' passes through 取り消し.
            strAtai = 基準枠による分岐_文字(値1, 値2)

            strAtai = 取り消し(strAtai)

        Catch ex As Exception

            'リターン値の補正
            strAtai = strValue

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

#End Region

#Region "内訳書／項目一覧.明細.複数枠対応"
    ''' <summary>
    ''' 指定のわく内訳書／項目一覧.明細.規格 を処理する関数
    ''' </summary>
    ''' <param name="rec">処理対象のレコード情報（内訳書／項目一覧.明細）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_明細名称規格_枠(ByVal RecTemplateProperty As TemplateProperty,
                                    ByVal rec As Row_U000_U040,
                                    ByVal rec_2 As Row_U000_U040,
                                    ByVal strRecValue As String,
                                    ByVal strValue As String,
                                    ByRef strAtai As String) As Boolean

        Try
            Dim name As String = ""
            ' The name is computed with the original strValue before strValue is rewritten below,
            ' so the 規格 overrides never change the name.
            Me.項目計算_標準_明細名称_枠(rec, rec_2, strValue, name)
            Dim sp As String = ""

            ' Both PrmGet calls always run because `And` is used. A 経費明細 whose template definition
            ' has "経費率式を出力する" equal to "false", in any letter case, gets an empty 規格.
            If skdata.PrmGet(strRecValue, "明細種別") = "経費明細" And LCase(skdata.PrmGet(RecTemplateProperty.定義情報, "経費率式を出力する")) = LCase("false") Then
                '経費率式を出力しない経費明細では規格を空白にする
                strValue = "置換_"
            Else
                ' A non-blank 規格編集 overrides the frames' 規格: "-" forces it empty, and any other
                ' text is printed as given. If 規格編集 is blank, strValue is left unchanged, so a
                ' template "置換_" value still applies.
                Dim rec_規格編集 As String = skdata.PrmGet(strRecValue, "規格編集")
                If Trim(rec_規格編集) <> "" Then
                    If Trim(rec_規格編集) <> "-" Then
                        strValue = "置換_" & rec_規格編集
                    Else
                        strValue = "置換_"
                    End If
                End If
            End If
            Me.項目計算_標準_明細規格_枠(rec, rec_2, strValue, sp)
            ' Name and 規格 are always joined with one half-width space, so an empty 規格 leaves a
            ' trailing space, as in "name ".
            strAtai = name & " " & sp

        Catch ex As Exception

            ' strValue may already hold the rewritten "置換_…" text at this point, and that text
            ' becomes the fallback output.
            strAtai = strValue

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

#End Region

#Region "内訳書／項目一覧.明細.複数枠対応"
    ''' <summary>
    ''' 指定のわく内訳書／項目一覧.明細.規格 を処理する関数
    ''' </summary>
    ''' <param name="rec">処理対象のレコード情報（内訳書／項目一覧.明細）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_明細規格_枠(ByVal rec As Row_U000_U040,
                                    ByVal rec_2 As Row_U000_U040,
                                    ByVal strValue As String,
                                    ByRef strAtai As String) As Boolean

        '成形-定数.xltxでは置換_規格 00番風呂用換気扇設置などの利用方法を採っている。
        If strValue.Contains("置換_") Then
            strAtai = Replace(strValue, "置換_", "")
            Return True
        End If

        Dim sk As New SkStringMath.SkStringMath

        Try
            ' Without an override, each frame's 規格 is read and one is chosen; no further
            ' formatting is done.
            Dim 値1 As String = DBフィールドから値の取り出し(rec, rec.U040_A012_規格)
            Dim 値2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_A012_規格)

            strAtai = 基準枠による分岐_文字(値1, 値2)

        Catch ex As Exception

            'リターン値の補正
            strAtai = strValue

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

#End Region

#Region "内訳書／項目一覧.明細.複数枠対応"
    ''' <summary>
    ''' 指定のわく内訳書／項目一覧.明細.メモ を処理する関数
    ''' </summary>
    ''' <param name="rec">処理対象のレコード情報（内訳書／項目一覧.明細）</param>
    ''' <returns>処理成否／成功の場合：true、失敗の場合：false</returns>
    Private Function 項目計算_標準_明細メモ_枠(ByVal rec As Row_U000_U040,
                                    ByVal rec_2 As Row_U000_U040,
                                    ByVal strValue As String,
                                    ByRef strAtai As String) As Boolean

        '成形-定数.xltxでは置換_規格 00番風呂用換気扇設置などの利用方法を採っている。
        If strValue.Contains("置換_") Then
            strAtai = Replace(strValue, "置換_", "")
            Return True
        End If

        Try
            ' Each frame's 明細メモ is read, and the chooser picks which frame's memo is printed.
            Dim 値1 As String = DBフィールドから値の取り出し(rec, rec.U040_A051_明細メモ)
            Dim 値2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_A051_明細メモ)

            strAtai = 基準枠による分岐_文字(値1, 値2)

        Catch ex As Exception

            'リターン値の補正
            strAtai = strValue

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        Return True

    End Function

#End Region

#End Region

End Class

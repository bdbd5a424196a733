Partial Public Class H2_Insatu_Kansu
    Implements IDisposable
#Region "共通 項目計算"
    ''' <summary>
    ''' 効力　：カスタマイズで、処分費、管材費、機械ｗ借料、副産物の内訳書・明細で動的に使う関数。
    '''         ：採用単価名(枠１)_採用単価x(枠2)_採用単価が入る。
    ''' 引数　：
    ''' 戻り　：
    ''' </summary>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_標準_採用単価名_枠(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, ByVal lstHyomatuProperty As List(Of HyomatuProperty), ByRef strAtai As String) As Boolean
        Try
            Dim str1 As String = ""
            Dim str2 As String = ""
            ' Only rows with 区分 "D" pass 採用単価名 as the third argument. Every other row passes an
            ' empty string.
            If rec.U040_A006_区分 = "D" Then
                ' Only rec's 区分 decides the branch. rec_2 is read with the same third argument as
                ' rec, even when its own 区分 differs. lstHyomatuProperty is not read.
                str1 = M900から値の取り出し(rec, "採用単価名_編集", "採用単価名")
                str2 = M900から値の取り出し(rec_2, "採用単価名_編集", "採用単価名")
            Else
                str1 = M900から値の取り出し(rec, "採用単価名_編集", "")
                str2 = M900から値の取り出し(rec_2, "採用単価名_編集", "")
            End If
            ' The frame-1 and frame-2 names are reduced to a single string. On failure strAtai is
            ' left as it was, because this method takes no strValue to fall back to.
            strAtai = 基準枠による分岐_文字(str1, str2)

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Only rec is read; rec_2 and strValue play no part. A formula made of spaces counts as set
    ''' and is printed unchanged.
    ''' </summary>
    Public Function 項目計算_標準_選択条件一覧_数量計算式(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        Try
            '計算式
            If Not String.IsNullOrEmpty(rec.U040_M012_数量計算式) Then
                ' Nothing or an empty formula prints as "".
                strAtai = rec.U040_M012_数量計算式.ToString
            Else
                strAtai = ""
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try


    End Function
    ''' <summary>
    ''' As with the quantity formula, only rec is read, and a formula made only of spaces is printed
    ''' unchanged.
    ''' </summary>
    Public Function 項目計算_標準_選択条件一覧_単価計算式(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        Try
            '計算式
            If Not String.IsNullOrEmpty(rec.U040_M014_単価計算式_経費明細_金額計算式) Then
                strAtai = rec.U040_M014_単価計算式_経費明細_金額計算式.ToString
            Else
                strAtai = ""
            End If
            Return True
        Catch ex As Exception
            ' On failure the unit-price formula falls back to the caller's strValue. The
            ' quantity-formula function above leaves strAtai as it was instead.
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    Public Function 項目計算_標準_選択条件一覧_数量_単価計算式(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        Try
            ' Start empty so that, when neither formula is set, the result is "" rather than the
            ' caller's value.
            strAtai = ""
            '計算式
            If Not String.IsNullOrEmpty(rec.U040_M012_数量計算式) Then
                ' The quantity formula always ends with a space. For example, "A*B" and "C*D" give
                ' "A*B C*D", and "A*B" alone gives "A*B ". A unit-price formula alone has no
                ' leading space.
                strAtai = rec.U040_M012_数量計算式.ToString & " "
            End If
            ' The unit-price part is appended with no separator of its own. Any gap between the
            ' two formulas comes from the space added after the quantity part.
            If Not String.IsNullOrEmpty(rec.U040_M014_単価計算式_経費明細_金額計算式) Then
                strAtai += rec.U040_M014_単価計算式_経費明細_金額計算式.ToString
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Depth is compared with zero only, so a negative depth is printed with the prefix, e.g. -1
    ''' gives "レベル-1". The depth function is called again to build the text.
    ''' </summary>
    Public Function 項目計算_標準_レベル(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean
        Try
            ' Depth 0 prints nothing. Any other depth prints with a prefix, e.g. depth 3 gives
            ' "レベル3".
            If 印刷変数_階層の深さ() = 0 Then
                strAtai = ""
            Else
                strAtai = "レベル" & 印刷変数_階層の深さ()
            End If
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region
#Region "共通 表末 項目計算"
    ''' <summary>
    ''' Fixed total label. rec, rec_2 and strValue are not read, and 項目計算_標準_表末テキスト_合計_内数 uses this
    ''' as its default.
    ''' </summary>
    Private Function 項目計算_標準_表末テキスト_合計(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        Try
            strAtai = "[合計]"
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    Private Function 項目計算_標準_表末テキスト_合計_内数(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, ByVal strValue As String, ByRef strAtai As String, ByVal strRecValue As String) As Boolean

        Try
            ' A 特別名称 value in strRecValue replaces the fixed "[合計]" label.
            If skdata.PrmGet(strRecValue, "特別名称") <> "" Then
                ' strRecValue holds parameters that skdata.PrmGet looks up by key. 特別名称 is fetched
                ' a second time here for the assignment, after the test above.
                strAtai = skdata.PrmGet(strRecValue, "特別名称")
            Else
                項目計算_標準_表末テキスト_合計(rec, rec_2, strValue, strAtai)
            End If
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Fixed per-unit label. None of the parameters are read.
    ''' </summary>
    Private Function 項目計算_標準_表末テキスト_単位当たり(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        Try
            strAtai = "当り"
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The footer unit is the title unit of the two frame entries, reduced to one string by
    ''' 基準枠による分岐_文字. No record data is involved.
    ''' </summary>
    Public Function 項目計算_標準_表末単位(lstHyomatuProperty As List(Of HyomatuProperty), ByRef strAtai As String) As Boolean

        Try
            ' Index 0 is read as frame 1 and index 1 as frame 2. A list with fewer than two
            ' entries throws, and the method returns False with strAtai unchanged.
            Dim str1 As String = lstHyomatuProperty(0).表題単位
            Dim str2 As String = lstHyomatuProperty(1).表題単位
            strAtai = 基準枠による分岐_文字(str1, str2)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    Public Function 項目計算_標準_表末テキスト_円_単位(lstHyomatuProperty As List(Of HyomatuProperty), ByRef strAtai As String) As Boolean

        Try
            ' Same two-entry requirement as the footer unit: index 0 is frame 1 and index 1 is
            ' frame 2.
            Dim str1 As String = lstHyomatuProperty(0).表題単位
            Dim str2 As String = lstHyomatuProperty(1).表題単位

            strAtai = 基準枠による分岐_文字(str1, str2)
            ' The chosen unit gets a yen-per prefix, e.g. "m" becomes "円／m". An empty unit still
            ' yields "円／".
            strAtai = "円／" & strAtai
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' lstHyomatuProperty is not read. The printed text depends only on the constant and the
    ''' template item's decimal settings.
    ''' </summary>
    Public Function 項目計算_標準_表末テキスト_1(lstHyomatuProperty As List(Of HyomatuProperty), ByRef strAtai As String, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        Try
            ' The constant "1" passes through the template's decimal formatting, so the printed
            ' quantity matches the other numeric cells.
            strAtai = "1"
            If IsNumeric(strAtai) Then
                ' The value is formatted twice. First it takes the 表題数量_桁指定 rule, then that output
                ' is formatted again by the rule the item name selects. The second choice matches
                ' the one in 項目計算_標準_表題算定数量_枠1_枠2.
                strAtai = 数値項目_小数桁合わせ("表題数量_桁指定", strAtai, RecTemplateKomokuProperty)
                '処理変更　覚書（１８）
                If Not String.IsNullOrWhiteSpace(RecTemplateKomokuProperty.項目名) AndAlso
                    RecTemplateKomokuProperty.項目名.StartsWith("表題") AndAlso
                    RecTemplateKomokuProperty.項目名.Contains("桁指定") Then
                    strAtai = 数値項目_小数桁合わせ("表題数量_桁指定", strAtai, RecTemplateKomokuProperty)
                Else
                    strAtai = 数値項目_小数桁合わせ("数量", strAtai, RecTemplateKomokuProperty)
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Fixed footer text. Neither this function nor the contract-guarantee one below reads
    ''' lstHyomatuProperty.
    ''' </summary>
    Public Function 項目計算_標準_表末テキスト_工事費計(ByVal lstHyomatuProperty As List(Of HyomatuProperty), ByRef strAtai As String) As Boolean
        Try
            strAtai = "＊＊工事費計＊＊"
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    Public Function 項目計算_標準_表末テキスト_契約保証費計(ByVal lstHyomatuProperty As List(Of HyomatuProperty), ByRef strAtai As String) As Boolean
        Try
            strAtai = "＊＊契約保証費計＊＊"
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Unlike the list-based footer functions, this reads the per-unit price C011 straight from
    ''' both records through DBフィールドから値の取り出し.
    ''' </summary>
    Private Function 項目計算_標準_表末単位当り金額_上位階層_枠1_枠2(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, ByVal strValue As String, ByRef strAtai As String, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        Try
            Dim str1 As String = DBフィールドから値の取り出し(rec, rec.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる)
            Dim str2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる)

            ' Here the "only when frames differ" flag is always True.
            strAtai = 基準枠による分岐_数値(str1, str2, rec, rec_2, True)
            If IsNumeric(strAtai) Then
                ' A template item whose name starts with "表題" uses the 表題合計 decimal rule. Any
                ' other name, including a blank or Nothing one, uses the 金額 rule.
                If Not String.IsNullOrWhiteSpace(RecTemplateKomokuProperty.項目名) AndAlso
                    RecTemplateKomokuProperty.項目名.StartsWith("表題") Then
                    strAtai = 数値項目_小数桁合わせ("表題合計", strAtai, RecTemplateKomokuProperty)
                Else
                    strAtai = 数値項目_小数桁合わせ("金額", strAtai, RecTemplateKomokuProperty)
                End If
            End If
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same flow as the per-unit function above, but reads the title total C014.
    ''' recTemplateProperty is accepted but not read.
    ''' </summary>
    Private Function 項目計算_標準_表末_表題合計金額(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, ByVal strValue As String, ByRef strAtai As String, recTemplateProperty As TemplateProperty, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        Try

            Dim str1 As String = DBフィールドから値の取り出し(rec, rec.U040_C014_表題合計_経費明細_最低制限価格_調整金額)
            Dim str2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_C014_表題合計_経費明細_最低制限価格_調整金額)
            strAtai = 基準枠による分岐_数値(str1, str2, rec, rec_2, True)
            ' Non-numeric results are printed as returned, without decimal formatting.
            If IsNumeric(strAtai) Then
                If Not String.IsNullOrWhiteSpace(RecTemplateKomokuProperty.項目名) AndAlso
                    RecTemplateKomokuProperty.項目名.StartsWith("表題") Then
                    strAtai = 数値項目_小数桁合わせ("表題合計", strAtai, RecTemplateKomokuProperty)
                Else
                    strAtai = 数値項目_小数桁合わせ("金額", strAtai, RecTemplateKomokuProperty)
                End If
            End If

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Amounts come from the footer list, not the records. CStr turns each amount into text, and
    ''' rec and rec_2 are only passed on to 基準枠による分岐_数値.
    ''' </summary>
    Public Function 項目計算_標準_表末単位当り金額_枠1_枠2(ByVal lstHyomatuProperty As List(Of HyomatuProperty),
                      ByRef strAtai As String, rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040,
                      ByVal 枠1と枠2が異なる時のみ出力する As Boolean, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        Try
            ' Index 0 is frame 1 and index 1 is frame 2. The caller decides whether a value is
            ' printed only when the frames differ.
            Dim str1 As String = CStr(lstHyomatuProperty(0).表題単位当金額)
            Dim str2 As String = CStr(lstHyomatuProperty(1).表題単位当金額)
            strAtai = 基準枠による分岐_数値(str1, str2, rec, rec_2, 枠1と枠2が異なる時のみ出力する)
            If IsNumeric(strAtai) Then
                If Not String.IsNullOrWhiteSpace(RecTemplateKomokuProperty.項目名) AndAlso
                    RecTemplateKomokuProperty.項目名.StartsWith("表題") Then
                    strAtai = 数値項目_小数桁合わせ("表題合計", strAtai, RecTemplateKomokuProperty)
                Else
                    strAtai = 数値項目_小数桁合わせ("金額", strAtai, RecTemplateKomokuProperty)
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    Public Function 項目計算_標準_表末単位当り金額_内数_枠1_枠2(ByVal lstHyomatuProperty As List(Of HyomatuProperty), ByRef strAtai As String,
                                       strRecValue As String, rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040,
                                       RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        Try
            '0枠なら空白を設定する
            If 印刷変数_枠() = 1 AndAlso 印刷定数_枠１積算() = 0 Then
                strAtai = ""
                Return True
            End If
            ' Frame 2 follows the same rule using the frame-2 estimate constant.
            If 印刷変数_枠() = 2 AndAlso 印刷定数_枠２積算() = 0 Then
                strAtai = ""
                Return True
            End If
            '先に値は計算する
            Dim str1 As String = ""
            ' A 処分費 key in strRecValue takes priority over a 管材費 key. Only the frame-1 key is
            ' tested for presence, and its _2 partner supplies frame 2. Both special paths force
            ' the frames-differ flag to True.
            Dim str2 As String = ""
            '特別明細書の場合は、skdataで渡ってくる
            If skdata.PrmGet(strRecValue, "処分費_単位当金額") <> "" Then
                str1 = skdata.PrmGet(strRecValue, "処分費_単位当金額")
                str2 = skdata.PrmGet(strRecValue, "処分費_単位当金額_2")
                strAtai = 基準枠による分岐_数値(str1, str2, rec, rec_2, True)
            ElseIf skdata.PrmGet(strRecValue, "管材費_単位当金額") <> "" Then
                str1 = skdata.PrmGet(strRecValue, "管材費_単位当金額")
                str2 = skdata.PrmGet(strRecValue, "管材費_単位当金額_2")
                strAtai = 基準枠による分岐_数値(str1, str2, rec, rec_2, True)
            Else
                項目計算_標準_表末単位当り金額_枠1_枠2(lstHyomatuProperty, strAtai, rec, rec_2, True, RecTemplateKomokuProperty)
            End If

            ' When neither key is present, the list-based function is called with the flag True.
            ' That function already applies decimal formatting, and its result is ignored. Any
            ' numeric text it leaves is formatted a second time here.
            If IsNumeric(strAtai) Then
                If Not String.IsNullOrWhiteSpace(RecTemplateKomokuProperty.項目名) AndAlso
                    RecTemplateKomokuProperty.項目名.StartsWith("表題") Then
                    strAtai = 数値項目_小数桁合わせ("表題合計", strAtai, RecTemplateKomokuProperty)
                Else
                    strAtai = 数値項目_小数桁合わせ("金額", strAtai, RecTemplateKomokuProperty)
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The caller's flag goes straight to 基準枠による分岐_数値. The two 内数 functions below always call this
    ''' with True.
    ''' </summary>
    Public Function 項目計算_標準_表末合計金額_枠1_枠2(ByVal lstHyomatuProperty As List(Of HyomatuProperty), ByRef strAtai As String, rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, ByVal 枠1と枠2が異なる時のみ出力する As Boolean, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        Try
            ' Index 0 is frame 1 and index 1 is frame 2. The caller's flag is passed straight
            ' through.
            Dim str1 As String = CStr(lstHyomatuProperty(0).表題金額)
            Dim str2 As String = CStr(lstHyomatuProperty(1).表題金額)
            strAtai = 基準枠による分岐_数値(str1, str2, rec, rec_2, 枠1と枠2が異なる時のみ出力する)
            If IsNumeric(strAtai) Then
                If Not String.IsNullOrWhiteSpace(RecTemplateKomokuProperty.項目名) AndAlso
                    RecTemplateKomokuProperty.項目名.StartsWith("表題") Then
                    strAtai = 数値項目_小数桁合わせ("表題合計", strAtai, RecTemplateKomokuProperty)
                Else
                    strAtai = 数値項目_小数桁合わせ("金額", strAtai, RecTemplateKomokuProperty)
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    Public Function 項目計算_標準_表末合計金額_内数_枠1_枠2(ByVal lstHyomatuProperty As List(Of HyomatuProperty), ByRef strAtai As String,
                                         strRecValue As String, rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040,
                                       RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        Try
            '0枠なら空白を設定する
            If 印刷変数_枠() = 1 AndAlso 印刷定数_枠１積算() = 0 Then
                strAtai = ""
                Return True
            End If
            ' Frame 2 follows the same rule using the frame-2 estimate constant.
            If 印刷変数_枠() = 2 AndAlso 印刷定数_枠２積算() = 0 Then
                strAtai = ""
                Return True
            End If
            '先に値は計算する
            Dim str1 As String = ""
            ' Keys here are 処分費_表題金額 and 管材費_表題金額, with _2 partners for frame 2. The 処分費 key is
            ' checked first.
            Dim str2 As String = ""
            '特別明細書の場合は、skdataで渡ってくる
            If skdata.PrmGet(strRecValue, "処分費_表題金額") <> "" Then
                str1 = skdata.PrmGet(strRecValue, "処分費_表題金額")
                str2 = skdata.PrmGet(strRecValue, "処分費_表題金額_2")
                strAtai = 基準枠による分岐_数値(str1, str2, rec, rec_2, True)
            ElseIf skdata.PrmGet(strRecValue, "管材費_表題金額") <> "" Then
                str1 = skdata.PrmGet(strRecValue, "管材費_表題金額")
                str2 = skdata.PrmGet(strRecValue, "管材費_表題金額_2")
                strAtai = 基準枠による分岐_数値(str1, str2, rec, rec_2, True)
            Else
                項目計算_標準_表末合計金額_枠1_枠2(lstHyomatuProperty, strAtai, rec, rec_2, True, RecTemplateKomokuProperty)
            End If

            ' In the fallback branch the total was already formatted by 項目計算_標準_表末合計金額_枠1_枠2, and
            ' it is formatted again here when still numeric.
            If IsNumeric(strAtai) Then
                If Not String.IsNullOrWhiteSpace(RecTemplateKomokuProperty.項目名) AndAlso
                    RecTemplateKomokuProperty.項目名.StartsWith("表題") Then
                    strAtai = 数値項目_小数桁合わせ("表題合計", strAtai, RecTemplateKomokuProperty)
                Else
                    strAtai = 数値項目_小数桁合わせ("金額", strAtai, RecTemplateKomokuProperty)
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 内数の一番左が 合計の所で印刷する。
    ''' </summary>
    ''' <param name="lstHyomatuProperty"></param>
    ''' <param name="strAtai"></param>
    ''' <param name="strRecValue"></param>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="RecTemplateKomokuProperty"></param>
    ''' <returns></returns>
    Public Function 項目計算_標準_表末合計明細金額_内数_枠1_枠2(ByVal lstHyomatuProperty As List(Of HyomatuProperty), ByRef strAtai As String,
                                         strRecValue As String, rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040,
                                       RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        Try
            '0枠なら空白を設定する
            If 印刷変数_枠() = 1 AndAlso 印刷定数_枠１積算() = 0 Then
                strAtai = ""
                Return True
            End If
            ' Frame 2 follows the same rule using the frame-2 estimate constant.
            If 印刷変数_枠() = 2 AndAlso 印刷定数_枠２積算() = 0 Then
                strAtai = ""
                Return True
            End If
            '先に値は計算する
            Dim str1 As String = ""
            ' Same zero-estimate gate and fallback as the total-amount 内数 function. Only the
            ' special keys differ: 処分費明細 and 管材費明細, with _2 partners for frame 2.
            Dim str2 As String = ""
            '特別明細書の場合は、skdataで渡ってくる
            If skdata.PrmGet(strRecValue, "処分費明細") <> "" Then
                str1 = skdata.PrmGet(strRecValue, "処分費明細")
                str2 = skdata.PrmGet(strRecValue, "処分費明細_2")
                strAtai = 基準枠による分岐_数値(str1, str2, rec, rec_2, True)
            ElseIf skdata.PrmGet(strRecValue, "管材費明細") <> "" Then
                str1 = skdata.PrmGet(strRecValue, "管材費明細")
                str2 = skdata.PrmGet(strRecValue, "管材費明細_2")
                strAtai = 基準枠による分岐_数値(str1, str2, rec, rec_2, True)
            Else
                項目計算_標準_表末合計金額_枠1_枠2(lstHyomatuProperty, strAtai, rec, rec_2, True, RecTemplateKomokuProperty)
            End If

            ' As above, a fallback value arrives already formatted and is formatted again if
            ' numeric.
            If IsNumeric(strAtai) Then
                If Not String.IsNullOrWhiteSpace(RecTemplateKomokuProperty.項目名) AndAlso
                    RecTemplateKomokuProperty.項目名.StartsWith("表題") Then
                    strAtai = 数値項目_小数桁合わせ("表題合計", strAtai, RecTemplateKomokuProperty)
                Else
                    strAtai = 数値項目_小数桁合わせ("金額", strAtai, RecTemplateKomokuProperty)
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    Public Function 項目計算_標準_表末算定数量_枠1_枠2(ByVal lstHyomatuProperty As List(Of HyomatuProperty), ByVal strValue As String, ByRef strAtai As String, rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        ' Delegates to the title-quantity function, which puts strValue back and returns False on
        ' its own failure. That result is ignored, so this reports True in that case too.
        ' lstHyomatuProperty is not read.
        Try
            項目計算_標準_表題算定数量_枠1_枠2(rec, rec_2, strValue, strAtai, RecTemplateKomokuProperty)


            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region
#Region "共通 選択条件一覧　項目計算"
    '選択条件一覧
    Public Function 項目計算_標準_選択条件一覧文字列(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        ' str gathers the three sections in a fixed order: condition selection, formula, item
        ' values. vbCr is the line separator handed to each builder.
        Try
            Dim str As String = ""
            Dim str2 As String = ""
            ' Each section builder writes its result into str2, which is reused for all three
            ' sections. A failed section throws so the catch logs it, and strAtai is then left
            ' untouched.
            If Not 項目計算_条件一覧(str2, "選択のみ", vbCr, rec, strValue, 0, 3) Then
                Throw New ApplicationException("選択のみ 取得エラー")
            End If
            ' Sections are joined with vbCr. A line holding only a full-width space separates
            ' them, so the text reads "【条件選択】", its items, a blank line, then "【計算式】", and so on.
            str &= "【条件選択】" & vbCr & str2 & vbCr & "　" & vbCr
            If Not 項目計算_変数一覧(str2, "計算式", vbCr, rec, strValue) Then
                Throw New ApplicationException("計算式 取得エラー")
            End If
            str &= "【計算式】" & vbCr & str2 & vbCr & "　" & vbCr
            If Not 項目計算_変数一覧(str2, "項目値", vbCr, rec, strValue) Then
                Throw New ApplicationException("項目値 取得エラー")
            End If
            ' The last section has no trailing separator.
            str &= "【項目値】" & vbCr & str2
            If str = "" Then
                strAtai = ""
            Else
                strAtai = str

            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region
End Class

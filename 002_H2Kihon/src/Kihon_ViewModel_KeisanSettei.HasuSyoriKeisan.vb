' Rounds a Decimal according to one calculation-setting row, and tracks edits to the settings
' collection. Get端数処理計算 first maps the row to a setting name. It then returns False for rows that
' only describe digits, or hands "内訳表" amount rows to Get端数処理計算_条件付端数処理. Otherwise it builds a
' formula string and applies it through HasuKeisan, sometimes in two passes. The formula comes
' straight from the row, from _dic特殊端数処理, or from the per-kind view models, which are created on
' first use and kept in fields. The rest of the class keeps the negative-amount mode and change
' flag in step with row edits, parses the detail-kind rename list into _dic明細種類名称置換, and picks a
' settings view model by category name.
Imports System.ComponentModel
Imports Microsoft.Web.WebView2.Wpf
Imports H2.Innsatu
Imports SkClasses
Imports SkClasses.共用関数
Imports SkClasses.WPF.Collections
Imports H2Classes.Model
Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements INotifyPropertyChanged, IDisposable

    ''' <summary>端数処理数値を求める</summary>
    ''' <param name="originalValue">端数処理対象数値</param>
    ''' <param name="CalValue">計上数量</param>
    ''' <param name="HasuSettei">端数処理対象設定名称のRow_KeisanSettei_Meisai</param>
    ''' <returns>端数処理を行ったらTrue</returns>
    Private Function Get端数処理計算(originalValue As Decimal, ByRef CalValue As Decimal, ByVal HasuSettei As Row_KeisanSettei_Meisai) As Boolean
        ' str計算式 is the formula text handed to HasuKeisan. ErrMessage is filled ByRef by 端数処理計算
        ' and becomes an ApplicationException only when that call also returns False.
        Dim str計算式 As String
        Dim ErrMessage As String
        Dim str設定名称 As String = ""
        Dim fn端数処理設定項目名 As String = ""
        Dim ShousuIppan As Integer = -1
        ' A new HasuKeisan is created on every call, so the collection and digit settings given to
        ' it for one row do not carry over to the next call.
        Dim hasuCal = New HasuKeisan()
        Try
            ' With no setting row the value passes through unchanged, and False tells the caller
            ' that no rounding took place.
            If HasuSettei Is Nothing Then
                CalValue = originalValue
                Return False
            End If
            Dim blnResult As Boolean
            ' This first Select reduces the row to one name in str設定名称, and the second Select
            ' dispatches on that name. For example, 設定区分 "数量率端数処理" with 分類２ "表題_単位当たり" and 端数処理項目名
            ' "小数端数処理" becomes "明細種類別小数端数処理". The same 設定区分 with any other 分類２ becomes
            ' "明細種類別端数処理".
            Select Case HasuSettei.設定区分
                Case "明細種類別端数処理", "数量率端数処理", "単価率端数処理"
                    Select Case HasuSettei.分類２
                        Case "表題_単位当たり"
                            If HasuSettei.端数処理項目名 = "小数端数処理" Then
                                '2023/07/10 仮対応(小数端数処理、端数処理共通変数を同じものを使っている為)
                                str設定名称 = "明細種類別小数端数処理"
                            Else
                                str設定名称 = HasuSettei.端数処理項目名
                            End If
                        Case Else
                            str設定名称 = "明細種類別端数処理"
                    End Select
                ' Both spellings of this category take the plain "端数処理" path.
                Case "週休２日補正端数処理", "週休２日の補正端数処理"
                    '2017/02/06
                    str設定名称 = "端数処理"
                Case Else
                    str設定名称 = HasuSettei.端数処理項目名
            End Select
            Select Case str設定名称
                Case "端数処理", "小数端数処理", "ユニット経費端数処理", "被集計率計算端数処理", "基礎単価・損料単価 明細単価端数処理"
                    ' The row being processed is recorded here, before any formula is resolved or
                    ' applied.
                    _current端数処理中計算設定明細 = HasuSettei
                    If str設定名称 = "小数端数処理" Then
                        ' For 小数端数処理, HasuKeisan receives the whole settings collection and loads
                        ' the 諸雑費有効桁 value for this row's 名称_ID before it calculates anything.
                        hasuCal.lstRow_KeisanSettei_Meisai = _KeisanSettei_MeisaiCollection
                        hasuCal.Get諸雑費有効桁(HasuSettei.名称_ID)
                    End If
                    ' Only rows with 分類１ "内訳表" whose 名称 contains "明細_金額_端数処理" go to the
                    ' conditional helper. That helper raises its own errors, and its result is
                    ' returned as is.
                    If HasuSettei.分類１ IsNot Nothing AndAlso HasuSettei.分類１ = "内訳表" AndAlso HasuSettei.名称.Contains("明細_金額_端数処理") Then
                        If _vm明細種類別端数処理 Is Nothing Then
                            _vm明細種類別端数処理 = New Kihon_ViewModel_明細種類別端数処理
                        End If
                        Return Get端数処理計算_条件付端数処理(originalValue, CalValue, HasuSettei, _vm明細種類別端数処理, hasuCal)
                    Else
                        ' "計算式" means the real formula is in 条件式. The view model resolves it
                        ' against originalValue before rounding.
                        If HasuSettei.設定値 = "計算式" Then
                            If _vm明細種類別端数処理 Is Nothing Then
                                _vm明細種類別端数処理 = New Kihon_ViewModel_明細種類別端数処理
                            End If
                            str計算式 = _vm明細種類別端数処理.Get端数処理For処理数値(HasuSettei.条件式, originalValue)
                            blnResult = hasuCal.端数処理計算(originalValue, str計算式, マイナス金額端数処理, CalValue, ErrMessage)
                        ElseIf _dic特殊端数処理 IsNot Nothing AndAlso (_dic特殊端数処理.ContainsKey(HasuSettei.設定値)) Then
                            str計算式 = _dic特殊端数処理(HasuSettei.設定値)
                            If str計算式.EndsWith("小数切り捨て") Then str計算式 = StrConv(str計算式.Substring(0, str計算式.Length - "小数切り捨て".Length), VbStrConv.Wide)
                            blnResult = hasuCal.端数処理計算(originalValue, str計算式, マイナス金額端数処理, CalValue, ErrMessage)
                            '2024/07/09　⑩基礎単価端数処理のリストに⑫小数第1位切り捨てを追加　
                            '2024/06/28 ⑩基礎単価端数処理と⑫小数第1位切り捨てを有効化にする（切り捨て計算➡小数第1位切り捨て計算に変更）
                            '2024/07/17　⑭小数第2位切り捨てを追加
                            If blnResult = True Then
                                ' A second pass applies "小数第１位切り捨て" to the first result, reusing
                                ' CalValue as input and output. It runs only if the first pass
                                ' succeeded.
                                blnResult = hasuCal.端数処理計算(CalValue, "小数第１位切り捨て", マイナス金額端数処理, CalValue, ErrMessage)
                            End If

                        ElseIf _dic特殊端数処理 IsNot Nothing AndAlso (_dic特殊端数処理.ContainsValue(HasuSettei.設定値)) Then
                            ' Here 設定値 is itself one of the dictionary's formulas, so it gets the
                            ' same suffix stripping and the same second pass.
                            str計算式 = HasuSettei.設定値
                            If str計算式.EndsWith("小数切り捨て") Then str計算式 = StrConv(str計算式.Substring(0, str計算式.Length - "小数切り捨て".Length), VbStrConv.Wide)
                            blnResult = hasuCal.端数処理計算(originalValue, str計算式, マイナス金額端数処理, CalValue, ErrMessage)
                            If blnResult = True Then
                                blnResult = hasuCal.端数処理計算(CalValue, "小数第１位切り捨て", マイナス金額端数処理, CalValue, ErrMessage)
                            End If

                        Else
                            ' Any other 設定値 is used directly as the formula text.
                            blnResult = hasuCal.端数処理計算(originalValue, HasuSettei.設定値, マイナス金額端数処理, CalValue, ErrMessage)
                        End If
                        ' A False result with no message is returned as "not rounded" instead of
                        ' being thrown.
                        If Not blnResult AndAlso ErrMessage IsNot Nothing Then Throw New ApplicationException("端数処理計算エラー" & vbNewLine & ErrMessage)
                        Return blnResult
                    End If
                Case "基礎単価・損料単価一括", "基礎単価 材料費", "基礎単価 労務費", "基礎単価 経費", "基礎単価 損料単価", "基礎単価 市場単価", "基礎単価 実行単価", '2024/05/01
                    "損料単価", "補正単価（単価計算式）", "補正単価（賃料）",
                    "資材単価端数処理" '2025/03/25資材単価を追加
                    ' Unit-price settings skip every lookup and round with 設定値 as the formula.
                    blnResult = hasuCal.端数処理計算(originalValue, HasuSettei.設定値, マイナス金額端数処理, CalValue, ErrMessage)
                    If Not blnResult AndAlso ErrMessage IsNot Nothing Then Throw New ApplicationException("端数処理計算エラー" & vbNewLine & ErrMessage)
                    Return blnResult
                ' ToString("F") gives the enum member's name. These digit-description branches
                ' return False and never assign CalValue, so the caller's value stays as it was.
                Case 端数処理設定項目名.小数点位置.ToString("F")
                    fn端数処理設定項目名 = HasuSettei.設定値
                    If fn端数処理設定項目名 IsNot Nothing Then
                        If fn端数処理設定項目名.StartsWith("※") Then
                            fn端数処理設定項目名 = fn端数処理設定項目名.Substring(1)
                        ElseIf fn端数処理設定項目名.EndsWith("※") Then
                            fn端数処理設定項目名 = fn端数処理設定項目名.TrimEnd("※"c)
                        End If
                    End If
                    Return False
                ' The enum name and the literal "有効桁数" both land here.
                Case 端数処理設定項目名.有効桁数.ToString("F"), "有効桁数"
                    If Integer.TryParse(HasuSettei.設定値, ShousuIppan) = False Then ShousuIppan = -1
                    Return False
                Case "諸雑費有効桁", 端数処理設定項目名.一般有効桁数.ToString("F"), "端数処理強制"
                    Return False
                Case "明細種類別端数処理"
                    Dim strSetting As String = HasuSettei.設定値
                    If _vm明細種類別端数処理 Is Nothing Then
                        _vm明細種類別端数処理 = New Kihon_ViewModel_明細種類別端数処理
                    End If
                    _current端数処理中計算設定明細 = HasuSettei
                    ' "計算式" resolves 条件式. "端数処理しない" or an empty value leaves the number unchanged.
                    ' Any other value is looked up as an alias: an empty alias result means 設定値 is
                    ' the formula, otherwise the alias is resolved against originalValue.
                    Select Case HasuSettei.設定値
                        Case "計算式"
                            strSetting = HasuSettei.条件式
                            str計算式 = _vm明細種類別端数処理.Get端数処理For処理数値(strSetting, originalValue)
                            blnResult = hasuCal.端数処理計算(originalValue, str計算式, マイナス金額端数処理, CalValue, ErrMessage)
                        Case "端数処理しない", ""
                            ' This returns True even though the value is unchanged, unlike a
                            ' missing row, which returns False.
                            blnResult = True
                            CalValue = originalValue
                        Case Else
                            strSetting = _vm明細種類別端数処理.Getエイリアス関数計算式(HasuSettei.設定値)
                            If strSetting = "" Then
                                str計算式 = HasuSettei.設定値
                            Else
                                str計算式 = _vm明細種類別端数処理.Get端数処理For処理数値(strSetting, originalValue)
                            End If

                            '2016/07/13
                            blnResult = hasuCal.端数処理計算(originalValue, str計算式, マイナス金額端数処理, CalValue, ErrMessage)
                    End Select
                    If Not blnResult AndAlso ErrMessage IsNot Nothing Then Throw New ApplicationException("端数処理計算エラー" & vbNewLine & ErrMessage)
                    Return blnResult

                ' This has the same shape as the 明細種類別端数処理 case but uses the 小数 view model. Its
                ' Else part tries the special dictionary by key, then by value, both with the
                ' second truncation pass, before it falls back to the alias lookup.
                Case "明細種類別小数端数処理"
                    '2023/07/24
                    Dim strSetting As String = HasuSettei.設定値
                    If _vm明細種類別小数端数処理 Is Nothing Then
                        _vm明細種類別小数端数処理 = New Kihon_ViewModel_明細種類別小数端数処理
                    End If
                    _current端数処理中計算設定明細 = HasuSettei
                    Select Case HasuSettei.設定値
                        Case "計算式"
                            strSetting = HasuSettei.条件式
                            str計算式 = _vm明細種類別小数端数処理.Get端数処理For処理数値(strSetting, originalValue)
                            blnResult = hasuCal.端数処理計算(originalValue, str計算式, マイナス金額端数処理, CalValue, ErrMessage)
                        Case "端数処理しない", ""
                            blnResult = True
                            CalValue = originalValue
                        Case Else
                            ' Every 設定値 that reaches this point is written to the log at Error
                            ' level, when a log exists, before it is resolved.
                            If myFilelog IsNot Nothing Then myFilelog.Append("[Get端数処理計算]設定値=" + HasuSettei.設定値, EventLogEntryType.Error, 0)
                            If _dic特殊端数処理 IsNot Nothing AndAlso (_dic特殊端数処理.ContainsKey(HasuSettei.設定値)) Then
                                str計算式 = _dic特殊端数処理(HasuSettei.設定値)
                                If str計算式.EndsWith("小数切り捨て") Then str計算式 = StrConv(str計算式.Substring(0, str計算式.Length - "小数切り捨て".Length), VbStrConv.Wide)
                                blnResult = hasuCal.端数処理計算(originalValue, str計算式, マイナス金額端数処理, CalValue, ErrMessage)
                                If blnResult = True Then
                                    blnResult = hasuCal.端数処理計算(CalValue, "小数第１位切り捨て", マイナス金額端数処理, CalValue, ErrMessage)
                                End If

                            ElseIf _dic特殊端数処理 IsNot Nothing AndAlso (_dic特殊端数処理.ContainsValue(HasuSettei.設定値)) Then
                                str計算式 = HasuSettei.設定値
                                If str計算式.EndsWith("小数切り捨て") Then str計算式 = StrConv(str計算式.Substring(0, str計算式.Length - "小数切り捨て".Length), VbStrConv.Wide)
                                blnResult = hasuCal.端数処理計算(originalValue, str計算式, マイナス金額端数処理, CalValue, ErrMessage)
                                If blnResult = True Then
                                    blnResult = hasuCal.端数処理計算(CalValue, "小数第１位切り捨て", マイナス金額端数処理, CalValue, ErrMessage)
                                End If
                            Else
                                strSetting = _vm明細種類別小数端数処理.Getエイリアス関数計算式(HasuSettei.設定値)
                                If strSetting = "" Then
                                    str計算式 = HasuSettei.設定値
                                Else
                                    str計算式 = _vm明細種類別小数端数処理.Get端数処理For処理数値(strSetting, originalValue)
                                End If
                                blnResult = hasuCal.端数処理計算(originalValue, str計算式, マイナス金額端数処理, CalValue, ErrMessage)
                            End If

                    End Select
                    If Not blnResult AndAlso ErrMessage IsNot Nothing Then Throw New ApplicationException("端数処理計算エラー" & vbNewLine & ErrMessage)
                    Return blnResult

                Case Else
                    ' An unrecognised setting name returns False without touching CalValue.
                    Return False
            End Select
        Catch
            Throw
        End Try
    End Function

    ' 条件を判断して端数処理を行う

    Private Function Get端数処理計算_条件付端数処理(originalValue As Decimal, ByRef CalValue As Decimal, ByVal HasuSettei As Row_KeisanSettei_Meisai, 特殊端数処理 As Kihon_ViewModel_明細種類別端数処理, hasuCal As HasuKeisan)
        Dim ErrMessage As String
        Dim str端数処理対象数値 As String
        Dim blnResult As Boolean
        Try
            ' This follows the 明細種類別端数処理 branch but uses the view model and HasuKeisan passed in
            ' by the caller. It never checks the special-rounding dictionary.
            Select Case HasuSettei.設定値
                Case "計算式"
                    Dim str条件 = HasuSettei.条件式
                    str端数処理対象数値 = 特殊端数処理.Get端数処理For処理数値(str条件, originalValue)
                    blnResult = hasuCal.端数処理計算(originalValue, str端数処理対象数値, マイナス金額端数処理, CalValue, ErrMessage)

                Case "端数処理しない", ""
                    blnResult = True
                    CalValue = originalValue
                Case Else
                    Dim str条件 = 特殊端数処理.Getエイリアス関数計算式(HasuSettei.設定値)
                    If str条件 = "" Then
                        str端数処理対象数値 = HasuSettei.設定値
                    Else
                        str端数処理対象数値 = 特殊端数処理.Get端数処理For処理数値(str条件, originalValue)
                    End If
                    blnResult = hasuCal.端数処理計算(originalValue, str端数処理対象数値, マイナス金額端数処理, CalValue, ErrMessage)

            End Select
            ' As in the caller, only a failed calculation that also set a message becomes an
            ' exception.
            If Not blnResult AndAlso ErrMessage IsNot Nothing Then
                Throw New ApplicationException("端数処理計算エラー" & vbNewLine & ErrMessage)
            End If
        Catch
            Throw
        End Try
        ' The function is declared without a return type, so this Boolean goes back as Object, and
        ' the caller converts it when it returns it.
        Return blnResult
    End Function

    ''' <summary>
    ''' A read-only view never reports changes. Otherwise either flag counts, and the row-edit flag
    ''' is set by the item handler below.
    ''' </summary>
    Public ReadOnly Property IsChanged計算設定 As Boolean
        Get
            If IsReadOnly Then
                Return False
            ElseIf _計算設定DataUpdate OrElse _ChangedKeisanSetteiMeisai Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private Sub _KeisanSettei_MeisaiCollection_ItemPropertyChanged(sender As Object, args As ItemPropertyChangedEventArgs) Handles _KeisanSettei_MeisaiCollection.ItemPropertyChanged
        Dim dr As H2Classes.Model.Row_KeisanSettei_Meisai = TryCast(args.Item, H2Classes.Model.Row_KeisanSettei_Meisai)
        If dr IsNot Nothing Then
            Select Case dr.名称_ID
                Case "マイナス金額端数処理"
                    ' A -1 result from Get設定値ToInteger is stored as mode 1, and any other integer
                    ' is stored as it is; for example, "2" gives 2.
                    If dr.Get設定値ToInteger() = -1 Then
                        _マイナス金額端数処理 = 1
                    Else
                        _マイナス金額端数処理 = dr.Get設定値ToInteger()
                    End If
                    ' Both computed properties are raised because the negative-amount mode is
                    ' passed to every rounding call, while the unit-price rows below affect only
                    ' 基礎単価端数処理後数値.
                    OnPropertyChanged("端数処理後数値")
                    OnPropertyChanged("基礎単価端数処理後数値")
                Case "基礎単価端数処理_材料費", "基礎単価端数処理_労務費", "基礎単価端数処理_経費", "基礎単価端数処理_損料単価", "基礎単価端数処理_市場単価", "基礎単価端数処理_実行単価", "損料単価端数処理", '2024/05/08
                    "基礎単価、損料単価 明細_単価_端数処理", "補正単価端数処理", "補正単価端数処理_賃料"
                    OnPropertyChanged("基礎単価端数処理後数値")
            End Select
            ' An edit to 設定値 on any row marks the settings as changed, whatever its 名称_ID.
            If args.PropertyName = "設定値" Then
                _ChangedKeisanSetteiMeisai = True
            End If
        End If

    End Sub


    Property 明細種類リスト As String
        Get
            Return _明細種類リスト
        End Get
        Set(value As String)
            ' Assigning the list re-parses it at once into the rename dictionary.
            _明細種類リスト = value
            Get明細種別名称(value)
        End Set
    End Property
    ''' <summary>
    ''' Parses comma-separated "n:name" pairs for n = 1 to 7 into the seven keys of strName. For
    ''' example, "1:本工事,3:費目" gives 工事→本工事 and 科目→費目, and the other five keys get "".
    ''' </summary>
    Private Function Get明細種別名称(str設定 As String) As Boolean
        Dim strSplit() As String
        Dim fn置換え詞 As String

        Try
            ' A Nothing list returns False and leaves the dictionary as it was.
            If str設定 Is Nothing Then Return False
            strSplit = Split(str設定, ",")
            Dim strName() As String = {"工事", "種目", "科目", "中科目", "細目", "別紙明細", "単価表"}
            ' The dictionary is created once, and its entries are overwritten instead of cleared,
            ' so all seven keys exist after a full parse.
            If _dic明細種類名称置換 Is Nothing Then _dic明細種類名称置換 = New Dictionary(Of String, String)
            For i As Integer = 1 To 7
                If str設定.Contains(CStr(i) + ":") Then
                    ' The whole-string Contains test can match inside "11:", and an element with a
                    ' leading space fails StartsWith. Both cases leave fn置換え詞 Nothing, which
                    ' becomes "".
                    fn置換え詞 = strSplit.Where(Function(s) s.StartsWith(i.ToString + ":")).FirstOrDefault

                    If fn置換え詞 Is Nothing Then
                        fn置換え詞 = ""
                    Else
                        fn置換え詞 = fn置換え詞.Substring(fn置換え詞.IndexOf(":") + 1)
                    End If


                Else
                    fn置換え詞 = ""
                End If
                If _dic明細種類名称置換.ContainsKey(strName(i - 1)) Then
                    _dic明細種類名称置換(strName(i - 1)) = fn置換え詞
                Else
                    _dic明細種類名称置換.Add(strName(i - 1), fn置換え詞)
                End If

            Next
        Catch ex As Exception
            ' On an exception the error is logged and False is returned, and keys already written
            ' keep their new values.
            myFilelog.Append(ex.Message, EventLogEntryType.Error, 27974)
            Return False
        Finally
            fn置換え詞 = Nothing
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when a non-blank replacement exists. str置換え名称 is "" when there is no
    ''' dictionary or key, but it may hold whitespace when the result is False.
    ''' </summary>
    Function Get明細種類置換え名称(str明細種類名 As String, ByRef str置換え名称 As String) As Boolean
        str置換え名称 = ""
        If _dic明細種類名称置換 Is Nothing Then Return False
        If _dic明細種類名称置換.ContainsKey(str明細種類名) Then
            str置換え名称 = _dic明細種類名称置換(str明細種類名)
            Return Not String.IsNullOrWhiteSpace(str置換え名称)
        End If
        Return False
    End Function
    '2018/11/27
    ReadOnly Property 明細種類名称置換 As Dictionary(Of String, String)
        Get
            Return _dic明細種類名称置換
        End Get
    End Property
    Private Sub _Settei明細種別名称_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Settei明細種別名称.PropertyChanged
        ' Any property change re-parses the current 明細種類リスト, whichever property changed.
        Get明細種別名称(明細種類リスト)
    End Sub

    ''' <summary>
    ''' "明細プロパティ" and unknown names return Nothing. If an exception occurs it is logged, and the
    ''' function ends without a Return, so it yields Nothing.
    ''' </summary>
    Private Function Get種類別ViewModel施工パッケージ設定(Syurui As String) As H2Classes.ViewModel.ViewModel_施工パッケージ設定
        Try
            '2021/09/01　名称で参照渡しで複数オブジェクト取得可能
            '戻り値が参照になってしまう。
            Select Case Syurui
                Case "印刷等出力機能設定"
                    Return ViewModel_印刷等出力機能設定
                Case "基礎単価機能設定"
                    Return ViewModel_基礎単価機能設定 '20231009
                Case "検索機能設定"
                    Return ViewModel_基礎単価検索機能設定
                Case "経費機能設定"
                    Return ViewModel_経費機能設定

                Case "施工パッケージ設定"
                    Return ViewModel_施工P設定
                Case "自動計上設定"
                    Return ViewModel_自動計上設定
                Case "積み上げ条件自動設定"
                    Return ViewModel_積み上げ設定
                Case "設計書比較設定"
                    Return ViewModel_設計書比較設定
                Case "設計書明細自動判定設定"
                    Return ViewModel_設計書明細自動判定設定
                Case "単価表機能設定"
                    Return ViewModel_単価表機能設定
                Case "直工機能設定"
                    Return ViewModel_直工機能設定
                Case "明細プロパティ"
                    Return Nothing
                Case "基本入力設定"
                    Return ViewModel_基本入力設定
                Case "自動読込設定"
                    Return ViewModel_自動読込設定
                Case "テーブルパラメータ"
                    Return ViewModel_テーブルパラメータ
                Case "システム"
                    Return ViewModel_システム
                Case Else
                    Return Nothing
            End Select
        Catch ex As Exception
            If myFilelog IsNot Nothing Then myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
        End Try

    End Function

End Class

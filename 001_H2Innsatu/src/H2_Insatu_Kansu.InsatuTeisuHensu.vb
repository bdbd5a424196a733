' Report-printing helpers for H2_Insatu_Kansu that read print constants and per-page variables
' from the shared _dic定数 dictionary, evaluate simple expense formulas, and decide whether a detail
' row belongs to a section. _dic定数 holds plain values under fixed keys (frame, page numbers,
' 積算枠1/2) and, under names such as "経費計算変数_N", nested lookups of expense variables that the
' formula evaluator reads. 経費_値の取得 picks that nested lookup from the current frame and 積算枠
' setting, splits the formula into names and operators, and folds each term into a running total
' through 経費_値の取得_計算. Most methods catch exceptions, write the message to myEventlog and myFilelog
' as a warning, and report failure through a Boolean result instead of rethrowing.
Option Explicit On
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Linq
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common


Partial Public Class H2_Insatu_Kansu
    Implements IDisposable

#Region "メンバー"
#End Region

#Region "【イベント】日誌"

#End Region

#Region "帳票定数の処理"

#End Region

#Region "帳票変数の処理"


    ''' <summary>
    ''' Looks up the page value of both rows for the same 区分 with get資料ページ and lets 基準枠による分岐_文字
    ''' choose between them. If anything throws, strAtai falls back to the caller's strValue, so the
    ''' field still prints something, and the result is False.
    ''' </summary>
    Private Function 明細資料ページ_枠(ByVal strKubun As String, ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        Dim rec_資料1 As New Row_U000_U040
        Try

            Dim str資料ページ As String = ""
            get資料ページ(rec, strKubun, str資料ページ)

            Dim str資料ページ1 As String = ""
            get資料ページ(rec_2, strKubun, str資料ページ1)
            strAtai = 基準枠による分岐_文字(str資料ページ, str資料ページ1)

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 計算式の取り消し処理
    ''' </summary>
    Friend Function 取り消し(ByVal str処理対象文字 As String) As String
        ' Runs the text through five 取り消し calls, each with its own start and end marker pair. Each
        ' call works on the result of the one before, so changing their order can change the
        ' output.
        Dim [cstr] As SkStringMath.SkStringData = New SkStringMath.SkStringData

        Dim strPuraiceth印刷 As String = str処理対象文字
        strPuraiceth印刷 = [cstr].取り消し(strPuraiceth印刷, "補正係数", "_")

        strPuraiceth印刷 = [cstr].取り消し(strPuraiceth印刷, "「", "」")
        strPuraiceth印刷 = [cstr].取り消し(strPuraiceth印刷, "｢", "｣")
        strPuraiceth印刷 = [cstr].取り消し(strPuraiceth印刷, "補正なし", "_")

        strPuraiceth印刷 = [cstr].取り消し(strPuraiceth印刷, "\", ";") 'NO3609 ファイル名に\が入らない現象に対応


        Return strPuraiceth印刷


    End Function

    ''' <summary>
    ''' Whether or not the key is registered, the result is a message string, never the registered
    ''' value. The four functions that follow behave the same way for their own keys.
    ''' </summary>
    Public Function 印刷定数_出力会社名() As String
        If Not _dic定数.ContainsKey("出力会社名") Then Return "「出力会社名」がシステムに登録されていません"

        Return "この項目計算式は使用できません"
    End Function

    Public Function 印刷定数_出力住所() As String
        If Not _dic定数.ContainsKey("出力住所") Then Return "「出力住所」がシステムに登録されていません"

        Return "この項目計算式は使用できません"

    End Function

    Public Function 印刷定数_出力氏名() As String
        If Not _dic定数.ContainsKey("出力氏名") Then Return "「出力氏名」がシステムに登録されていません"

        Return "この項目計算式は使用できません"

    End Function

    Public Function 印刷定数_出力電話() As String
        If Not _dic定数.ContainsKey("出力電話") Then Return "「出力電話」がシステムに登録されていません"

        Return "この項目計算式は使用できません"

    End Function

    Public Function 印刷定数_出力ファックス() As String
        If Not _dic定数.ContainsKey("出力ファックス") Then Return "「出力ファックス」がシステムに登録されていません"

        Return "この項目計算式は使用できません"

    End Function

    Public Function 印刷定数_PageTop() As String
        If Not _dic定数.ContainsKey("ページトップ") Then Return "「ページトップ」がシステムに登録されていません"

        Return _dic定数.Item("ページトップ")
    End Function

    ''' <summary>
    ''' Returns 0 when the key is missing. Otherwise the stored value is converted implicitly to
    ''' Integer.
    ''' </summary>
    Public Function 印刷定数_基準枠() As Integer
        If Not _dic定数.ContainsKey("基準枠") Then Return 0

        Return _dic定数.Item("基準枠")
    End Function

    ''' <summary>
    ''' The stored frame number is shifted up by one so that 0 can mean "not set". For example, a
    ''' stored "0" gives 1 and a stored "2" gives 3. Missing or non-numeric values give 0, and
    ''' 経費_値の取得 subtracts the 1 again to build its lookup name.
    ''' </summary>
    Public Function 印刷定数_枠１積算() As Integer
        If Not _dic定数.ContainsKey("積算枠1") Then Return 0

        If IsNumeric(_dic定数.Item("積算枠1")) = False Then Return 0

        Return CInt(_dic定数.Item("積算枠1")) + 1
    End Function

    Public Function 印刷定数_枠２積算() As Integer
        If Not _dic定数.ContainsKey("積算枠2") Then Return 0
        If IsNumeric(_dic定数.Item("積算枠2")) = False Then Return 0

        Return CInt(_dic定数.Item("積算枠2")) + 1
    End Function

    Public Function 印刷定数_親契約保証費1() As Decimal
        System.Windows.MessageBox.Show("使用できません")
        If Not _dic定数.ContainsKey("親契約保証費1") Then Return 0
        Return _dic定数.Item("親契約保証費1")
    End Function

    Public Function 印刷定数_親工事合計1() As Decimal
        System.Windows.MessageBox.Show("使用できません")
        If Not _dic定数.ContainsKey("親工事合計1") Then Return 0
        Return _dic定数.Item("親工事合計1")
    End Function

    Public Function 印刷定数_親工事価格1() As Decimal
        System.Windows.MessageBox.Show("使用できません")
        If Not _dic定数.ContainsKey("親工事価格1") Then Return 0
        Return _dic定数.Item("親工事価格1")
    End Function

    ''' <summary>
    ''' Returns False only when the 積算 number is not 0, the constant 定数_積算N支給品費 equals "支給品費", and
    ''' the row's ';'-separated 集計区分 contains one of the six supplied-goods categories below. For
    ''' example, "労務費;支給管材費" gives False. str積算No must be numeric, because CInt has no guard here.
    ''' </summary>
    Private Function 支給品費の判定(ByVal rec As Row_U000_U040, ByVal str積算No As String) As Boolean
        If CInt(str積算No) = 0 Then Return True

        Dim intSeksnNo As Integer = CType(str積算No, Integer)
        If _dic定数.ContainsKey("定数_積算" & intSeksnNo & "支給品費") Then
            If CStr(_dic定数.Item("定数_積算" & intSeksnNo & "支給品費")) = "支給品費" Then

                '文字列を配列に格納
                Dim strArray() As String
                If Not String.IsNullOrEmpty(rec.U040_A040_明細ユーザー集計区分) Then
                    strArray = rec.U040_A040_明細ユーザー集計区分.Split(";")
                    '文字列配列の要素に「支給品費」があれば
                    If Array.IndexOf(strArray, "支給品費") > -1 Then Return False
                    '文字列配列の要素に「支給管材費」があれば
                    If Array.IndexOf(strArray, "支給管材費") > -1 Then Return False
                    '文字列配列の要素に「支給特殊製品費」があれば
                    If Array.IndexOf(strArray, "支給特殊製品費") > -1 Then Return False
                    '文字列配列の要素に「支給機器単体品・製作品」があれば
                    If Array.IndexOf(strArray, "支給機器単体品・製作品") > -1 Then Return False
                    '文字列配列の要素に「管・弁・機械類支給品」があれば
                    If Array.IndexOf(strArray, "管・弁・機械類支給品") > -1 Then Return False
                    '文字列配列の要素に「支給桁等購入費」があれば
                    If Array.IndexOf(strArray, "支給桁等購入費") > -1 Then Return False
                End If
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Unlike the 印刷定数 functions, these readers do not check ContainsKey, so the key must already
    ''' be set in _dic定数 before they are called.
    ''' </summary>
    Public Function 印刷変数_枠() As Integer
        Return _dic定数.Item("枠")
    End Function

    Public Function 印刷変数_page() As Integer
        Return _dic定数.Item("ページ番号")


    End Function

    Public Function 印刷変数_Hpage() As Integer
        Return _dic定数.Item("表内ページ番号")


    End Function
    Public Function 印刷変数_工事内ページ() As Integer
        Return _dic定数.Item("工事内ページ番号")


    End Function

    Public Function 印刷変数_階層の深さ() As Integer
        Return _階層の深さ


    End Function

    Public Function 印刷変数_H_Line() As Integer
        Return _dic定数.Item("表内行番号")


    End Function

    Public Function 印刷変数_設計番号() As Integer
        Return _dic定数.Item("設計番号")
    End Function

    ''' <summary>
    ''' The tests run in this order and the first match wins. "直工積上" or "直工ルート" gives 1, "経費積上"
    ''' gives 2, "経費明細" or "経費ルート" gives 3, and anything else gives -1.
    ''' </summary>
    Public Function 印刷変数_明細種別() As Integer
        If _明細種別.Contains("直工積上") Or _明細種別.Contains("直工ルート") Then Return 1
        If _明細種別.Contains("経費積上") Then Return 2
        If _明細種別.Contains("経費明細") Or _明細種別.Contains("経費ルート") Then Return 3

        Return -1
    End Function

#Region "＜経費＞"

    Public Function 経費_値の取得(ByRef strAtai As String, ByVal strValue As String,
                              ByVal lst As List(Of Row_U000_U040), ByVal lst_2 As List(Of Row_U000_U040),
                                  ByVal recTemplateKomokuProperty As TemplateKomokuProperty,
                              ByVal intSekeisyoNo As Integer) As Boolean
        System.Windows.MessageBox.Show("修正して使う　変更設計書の合算で必要になる")
        Try

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Frame 1 uses 積算枠1 and any other frame uses 積算枠2. A 0 from those functions (key not set)
    ''' yields an empty result that still counts as success. Otherwise the shift is undone to form
    ''' the name: 積算枠1 = "2" gives 3, and 3 - 1 gives "経費計算変数_2".
    ''' </summary>
    Public Function 経費_値の取得(ByRef strAtai As String, ByVal strValue As String, ByVal strKata As String) As Boolean
        Try
            Dim strdata() As String = Split(StrConv(strValue, VbStrConv.Narrow), "+")
            Dim dec初期値 As Decimal = 0
            Dim dec合計 As Decimal = 0
            Dim strDicMei As String

            If Me.印刷変数_枠 = 1 Then
                If CStr(Me.印刷定数_枠１積算) = 0 Then
                    strAtai = ""
                    Return True
                End If
                strDicMei = "経費計算変数_" & Trim((Me.印刷定数_枠１積算 - 1))

            Else
                If CStr(Me.印刷定数_枠２積算) = 0 Then
                    strAtai = ""
                    Return True
                End If
                strDicMei = "経費計算変数_" & Trim((Me.印刷定数_枠２積算 - 1))

            End If

            ' A value wrapped at both ends in an ASCII or full-width apostrophe is a literal:
            ' "'abc'" prints as abc without any lookup. An empty strValue throws here and ends in
            ' the Catch, which returns False.
            If (strValue.Substring(0, 1) = "'" Or strValue.Substring(0, 1) = "’") And
                (strValue.Substring(strValue.Length - 1) = "'" Or strValue.Substring(strValue.Length - 1) = "’") Then
                strAtai = strValue.Substring(1, strValue.Length - 2)
            Else

                Dim strFugo_Old As String = ""
                Dim strFugo As String = ""
                Dim strHensumei As String = ""

                ' The formula is evaluated strictly left to right with no operator precedence.
                ' When an operator is reached, the name collected so far is combined using the
                ' previous operator. For example, with A=100, B=20, C=2, "A+B*C" gives 100, then
                ' 120, then 240. A formula containing "ｲﾒｰｼﾞｱｯﾌﾟ" is read as one name, because its
                ' half-width "ｰ" would otherwise be split off as a minus sign.
                For i As Integer = 0 To strValue.Length - 1
                    If Not strValue.Contains("ｲﾒｰｼﾞｱｯﾌﾟ") AndAlso "+-ｰ*/".Contains(strValue.Substring(i, 1)) Then
                        strFugo = strValue.Substring(i, 1)
                        If Me.経費_値の取得_計算(dec初期値, dec合計, strDicMei, strHensumei, strFugo, strFugo_Old) = False Then
                            Return False
                        End If
                        strFugo_Old = strFugo
                        strHensumei = ""
                    Else
                        strHensumei = strHensumei & strValue.Substring(i, 1)
                    End If
                Next
                ' The last name has no operator after it, so it is combined here after the loop,
                ' using the operator before it.
                If Me.経費_値の取得_計算(dec初期値, dec合計, strDicMei, strHensumei, "", strFugo_Old) = False Then
                    Return False
                End If
                strAtai = dec合計.ToString
            End If


            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' decValue receives the looked-up term and decValueAll is the running total. An empty
    ''' strFugo_Old marks the first term, which replaces the total instead of combining with it. A
    ''' missing variable returns False, and the message box appears only once "経費計算" is "完了". A
    ''' missing lookup name always shows a message. Division by a zero term throws and ends in the
    ''' Catch, which returns False.
    ''' </summary>
    Public Function 経費_値の取得_計算(ByRef decValue As Decimal, ByRef decValueAll As Decimal, ByVal strDicMei As String, ByRef strHensumei As String, ByRef strFugo As String, ByRef strFugo_Old As String) As Boolean
        Try
            strDicMei = strDicMei.Trim
            strHensumei = strHensumei.Trim
            If _dic定数 IsNot Nothing AndAlso _dic定数.ContainsKey(strDicMei) Then
                If _dic定数.Item(strDicMei).ContainsKey(strHensumei) Then
                    decValue = _dic定数.Item(strDicMei)(strHensumei)
                Else
                    If _dic定数.ContainsKey("経費計算") Then
                        If _dic定数.Item("経費計算") = "完了" Then System.Windows.MessageBox.Show("データが不正です。経費項目⇒" & strHensumei)
                    End If

                    Return False
                End If
            Else
                System.Windows.MessageBox.Show("データが不正です。 [" & strDicMei & "] が登録されていません。")
                Return False

            End If
            If strFugo_Old <> "" Then
                Select Case strFugo_Old
                    Case "+"
                        decValueAll = decValueAll + decValue
                    Case "-", "ｰ"
                        decValueAll = decValueAll - decValue
                    Case "*"
                        decValueAll = decValueAll * decValue
                    Case "/"
                        decValueAll = decValueAll / decValue
                    Case Else
                        System.Windows.MessageBox.Show("計算符号が不正です。⇒" & strFugo_Old)
                End Select
            Else
                decValueAll = decValue

            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Wraps the string-result overload for callers that need a number. The Decimal is passed to
    ''' the ByRef String parameter, so VB converts it on the way in and out. Any failed path reaches
    ''' End Function without a Return, which gives the caller 0.
    ''' </summary>
    Public Function 経費_値の取得(ByVal strValue As String) As Decimal
        Dim decイチオシ As Decimal
        Try


            If 経費_値の取得(decイチオシ, strValue, "") = True Then
                Dim decHENKAN As Decimal
                If Decimal.TryParse(decイチオシ, decHENKAN) Then
                    Return decHENKAN

                End If
            End If
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Maps the row's one-letter 区分 to a table name and tests whether 対象表 contains that name as a
    ''' substring. For example, 区分 "B" matches 対象表 "内訳表,標準単価表". A blank or Nothing 区分 returns False.
    ''' An unknown letter throws, is logged as a warning, and also returns False.
    ''' </summary>
    Public Function セクション出力条件_対象表(ByVal 対象表 As String, ByVal rec As Row_U000_U040) As Boolean
        Try

            Dim dic対象表変換 As New Dictionary(Of String, String)
            dic対象表変換.Add("A", "内訳表")
            dic対象表変換.Add("B", "標準単価表")
            dic対象表変換.Add("C", "特別単価表")
            dic対象表変換.Add("D", "標準基礎単価")
            dic対象表変換.Add("E", "特殊基礎単価")
            dic対象表変換.Add("H", "損料単価")
            dic対象表変換.Add("I", "特殊損料単価")
            dic対象表変換.Add("J", "機械運転単価表")
            dic対象表変換.Add("W", "メモ行")


            If Trim(rec.U040_A006_区分) = "" Then
                Return False
            End If
            If Not dic対象表変換.ContainsKey(rec.U040_A006_区分) Then
                Throw New Exception("想定外の区分です⇒" & rec.U040_A006_区分)
            End If


            If 対象表.Contains(dic対象表変換.Item(rec.U040_A006_区分)) Then
                Return True
            End If
            Return False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#End Region


End Class

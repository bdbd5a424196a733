' Helpers in this partial class that read and test numbers and condition values held as text.
' HanteiSutiFutogo evaluates one comparison such as "10>=5". GetSutiFromString pulls a number out
' of an input by matching it against a template in which "#" marks the number, and ToSutiPattern
' turns the template text around that mark into regex. 諸雑費条件判定 maps a view-model check to a label,
' and 条件値の先頭の番号を除く strips a leading number and colon from expense conditions for two specific 発注者
' values. Each method catches its own exceptions and falls back to False, an empty string or the
' unchanged input instead of throwing.
Option Strict On
Option Explicit On
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports H2Classes.ViewModel
Imports System.Text.RegularExpressions

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable

    ''' <summary>
    ''' 条件式がふたつの場合の判定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function HanteiSutiFutogo(ByVal strShiki As String) As Boolean
        ' The result stays False unless both sides parse and the operator is one of the Select
        ' cases; an exception also gives False.
        Dim result As Boolean = False
        Try
            ' 判定に必要な情報が欠けている場合は、何もしない.
            If String.IsNullOrWhiteSpace(strShiki) Then Return False

            ' Three characters is the shortest possible expression, one digit on each side of a
            ' one-character operator, e.g. "1<2".
            If strShiki.Trim.Length < 3 Then Return False

            ' Full-width =, < and > become ASCII so one pattern covers both forms; full-width ≦
            ' and ≧ are matched directly.
            strShiki = strShiki.Replace("＝", "=").Replace("＜", "<").Replace("＞", ">")

            ' Only the first operator found splits the text. At each position the alternatives are
            ' tried in order, so in "3<>4" the "<" is taken as "<>" and in "3>=4" as ">=", not as
            ' a single character.
            Dim mが As Match = Regex.Match(strShiki, ">=|<=|=|<>|≦|≧|<|>")
            If mが.Success Then
                ' For "5 <= 7.5" the sides are "5" and "7.5", compared as Decimal, so the result
                ' is True.
                Dim suuti1 As String = strShiki.Substring(0, mが.Index).Trim
                Dim suuti2 As String = strShiki.Substring(mが.Index + mが.Length).Trim

                Dim kazu1 As Decimal
                Dim kazu2 As Decimal
                ' Parsing uses the current culture, so a side that is not a plain number fails
                ' here. For example, "1<2<3" leaves "2<3" as the right side and returns False.
                If Decimal.TryParse(suuti1, kazu1) AndAlso Decimal.TryParse(suuti2, kazu2) Then
                    Select Case mが.Value
                        Case "="
                            result = kazu1 = kazu2
                        Case "<"
                            result = kazu1 < kazu2
                        Case ">"
                            result = kazu1 > kazu2
                        Case ">=", "≧"
                            result = kazu1 >= kazu2
                        Case "<=", "≦"
                            result = kazu1 <= kazu2
                        Case "<>"
                            result = kazu1 <> kazu2
                    End Select
                Else
                    Return False
                End If
            Else
                Return False
            End If


        Catch ex As Exception
            result = False
        End Try
        Return result

    End Function


    ''' <summary>
    ''' 入力値の中で指定要素を抜き出す
    ''' </summary>
    ''' <param name="strValue">入力値</param>
    ''' <param name="strTaisyo">抜き取る要素(#は数値入力用、＊はなんらかの文字列)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSutiFromString(ByVal strValue As String, ByVal strTaisyo As String) As String
        Dim strAns As String = String.Empty
        Try
            If String.IsNullOrWhiteSpace(strValue) Then Return String.Empty
            If String.IsNullOrWhiteSpace(strTaisyo) Then Return String.Empty

            ' Only templates containing "#" are handled; any other template extracts nothing.
            If strTaisyo.Contains("#") Then
                ' Half-width and full-width spaces are removed from both strings so spacing in the
                ' value need not match the template.
                strValue = strValue.Replace(" ", "").Replace("　", "")
                strTaisyo = strTaisyo.Replace(" ", "").Replace("　", "")
                ' "#" becomes digits with optional comma-grouped thousands and an optional decimal
                ' part. An asterisk matches any text and the rest of the template is matched literally.
                Dim posSharp As Integer = strTaisyo.IndexOf("#")
                ' Only the first "#" becomes the named group, and any later "#" becomes an unnamed
                ' number pattern through ToSutiPattern. The pattern is not anchored, so text
                ' before or after the match in the value is ignored.
                Dim regValue As String = ToSutiPattern(strTaisyo.Substring(0, posSharp)) & "(?<suti>\d+(,\d{3})*(\.\d*)?)" & ToSutiPattern(strTaisyo.Substring(posSharp + 1))

                Dim m As Match = Regex.Match(strValue, regValue)
                If m.Success Then
                    strAns = m.Value
                    Dim pos1 As Integer = m.Groups("suti").Index - m.Index
                    ' pos1 and pos2 count the matched characters before and after the first "#", and
                    ' are cut from the match. Example: template "L=#m" and value "L =
                    ' 1,200.5m" give match "L=1,200.5m", pos1 2, pos2 1, result "1,200.5".
                    Dim pos2 As Integer = (m.Index + m.Length) - (m.Groups("suti").Index + m.Groups("suti").Length)

                    If pos1 > 0 Then
                        strAns = strAns.Substring(pos1)
                    End If
                    If pos2 > 0 Then
                        strAns = strAns.Substring(0, strAns.Length - pos2)
                    End If

                    ' The returned text keeps its grouping commas and may end in a bare decimal
                    ' point such as "12.", so callers must parse it themselves.
                    Return strAns
                Else
                    Return String.Empty
                End If
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            strAns = String.Empty
        End Try
        Return strAns
    End Function

    ''' <summary>
    ''' Regex.Escape turns "*" and "#" into "\*" and "\#", so the replacements act on those escaped
    ''' forms; the full-width asterisk is not escaped and is replaced as is. Wildcards are lazy and
    ''' take as few characters as the rest of the pattern allows.
    ''' </summary>
    Private Function ToSutiPattern(ByVal strPart As String) As String
        Return Regex.Escape(strPart).Replace("\*", ".*?").Replace("＊", ".*?").Replace("\#", "\d+(,\d{3})*(\.\d*)?")
    End Function


#Region "自動計上に関する項目"

    ''' <summary>
    ''' 建設物価単価かどうかの情報がある場合、
    ''' それが自動計上の条件にあう場合、それに応じた値を叩く
    ''' </summary>
    ''' <param name="strA001">建設物価単価かどうかの情報</param>
    ''' <param name="dic自動計上設定">自動計上の設定</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 諸雑費条件判定(ByVal strA001 As String, ByVal dic自動計上設定 As Dictionary(Of String, Object), ByVal str歩掛年月 As String) As String
        ' The decision rests entirely on ViewModel_Kensaku.諸雑費を計上しない単価表_判定 with the A001 value,
        ' the settings and 歩掛年月. True gives "計上しない", anything else gives "端数処理", and "" comes back
        ' only after an exception.
        Dim result As String = ""
        Try

            'ユースケース
            Dim vk As New ViewModel_Kensaku
            Dim chu As New Dictionary

            '***********************************************
            '    ・足場を諸雑費に計上しない：対象
            '        建設物価単価の場合、諸雑費に計上しない
            '    ・足場を諸雑費に計上しない：対象外
            '        建設物価単価の場合、端数処理を行う
            '        建設物価単価以外の場合、何もしない
            '***********************************************

            If vk.諸雑費を計上しない単価表_判定(strA001, dic自動計上設定, str歩掛年月) = True Then
                '足場を諸雑費に計上しない=対象
                result = "計上しない"
            Else
                '足場を諸雑費に計上しない=対象外。建設物価単価なら端数処理を行う
                result = "端数処理"
            End If

            Return result
        Catch ex As Exception
            ' The exception goes to both the event log and the file log as a warning with ID 1.
            Call myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Call myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function

#End Region

    ''' <summary>
    ''' 経費以外は区分の入力をそのまま返す
    ''' 経費については条件めや年月から先頭の数字をとりのぞいたりする
    ''' </summary>
    ''' <param name="str区分"></param>
    ''' <param name="str発注者_条件"></param>
    ''' <param name="strRec"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 条件値の先頭の番号を除く(ByVal str区分 As String, ByVal str発注者_条件 As String, ByVal strRec As String) As String

        '全角の文字列には：が設定される
        Dim sepa As String = ""
        ' spos holds the separator index as text. It stays "0" for any 発注者 other than 広島県 and 広島市,
        ' so the later check fails and the input comes back unchanged.
        Dim spos As String = CStr(0)

        ' The untrimmed input, returned on every path that does not strip a number.
        Dim str入力内容をそのまま As String = strRec

        Try

            '区分が経費以外の場合は　入力をそのままかえす
            If String.IsNullOrWhiteSpace(strRec) OrElse str区分.Trim <> "経費" Then
                Return strRec
            End If

            strRec = strRec.Trim

            ' The full-width copy is used to find the separator and test the prefix, while strRec
            ' keeps the caller's characters for the returned text.
            Dim wideVal1 As String = StrConv(strRec, VbStrConv.Wide, 0)
            Select Case str発注者_条件
                Case "広島県"
                    sepa = StrConv("：", VbStrConv.Wide, 0)
                    spos = CStr(2)                              '必ず２で固定
                    ' 広島県 inputs carry no separator. When the text has at least four characters
                    ' and the first two are numeric, a full-width colon is inserted after them,
                    ' e.g. "05足場" becomes "05：足場" with the separator at index 2.
                    If strRec.Length >= CDbl(spos) + 2 AndAlso IsNumeric(strRec.Substring(0, CInt(spos))) Then
                        wideVal1 = wideVal1.Substring(0, 2) & sepa & wideVal1.Substring(2)
                        strRec = strRec.Substring(0, 2) & sepa & strRec.Substring(2)
                    Else
                        Return str入力内容をそのまま
                    End If

                Case "広島市"
                    sepa = StrConv("：", VbStrConv.Wide, 0)
                    ' 広島市 inputs must already contain the colon. spos becomes the index of the
                    ' first full-width colon in the wide copy, which must be above zero and have
                    ' numeric text before it.
                    If wideVal1.IndexOf(sepa) > 0 AndAlso IsNumeric(wideVal1.Substring(0, wideVal1.IndexOf(sepa))) Then
                        spos = CStr((wideVal1.IndexOf(sepa)))
                    Else
                        Return str入力内容をそのまま
                    End If
                    ' This requires at least one character after the colon.
                    If wideVal1.Length >= CDbl(spos) + 2 AndAlso IsNumeric(wideVal1.Substring(0, CInt(spos))) Then
                        '広島市のコンバージョン後の条件であることが判明している
                    Else
                        '処理を抜けるやつ
                        Return str入力内容をそのまま
                    End If

            End Select

            '広島県の場合 and 広島市でコンバージョン後のデーターのみ対象と判明している
            If CDbl(spos) > 0 Then
                ' The colon must sit at that same index in strRec. A 広島市 input typed with a
                ' half-width ":" has the colon only in the wide copy, so it is returned unchanged.
                If CDbl(spos) = strRec.IndexOf(sepa) Then
                    ' Stripping also needs text after the colon in strRec and a numeric part
                    ' before the first colon of the wide copy. Otherwise strRec is returned as it
                    ' stands, which for 広島県 still includes the inserted colon.
                    If Not String.IsNullOrWhiteSpace(wideVal1) AndAlso Split(wideVal1, sepa).Count > 1 AndAlso strRec.Length > (strRec.IndexOf(sepa) + 1) Then
                        If IsNumeric(Split(wideVal1, sepa)(0)) Then
                            '１：のような過去条件と区別するため
                            strRec = strRec.Substring(0, wideVal1.IndexOf(sepa)) & sepa & strRec.Substring(wideVal1.IndexOf(sepa) + 1)
                            ' Everything up to and including the first colon is dropped, e.g.
                            ' "05：足場" gives "足場".
                            strRec = strRec.Substring(strRec.IndexOf(sepa) + 1)
                        End If
                    End If
                    Return strRec
                Else
                    Return str入力内容をそのまま
                End If

            End If


            Return str入力内容をそのまま


        Catch ex As Exception
            ' Unlike the other helpers, a failure here shows a message box before logging, then
            ' returns the original input.
            System.Windows.Forms.MessageBox.Show("条件値の先頭の番号を除くに失敗しました。" & vbCrLf & ex.Message)
            Call myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Call myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return str入力内容をそのまま
        End Try
    End Function


End Class

' Handles detail-line search for the pricing screens: matching a detail line against the price
' masters, narrowing a detail string, and preparing a select view. Each function reads its inputs
' from the caller's gdicPrm dictionary, using defaults when a key is absent. Lookups go to
' _Select_ViewModel_Kensaku_Controller, and views come from _select_View_Controller. The two
' search functions return their result by writing a return_value entry into the same dictionary.
' Exceptions are caught, written as warnings to the event log held in the application's
' properties, and turned into a False result.
Imports System.Text.RegularExpressions

Imports DORVEVIA.[Select]
Imports H2Classes.Model
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath

Namespace H2.Sekisan
Partial Public Class VB6_Kihon
#Region "SelectのプロパティSet_PutプロパティGet_Put"

#End Region
#Region "Select_ViewModel_Kensaku_Controller"

#End Region
#Region "単価参照検索対象明細メソッド"
    ''' <summary>
    ''' Matches one detail line against the price masters and writes the outcome to
    ''' gdicPrm("return_value"). The value is an empty string when nothing matches, otherwise a
    ''' key=value string whose layout depends on the route that found the row. The routes run in
    ''' order: codes in the name/spec text, ProKubu 19 code patterns in text and remarks,
    ''' remark-driven page or code lookups, then the prefectural price fallback. Returns False on
    ''' any exception.
    ''' </summary>
    Private Function 登録単価_マスター照合(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
        Dim strData As SkStringData = Nothing
        Dim str備考 As String
        Dim strPage As String = Nothing
        Dim m As Match
        Dim intMode As Integer = 0
        Dim intProKubun As Integer = 0
        Dim blnPro19 As Boolean = False
        Dim strSaiyouMode As String = Nothing
        Dim strKenCode As String = Nothing
        Try
            Dim dic As New SkClasses.Common.Dictionary()
            ' A non-blank 検索キーワード_単価 stops processing: no lookup runs and an empty result is
            ' reported as success. return_value is added with Dictionary.Add throughout, so the
            ' caller's dictionary must not already hold that key, or Add throws and the method
            ' ends with False.
            If Not String.IsNullOrWhiteSpace(CStr(dic.ValueGet(gdicPrm, "検索キーワード_単価", ""))) Then
                gdicPrm.Add("return_value", "")
                Return True
            End If

            ' The file log is fetched lazily from the application properties. A failure leaves it
            ' Nothing, and each later use of _myfilelog checks for Nothing first.
            If _myfilelog Is Nothing Then
                Try
                    _myfilelog = TryCast(System.Windows.Application.Current.Properties("filelog"), SKFileLog)
                Catch ex As Exception
                End Try
            End If

            Dim keyword As New Row_Select_検索キーワード()
            keyword.物調検索キーワード = Nothing
            keyword.物調検索キーワード = Nothing
            keyword.物調Page = Nothing
            keyword.経調Page = Nothing
            keyword.コード = Nothing
            keyword.名称_規格 = String.Empty
            keyword.マスター区分 = CStr(dic.ValueGet(gdicPrm, "明細区分", ""))
            ' ProKubu 19 is the only value that enables the extra code-pattern and remark routes
            ' below. An unparsable value counts as 0.
            If Integer.TryParse(CStr(dic.ValueGet(gdicPrm, "ProKubu", "")), intProKubun) Then
                If intProKubun = 19 Then
                    blnPro19 = True
                End If
            Else
                intProKubun = 0
            End If

            Dim row As Row_Select_検索結果 = Nothing
            keyword.単位 = CStr(dic.ValueGet(gdicPrm, "検索キーワード_単位", ""))
            ' Name and spec are joined with one space and converted to half-width, so the code
            ' searches below see half-width letters, digits and brackets.
            Dim strMeisai As String = CStr(dic.ValueGet(gdicPrm, "検索キーワード_名称", "") & " " & dic.ValueGet(gdicPrm, "検索キーワード_規格", ""))
            strMeisai = StrConv(strMeisai, VbStrConv.Narrow)
            str備考 = CStr(dic.ValueGet(gdicPrm, "検索キーワード_備考", ""))

            Dim idxStart As Integer
            Dim idxEnd As Integer
            ' Bracketed code: the text between the first "(" and the first ")" is looked up, so "管
            ' (Z123) 100" gives コード Z123. A "(" at position 0 is not used because idxStart must be
            ' above 0. strKenCode records whichever code produced the row, for the 検索対象県単価コード
            ' output.
            If strMeisai.Contains("(Z") Then
                idxStart = strMeisai.IndexOf("(")
                idxEnd = strMeisai.IndexOf(")")
                If idxStart > 0 And idxEnd > 0 Then
                    keyword.コード = strMeisai.Substring(idxStart + 1, idxEnd - idxStart - 1)
                    row = _Select_ViewModel_Kensaku_Controller.登録単価_マスター照合(keyword)
                    If row IsNot Nothing Then
                        strKenCode = keyword.コード
                    End If
                End If
            End If

            strMeisai = strMeisai.Replace("　", " ")
            Dim words As String() = strMeisai.Split(New Char() {" "c})
            ' A row already found by the bracketed code is kept. Otherwise the loop stops at the
            ' first Z word that finds a row.
            For Each strWord As String In words
                If row Is Nothing AndAlso strWord.StartsWith("Z") Then
                    keyword.コード = strWord
                    row = _Select_ViewModel_Kensaku_Controller.登録単価_マスター照合(keyword)
                    If row IsNot Nothing Then
                        strKenCode = strWord
                        Exit For
                    End If
                End If
            Next

            ' With ProKubu 19, the first Z plus nine digits anywhere in the text is tried. The L
            ' pattern is tried only when no Z pattern occurs at all, not when a Z pattern was
            ' found but matched nothing.
            If blnPro19 AndAlso row Is Nothing AndAlso Regex.IsMatch(strMeisai, "Z\d{9}") Then
                keyword.コード = Regex.Match(strMeisai, "Z\d{9}").Value
                row = _Select_ViewModel_Kensaku_Controller.登録単価_マスター照合(keyword)
                If row IsNot Nothing Then
                    strKenCode = keyword.コード
                End If
            ElseIf blnPro19 AndAlso row Is Nothing AndAlso Regex.IsMatch(strMeisai, "L\d{9}") Then
                keyword.コード = Regex.Match(strMeisai, "L\d{9}").Value
                row = _Select_ViewModel_Kensaku_Controller.登録単価_マスター照合(keyword)
                If row IsNot Nothing Then
                    strKenCode = keyword.コード
                End If
            End If

            ' The same two patterns are tried on the remarks, but only when the name/spec text
            ' found nothing.
            If row Is Nothing AndAlso Not String.IsNullOrWhiteSpace(str備考) Then
                If blnPro19 AndAlso Regex.IsMatch(str備考, "Z\d{9}") Then
                    keyword.コード = Regex.Match(str備考, "Z\d{9}").Value
                    row = _Select_ViewModel_Kensaku_Controller.登録単価_マスター照合(keyword)
                    If row IsNot Nothing Then
                        strKenCode = keyword.コード
                    End If
                ElseIf blnPro19 AndAlso Regex.IsMatch(str備考, "L\d{9}") Then
                    keyword.コード = Regex.Match(str備考, "L\d{9}").Value
                    row = _Select_ViewModel_Kensaku_Controller.登録単価_マスター照合(keyword)
                    If row IsNot Nothing Then
                        strKenCode = keyword.コード
                    End If
                End If
            End If

            ' strData is always Nothing at this point, so a new SkStringData is created. It is
            ' used only to read values from row.Bikou when building the result.
            If strData Is Nothing Then
                strData = New SkStringData()
            End If

            ' Remark keywords choose a lookup mode. This block does not check for a row found
            ' above: when a page or code branch runs its lookup, the result replaces row, even
            ' when it is Nothing. intMode 0 lets the prefectural fallback run, 4 means
            ' machine-loss pages, and 1 and 2 are bit flags for the 物調 and 経調 sides that combine
            ' to 3.
            If Not String.IsNullOrEmpty(str備考) Then
                ' These markers keep intMode at 0, so the prefectural price fallback decides the
                ' result.
                If blnPro19 AndAlso Regex.IsMatch(str備考, "土木工事資材等単価表|市単採用|上下単採用") Then
                    intMode = 0
                ElseIf blnPro19 AndAlso Regex.IsMatch(str備考, "機損|機械等損料|建設機械損料|[PＰ][0-9]{2}-[0-9]{1,2}[(（]1[351][)）]欄", RegexOptions.IgnoreCase) Then
                    keyword.マスター区分 = "H"
                    intMode = 4
                    m = Regex.Match(str備考, "[PＰ][\.．]{0,1}[0-9]{2}-[0-9]{1,2}")
                    If m.Success Then
                        strPage = m.Value
                        ' Dots between P and the number are removed, so P.12-4 and P12-4 give the
                        ' same page.
                        strPage = strPage.Replace(".", "")
                        strPage = strPage.Replace("．", "")
                        Dim intNo As Integer
                        If Integer.TryParse(strPage.Split("-"c)(1), intNo) Then
                            If intNo Mod 2 = 0 Then
                                strPage = strPage.Split("-"c)(0) & "-" & (intNo - 1).ToString()
                            End If
                        Else
                            gdicPrm.Add("return_value", "")
                            Return False
                        End If
                        strPage = "機損" & strPage
                    Else
                        m = Regex.Match(str備考, "機損[0-9]{2}-[0-9]{1,2}")
                        If m.Success Then
                            strPage = m.Value
                            Dim intNo As Integer
                            If Integer.TryParse(strPage.Split("-"c)(1), intNo) Then
                                If intNo Mod 2 = 0 Then
                                    strPage = strPage.Split("-"c)(0) & "-" & (intNo - 1).ToString()
                                End If
                            Else
                                gdicPrm.Add("return_value", "")
                                Return False
                            End If
                            ' Substring(2) drops the leading 機損 so that P can be inserted: 機損12-5
                            ' becomes 機損P12-5.
                            strPage = "機損P" & strPage.Substring(2)
                        Else
                            ' Bare NN-N form: 12-7 becomes 機損P12-7 and 12-8 becomes 機損P12-7.
                            m = Regex.Match(str備考, "[0-9]{2}-[0-9]{1,2}")
                            If m.Success Then
                                strPage = m.Value
                                Dim intNo As Integer
                                If Integer.TryParse(strPage.Split("-"c)(1), intNo) Then
                                    If intNo Mod 2 = 0 Then
                                        strPage = strPage.Split("-"c)(0) & "-" & (intNo - 1).ToString()
                                    End If
                                Else
                                    gdicPrm.Add("return_value", "")
                                    Return False
                                End If
                                strPage = "機損P" & strPage
                            End If
                        End If
                    End If
                    ' The loss lookup runs only when a page was found. intMode stays 4 either way,
                    ' which also prevents the prefectural fallback. The column marker (11), (13),
                    ' (15) or (9)/(09) followed by 欄 is passed in 物調検索キーワード.
                    If Not String.IsNullOrWhiteSpace(strPage) Then
                        keyword.物調Page = strPage
                        keyword.名称_規格 = strMeisai
                        If Regex.IsMatch(str備考, "[(（]11[)）]欄", RegexOptions.IgnoreCase) Then
                            keyword.物調検索キーワード = "11"
                        ElseIf Regex.IsMatch(str備考, "[(（]13[)）]欄", RegexOptions.IgnoreCase) Then
                            keyword.物調検索キーワード = "13"
                        ElseIf Regex.IsMatch(str備考, "[(（]15[)）]欄", RegexOptions.IgnoreCase) Then
                            keyword.物調検索キーワード = "15"
                        ElseIf Regex.IsMatch(str備考, "[(（]09[)）]欄|[(（]9[)）]欄", RegexOptions.IgnoreCase) Then
                            keyword.物調検索キーワード = "09"
                        End If
                        strSaiyouMode = "損料ページ指定"
                        row = _Select_ViewModel_Kensaku_Controller.登録単価_マスター照合_lorneto_損料単価(keyword)
                    End If
                ElseIf blnPro19 AndAlso Regex.IsMatch(str備考, "積算資料[PＰ]|建設物価[PＰ]") Then
                    keyword.名称_規格 = strMeisai
                    m = Regex.Match(str備考, "建設物価[PＰ][\.．]{0,1}\d{1,4}")
                    If m.Success Then
                        intMode = intMode Or 1
                        strPage = m.Value.Trim()
                        keyword.物調Page = strPage.Split(New Char() {"P"c, "Ｐ"c, "."c, "．"c}, StringSplitOptions.RemoveEmptyEntries).Last().Trim().PadLeft(3, "0"c)
                    End If
                    m = Regex.Match(str備考, "積算資料[PＰ][\.．]{0,1}\d{1,4}")
                    If m.Success Then
                        intMode = intMode Or 2
                        strPage = m.Value
                        ' Piece 1 after splitting on P or a dot. For example, 積算資料P.45 gives 045.
                        keyword.経調Page = strPage.Split(New Char() {"P"c, "Ｐ"c, "."c, "．"c}, StringSplitOptions.RemoveEmptyEntries)(1).Trim().PadLeft(3, "0"c)
                    End If
                    If intMode > 0 Then
                        strSaiyouMode = "建設物価積算資料ページ指定"
                        row = _Select_ViewModel_Kensaku_Controller.登録単価_マスター照合_lorneto_建設物価積算資料ページ指定(keyword, intMode)
                    End If
                ElseIf blnPro19 AndAlso Regex.IsMatch(str備考, "積|物") AndAlso Regex.IsMatch(str備考, "\d{10,13}") Then
                    If _myfilelog IsNot Nothing Then
                        _myfilelog.Append("備考=" & str備考, EventLogEntryType.Error, 0)
                    End If
                    If str備考.Contains("積") Then
                        intMode = intMode Or 2
                        m = Regex.Match(str備考.Substring(str備考.IndexOf("積")), "\d{12,13}")
                        If m.Success Then
                            strPage = m.Value
                            keyword.経調検索キーワード = strPage
                        End If
                    End If
                    If str備考.Contains("物") Then
                        intMode = intMode Or 1
                        m = Regex.Match(str備考.Substring(str備考.IndexOf("物")), "\d{10}")
                        If m.Success Then
                            strPage = m.Value
                            keyword.物調検索キーワード = strPage
                        End If
                    End If
                    keyword.名称_規格 = strMeisai
                    If intMode > 0 Then
                        strSaiyouMode = "物調経調コード指定"
                        row = _Select_ViewModel_Kensaku_Controller.登録単価_マスター照合_lorneto_物調経調コード指定(keyword, intMode)
                    End If
                Else
                    intMode = 0
                End If
            End If

            ' Prefectural price fallback, used only when nothing matched and no remark mode was
            ' chosen. strKenCode is cleared, so a row found here is reported without 検索対象県単価コード.
            ' The lookup runs only when 県単価判定 returns True for the raw name, spec and registered
            ' price code.
            If row Is Nothing AndAlso intMode = 0 Then
                strKenCode = String.Empty
                keyword.コード = ""
                keyword.名称_規格 = strMeisai
                Dim strTourokuCode As String = CStr(dic.ValueGet(gdicPrm, "登録単価コード", ""))
                Dim strName As String = CStr(dic.ValueGet(gdicPrm, "検索キーワード_名称", ""))
                Dim strKikaku As String = CStr(dic.ValueGet(gdicPrm, "検索キーワード_規格", ""))
                Dim strHattyusya As String = CStr(dic.ValueGet(gdicPrm, "発注者", ""))
                If _Select_ViewModel_Kensaku_Controller.登録単価_マスター照合_lorneto_県単価判定(strName, strKikaku, strTourokuCode, keyword) Then
                    keyword.発注者名 = strHattyusya
                    row = _Select_ViewModel_Kensaku_Controller.登録単価_マスター照合_lorneto_県単価(keyword)
                End If
            End If

            ' Result assembly. With a remark mode, the text from setSelect_Row_戻り文字 is replaced by
            ' a mode-specific string. When intMode is above 0 but no lookup branch set
            ' strSaiyouMode, no Case matches and the generic text is kept. This happens, for
            ' example, with a machine-loss remark that has no page while row came from a code
            ' match.
            If row Is Nothing Then
                gdicPrm.Add("return_value", "")
            ElseIf intMode > 0 Then
                Dim rows As New List(Of Row_Select_検索結果)()
                rows.Add(row)
                Dim strReturn As String = setSelect_Row_戻り文字(rows, "")
                Dim strValue As String
                Dim decValue As Decimal = 0
                Select Case strSaiyouMode
                    Case "損料ページ指定"
                        ' Loss-page layout:
                        ' 採用単価モード=損料ページ指定;損料コード=<code>;C010=<price>;損料採用単価欄=<column>;;採用単価名=<name>;;…
                        ' Each value is read from row.Bikou with PrmGet. C010 stays empty when the
                        ' 単価 value does not parse as a decimal. The extra ";" after each field
                        ' produces the doubled separators.
                        strReturn = "採用単価モード=損料ページ指定;損料コード="
                        strReturn &= row.単価コード
                        strValue = strData.PrmGet(row.Bikou, "単価")
                        If Decimal.TryParse(strValue, decValue) Then
                            strReturn = strReturn & ";C010=" & decValue.ToString()
                        Else
                            strReturn &= ";C010="
                        End If
                        strValue = strData.PrmGet(row.Bikou, "損料単価欄")
                        strReturn = strReturn & ";損料採用単価欄=" & strValue
                        strReturn &= ";"
                        strValue = strData.PrmGet(row.Bikou, "採用単価名")
                        strReturn = strReturn & ";採用単価名=" & strValue
                        strReturn &= ";"
                        strReturn = strReturn & ";採用名称=" & row.Name
                        strReturn &= ";"
                        strReturn = strReturn & ";採用規格=" & row.Kikaku
                        strReturn &= ";"
                    Case "建設物価積算資料ページ指定"
                        strReturn = "採用単価モード=建設物価積算資料ページ指定;"
                        Dim kisoRow As Row_Select_検索結果_基礎単価 = Nothing
                        ' This mode needs a basic-price row. Any other row type gives an empty
                        ' result string, which is still reported as success.
                        kisoRow = TryCast(row, Row_Select_検索結果_基礎単価)
                        If kisoRow IsNot Nothing Then
                            If kisoRow.単価.HasValue Then
                                strValue = CStr(kisoRow.単価.Value)
                            End If
                            If kisoRow.単価.HasValue Then
                                strReturn = strReturn & ";C010=" & kisoRow.単価.Value.ToString()
                            Else
                                strReturn &= ";C010="
                            End If
                            ' 採用単価元 joins the 物調 and 経調 prices with "･". Prices 1200 and 1300 give
                            ' 1200･1300, only 経調 1300 gives ･1300, and neither gives an empty
                            ' value.
                            strReturn &= ";採用単価元="
                            If kisoRow.物調単価.HasValue Then
                                strReturn = strReturn & kisoRow.物調単価.Value.ToString()
                            End If
                            If kisoRow.経調単価.HasValue Then
                                strReturn = strReturn & "･" & kisoRow.経調単価.Value.ToString()
                            End If
                            strValue = strData.PrmGet(row.Bikou, "物調コード")
                            strReturn = strReturn & ";物調コード=" & strValue
                            strValue = strData.PrmGet(row.Bikou, "経調コード")
                            strReturn = strReturn & ";経調コード=" & strValue
                            strReturn &= ";"
                        Else
                            strReturn = ""
                        End If
                    ' Uses the same layout and basic-price row requirement as the catalogue-page
                    ' case, with only the mode label changed.
                    Case "物調経調コード指定"
                        strReturn = "採用単価モード=物調経調コード指定;"
                        Dim kisoRow As Row_Select_検索結果_基礎単価 = Nothing
                        kisoRow = TryCast(row, Row_Select_検索結果_基礎単価)
                        If kisoRow IsNot Nothing Then
                            If kisoRow.単価.HasValue Then
                                strReturn = strReturn & ";C010=" & kisoRow.単価.Value.ToString()
                            Else
                                strReturn &= ";C010="
                            End If
                            strReturn &= ";採用単価元="
                            If kisoRow.物調単価.HasValue Then
                                strReturn = strReturn & kisoRow.物調単価.Value.ToString()
                            End If
                            If kisoRow.経調単価.HasValue Then
                                strReturn = strReturn & "･" & kisoRow.経調単価.Value.ToString()
                            End If
                            strValue = strData.PrmGet(row.Bikou, "物調コード")
                            strReturn = strReturn & ";物調コード=" & strValue
                            strValue = strData.PrmGet(row.Bikou, "経調コード")
                            strReturn = strReturn & ";経調コード=" & strValue
                            strReturn &= ";"
                        Else
                            strReturn = ""
                        End If
                End Select
                gdicPrm.Add("return_value", strReturn)
            Else
                ' Rows found by code or by the prefectural fallback use the generic text. The
                ' matching code is appended when one was recorded.
                Dim rows As New List(Of Row_Select_検索結果)()
                rows.Add(row)
                Dim strReturn As String = setSelect_Row_戻り文字(rows, "")
                If Not String.IsNullOrWhiteSpace(strKenCode) Then
                    strReturn = strReturn & ";検索対象県単価コード=" & strKenCode
                    strReturn &= ";"
                End If
                gdicPrm.Add("return_value", strReturn)
            End If
            Return True
        Catch ex As Exception
            ' The full exception goes to the file log when one is available, and the message goes
            ' to the application event log as a warning.
            If _myfilelog IsNot Nothing Then
                _myfilelog.Append(ex.ToString(), EventLogEntryType.Error, 0)
            End If
            TryCast(System.Windows.Application.Current.Properties("eventlog"), SKEventLog).WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Narrows a detail string by name/spec and master kind through the controller. The A010 text
    ''' of each remaining entry is then joined with the literal marker [改行]. Unlike the lookup
    ''' above, this stores return_value with dic.ValueSet instead of Dictionary.Add.
    ''' </summary>
    Private Function 検索対象明細文字列_絞込(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
        Try
            Dim dic As New SkClasses.Common.Dictionary()
            Dim keyword As New Row_Select_検索キーワード()
            keyword.マスター区分 = CStr(dic.ValueGet(gdicPrm, "明細区分", ""))
            keyword.名称_規格 = CStr(dic.ValueGet(gdicPrm, "検索キーワード_名称規格", ""))
            Dim strMeisaiMojiretu As String = CStr(dic.ValueGet(gdicPrm, "検索対象明細文字列", ""))
            Dim list As List(Of KensakuTaisyoMeisai_Model) = _Select_ViewModel_Kensaku_Controller.検索対象明細文字列_絞込(strMeisaiMojiretu, keyword)
            Dim strKensakuTaisyoMeisaiMojiretu As String = ""
            For Each model As KensakuTaisyoMeisai_Model In list
                ' The separator check looks at the text gathered so far. Blank entries at the
                ' start therefore add nothing, while later blank entries still add a separator:
                ' A010 values "", "x", "", "y" give x[改行][改行]y.
                If Not String.IsNullOrWhiteSpace(strKensakuTaisyoMeisaiMojiretu) Then
                    strKensakuTaisyoMeisaiMojiretu &= "[改行]"
                End If
                strKensakuTaisyoMeisaiMojiretu &= model.A010
            Next
            dic.ValueSet(gdicPrm, "return_value", strKensakuTaisyoMeisaiMojiretu)
            Return True
        Catch ex As Exception
            TryCast(System.Windows.Application.Current.Properties("eventlog"), SKEventLog).WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Return False
        End Try
    End Function
#End Region

#Region "select_View_起動時処理"
    ''' <summary>
    ''' Chooses which shared select view to prepare from モード and 明細区分, then copies the search
    ''' keywords from gdicPrm onto it. Returns False for an unknown 明細区分 outside replacement mode,
    ''' or on an exception.
    ''' </summary>
    Private Function select_View_起動時処理(ByVal gdicPrm As Dictionary(Of String, Object)) As Boolean
        Try
            Dim tmpselect_View As [Select].Select_View_UserControl
            Dim dic As New SkClasses.Common.Dictionary()
            Dim strMeisai As String
            Dim strTani As String
            Dim strCode As String
            ' Replacement mode uses the candidate view for every 明細区分. Kinds B and C search by
            ' name only, and the others search by name plus spec.
            If dic.ValueGet(gdicPrm, "モード", "") = "置換画面表示" Then
                tmpselect_View = _select_View_Controller._select_View_置換候補
                Select Case dic.ValueGet(gdicPrm, "明細区分", "")
                    Case "B", "C"
                        strMeisai = CStr(dic.ValueGet(gdicPrm, "検索キーワード_名称", ""))
                    Case Else
                        strMeisai = CStr(dic.ValueGet(gdicPrm, "検索キーワード_名称", "") & " " & dic.ValueGet(gdicPrm, "検索キーワード_規格", ""))
                End Select
            Else
                ' Outside replacement mode, the view follows the kind: B/C use the unit price
                ' table, J machine operation, D/E basic price and H/I loss price.
                Select Case dic.ValueGet(gdicPrm, "明細区分", "")
                    Case "B", "C"
                        tmpselect_View = _select_View_Controller._select_View_単価表
                        strMeisai = CStr(dic.ValueGet(gdicPrm, "検索キーワード_名称", ""))
                    Case "J"
                        tmpselect_View = _select_View_Controller._select_View_単価表_機械運転
                        strMeisai = CStr(dic.ValueGet(gdicPrm, "検索キーワード_名称", "") & " " & dic.ValueGet(gdicPrm, "検索キーワード_規格", ""))
                    Case "D", "E"
                        tmpselect_View = _select_View_Controller._select_View_基礎単価
                        strMeisai = CStr(dic.ValueGet(gdicPrm, "検索キーワード_名称", "") & " " & dic.ValueGet(gdicPrm, "検索キーワード_規格", ""))
                    Case "H", "I"
                        tmpselect_View = _select_View_Controller._select_View_損料単価
                        strMeisai = CStr(dic.ValueGet(gdicPrm, "検索キーワード_名称", "") & " " & dic.ValueGet(gdicPrm, "検索キーワード_規格", ""))
                    Case Else
                        Return False
                End Select
            End If

            tmpselect_View.検索キーワード_名称のみ = dic.ValueGet(gdicPrm, "検索キーワード_名称", "").ToString().Trim()
            tmpselect_View.検索キーワード_規格のみ = dic.ValueGet(gdicPrm, "検索キーワード_規格", "").ToString().Trim()
            ' With name and spec both empty, the join is a single space, which counts as blank, so
            ' the combined 名称規格 keyword is used instead.
            If String.IsNullOrWhiteSpace(strMeisai) Then
                strMeisai = CStr(dic.ValueGet(gdicPrm, "検索キーワード_名称規格", ""))
            End If
            ' Search text, unit and code are set only when non-empty. Otherwise the shared view
            ' keeps whatever value it already held.
            If Not String.IsNullOrEmpty(strMeisai) Then
                tmpselect_View.検索キーワード_名称規格_入力文字列 = strMeisai
            End If

            strTani = CStr(dic.ValueGet(gdicPrm, "検索キーワード_単位", ""))
            ' The unit filter applies only to kinds B to E, in replacement mode as well.
            If Not String.IsNullOrEmpty(strTani) Then
                Select Case dic.ValueGet(gdicPrm, "明細区分", "")
                    Case "B", "C", "D", "E"
                        tmpselect_View.検索キーワード_単位 = strTani
                End Select
            End If

            strCode = CStr(dic.ValueGet(gdicPrm, "検索キーワード_コード", ""))
            If Not String.IsNullOrEmpty(strCode) Then
                tmpselect_View.検索キーワード_コード = strCode
            End If

            ' The button mode is always overwritten, with an empty string when 画面モード is absent.
            tmpselect_View.ボタンモード = CStr(dic.ValueGet(gdicPrm, "画面モード", ""))
            Return True
        Catch ex As Exception
            TryCast(System.Windows.Application.Current.Properties("eventlog"), SKEventLog).WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Return False
        End Try
    End Function
#End Region
End Class
End Namespace

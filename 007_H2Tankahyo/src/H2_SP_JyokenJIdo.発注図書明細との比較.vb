' Compares the detail rows the system built against the detail rows read from the ordering
' document, with one routine per issuing body and a dispatcher that picks among them by
' gstr条件_発注者. Each routine writes mismatch text into the ByRef str未対応コード and returns False on a
' mismatch, and turns any exception into a logged warning plus False. The per-issuer routines read
' the document rows from dic設定 key "DicPdf明細一覧". When rows fail to match, they write the set of
' failing codes back into dic設定 under "dic星消去_発注図書明細チェック" for later steps. A separate
' quantity-only comparison works on working copies of two row dictionaries and stops at the first
' unmatched quantity.
Option Explicit On

Imports SkClasses.Common
Imports System.Data.SqlClient
Imports H2.Kiniri
Imports H2Classes.Model
Imports SkClasses.WPF.Gakusyu
Imports SkClasses.WPF
Imports H2.Kiniri.Kiniri_ViewModel
Imports H2.Sekisan
Imports GrapeCity.Windows.Excel

Imports IKH = H2.Kihon
Imports System.Windows
Imports Wr = H2Classes.ViewModel.WorktableDataSet

Partial Public Class H2_SP_JyokenJIdo

    ''' <summary>
    ''' Pairs each orderer row that is a nested dictionary with a numeric 数量 to the first
    ''' still-unused system row whose CT_C010 equals it as a Decimal. A paired system row is removed
    ''' from the working copy, so one system row can satisfy only one orderer row. For example,
    ''' orderer quantities 5 and 5 against system values 5 and 3: the first 5 consumes the system 5,
    ''' the second finds nothing, and the method returns False with a message naming that row.
    ''' </summary>
    Public Function 発注図書明細との比較_積上_枚方市(ByVal Dic積上明細_CT As Dictionary(Of String, String), Dic積上明細_発注者 As Dictionary(Of String, Object), ByRef str未対応コード As String, ByVal blnリストチェックF As Boolean, ByVal Dic設定 As Dictionary(Of String, Object)) As Boolean

        Try
            Dim ctlD As New SkClasses.Common.Dictionary

            Dim dicWK積上明細_CT As New Dictionary(Of String, String)
            Dim dicWK積上明細_発注者 As New Dictionary(Of String, Object)

            ' The working copies are new dictionaries, so the Remove calls below never shrink the
            ' caller's Dic積上明細_CT.
            ctlD.dicCopy(dicWK積上明細_CT, Dic積上明細_CT)
            ctlD.dicCopy(dicWK積上明細_発注者, Dic積上明細_発注者)

            Dim strWK行Key As String

            For Each kvp In Dic積上明細_発注者

                If TypeOf (kvp.Value) Is Dictionary(Of String, Object) Then

                    If IsNumeric((ctlD.ValueGet(kvp.Value, "数量", ""))) Then

                        strWK行Key = ""

                        For Each kvpWK In dicWK積上明細_CT
                            If IsNumeric(skData.PrmGet(kvpWK.Value, "CT_C010")) Then
                                ' CDec on both sides makes "5", "5.0" and "05" compare equal.
                                If CDec(ctlD.ValueGet(kvp.Value, "数量", "")) = CDec(skData.PrmGet(kvpWK.Value, "CT_C010")) Then
                                    strWK行Key = kvpWK.Key
                                    Exit For
                                End If
                            End If
                        Next

                        If String.IsNullOrWhiteSpace(strWK行Key) = False Then
                            dicWK積上明細_CT.Remove(strWK行Key)

                        Else


                            Dim str項目 As String
                            str項目 = "数量"

                            ' The message replaces, rather than extends, whatever str未対応コード held,
                            ' and names the orderer row by 名称, 規格, 単位 and 数量 so the user can find
                            ' it in the document.
                            str未対応コード = "明細の" & str項目 & "が不正な可能性があります。発注図書の明細にある" & str項目 & "がシステムで作成した明細に見つかりません。　名称=" & ctlD.ValueGet(kvp.Value, "名称", "") & "　規格=" & ctlD.ValueGet(kvp.Value, "規格", "") & "　単位=" & ctlD.ValueGet(kvp.Value, "単位", "") & "　数量=" & ctlD.ValueGet(kvp.Value, "数量", "")

                            Return False

                        End If

                    End If
                End If
            Next

            ' Reached only when every eligible orderer row found a partner; system rows left over
            ' in the working copy are not reported.
            Return True

        Catch ex As Exception
            ' Any exception is written to both the event log and the file log and reported as a
            ' failed comparison.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Decides whether the document check applies at all and, if it does, hands the same arguments
    ''' to the routine for the current issuer. Returns True (a pass) when H2 mode is off, when the
    ''' current unit-price table is on the exclusion list, or when the issuer has no routine here.
    ''' </summary>
    Public Function 発注図書明細との比較(Dic施工P明細 As Dictionary(Of String, String), ByVal dic設定 As Dictionary(Of String, Object), ByRef str未対応コード As String, ByVal blnリストチェックF As Boolean) As Boolean

        Try

            If gblnH2Mode = False Then
                Return True
            End If

            Dim ctlD As New SkClasses.Common.Dictionary

            Dim strWK As String = ctlD.ValueGet(dic設定, "パラメータセンタ設定_優先順", "")

            Dim dicParameterS As New Dictionary(Of String, Object)

            ' Parses the serialized priority-order parameter-centre settings into dicParameterS,
            ' whose keys join section and item with "[,]" as the lookups below show.
            ctlD.dicserializeReverce(0, dicParameterS, strWK)

            Dim str自動計上設定_条件設定チェックフラグ As String

            Dim str自動計上設定_条件設定チェック対象外指定機能 = ctlD.valueGet2(dicParameterS, "自動計上設定[,]条件設定チェック対象外指定機能", "")
            Dim str属性名_処理名称() As String = skData.ParameterCenter属性名配列(str自動計上設定_条件設定チェック対象外指定機能)

            ' The exclusion setting is a "|"-separated list; each entry is resolved for the
            ' current 歩掛年月 to its コード attribute, and a match with the active gstr単価表コード exempts
            ' this table from checking.
            For Each strcode In Split(str自動計上設定_条件設定チェック対象外指定機能, "|")
                Dim str単価表コード As String
                str単価表コード = skData.ParameterCenter値取出(ctlD.ValueGet(dic設定, "歩掛年月", ""), strcode, str属性名_処理名称, "コード")

                If String.IsNullOrWhiteSpace(str単価表コード) = False Then
                    If str単価表コード = gstr単価表コード Then
                        Return True
                    End If
                End If

            Next

            str自動計上設定_条件設定チェックフラグ = ctlD.valueGet2(dicParameterS, "自動計上設定[,]条件設定チェックフラグ", "")

            ' Issuer names are compared exactly; any other value falls through to True.
            If gstr条件_発注者 = "神奈川県" Then
                Return 発注図書明細との比較_神奈川県(Dic施工P明細, dic設定, str未対応コード, blnリストチェックF)

            ElseIf gstr条件_発注者 = "広島県" Then
                Return 発注図書明細との比較_広島県(Dic施工P明細, dic設定, str未対応コード, blnリストチェックF)

            ElseIf gstr条件_発注者 = "大阪府" Then
                Return 発注図書明細との比較_大阪府(Dic施工P明細, dic設定, str未対応コード, blnリストチェックF)

            ElseIf gstr条件_発注者 = "枚方市" Then
                Return 発注図書明細との比較_枚方市(Dic施工P明細, dic設定, str未対応コード, blnリストチェックF)

            End If

            Return True


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Checks each system row against the document's コード column using either CT_対応コード or CT_A004,
    ''' then rejects duplicate CT_A001 values.
    ''' </summary>
    Public Function 発注図書明細との比較_神奈川県(Dic施工P明細 As Dictionary(Of String, String), ByVal dic設定 As Dictionary(Of String, Object), ByRef str未対応コード As String, ByVal blnリストチェックF As Boolean) As Boolean

        Try
            Dim ctlD As New SkClasses.Common.Dictionary
            Dim DicPDF明細一覧 As New Dictionary(Of String, Object)
            DicPDF明細一覧 = ctlD.ValueGet(dic設定, "DicPdf明細一覧", Nothing)

            ' A missing list and an empty list both mean there is nothing to compare, so the check
            ' passes.
            If IsNothing(DicPDF明細一覧) Then
                Return True
            ElseIf DicPDF明細一覧.Count = 0 Then
                Return True
            End If

            Dim Dic適用外明細 As New Dictionary(Of String, String)

            For Each kvp In Dic施工P明細

                Dim bln適用外明細有りF行 As Boolean = False

                Dim str対応コード As String = skData.PrmGet(kvp.Value, "CT_対応コード")

                Dim strA001 As String = skData.PrmGet(kvp.Value, "CT_A001")
                Dim strA004 As String = skData.PrmGet(kvp.Value, "CT_A004")
                Dim str基準コード As String = skData.PrmGet(kvp.Value, "CT_基準コード")
                Dim strC012基準額 As String = skData.PrmGet(kvp.Value, "CT_C012")

                ' Outside list-check mode, rows whose CT_C012 amount is numerically zero are
                ' handled in reverse: they start as matched and become unmatched exactly when one
                ' of their codes appears in the document. All other rows, including ones with a
                ' non-numeric amount, are matched only when a code appears.
                If blnリストチェックF = False AndAlso IsNumeric(strC012基準額) AndAlso CDec(strC012基準額) = 0 Then

                    bln適用外明細有りF行 = True

                    For Each kvpWK In DicPDF明細一覧

                        Dim strコード As String = ctlD.ValueGet(kvpWK.Value, "コード", "")

                        If str対応コード = strコード OrElse strA004 = strコード Then
                            bln適用外明細有りF行 = False
                            Exit For
                        End If
                    Next
                Else
                    For Each kvpWK In DicPDF明細一覧

                        Dim strコード As String = ctlD.ValueGet(kvpWK.Value, "コード", "")

                        If str対応コード = strコード OrElse strA004 = strコード Then
                            bln適用外明細有りF行 = True
                            Exit For
                        End If
                    Next
                End If

                ' Rows with a blank key or a key beginning with "K" are never reported, whatever
                ' the match result. Each report is separated from earlier ones by "[,]" and lists
                ' the key, 対応コード, A001 and A004.
                If String.IsNullOrWhiteSpace(kvp.Key) = False AndAlso kvp.Key.StartsWith("K") = False AndAlso bln適用外明細有りF行 = False Then
                    If String.IsNullOrWhiteSpace(str未対応コード) = False Then
                        str未対応コード = str未対応コード & "[,]"
                    End If
                    str未対応コード = str未対応コード & "機労材区分=" & kvp.Key & ";対応コード=" & str対応コード & ";strA001=" & strA001 & ";strA004=" & strA004

                    Dim ctlFm As New H2_ViewModelClass
                    ' The unmatched set is keyed by what コード_先頭3バイト削除 returns for CT_基準コード, so
                    ' rows yielding the same value share one key.
                    ctlD.ValueSet(Dic適用外明細, ctlFm.コード_先頭3バイト削除(str基準コード), "")

                End If

            Next


            ' Runs after the unmatched scan, so a duplicate CT_A001 returns False with the
            ' duplicate message appended after any unmatched-row entries already collected, and
            ' the unmatched set is then not stored in dic設定.
            Dim dicWKA001 As New Dictionary(Of String, String)

            For Each kvp In Dic施工P明細

                If dicWKA001.ContainsKey(skData.PrmGet(kvp.Value, "CT_A001")) Then
                    If String.IsNullOrWhiteSpace(str未対応コード) = False Then
                        str未対応コード = str未対応コード & "[,]"
                    End If
                    str未対応コード = str未対応コード & "コードの重複:" & skData.PrmGet(kvp.Value, "CT_A001") & " " & skData.PrmGet(kvp.Value, "CT_A011") & " " & skData.PrmGet(kvp.Value, "CT_A012")

                    Return False
                End If
                dicWKA001.Add(skData.PrmGet(kvp.Value, "CT_A001"), kvp.Key)
            Next

            ' With unmatched rows, the set is stored for later steps and the display flag
            ' "使用する_明細チェック" is reduced to "使用する".
            If Dic適用外明細.Count > 0 Then

                ctlD.ValueSet(dic設定, "dic星消去_発注図書明細チェック", Dic適用外明細)

                ' Item throws if the key is absent from dic設定, which the Catch turns into a logged
                ' False.
                If dic設定.Item("発注図書の明細表示機能使用フラグ") = "使用する_明細チェック" Then
                    dic設定.Item("発注図書の明細表示機能使用フラグ") = "使用する"
                End If
                If dic設定.Item("自動積み上げ").trim <> "する" Then
                    Return False   'NG
                End If

            Else
                Return True    'OK

            End If


            Exit Function


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Same shape as the Kanagawa routine, with three differences. Unit-price headings and
    ''' blank-coded "その他" rows in the document are ignored. Codes that differ can still match
    ''' through a code search. No duplicate-A001 check is made.
    ''' </summary>
    Public Function 発注図書明細との比較_広島県(Dic施工P明細 As Dictionary(Of String, String), ByVal dic設定 As Dictionary(Of String, Object), ByRef str未対応コード As String, ByVal blnリストチェックF As Boolean) As Boolean

        Try
            Dim ctlD As New SkClasses.Common.Dictionary
            Dim DicPDF明細一覧 As New Dictionary(Of String, Object)
            DicPDF明細一覧 = ctlD.ValueGet(dic設定, "DicPdf明細一覧", Nothing)

            If IsNothing(DicPDF明細一覧) Then
                Return True
            ElseIf DicPDF明細一覧.Count = 0 Then
                Return True
            End If

            Dim Dic適用外明細 As New Dictionary(Of String, String)

            For Each kvp In Dic施工P明細

                Dim bln適用外明細有りF行 As Boolean = False

                Dim str対応コード As String = skData.PrmGet(kvp.Value, "CT_対応コード")

                Dim strA001 As String = skData.PrmGet(kvp.Value, "CT_A001")
                Dim strA004 As String = skData.PrmGet(kvp.Value, "CT_A004")
                Dim str基準コード As String = skData.PrmGet(kvp.Value, "CT_基準コード")
                Dim strC012基準額 As String = skData.PrmGet(kvp.Value, "CT_C012")

                If blnリストチェックF = False AndAlso IsNumeric(strC012基準額) AndAlso CDec(strC012基準額) = 0 Then

                    bln適用外明細有りF行 = True

                    For Each kvpWK In DicPDF明細一覧
                        ' Names containing "単価】", and "その他" rows without a code, are skipped so
                        ' they can neither clear nor set the match flag.
                        If ctlD.ValueGet(kvpWK.Value, "名称", "").contains("単価】") = True Then
                            Continue For
                        End If

                        If ctlD.ValueGet(kvpWK.Value, "名称", "").contains("その他") = True AndAlso String.IsNullOrWhiteSpace(ctlD.ValueGet(kvpWK.Value, "コード", "")) = True Then
                            Continue For
                        End If

                        Dim strコード As String = ctlD.ValueGet(kvpWK.Value, "コード", "")

                        If str対応コード = strコード OrElse strA004 = strコード Then
                            bln適用外明細有りF行 = False
                            Exit For
                        End If
                    Next
                Else
                    ' The view model receives dic設定 before its コード検索 is used below, along with the
                    ' parameter-centre settings taken from the same dictionary.
                    Dim ctlK As New Kiniri_ViewModel
                    ctlK.dic設定 = dic設定
                    Dim dicパラメータセンタ設定 As Dictionary(Of String, Object) = ctlD.ValueGet(dic設定, "dicパラメータセンタ設定", Nothing)


                    For Each kvpWK In DicPDF明細一覧

                        If ctlD.ValueGet(kvpWK.Value, "名称", "").contains("単価】") = True Then
                            Continue For
                        End If

                        If ctlD.ValueGet(kvpWK.Value, "名称", "").contains("その他") = True AndAlso String.IsNullOrWhiteSpace(ctlD.ValueGet(kvpWK.Value, "コード", "")) = True Then
                            Continue For
                        End If

                        Dim strコード As String = ctlD.ValueGet(kvpWK.Value, "コード", "")

                        If str対応コード = strコード OrElse strA004 = strコード Then
                            bln適用外明細有りF行 = True

                            Exit For
                        Else

                            ' When the codes differ, both are looked up, and the row counts as
                            ' matched if the first hit for each has the same non-blank A001. For
                            ' example, two different codes whose first hits both carry A001 "100"
                            ' match. An empty result for either code skips the comparison for this
                            ' document row.
                            Dim dicKensakuResult As List(Of KensakuTaisyoMeisai_Model)

                            dicKensakuResult = ctlK.コード検索(str対応コード, dicパラメータセンタ設定)

                            If dicKensakuResult.Count = 0 Then
                            Else
                                Dim strA001_1 As String = dicKensakuResult(0).A001

                                dicKensakuResult = ctlK.コード検索(strコード, dicパラメータセンタ設定)

                                If dicKensakuResult.Count = 0 Then
                                Else
                                    Dim strA001_2 As String = dicKensakuResult(0).A001

                                    If strA001_1 = strA001_2 AndAlso String.IsNullOrWhiteSpace(strA001_1) = False Then
                                        bln適用外明細有りF行 = True
                                        Exit For
                                    End If
                                End If
                            End If


                        End If
                    Next
                End If

                ' Keys that are blank, contain "Xr", or start with "R" or "K" are never reported.
                If String.IsNullOrWhiteSpace(kvp.Key) = False AndAlso kvp.Key.Contains("Xr") = False AndAlso kvp.Key.StartsWith("R") = False AndAlso kvp.Key.StartsWith("K") = False AndAlso bln適用外明細有りF行 = False Then
                    If String.IsNullOrWhiteSpace(str未対応コード) = False Then
                        str未対応コード = str未対応コード & "[,]"
                    End If
                    str未対応コード = str未対応コード & "機労材区分=" & kvp.Key & ";対応コード=" & str対応コード & ";strA001=" & strA001 & ";strA004=" & strA004

                    Dim ctlFm As New H2_ViewModelClass
                    ctlD.ValueSet(Dic適用外明細, ctlFm.コード_先頭3バイト削除(str基準コード), "")

                End If

            Next


            ' Unlike the Kanagawa routine, any unmatched row returns False regardless of 自動積み上げ.
            If Dic適用外明細.Count > 0 Then

                ctlD.ValueSet(dic設定, "dic星消去_発注図書明細チェック", Dic適用外明細)

                If dic設定.Item("発注図書の明細表示機能使用フラグ") = "使用する_明細チェック" Then
                    dic設定.Item("発注図書の明細表示機能使用フラグ") = "使用する"
                End If
                Return False   'NG

            Else
                Return True    'OK

            End If


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Matches on category and base composition ratio instead of codes. A system row counts as
    ''' matched when some document row has the same converted SP category and a numerically equal
    ''' ratio. Every unmatched row is reported, with no key exclusions and no early return.
    ''' </summary>
    Public Function 発注図書明細との比較_大阪府(Dic施工P明細 As Dictionary(Of String, String), ByVal dic設定 As Dictionary(Of String, Object), ByRef str未対応コード As String, ByVal blnリストチェックF As Boolean) As Boolean

        Try
            Dim ctlD As New SkClasses.Common.Dictionary
            Dim DicPDF明細一覧 As New Dictionary(Of String, Object)
            DicPDF明細一覧 = ctlD.ValueGet(dic設定, "DicPdf明細一覧", Nothing)

            If IsNothing(DicPDF明細一覧) Then
                Return True
            ElseIf DicPDF明細一覧.Count = 0 Then
                Return True
            End If

            Dim Dic適用外明細 As New Dictionary(Of String, String)

            For Each kvp In Dic施工P明細

                Dim bln適用外明細有りF行 As Boolean = False

                Dim str対応コード As String = skData.PrmGet(kvp.Value, "CT_対応コード")

                Dim strA001 As String = skData.PrmGet(kvp.Value, "CT_A001")
                Dim strA004 As String = skData.PrmGet(kvp.Value, "CT_A004")
                Dim str基準コード As String = skData.PrmGet(kvp.Value, "CT_基準コード")
                Dim str基準額 As String = skData.PrmGet(kvp.Value, "CT_C012")

                Dim strWK行Key As String = kvp.Key
                ' Percent signs are removed so a value such as "12.5%" can be read as a number.
                Dim str基準構成比 As String = skData.skReplace(skData.PrmGet(kvp.Value, "CT_基準構成比"), "%", "")

                bln適用外明細有りF行 = False

                For Each kvpWK In DicPDF明細一覧

                    Dim strSP区分 As String = ctlD.ValueGet(kvpWK.Value, "SP区分", "")

                    ' Document categories use "9" where system row keys use "Xr", so the replace
                    ' lets them compare; for example, document SP区分 "91" becomes "Xr1" and matches
                    ' a row keyed "Xr1".
                    strSP区分 = skData.skReplace(strSP区分, "9", "Xr")

                    ' StrConv Narrow turns full-width digits and the percent sign into half-width
                    ' before the % is removed, so "１２．５％" becomes "12.5" and equals a system ratio
                    ' of "12.50%" under CDec.
                    Dim str基準構成比PDF As String = skData.skReplace(StrConv(ctlD.ValueGet(kvpWK.Value, "基準構成比", ""), VbStrConv.Narrow), "%", "")

                    ' If either the system ratio or the document ratio isn't numeric, that pair
                    ' can never match.
                    If IsNumeric(str基準構成比) AndAlso IsNumeric(str基準構成比PDF) Then
                        If strWK行Key = strSP区分 AndAlso CDec(str基準構成比) = CDec(str基準構成比PDF) Then

                            bln適用外明細有りF行 = True

                            Exit For
                        End If

                    End If
                Next

                If bln適用外明細有りF行 = False Then
                    If String.IsNullOrWhiteSpace(str未対応コード) = False Then
                        str未対応コード = str未対応コード & "[,]"
                    End If
                    str未対応コード = str未対応コード & "機労材区分=" & kvp.Key & ";対応コード=" & str対応コード & ";strA001=" & strA001 & ";strA004=" & strA004 & ";CT_基準構成比=" & str基準構成比

                    Dim ctlFm As New H2_ViewModelClass
                    ctlD.ValueSet(Dic適用外明細, "基準構成比不一致" & ctlFm.コード_先頭3バイト削除(str基準コード), "")

                End If

            Next


            ' Any unmatched row stores the set, adjusts the display flag as the other routines do,
            ' and returns False.
            If Dic適用外明細.Count > 0 Then

                ctlD.ValueSet(dic設定, "dic星消去_発注図書明細チェック", Dic適用外明細)

                If dic設定.Item("発注図書の明細表示機能使用フラグ") = "使用する_明細チェック" Then
                    dic設定.Item("発注図書の明細表示機能使用フラグ") = "使用する"
                End If
                Return False   'NG

            Else
                Return True    'OK

            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
End Class

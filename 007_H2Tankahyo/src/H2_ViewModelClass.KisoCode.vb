' Resolves unit-price codes against lookup tables shared through H2_SP_Yobidashi and registers
' what it finds for the view model. KisoKensaku_get fetches records through
' Ct.E25AB.E250PacGetData, assigns each one a key, and stores it in gdicT010, gdicT055 and the
' caller's KisoTanka list. kisotikan follows replacement chains in gdicT041, and the MakeKisoCode,
' CompareKisoCode and SerchKisoCode helpers build and compare codes whose first three characters
' form a prefix. The last two methods position a WPF DataGrid cursor and choose a menu type from
' parameter-center data.
Option Strict Off
Option Explicit On
Imports H2.Kiniri
Imports H2Classes.Model
Imports System.Windows
Imports System.Windows.Controls
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Common.WpfUtil
Imports H2.Innsatu
Imports H2.Kihon
Imports System.Diagnostics
Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' Returns False only for a blank code, for a group code equal to gstr単価表コード, or on an
    ''' exception; a failed lookup still returns True. strKey is passed ByVal, so the key
    ''' reassignments below affect only this call. The added records reach the caller through
    ''' lstKisoTanka and the shared gdicT010.
    ''' </summary>
    Public Function KisoKensaku_get(strKey As String, strCode As String,
                                    ByRef lstKisoTanka As List(Of KisoTanka),
                                    ByRef strMes As String, dic設定 As Dictionary(Of String, Object)) As Boolean
        ' Any exception is logged to the event log and the file log, and the method returns False.
        Try
            Dim dic As New SkClasses.Common.Dictionary
            Dim MathClass As New SkStringMath

            If String.IsNullOrWhiteSpace(strCode) = True Then
                Return False
            End If
            ' The three part keys and the other settings below are read from dic設定 and passed
            ' unchanged to E250PacGetData.
            Dim myPartKey1 As Integer = dic.ValueGet(dic設定, "L000", "")
            Dim myPartKey2 As Integer = dic.ValueGet(dic設定, "L001", "")
            Dim myPartKey3 As Integer = dic.ValueGet(dic設定, "L002", "")

            Dim strタイプ区分 As String = "D"

            ' strCode was already checked for blank above, so the first character always replaces
            ' the "D" default here.
            If String.IsNullOrWhiteSpace(strCode) = False Then
                strタイプ区分 = strCode.Substring(0, 1)
            End If
            ' From here strCode carries the three-character prefix, so characters 0 to 2 give the
            ' three sub-codes and the remainder is the group code.
            strCode = コード_先頭3バイト付加(strタイプ区分, strCode)


            Dim strSubCode1 As String = strCode.Substring(0, 1)
            Dim strSubCode2 As String = strCode.Substring(1, 1)
            Dim strSubCode3 As String = strCode.Substring(2, 1)
            Dim strGroupCode As String = コード_先頭3バイト削除(strCode)
            If strGroupCode = H2_SP_Yobidashi.gstr単価表コード Then Return False
            ' The group code is converted through the gdicT041 table before the lookup.
            strGroupCode = CodeOkikae(H2_SP_Yobidashi.gdicT041, strGroupCode)
            'タイプ（顔）1,2,3
            Dim B900 As String = dic.ValueGet(dic設定, "M900", "")
            Dim dateNendo As Date = dic.ValueGet(dic設定, "対象年度", "")
            Dim iTypeCnt As Integer = dic.ValueGet(dic設定, "タイプ", "")

            'パラメータセンタから歩掛生成
            Dim BmeisaiInf As New Dictionary(Of String, Object)
            Dim bmeisaiCnt As Integer = 0
            Dim ChkKey As Integer = 0
            Dim strErrMes = ""

            BmeisaiInf.Clear()

            Dim strパラ検索モード As String = ""
            ' The extended mode, which also includes reference and unit-price codes, is used only
            ' when the mode is not "再計算" and the 検索一覧 setting is the string "True".
            If H2_SP_Yobidashi.gstrMode = "再計算" Then
                strパラ検索モード = ""
            Else
                If dic.ValueGet(dic設定, "検索一覧", "") = "True" Then
                    strパラ検索モード = "参照と単価コードを含める"
                Else
                    strパラ検索モード = ""
                End If
            End If

            ' On success BmeisaiInf holds tab-delimited records keyed by the callee; on failure
            ' strErrMes carries the reason.
            If Ct.E25AB.E250PacGetData(myPartKey1, myPartKey2, myPartKey3, strSubCode1, strSubCode2, strSubCode3,
                                       strGroupCode, B900, dateNendo, iTypeCnt, BmeisaiInf, bmeisaiCnt, ChkKey, strErrMes,
                                       strパラ検索モード) = True Then
                If BmeisaiInf.Count > 0 Then
                    ' Only the first record's A001 is checked against the requested group code,
                    ' and a mismatch only shows a message, so processing continues.
                    If skData.PrmGet(BmeisaiInf.Values(0), "A001", vbTab) <> strGroupCode Then
                        MessageBox.Show("E250PacGetDataメソッドで､呼んだコード[" & strGroupCode & "]と戻ってきたコード[" & skData.PrmGet(BmeisaiInf.Values(0), "A001", vbTab) & "]が相違しています。")
                    End If

                    ' In normal mode, or when the caller's key is already a T010 key, only the
                    ' first returned record is kept.
                    If strパラ検索モード = "" OrElse (Not String.IsNullOrWhiteSpace(strKey) AndAlso strKey.StartsWith("T010")) Then
                        '取得件数が1件超の場合　１件のDictionaryにする
                        If BmeisaiInf.Count > 1 Then
                            BmeisaiInf = New Dictionary(Of String, Object) From {
                        {BmeisaiInf.Keys(0), BmeisaiInf.Values(0)}
                    }
                        End If
                    End If

                    ' The loop runs over a snapshot list, so the body can overwrite BmeisaiInf
                    ' entries by key while it iterates.
                    For Each pdfReader In BmeisaiInf.ToList()
                        Dim strA001 As String = skData.PrmGet(pdfReader.Value, "A001", vbTab)
                        Dim st参照コード As String = skData.PrmGet(pdfReader.Value, "A005", vbTab)
                        ' When item-specific dates are enabled, the name, spec and unit (A011,
                        ' A012, A014) are replaced from the priority parameter center. This
                        ' happens only if the search finds exactly one hit whose A010 equals the
                        ' full prefixed code.
                        If dic.ValueGet(dic設定, "工種別歩掛年月日", "") = "有" Then
                            Dim KiniriVm As New Kiniri_ViewModel
                            dic.ValueSet(KiniriVm.dic設定, "歩掛年月", dic設定("歩掛年月"))
                            Dim dicPdf_Model As Dictionary(Of String, Object) = Global_Variable.dicパラメータセンタ_優先順
                            Dim objModels As List(Of KensakuTaisyoMeisai_Model) = KiniriVm.コード検索(strA001, dicPdf_Model)
                            If objModels.Count = 1 AndAlso
                               objModels(0).A010 = strCode Then
                                BmeisaiInf(pdfReader.Key) = skData.PrmSet(BmeisaiInf(pdfReader.Key), "A011=" & objModels(0).pdf名称, vbTab)
                                BmeisaiInf(pdfReader.Key) = skData.PrmSet(BmeisaiInf(pdfReader.Key), "A012=" & objModels(0).pdf規格, vbTab)
                                BmeisaiInf(pdfReader.Key) = skData.PrmSet(BmeisaiInf(pdfReader.Key), "A014=" & objModels(0).pdf単位, vbTab)
                            End If
                        End If
                        Dim value As String = BmeisaiInf(pdfReader.Key)
                        Dim IsFind As Boolean = False
                        ' The search looks for a gdicT055 entry whose A001 matches this record's
                        ' A001 or its reference code A005, and the first match supplies the key. A
                        ' code of three characters or fewer never matches.
                        For Each kvpT055 In H2_SP_Yobidashi.gdicT055
                            If strCode.Length > 3 Then
                                If skData.PrmGet(kvpT055.Value, "A001", vbTab) = strA001 OrElse
                                   (Not String.IsNullOrWhiteSpace(st参照コード) AndAlso skData.PrmGet(kvpT055.Value, "A001") = st参照コード) Then
                                    strKey = kvpT055.Key
                                    IsFind = True
                                    Exit For
                                End If
                            End If
                        Next


                        ' In extended mode an unmatched record receives a new T055 key one above
                        ' the highest existing suffix under the same first two parts. For example,
                        ' if the largest existing suffix is 0003, the number 4 is formatted with
                        ' "D4". If no key shares the prefix, iMaxNum stays -1 and 0 is formatted.
                        If IsFind = False AndAlso strパラ検索モード = "参照と単価コードを含める" Then
                            If Split(strKey, "_").Count = 3 Then
                                Dim iMaxNum As Integer = -1
                                Dim strBefor As String = Split(strKey, "_")(0) & "_" & Split(strKey, "_")(1)
                                For Each kvpT055 In H2_SP_Yobidashi.gdicT055
                                    If kvpT055.Key.StartsWith(strBefor) Then
                                        If Split(kvpT055.Key, "_").Count = 3 Then
                                            If CInt(Split(kvpT055.Key, "_")(2)) > iMaxNum Then
                                                iMaxNum = CInt(Split(kvpT055.Key, "_")(2))
                                            End If
                                        End If
                                    End If
                                Next
                                strKey = strBefor & "_" & MathClass.StrSuti("D4", iMaxNum + 1)
                                H2_SP_Yobidashi.gdicT055.Add(strKey, "A001=" & strA001)
                                Dim recKisoTanka As IEnumerable(Of KisoTanka) =
                           lstKisoTanka.Where(Function(d) d.A001 = strA001)
                                ' If exactly one list item has this A001, it is linked to the new
                                ' key, the record goes into gdicT010, and the rest of this
                                ' iteration is skipped. Otherwise the code falls through to the
                                ' general key handling.
                                If recKisoTanka.Count = 1 Then
                                    recKisoTanka.First().dicNo = strKey
                                    dic.ValueSet(H2_SP_Yobidashi.gdicT010, strKey, value)
                                    Continue For
                                End If
                            End If
                        End If
                        ' A blank key, or a two-part non-T055 key with a numeric second part above
                        ' 1005, is replaced by a new T010 key built from the list size. For
                        ' example, 4 items give "T010_1" plus the "D3" form of 5, and a key such
                        ' as "T010_2001" is replaced this way.
                        If String.IsNullOrWhiteSpace(strKey) = True OrElse (Not strKey.StartsWith("T055") AndAlso
                            Split(strKey, "_").Count = 2 AndAlso
                            IsNumeric(Split(strKey, "_")(1)) AndAlso CInt(Split(strKey, "_")(1)) > 1005) Then
                            strKey = "T010_1" & MathClass.StrSuti("D3", lstKisoTanka.Count + 1)
                        End If

                        ' When the key is already taken and the stored name, spec or unit differ
                        ' from the new record, a T055 key with a numeric third part above 2000
                        ' moves up by one. For example, "T055_1_2003" becomes "T055_1_2004".
                        If H2_SP_Yobidashi.gdicT010.ContainsKey(strKey) Then
                            Dim strValue010 As String = H2_SP_Yobidashi.gdicT010(strKey)
                            Dim strA001_list As String = skData.PrmGet(strValue010, "A011", vbTab)
                            Dim strA002_list As String = skData.PrmGet(strValue010, "A012", vbTab)
                            Dim strA003_list As String = skData.PrmGet(strValue010, "A014", vbTab)
                            '010の名称などが異なっていれば追加
                            Dim strA001_010 As String = skData.PrmGet(value, "A011", vbTab)
                            Dim strA002_010 As String = skData.PrmGet(value, "A012", vbTab)
                            Dim strA003_010 As String = skData.PrmGet(value, "A014", vbTab)
                            If strA001_list <> strA001_010 OrElse
                                strA002_list <> strA002_010 OrElse
                                strA003_list <> strA003_010 Then
                                If String.IsNullOrWhiteSpace(strKey) = True OrElse (strKey.StartsWith("T055") AndAlso
                                    Split(strKey, "_").Count = 3 AndAlso
                                    IsNumeric(Split(strKey, "_")(2)) AndAlso CInt(Split(strKey, "_")(2)) > 2000) Then
                                    strKey = Split(strKey, "_")(0) & "_" & Split(strKey, "_")(1) & "_" & MathClass.StrSuti("D4", CInt(Split(strKey, "_")(2)) + 1)
                                End If
                            End If
                        End If
                        ' The record is added to gdicT010, and through Set_lstKisoTanka to the
                        ' list, only if its final key is still unused. A record that keeps a taken
                        ' key is dropped.
                        If H2_SP_Yobidashi.gdicT010.ContainsKey(strKey) = False Then
                            Dim strDic954 As New Dictionary(Of String, String)
                            strDic954.Add(strKey, value)
                            H2_SP_Yobidashi.gdicT010.Add(strKey, value)
                            Set_lstKisoTanka(lstKisoTanka, strDic954, dic設定)
                        End If
                        Trace.WriteLine("T010_2001 無し")
                    Next
                Else
                    Trace.WriteLine("T010_2001 無し")
                End If
            Else
                ' For a "does not exist" error, the message minus its instruction text is stored
                ' under "Master検索" in dic設定 with a "読込ERR=" prefix, so the caller can show it.
                If String.IsNullOrWhiteSpace(strErrMes) = False AndAlso
                    strErrMes.Contains("は存在しません") Then
                    dic.ValueSet(dic設定, "Master検索", "読込ERR=" & skData.skReplace(strErrMes, "この行をダブルクリック→存在するコードを入力してください。", ""))
                End If
                Trace.WriteLine("Ct.E25AB.E250PacGetData " & strErrMes)
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Follows replacement links in gdicT041, where each A001 that matches the current code
    ''' (ignoring the prefix) is replaced by its A011. Each pass applies one link, and the loop
    ''' stops at the first pass that changes nothing. The pass count is capped at the table size, so
    ''' a cycle cannot loop forever. For example, with A→B and B→C, the passes give B, then C, then
    ''' no change, and C is returned. An empty table returns the input, and an exception returns "".
    ''' </summary>
    Public Function kisotikan(strCode As String) As String
        Try
            Dim skData As New SkClasses.Common.SkStringMath.SkStringData
            Dim Find_code As String = strCode
            Dim henkan_code As String = ""
            For k1 As Integer = 0 To H2_SP_Yobidashi.gdicT041.Count - 1
                henkan_code = Find_code
                For Each kvp041 As KeyValuePair(Of String, String) In H2_SP_Yobidashi.gdicT041
                    If CompareKisoCode(strCode, skData.PrmGet(kvp041.Value, "A001", vbTab)) = True Then
                        Find_code = skData.PrmGet(kvp041.Value, "A011", vbTab)
                        strCode = Find_code
                        Exit For
                    End If
                Next
                ' If the pass made no change, no later pass can change anything either, so the
                ' loop ends.
                If henkan_code = Find_code Then
                    Exit For
                End If
            Next
            kisotikan = Find_code
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            kisotikan = ""
        End Try
    End Function

    ''' <summary>
    ''' Builds a prefixed code from the first character of A006, A007 and A008 followed by A001. A
    ''' space is appended before taking each character, so an empty field yields a space. For
    ''' example, "D", "" and "1" with A001 "12345" give "D 112345".
    ''' </summary>
    Public Function MakeKisoCode(strValue As String) As String
        Try
            Dim skData As New SkClasses.Common.SkStringMath.SkStringData
            Dim strSubCode1 As String = Mid(skData.PrmGet(strValue, "A006", vbTab) & " ", 1, 1)
            Dim strSubCode2 As String = Mid(skData.PrmGet(strValue, "A007", vbTab) & " ", 1, 1)
            Dim strSubCode3 As String = Mid(skData.PrmGet(strValue, "A008", vbTab) & " ", 1, 1)
            Dim strCode As String = skData.PrmGet(strValue, "A001", vbTab)
            ' An A001 longer than three characters with a space at index 2 is treated as already
            ' prefixed and returned unchanged.
            If strCode.Length > 3 AndAlso strCode.Substring(2, 1) = " " Then
                Return strCode
            End If
            MakeKisoCode = strSubCode1 & strSubCode2 & strSubCode3 & strCode
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MakeKisoCode = ""
        End Try
    End Function

    ''' <summary>
    ''' Unlike the string overload, the fields are joined as they are, with no padding of empty
    ''' parts.
    ''' </summary>
    Public Function MakeKisoCode(recKisoTanka As KisoTanka) As String
        Try
            MakeKisoCode = recKisoTanka.区分 & recKisoTanka.ユーザー & recKisoTanka.タイプ & recKisoTanka.A001
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MakeKisoCode = ""
        End Try
    End Function

    Public Function MakeKisoCode(recTankahyo_Meisai As Tankahyou_Meisai) As String
        Try
            MakeKisoCode = recTankahyo_Meisai.区分 & recTankahyo_Meisai.ユーザー & recTankahyo_Meisai.タイプ & recTankahyo_Meisai.A001
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MakeKisoCode = ""
        End Try
    End Function

    ''' <summary>
    ''' Two codes are equal when they match after their first three characters are removed, and a
    ''' code of three characters or fewer never matches. A Nothing argument raises an exception that
    ''' is caught and reported as False.
    ''' </summary>
    Public Function CompareKisoCode(strCode1 As String, strCode2 As String) As Boolean

        Try
            If strCode1.Length <= 3 Or strCode2.Length <= 3 Then Return False

            If コード_先頭3バイト削除(strCode1) = コード_先頭3バイト削除(strCode2) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the value of the first key in dictionary enumeration order that matches strCode
    ''' ignoring the prefix, or "" when none matches.
    ''' </summary>
    Public Function SerchKisoCode(dic As Dictionary(Of String, String), strCode As String) As String
        Try

            For Each kvp As KeyValuePair(Of String, String) In dic
                If CompareKisoCode(kvp.Key, strCode) = True Then
                    Return kvp.Value
                End If
            Next

            SerchKisoCode = ""
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            SerchKisoCode = ""
        End Try
    End Function

    ''' <summary>
    ''' Out-of-range row or column indexes return at once without moving the focus.
    ''' </summary>
    Public Sub DataGridSelectCell(dgTgt As DataGrid, row As Integer, column As Integer, Optional isBeginEdit As Boolean = False)
        Try
            If row < 0 OrElse dgTgt.Items.Count <= row OrElse
               column < 0 OrElse dgTgt.Columns.Count <= column Then Return
            Dim pos As New DataGridCellInfo(dgTgt.Items(row), dgTgt.Columns(column))
            dgTgt.Focus()                  ' Cellをクリックした状態にする
            dgTgt.CurrentCell = pos         ' Cellを選択する
            ' Through late binding, each row above the target whose 選択条件 splits on the whole "[,]"
            ' string into more than five parts gets its sixth part copied into 詳細な指定. Rows at or
            ' below the target are left as they are.
            For i As Integer = 0 To row - 1
                If Split(dgTgt.ItemsSource.Cast(Of Object).ElementAtOrDefault(i).選択条件, "[,]").Count > 5 Then
                    dgTgt.ItemsSource.Cast(Of Object).ElementAtOrDefault(i).詳細な指定 = Split(dgTgt.ItemsSource.Cast(Of Object).ElementAtOrDefault(i).選択条件, "[,]")(5)
                End If
            Next
            If isBeginEdit = True Then dgTgt.BeginEdit()    ' 編集モード

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the menu type of the first "|"-separated parameter record that applies, or "" if
    ''' none does.
    ''' </summary>
    Public Function get_フォントサイズ選択メニュー(dic設定 As Dictionary(Of String, Object)) As String
        Try
            Dim skData As New SkStringData
            Dim strFInd As String = dic設定("フォントサイズ選択メニューフラグ")
            Dim fldnames As String() = skData.ParameterCenter属性名配列(strFInd)
            Dim strメニュータイプ As String = ""
            Dim str適用製品区分 As String = ""
            Dim str適用基準単価 As String = ""
            Dim IsFind As Boolean = False
            For Each st適用種別データ In Split(strFInd, "|")
                strメニュータイプ = skData.ParameterCenter値取出(dic設定("歩掛年月"), st適用種別データ, fldnames, "メニュータイプ")
                str適用製品区分 = skData.ParameterCenter値取出(dic設定("歩掛年月"), st適用種別データ, fldnames, "適用製品区分")
                str適用基準単価 = skData.ParameterCenter値取出(dic設定("歩掛年月"), st適用種別データ, fldnames, "適用基準単価")
                If String.IsNullOrWhiteSpace(str適用製品区分) = False Then
                    ' Uppercasing and then widening lets "ct", "CT" and full-width forms all
                    ' match.
                    Dim st適用製品区分 As String = StrConv(UCase(str適用製品区分), VbStrConv.Wide)
                    ' A CT record applies only when gblnEH公土研 is False. If it lists base unit
                    ' prices, that text must also contain the current 適用基準単価.
                    If st適用製品区分 = StrConv(UCase("CT"), VbStrConv.Wide) Then
                        If H2_SP_Yobidashi.gblnEH公土研 = True Then
                            Continue For
                        End If
                        If String.IsNullOrWhiteSpace(str適用基準単価) = False Then
                            If str適用基準単価.Contains(dic設定("適用基準単価")) = False Then
                                Continue For
                            End If
                            IsFind = True
                            Exit For
                        Else
                            IsFind = True
                            Exit For
                        End If
                    ElseIf st適用製品区分 = StrConv(UCase("EH"), VbStrConv.Wide) Then
                        If H2_SP_Yobidashi.gblnEH公土研 = True Then
                            IsFind = True
                            Exit For
                        Else
                            Continue For
                        End If
                    End If
                End If
            Next
            ' When nothing applies, the menu type read from the last record examined is discarded.
            If IsFind = False Then strメニュータイプ = ""
            Return strメニュータイプ
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function

End Class

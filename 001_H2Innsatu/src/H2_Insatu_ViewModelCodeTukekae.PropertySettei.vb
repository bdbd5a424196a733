' Reads the code-renumbering settings into parallel 21-slot arrays, either from a settings grid or
' from a semicolon-style parameter string. In both readers, slots 0–9 hold the direct-work items
' and slots 11–20 hold the expense items, and blank or zero start and step values are normalised
' to 1. A recursive walk over the tree view builds a per-record dictionary of hierarchy depth,
' level serial, counting ID, design number and detail kind. A row-comparison routine then uses
' that data to record, in a shared work dictionary, which earlier record a row should take its
' code from. Every routine logs exceptions to the event log and the file log and returns False
' instead of throwing.
Imports System.ComponentModel
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Kihon
Imports H2.Kihon.Tab_KihonHyouji
Imports H2.Kihon.Tab_KihonHyouji_Model
Imports H2.Select
Imports H2Classes.Model
Imports SkClasses
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Model
Imports SkClasses.Protection
Imports SkClasses.WPF
Imports SkClasses.WPF.Design
Imports SkClasses.Win.SkGcSpread

Imports H2Classes.ViewModel.Abstract

Partial Public Class H2_Insatu_ViewModelCodeTukekae
    Implements INotifyPropertyChanged
    Implements IDisposable

#Region "関数名: メソッド名 Sub名 Functionの名前、など"


#Region "関数名: Boolean CodeDouitu_Sub"

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CodeDouitu_Sub(ByVal strMode As String, ByRef dicHyoWork As Dictionary(Of Decimal, String), ByRef dicHyoW As Dictionary(Of Decimal, String), ByRef dicZenkaiID As Dictionary(Of Integer, Integer), ByVal recNo As Integer, ByVal rec_key As Integer, ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040)) As Boolean

        ' Returns True on every normal path, including a non-match, so the result only signals
        ' success. The real output is an entry added to dicHyoWork for rec_key when row recNo
        ' matches row rec_key. Both numbers index lstU000_U040_Kijyun directly, so an out-of-range
        ' value throws and ends in False.
        Try
            Dim sk1 As New SkStringData

            ' A row is never compared with itself.
            If recNo = rec_key Then
                Return True
            End If

            '前回印鑑
            '前行が経費内訳行の時は、前回ixがあるはず。
            Dim bl_prx_Hit As Boolean = False
            ' A hit needs three things: an entry for recNo in dicHyoW, a numeric カウントID inside
            ' that entry, and that ID present as a key of dicZenkaiID.
            If dicHyoW.ContainsKey(recNo) AndAlso IsNumeric(sk1.PrmGet(dicHyoW(recNo), "カウントID")) AndAlso dicZenkaiID.ContainsKey(CInt(sk1.PrmGet(dicHyoW(recNo), "カウントID"))) Then
                bl_prx_Hit = True
            End If

            ' With no previous-run hit and no work entry for recNo, there is nothing to inherit
            ' from, so the row is skipped without recording anything.
            If bl_prx_Hit = False AndAlso (Not dicHyoWork.ContainsKey(recNo)) Then
                Return True 'この行の経費内訳フラグがON
                'パスする
                'Insert行でもパスする
            End If

            ' In print mode, each row's counting ID is replaced by the ｺｰﾄﾞ_編集 value from its 予備2
            ' parameters when that value is not blank. Rows whose resulting IDs differ are treated
            ' as different and left unrecorded.
            If strMode = "印刷" Then
                Dim KAIS_recno_測定種別All_ As String = lstU000_U040_Kijyun(recNo).U040_A000_カウントID
                If Not String.IsNullOrWhiteSpace(sk1.PrmGet(lstU000_U040_Kijyun(recNo).U040_M900_M_予備2, "ｺｰﾄﾞ_編集")) Then
                    KAIS_recno_測定種別All_ = sk1.PrmGet(lstU000_U040_Kijyun(recNo).U040_M900_M_予備2, "ｺｰﾄﾞ_編集")
                End If
                Dim KAIS_key_測定種別All_ As String = lstU000_U040_Kijyun(rec_key).U040_A000_カウントID
                If Not String.IsNullOrWhiteSpace(sk1.PrmGet(lstU000_U040_Kijyun(rec_key).U040_M900_M_予備2, "ｺｰﾄﾞ_編集")) Then
                    KAIS_key_測定種別All_ = sk1.PrmGet(lstU000_U040_Kijyun(rec_key).U040_M900_M_予備2, "ｺｰﾄﾞ_編集")
                End If
                If KAIS_recno_測定種別All_ <> KAIS_key_測定種別All_ Then
                    Return True
                End If
            End If

            ' Name, specification, unit and keyword must all be equal. Any difference returns True
            ' without adding an entry.
            If lstU000_U040_Kijyun(recNo).U040_A011_名称 = lstU000_U040_Kijyun(rec_key).U040_A011_名称 AndAlso
            lstU000_U040_Kijyun(recNo).U040_A012_規格 = lstU000_U040_Kijyun(rec_key).U040_A012_規格 AndAlso
            lstU000_U040_Kijyun(recNo).U040_A014_単位 = lstU000_U040_Kijyun(rec_key).U040_A014_単位 AndAlso
            lstU000_U040_Kijyun(recNo).U040_A015_キーワード_経費明細_最低制限価格_調整変数 = lstU000_U040_Kijyun(rec_key).U040_A015_キーワード_経費明細_最低制限価格_調整変数 Then

            Else
                Return True
            End If

            ' Unit price, quantity and total must match, and then the four formulas must also
            ' match, before an entry is written.
            If lstU000_U040_Kijyun(recNo).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる = lstU000_U040_Kijyun(rec_key).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる AndAlso
                lstU000_U040_Kijyun(recNo).U040_C013_表題数量_経費明細_最低制限価格_調整率 = lstU000_U040_Kijyun(rec_key).U040_C013_表題数量_経費明細_最低制限価格_調整率 AndAlso
                lstU000_U040_Kijyun(recNo).U040_C014_表題合計_経費明細_最低制限価格_調整金額 = lstU000_U040_Kijyun(rec_key).U040_C014_表題合計_経費明細_最低制限価格_調整金額 Then


                If lstU000_U040_Kijyun(recNo).U040_M010_名称計算式 = lstU000_U040_Kijyun(rec_key).U040_M010_名称計算式 AndAlso
                lstU000_U040_Kijyun(recNo).U040_M011_規格計算式 = lstU000_U040_Kijyun(rec_key).U040_M011_規格計算式 AndAlso
                lstU000_U040_Kijyun(recNo).U040_M013_単位計算式 = lstU000_U040_Kijyun(rec_key).U040_M013_単位計算式 AndAlso
                lstU000_U040_Kijyun(recNo).U040_M014_単価計算式_経費明細_金額計算式 = lstU000_U040_Kijyun(rec_key).U040_M014_単価計算式_経費明細_金額計算式 Then
                    ' When recNo already has a work entry, it is chained. For example, recNo=5
                    ' with dicHyoWork(5)="新コード=A" and rec_key=8 gives
                    ' dicHyoWork(8)="参照レコードNo=5;新コード=A". If rec_key already has an entry, Add
                    ' throws and the function returns False.
                    If dicHyoWork.ContainsKey(recNo) Then
                        dicHyoWork.Add(rec_key, "参照レコードNo=" & recNo & ";" & dicHyoWork(recNo))
                    Else
                        ' Without an existing entry for recNo, the value records only the source
                        ' record. For recNo=5 it is "新コード=前回レコードNo=5".
                        dicHyoWork.Add(rec_key, "新コード=" & "前回レコードNo=" & recNo)
                    End If
                End If

            End If


            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

#End Region

    ''' <summary>
    ''' 全表用_辞書_階層の再帰的コード付
    ''' </summary>
    ''' <param name="dicKaiso">　戻り値</param>
    ''' <param name="strRenbanKey">更新用の次レベル連番</param>
    ''' <param name="tv_Model">tv_Model(k).Children</param>
    ''' <param name="intSekeiNo"></param>
    ''' <param name="strMeisaiKubun"></param>
    ''' <param name="dicABC">連番としてのカウンタ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function lstZenhyoListAll_DicKaiso_Make(ByRef dicKaiso As Dictionary(Of Decimal, String), ByVal strRenbanKey As String,
                                                    ByVal tv_Model As IEnumerable(Of TreeView_Model),
                                                    ByVal intSekeiNo As Integer, ByVal strMeisaiKubun As String, ByRef dicABC As Dictionary(Of String, Integer),
                                                    ByVal intLevel_keihi As Integer) As Boolean
        ' Walks the tree depth-first and adds one parameter string per record to dicKaiso. dicABC
        ' carries a running counter per parent serial key across the whole walk.
        Try

            For Each tv As TreeView_Model In tv_Model

                Dim strHyoki As String = ""
                ' ID \ 10 picks the node category. Category 2 adds nothing and does not visit its
                ' children, so the whole subtree is left out.
                If tv.ID \ 10 = 2 Then
                    ' 共通費計上レベルの場合

                Else
                    Dim sk1 As New SkStringMath

                    ' Category 1 starts a direct-work design. An ID of 13 gives design number 3
                    ' Mod 10 + 1 = 4. Because intSekeiNo and strMeisaiKubun are reassigned here,
                    ' later siblings in this loop and all descendants inherit the new values.
                    If tv.ID \ 10 = 1 Then
                        intSekeiNo = tv.ID Mod 10 + 1
                        strMeisaiKubun = "直工積上"
                    End If
                    ' Category 3 switches to expenses and does not advance the counter, so dicABC
                    ' must already hold strRenbanKey. If the key is missing, the lookup below
                    ' throws and the walk returns False.
                    If tv.ID \ 10 = 3 Then
                        strMeisaiKubun = "経費積上"
                    Else
                        ' The first child under a key gets 0 and each later one adds 1. Under key
                        ' "1", children become "1-0" and "1-1", and a child of "1-0" becomes
                        ' "1-0-0".
                        If dicABC.ContainsKey(strRenbanKey) Then
                            dicABC(strRenbanKey) = dicABC(strRenbanKey) + 1
                        Else
                            dicABC.Add(strRenbanKey, 0)
                        End If
                    End If
                    strHyoki = strRenbanKey & "-" & dicABC(strRenbanKey)
                    ' Only nodes with a positive record number and level are stored. Depth is
                    ' shifted by intLevel_keihi. A repeated RecNo makes Add throw, which ends the
                    ' walk with False.
                    If tv.RecNo > 0 AndAlso tv.Level > 0 Then
                        dicKaiso.Add(tv.RecNo, "階層の深さ=" & (tv.Level + intLevel_keihi).ToString & ";レベル連番=" & strHyoki & ";カウントID=" & tv.ID.ToString & ";設計番号=" & intSekeiNo & ";明細区分=" & strMeisaiKubun & ";Text=" & tv.Text)
                    End If

                    If tv.Children.Count > 0 Then
                        ' A failure below is logged there and ends this pass with False.
                        If Not lstZenhyoListAll_DicKaiso_Make(dicKaiso, strHyoki, tv.Children, intSekeiNo, strMeisaiKubun, dicABC, intLevel_keihi) Then
                            Return False
                        End If
                    End If
                End If
            Next

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' 付替方法の設定 gcSSからの取込み
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Set_Property_gcSS(ByRef gcSS As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
                                       ByRef strLevelYusen As String, ByRef intLevel_Cyokuko As Integer, ByRef intLevel_Keihi As Integer,
                                       ByRef strTateYoko As String, ByRef strCodeDoitu As String, ByRef strGasanCode As String,
                                       ByRef strCheck() As String, ByRef strCheck_Keihi() As String, ByRef strKomokumei() As String,
                                       ByRef strFormat() As String, ByRef strFormat_Keihi() As String,
                                       ByRef intKaishiP() As Integer, ByRef intKaishiP_Keihi() As Integer,
                                       ByRef intStep() As Integer, ByRef intStep_Keihi() As Integer, ByRef str明細種類リスト As String,
                                       ByVal dic定数 As Dictionary(Of String, Object)) As Boolean

        ' Reads the settings block from column 4, rows 3–9, and then the per-item tables. Cell
        ' values are Objects, so they are converted implicitly when assigned to the String and
        ' Integer outputs.
        Try

            strLevelYusen = Trim((gcSS.Cells(3, 4).Value))
            intLevel_Cyokuko = (gcSS.Cells(4, 4).Value)
            intLevel_Keihi = (gcSS.Cells(5, 4).Value)
            strTateYoko = gcSS.Cells(6, 4).Value
            ' ABC direction requires level priority, so the grid cell and the returned value are switched on here.
            If Trim(LCase(strTateYoko)) = LCase("A-B-C") AndAlso LCase(strLevelYusen) = LCase("False") Then
                MessageBox.Show("付け替え方法がABC形式の時、レベル優先指定は、「On」しておく必要があるので、設定を変更します。")
                gcSS(3, 4).Value = True 'レベル優先する
                strLevelYusen = "True"
            End If

            strCodeDoitu = gcSS.Cells(7, 4).Value
            strGasanCode = gcSS.Cells(8, 4).Value
            str明細種類リスト = gcSS.Cells(9, 4).Value

            ' Both tables start at row 14 and span 10 rows. The columns from 10 onward fill slots
            ' 0–9, and the columns from 0 onward fill slots 11–20, as chosen inside
            ' Set_Property_gcSS_Sub.
            Dim rowOffset As Integer = 14
            Dim colOffset As Integer = 10
            Set_Property_gcSS_Sub(rowOffset, colOffset, strCheck, strCheck_Keihi, strFormat, strFormat_Keihi, strKomokumei, intKaishiP, intKaishiP_Keihi, intStep, intStep_Keihi, gcSS)

            colOffset = 0
            Set_Property_gcSS_Sub(rowOffset, colOffset, strCheck, strCheck_Keihi, strFormat, strFormat_Keihi, strKomokumei, intKaishiP, intKaishiP_Keihi, intStep, intStep_Keihi, gcSS)


            ' A checked item with a blank format first gets "空白_#". The loop then stops at the
            ' first checked item whose format has no '#', for either the direct-work or the
            ' expense side. That item's name is shown and the settings are rejected with False.
            ' Slot 11 is excluded from the '#' check.
            Dim Formatが無いが設定が有る明細 As String = ""
            ' All output arrays must have at least 21 elements, or indexing here throws and the
            ' method returns False.
            For i As Integer = 0 To 20
                If strCheck(i) = "True" AndAlso String.IsNullOrWhiteSpace(strFormat(i)) Then
                    strFormat(i) = "空白_#"
                End If
                If strCheck_Keihi(i) = "True" AndAlso String.IsNullOrWhiteSpace(strFormat_Keihi(i)) Then
                    strFormat_Keihi(i) = "空白_#"
                End If

                If i <> 11 Then
                    If strCheck(i) = "True" AndAlso strFormat(i).Contains("#") = False Then
                        Formatが無いが設定が有る明細 = strKomokumei(i) & "  "
                        Exit For
                    ElseIf strCheck_Keihi(i) = "True" AndAlso strFormat_Keihi(i).Contains("#") = False Then
                        Formatが無いが設定が有る明細 = strKomokumei(i) & "  "
                        Exit For
                    End If
                End If
            Next
            If Formatが無いが設定が有る明細 <> "" Then
                MessageBox.Show("項目[" & Formatが無いが設定が有る明細.Trim & "]に、コード付替のチェックはついていますが、有効なフォーマットが設定されていません。" & vbCrLf &
            "フォーマットに必ず　#　（シャープ・いげた）を1つ以上含めるか、" & vbCrLf &
            "項目[" & Formatが無いが設定が有る明細.Trim & "]のチェック✔を外してください。" & vbCrLf & vbCrLf &
            "この明細の「コード」を空白にしたいときは、[空白_#] のように指定してください。　　", "フォーマットチェック",
            MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return False
            End If
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 付替方法の設定 gcSSからの取込み サブ
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Set_Property_gcSS_Sub(ByVal intRowOffset As Integer, ByVal intColOffset As Integer,
                                           ByVal strCheck() As String, ByVal strCheck_Keihi() As String,
                                           ByVal strFormat() As String, ByVal strFormat_Keihi() As String,
                                           ByVal strKomokumei() As String,
                                           ByVal intKaishiP() As Integer, ByVal intKaishiP_Keihi() As Integer,
                                           ByVal intStep() As Integer, ByVal intStep_Keihi() As Integer, ByVal gcSS As GrapeCity.Windows.SpreadGrid.GcSpreadGrid) As Boolean
        ' The arrays are passed ByVal, but as arrays they still share their elements with the
        ' caller, so the writes below land in the caller's arrays.
        Dim offset直工or経費 As Integer = 0
        Try

            ' Column offset 10 maps to slots 0–9. Any other offset maps to slots 11–20.
            If intColOffset = 10 Then
                offset直工or経費 = 0 '直工の場合
            Else
                offset直工or経費 = 11 '経費の場合
            End If
            ' For each of the 10 rows, the columns after the offset are read in a fixed order.
            ' They are the item name, direct-work check, direct-work format, start and step, then
            ' the expense check, format, start and step.
            For i As Integer = 0 To 9
                strKomokumei(offset直工or経費 + i) = gcSS.Cells(i + intRowOffset, intColOffset + 1).Value
                strCheck(offset直工or経費 + i) = gcSS.Cells(i + intRowOffset, intColOffset + 2).Value
                strFormat(offset直工or経費 + i) = gcSS.Cells(i + intRowOffset, intColOffset + 3).Value
                Set_Property_gcSS_Sub2(intKaishiP(offset直工or経費 + i), gcSS.Cells(i + intRowOffset, intColOffset + 4).Value)
                Set_Property_gcSS_Sub2(intStep(offset直工or経費 + i), gcSS.Cells(i + intRowOffset, intColOffset + 5).Value)
                strCheck_Keihi(offset直工or経費 + i) = gcSS.Cells(i + intRowOffset, intColOffset + 6).Value
                strFormat_Keihi(offset直工or経費 + i) = gcSS.Cells(i + intRowOffset, intColOffset + 7).Value
                Set_Property_gcSS_Sub2(intKaishiP_Keihi(offset直工or経費 + i), gcSS.Cells(i + intRowOffset, intColOffset + 8).Value)
                Set_Property_gcSS_Sub2(intStep_Keihi(offset直工or経費 + i), gcSS.Cells(i + intRowOffset, intColOffset + 9).Value)

            Next
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 付替方法の設定 gcSSからの取込み サブ 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Sub Set_Property_gcSS_Sub2(ByRef int As Integer, ByVal str As String)

        ' Non-numeric text and a trimmed "0" both become 1. So "abc" gives 1, " 0 " gives 1, and
        ' "5" gives 5, while a negative number is kept as is.
        If Not IsNumeric(str) Or Trim(str) = "0" Then
            int = 1
        Else
            int = CInt(str)
        End If

    End Sub

#Region "関数名: Set_Property"

    ''' <summary>
    ''' 付替方法の設定 文字列からの設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Get_PropertySettei(ByVal strPrm As String, ByRef intLevel_Cyokuko As Integer, ByRef intLevel_Keihi As Integer, ByRef strLevelShitei As String, ByRef strTateyoko As String, ByRef strCodeDoitu As String, ByRef strGasanCode As String,
                                     ByRef strCheck() As String, ByRef strCheck_Keihi() As String,
                                        ByRef strKomokumei() As String,
                                        ByRef strFormat() As String, ByRef strFormat_Keihi() As String,
                                        ByRef intKaishiP() As Integer, ByRef intKaishiP_Keihi() As Integer,
                                        ByRef intStep() As Integer, ByRef intStep_Keihi() As Integer, ByRef str明細種類リスト As String) As Boolean
        ' Parses the saved parameter string with PrmGet. Each True/False setting accepts only
        ' those two words, in any case and with surrounding spaces, and any other value becomes
        ' "False".
        Try
            Dim sk1 As New SkStringData

            ' The detail-kind list and direction must be read before 明細種別_明細種類_設定, because that
            ' call fills strKomokumei. Those names are then used as keys in the loop below.
            str明細種類リスト = sk1.PrmGet(strPrm, "明細種類リスト")
            strTateyoko = sk1.PrmGet(strPrm, "コード付方向")
            If LCase(Trim(sk1.PrmGet(strPrm, "レベル指定をする"))) <> LCase("True") And LCase(Trim(sk1.PrmGet(strPrm, "レベル指定をする"))) <> LCase("False") Then
                strLevelShitei = "False" 'デフォルト値
            Else
                strLevelShitei = sk1.PrmGet(strPrm, "レベル指定をする")
            End If
            明細種別_明細種類_設定(strKomokumei, strTateyoko, str明細種類リスト, CBool(strLevelShitei))

            ' A missing or non-numeric range defaults to 1, which the existing note describes as
            ' disabling level priority.
            If Not IsNumeric(sk1.PrmGet(strPrm, "レベル優先の範囲(直工)")) Then
                intLevel_Cyokuko = 1 '1は最大で、1の時は、レベル優先しない。
            Else
                intLevel_Cyokuko = CInt(sk1.PrmGet(strPrm, "レベル優先の範囲(直工)"))
            End If
            If Not IsNumeric(sk1.PrmGet(strPrm, "レベル優先の範囲(経費)")) Then
                intLevel_Keihi = 1 '1は最大で、1の時は、レベル優先しない。
            Else
                intLevel_Keihi = CInt(sk1.PrmGet(strPrm, "レベル優先の範囲(経費)"))
            End If

            If LCase(Trim(sk1.PrmGet(strPrm, "コード同一チェック"))) <> LCase("True") And LCase(Trim(sk1.PrmGet(strPrm, "コード同一チェック"))) <> LCase("False") Then
                strCodeDoitu = "False" 'デフォルト値
            Else
                strCodeDoitu = sk1.PrmGet(strPrm, "コード同一チェック")
            End If

            If LCase(Trim(sk1.PrmGet(strPrm, "合算時に設計単位にコード付"))) <> LCase("True") And LCase(Trim(sk1.PrmGet(strPrm, "合算時に設計単位にコード付"))) <> LCase("False") Then
                strGasanCode = "False" 'デフォルト値
            Else
                strGasanCode = sk1.PrmGet(strPrm, "合算時に設計単位にコード付")
            End If

            ' Each item's value is split on the literal "[:]", and field 0 is always the
            ' direct-work check. Any field count other than 6 or 8 sets only that check and leaves
            ' the item's other slots untouched.
            For i As Integer = 0 To 20
                Dim strParam As String = sk1.PrmGet(strPrm, strKomokumei(i))
                If Trim(strParam) <> "" Then
                    strCheck(i) = Split(strParam, "[:]")(0)
                    If LCase(Trim(strCheck(i))) <> LCase("True") And LCase(Trim(strCheck(i))) <> LCase("False") Then
                        strCheck(i) = "False"
                    End If

                    '要素数チェック
                    If Split(strParam, "[:]").Count = 6 Or Split(strParam, "[:]").Count = 8 Then


                        ' In the 6-field form, fields 1–3 are format, start and step, and fields
                        ' 4–5 are the expense start and step.
                        Dim strCodePoint As Integer = 0
                        strFormat(i) = Split(strParam, "[:]")(strCodePoint + 1)
                        If Not IsNumeric(Split(strParam, "[:]")(strCodePoint + 2)) Then
                            intKaishiP(i) = 1 '1
                        Else
                            intKaishiP(i) = CInt(Split(strParam, "[:]")(strCodePoint + 2))
                            ' A zero start or step is raised to 1, matching the grid reader's
                            ' rule.
                            If intKaishiP(i) = 0 Then
                                intKaishiP(i) = 1
                            End If
                        End If
                        If Not IsNumeric(Split(strParam, "[:]")(strCodePoint + 3)) Then
                            intStep(i) = 1
                        Else
                            intStep(i) = CInt(Split(strParam, "[:]")(strCodePoint + 3))
                            If intStep(i) = 0 Then
                                intStep(i) = 1
                            End If
                        End If

                        ' The 8-field form adds the expense check and format at fields 4–5. Moving
                        ' strCodePoint to 2 then reads the expense start and step from fields 6–7.
                        ' For example, "True[:]A#[:]2[:]1[:]False[:]B#[:]0[:]x" gives an expense
                        ' start of 1 (from 0) and an expense step of 1 (from x).
                        If Split(strParam, "[:]").Count = 8 Then
                            strCheck_Keihi(i) = Split(strParam, "[:]")(strCodePoint + 4)
                            If LCase(Trim(strCheck_Keihi(i))) <> LCase("True") And LCase(Trim(strCheck_Keihi(i))) <> LCase("False") Then
                                strCheck_Keihi(i) = "False"
                            End If
                            strFormat_Keihi(i) = Split(strParam, "[:]")(strCodePoint + 5)
                            strCodePoint = 2
                        End If
                        If Not IsNumeric(Split(strParam, "[:]")(strCodePoint + 4)) Then
                            intKaishiP_Keihi(i) = 1 '1
                        Else
                            intKaishiP_Keihi(i) = CInt(Split(strParam, "[:]")(strCodePoint + 4))
                            If intKaishiP_Keihi(i) = 0 Then
                                intKaishiP_Keihi(i) = 1
                            End If
                        End If
                        If Not IsNumeric(Split(strParam, "[:]")(strCodePoint + 5)) Then
                            intStep_Keihi(i) = 1
                        Else
                            intStep_Keihi(i) = CInt(Split(strParam, "[:]")(strCodePoint + 5))
                            If intStep_Keihi(i) = 0 Then
                                intStep_Keihi(i) = 1
                            End If
                        End If
                    End If

                End If
            Next

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#End Region

End Class

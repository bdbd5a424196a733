' Applies a change to the fee-related parameters of one row in the dgrMeisai grid. Six values are
' read from the row's m900 parameter string, passed through the view model's パラメータセンター明細, and then
' normalised by the 管理費区分 code. When the result differs from what was read, the package-aggregated
' entries of _lstTankahyoMeisai get their 単価 re-derived, the edited row's m900 is rewritten, and
' its T040_ record in the shared H2_SP_Yobidashi.gdicT040 is merged. The row is then found again
' by its A001 key, written once more, and mirrored into the list and gdicT040. For B rows in
' gblnEH公土研 mode a replacement entry goes into the shared gdicGakusyu and the window closes;
' otherwise the grid is redrawn.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports System.Data.SqlClient
Imports SkClasses
Imports SkClasses.Common
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.View
Imports H2Classes.ViewModel
Imports H2Classes.WPF.Design
Imports SkClasses.WPF.Windows.Controls
Imports H2.Kiniri
Imports IH.Sekisan
Imports SkClasses.WPF.Calculator
Imports H2.[Select]



Imports SkClasses.Common.器具
Imports SkClasses.Common.グリッド

Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window




#Region "パラメータ明細_設定　対象行"
    ''' <summary>
    '''対象行にパラメータ明細 を設定する
    ''' </summary>
    ''' <param name="sender_Name"></param>
    ''' <param name="int行"></param>
    ''' <remarks></remarks>
    Private Sub パラメータ明細_設定(ByVal sender_Name As String, ByVal int行 As Integer, ByRef bln初期化 As Boolean)

        ' Exceptions raised anywhere below end in the Catch at the bottom, which logs them and
        ' shows a message; writes already made before the failure are not undone.
        Try
            ' Reset first so that every exit except the zero-price case below reports to the
            ' caller that no re-initialisation is needed.
            bln初期化 = False

            Dim objST040 As New H2Classes.Model.H2_SP_Models
            Dim Dictionary As New SkClasses.Common.Dictionary

            Dim objViewModel As H2_ViewModelClass = New H2_ViewModelClass

            Dim dic条件 As New Dictionary(Of String, Object)
            Dim dicパラメータ明細 As New Dictionary(Of String, Object)
            Dim dicパラメータ明細_処理前 As New Dictionary(Of String, Object)

            Dim tmp旧 As String = ""
            Dim tmp新 As String = ""


            Dim t040_code As String
            ' Nothing when the grid item is not a Tankahyou_Meisai; the B-row handling near the
            ' end then falls back to the _lstTankahyoMeisai entry at int行_m040.
            Dim tnk999 As Tankahyou_Meisai = TryCast(dgrMeisai.Items(int行), Tankahyou_Meisai)
            Dim tmpRow As String

            ' A001 identifies the row: it is used later to find the same row again in the grid, to
            ' recognise it inside _lstTankahyoMeisai, and its B prefix selects the gblnEH公土研
            ' handling.
            tmpRow = dgrMeisai.Items(int行).A001

            ' These six keys form the set sent to the view model; whatever dictionary comes back
            ' is what gets written into m900 later.
            dicパラメータ明細.Add("明細ユーザー集計区分", skData.PrmGet(dgrMeisai.Items(int行).m900, "明細ユーザー集計区分"))
            dicパラメータ明細.Add("共通仮設費率対象", skData.PrmGet(dgrMeisai.Items(int行).m900, "共通仮設費率対象"))
            dicパラメータ明細.Add("現場管理費率対象", skData.PrmGet(dgrMeisai.Items(int行).m900, "現場管理費率対象"))
            dicパラメータ明細.Add("一般管理費率対象", skData.PrmGet(dgrMeisai.Items(int行).m900, "一般管理費率対象"))
            dicパラメータ明細.Add("管理費区分", skData.PrmGet(dgrMeisai.Items(int行).m900, "管理費区分"))
            dicパラメータ明細.Add("施工パッケージ明細集計", skData.PrmGet(dgrMeisai.Items(int行).m900, "施工パッケージ明細集計"))

            ' Snapshot of the values as read, compared later by DicCompare to decide whether
            ' anything changed, and used below to detect that 管理費区分 was cleared.
            Dictionary.dicCopy(dicパラメータ明細_処理前, dicパラメータ明細)

            dic条件.Add("明細プロパティ", dicパラメータ明細)

            ' The view model receives the parameters wrapped under 明細プロパティ and may replace that
            ' entry; if it removes the key, the row is left untouched and the method stops.
            objViewModel.パラメータセンター明細(dic条件, Me._dic設定)
            If dic条件.ContainsKey("明細プロパティ") = False Then
                MessageBox.Show("明細ユーザー集計区分_設定 戻り値不正")
                Exit Sub

            End If

            dicパラメータ明細 = dic条件("明細プロパティ")

            ' 管理費区分 drives the normalisation below; a Nothing value is turned into an empty string
            ' so the Trim in Select Case cannot fail.
            Dim str集計区分 As String = Dictionary.ValueGet(dicパラメータ明細, "管理費区分", "")
            If str集計区分 Is Nothing Then
                str集計区分 = ""
            End If

            Dim str管理変更 As String = Dictionary.ValueGet(dicパラメータ明細, "管理費区分", "").trim
            Dim str管理変更前 As String = Dictionary.ValueGet(dicパラメータ明細_処理前, "管理費区分", "").trim

            Dim dum As String = Dictionary.ValueGet(dicパラメータ明細, "明細ユーザー集計区分", "").trim
            ' When 管理費区分 went from a value to blank, the user aggregation and the three rate flags
            ' are cleared so no setting left from the old code survives.
            If String.IsNullOrWhiteSpace(str管理変更) AndAlso Not String.IsNullOrWhiteSpace(str管理変更前) Then

                Dictionary.ValueSet(dicパラメータ明細, "明細ユーザー集計区分", "")
                Dictionary.ValueSet(dicパラメータ明細, "共通仮設費率対象", "")
                Dictionary.ValueSet(dicパラメータ明細, "現場管理費率対象", "")
                Dictionary.ValueSet(dicパラメータ明細, "一般管理費率対象", "")

            End If


            ' Each code fixes the user aggregation and the three rate flags (共通仮設, 現場管理, 一般管理);
            ' for example code 1 marks 共通仮設 as not a target and the other two as targets, while 9
            ' marks all three as not targets.
            Select Case str集計区分.Trim
                Case ""
                    ' With no code and the 管理費区分 feature not shown, the user's own values are
                    ' kept; otherwise each value is cleared only when its own feature flag is not
                    ' 表示する.
                    If _dic設定("管理費区分設定機能使用フラグ") <> "表示する" Then
                        Exit Select
                    End If

                    If _dic設定("明細ユーザー集計区分機能使用フラグ") <> "表示する" Then
                        Dictionary.ValueSet(dicパラメータ明細, "明細ユーザー集計区分", "")
                    End If
                    If _dic設定("経費率対象設定機能使用フラグ") <> "表示する" Then
                        Dictionary.ValueSet(dicパラメータ明細, "共通仮設費率対象", "")
                        Dictionary.ValueSet(dicパラメータ明細, "現場管理費率対象", "")
                        Dictionary.ValueSet(dicパラメータ明細, "一般管理費率対象", "")
                    End If


                Case "0"
                    Dictionary.ValueSet(dicパラメータ明細, "明細ユーザー集計区分", "")
                    Dictionary.ValueSet(dicパラメータ明細, "共通仮設費率対象", "")
                    Dictionary.ValueSet(dicパラメータ明細, "現場管理費率対象", "")
                    Dictionary.ValueSet(dicパラメータ明細, "一般管理費率対象", "")

                Case "1"
                    Dictionary.ValueSet(dicパラメータ明細, "明細ユーザー集計区分", "")
                    Dictionary.ValueSet(dicパラメータ明細, "共通仮設費率対象", "対象にしない")
                    Dictionary.ValueSet(dicパラメータ明細, "現場管理費率対象", "対象にする")
                    Dictionary.ValueSet(dicパラメータ明細, "一般管理費率対象", "対象にする")

                ' Codes 2, 7 and T each set a fixed user aggregation name and leave the three rate
                ' flags empty.
                Case "2"
                    Dictionary.ValueSet(dicパラメータ明細, "明細ユーザー集計区分", "工場塗装費")
                    Dictionary.ValueSet(dicパラメータ明細, "共通仮設費率対象", "")
                    Dictionary.ValueSet(dicパラメータ明細, "現場管理費率対象", "")
                    Dictionary.ValueSet(dicパラメータ明細, "一般管理費率対象", "")

                Case "5"
                    Dictionary.ValueSet(dicパラメータ明細, "明細ユーザー集計区分", "")
                    Dictionary.ValueSet(dicパラメータ明細, "共通仮設費率対象", "対象にしない")
                    Dictionary.ValueSet(dicパラメータ明細, "現場管理費率対象", "対象にしない")
                    Dictionary.ValueSet(dicパラメータ明細, "一般管理費率対象", "対象にする")

                Case "7"
                    Dictionary.ValueSet(dicパラメータ明細, "明細ユーザー集計区分", "工場製作費")
                    Dictionary.ValueSet(dicパラメータ明細, "共通仮設費率対象", "")
                    Dictionary.ValueSet(dicパラメータ明細, "現場管理費率対象", "")
                    Dictionary.ValueSet(dicパラメータ明細, "一般管理費率対象", "")

                Case "9"
                    Dictionary.ValueSet(dicパラメータ明細, "明細ユーザー集計区分", "")
                    Dictionary.ValueSet(dicパラメータ明細, "共通仮設費率対象", "対象にしない")
                    Dictionary.ValueSet(dicパラメータ明細, "現場管理費率対象", "対象にしない")
                    Dictionary.ValueSet(dicパラメータ明細, "一般管理費率対象", "対象にしない")

                Case "T"
                    Dictionary.ValueSet(dicパラメータ明細, "明細ユーザー集計区分", "処分費")
                    Dictionary.ValueSet(dicパラメータ明細, "共通仮設費率対象", "")
                    Dictionary.ValueSet(dicパラメータ明細, "現場管理費率対象", "")
                    Dictionary.ValueSet(dicパラメータ明細, "一般管理費率対象", "")

                ' An unknown code is reported, but processing continues with the values as the
                ' view model returned them.
                Case Else
                    MessageBox.Show("予期しない管理費区分番号です->" & str集計区分)

            End Select


            Dim int行_m040 As Integer
            Dim blnNotMemberFlg As Boolean = False

            ' 行 is one-based; the zero-based index addresses _lstTankahyoMeisai and adding 1 back
            ' forms the gdicT040 key, e.g. 行 = 3 gives index 2 and key T040_3.
            int行_m040 = dgrMeisai.Items(int行).行 - 1

            blnNotMemberFlg = False
            ' The view model's judgement on the edited parameters sets strSPTanka_hani to する or
            ' しない in the loop below; it stays empty if the returned dictionary lacks 施工パッケージ明細集計.
            blnNotMemberFlg = objViewModel.施工パッケージ明細集計_判定(dicパラメータ明細)

            Dim strSPTanka_hani As String = ""
            For Each dicItem As KeyValuePair(Of String, Object) In dicパラメータ明細
                If String.IsNullOrWhiteSpace(dicItem.Key) Then
                    Continue For
                Else
                    Dim str値 As String = dicItem.Value

                    If dicItem.Key = "施工パッケージ明細集計" Then
                        If blnNotMemberFlg = True Then
                            strSPTanka_hani = "する"
                        Else
                            strSPTanka_hani = "しない"
                        End If

                    End If

                End If
            Next

            Dim dummy As String = ""

            ' Unchanged values skip every write in this block; only the combo box selection flag
            ' is reset, and the method goes on to the restore step below.
            If Dictionary.DicCompare(dicパラメータ明細_処理前, dicパラメータ明細) = True Then

                _intComboBox_明細ユーザー集計区分_SelectionChanged_F = 0
            Else


                '明細 更新

                For Each t040 As Tankahyou_Meisai In _lstTankahyoMeisai

                    ' Only rows currently aggregated into a construction package are touched: m013
                    ' and m014 are cleared and 単価 is re-derived.
                    If skData.PrmGet(t040.m900, "施工パッケージ明細集計").Contains("する") Then
                        'm900 再設定

                        t040.m014 = ""

                        t040.m013 = ""

                        ' Price priority is a numeric 直接単価入力, else a numeric 見積単価, else C014; e.g.
                        ' a blank 直接単価入力 with 見積単価 1200 gives 単価 1200.
                        If IsNumeric(skData.PrmGet(t040.m900, "直接単価入力")) Then
                            t040.単価 = skData.PrmGet(t040.m900, "直接単価入力")
                        ElseIf IsNumeric(skData.PrmGet(t040.m900, "見積単価")) Then
                            t040.単価 = skData.PrmGet(t040.m900, "見積単価")
                        Else
                            t040.単価 = t040.c014
                        End If

                        ' When package aggregation is off, rows whose SPKijyun_Code has an entry
                        ' in gdicGakusyu keep only the price source named by spTanka.
                        If strSPTanka_hani = "しない" Then
                            '外 --> 真

                            Dim dum学習 As String = ""
                            Dim strMsg As String = ""

                            If H2_SP_Yobidashi.gdicGakusyu.ContainsKey(skData.PrmGet(t040.m900, "SPKijyun_Code")) Then

                                ' A numeric 見積単価 chosen as source keeps that source and drops
                                ' 直接単価入力 from m900.
                                If skData.PrmGet(t040.m900, "spTanka") = "見積単価" AndAlso IsNumeric(skData.PrmGet(t040.m900, "見積単価")) = True Then
                                    'm014 -> 単価入力
                                    Dim str単価入力学習 As String = CDec(skData.PrmGet(t040.m900, "見積単価"))
                                    strMsg = "見積単価"
                                    t040.m014 = ""

                                    t040.m900 = skData.PrmSet(t040.m900, "直接単価入力=")

                                End If

                                ' A numeric 直接単価入力 chosen as source is copied into m014 and
                                ' recorded in gdicGakusyu under the row's SPKijyun_Code, and 見積単価
                                ' is dropped; this branch and the one above cannot both run, since
                                ' spTanka is not changed between them.
                                If skData.PrmGet(t040.m900, "spTanka") = "直接単価入力" AndAlso IsNumeric(skData.PrmGet(t040.m900, "直接単価入力")) = True Then
                                    Dim str単価入力学習 As String = ""
                                    str単価入力学習 = skData.PrmGet(t040.m900, "直接単価入力")
                                    '見積 -> 単価入力
                                    strMsg = "直接単価入力"

                                    t040.m014 = str単価入力学習
                                    H2_SP_Yobidashi.gdicGakusyu(skData.PrmGet(t040.m900, "SPKijyun_Code")) = "直接単価入力=" & t040.m014

                                    t040.m900 = skData.PrmSet(t040.m900, "見積単価=")

                                End If

                            End If
                            ' spTanka is rewritten with the source kept above, or emptied when
                            ' neither branch ran.
                            t040.m900 = skData.PrmSet(t040.m900, "spTanka=" & strMsg)

                            ' For the edited row, the same spTanka value is also written into the
                            ' M900 field of its gdicT040 record, which is read and written with
                            ' vbTab as separator.
                            If t040.A001 = tmpRow Then
                                dummy = skData.PrmGet(H2_SP_Yobidashi.gdicT040("T040_" & (int行_m040 + 1).ToString), "M900", vbTab)

                                dummy = skData.PrmSet(dummy, "spTanka=" & strMsg)

                                H2_SP_Yobidashi.gdicT040("T040_" & (int行_m040 + 1).ToString) = skData.PrmSet(H2_SP_Yobidashi.gdicT040("T040_" & (int行_m040 + 1).ToString), "M900=" & dummy, vbTab)
                            End If
                        End If

                    End If
                    ' Writes each row's name and price to the trace listeners.
                    Trace.WriteLine(t040.名称 & "=" & t040.単価)
                Next

                ' Every entry returned by the view model overwrites its key in the grid row's
                ' M900, replacing what the parameter master holds.
                For Each dicItem As KeyValuePair(Of String, Object) In dicパラメータ明細

                    'パラメータマスター更新を見てない 上書き禁止
                    '帰ってきた値で上書き

                    dgrMeisai.Items(int行).M900 = skData.PrmSet(dgrMeisai.Items(int行).M900, dicItem.Key & "=" & dicItem.Value)

                Next

                ' tmp旧 is the updated parameter string of the grid row and tmp新 the shared T040
                ' record; T040_Data_Set_経費率対象更新 merges them below.
                tmp旧 = dgrMeisai.Items(int行).m900


                tmp新 = H2_SP_Yobidashi.gdicT040("T040_" & (int行_m040 + 1).ToString)

                _lstTankahyoMeisai(int行_m040).m900 = tmp旧

                ' A list entry with C014 of 0 and no spTanka returns with bln初期化 = True, before
                ' gdicT040 is merged and before CheckBox割増 runs.
                If _lstTankahyoMeisai(int行_m040).c014 = 0 AndAlso skData.PrmGet(_lstTankahyoMeisai(int行_m040).m900, "sptanka") = "" Then

                    bln初期化 = True

                    Exit Sub
                End If

                H2_SP_Yobidashi.gdicT040("T040_" & (int行_m040 + 1).ToString) = objST040.T040_Data_Set_経費率対象更新(tmp新, tmp旧)


                ' CheckBox割増 receives the sender name and the する/しない aggregation state computed
                ' above.
                CheckBox割増(sender_Name, strSPTanka_hani)

            End If

            '復元
            If int行_m040 < 0 Then

                ' A 行 of 0 or less gives a negative index, so nothing is restored.
                Exit Sub

            End If

            ' The row is looked up again by A001 rather than by int行; if no row matches, int元行
            ' stays -1 and the grid is not written.
            Dim int元行 As Integer = -1

            For ii As Integer = 0 To dgrMeisai.Items.Count - 1
                If dgrMeisai.Items(ii).A001 = tmpRow Then
                    int元行 = ii
                    Exit For
                End If
            Next


            blnNotMemberFlg = objViewModel.施工パッケージ明細集計_判定(dicパラメータ明細)

            For Each dicItem As KeyValuePair(Of String, Object) In dicパラメータ明細

                'パラメータマスター更新を見てない 上書き禁止
                '帰ってきた値で上書き
                If String.IsNullOrWhiteSpace(dicItem.Key) Then
                    Continue For
                Else
                    Dim dicItem値 As String = dicItem.Value

                    ' 施工パッケージ明細集計 is written from the re-evaluated judgement as する or しない,
                    ' whatever value the dictionary holds.
                    If dicItem.Key = "施工パッケージ明細集計" Then
                        If blnNotMemberFlg = True Then
                            dicItem値 = "する"
                        Else
                            dicItem値 = "しない"
                        End If
                    End If

                    If int元行 > -1 Then

                        dgrMeisai.Items(int元行).m900 = skData.PrmSet(dgrMeisai.Items(int元行).m900, dicItem.Key & "=" & dicItem値)

                    End If


                End If
            Next

            ' If the row was not found, tmp旧 keeps its earlier value, which is empty on the
            ' unchanged path.
            If int元行 > -1 Then
                tmp旧 = dgrMeisai.Items(int元行).m900
            End If


            ' In gblnEH公土研 mode an aggregated B row records C014 as C014元 in the parameter string,
            ' taken from the grid item or else the list entry.
            If H2_SP_Yobidashi.gblnEH公土研 Then
                If blnNotMemberFlg = True Then
                    If tmpRow.StartsWith("B") Then

                        If Not tnk999 Is Nothing Then
                            tmp旧 = skData.PrmSet(tmp旧, "C014元=" & tnk999.C014)
                        Else
                            tmp旧 = skData.PrmSet(tmp旧, "C014元=" & _lstTankahyoMeisai(int行_m040).C014)

                        End If
                    End If
                End If
            End If


            ' Merge again so the list entry and the shared T040 record carry this pass's
            ' parameters, including C014元 when it was added.
            tmp新 = H2_SP_Yobidashi.gdicT040("T040_" & (int行_m040 + 1).ToString)
            _lstTankahyoMeisai(int行_m040).m900 = tmp旧

            H2_SP_Yobidashi.gdicT040("T040_" & (int行_m040 + 1).ToString) = objST040.T040_Data_Set_経費率対象更新(tmp新, tmp旧)


            '工事管理費明細更新

            t040_code = skData.PrmGet(tmp旧, "SPKijyun_Code")

            ' Same conditions as above plus a B prefix on SPKijyun_Code; when they hold, the
            ' window closes at the end of this block even if the list entry's A001 does not start
            ' with B.
            If H2_SP_Yobidashi.gblnEH公土研 Then
                If blnNotMemberFlg = True Then
                    If tmpRow.StartsWith("B") AndAlso t040_code.StartsWith("B") Then
                        If _lstTankahyoMeisai(int行_m040).A001.Substring(0, 1) = "B" Then

                            Dim str破損区分 As String = skData.PrmGet(tmp旧, "SPkubun")
                            Dim str取得価格D下限区分 As String = skData.PrmGet(tmp旧, "SPKijyun_DCode")

                            Dim EH補正区分 As String = str取得価格D下限区分
                            Dim 名称対象 As String = Nothing

                            ' Chikan_Jiko receives the list, conditions, basic prices and row
                            ' index together with SPKijyun_DCode as the correction key.
                            objViewModel.Chikan_Jiko(Me._lstTankahyoMeisai, Me._lstJyoken,
                                                                     int行_m040, Me.TabControl1.SelectedIndex, Me._lstKisoTanka, Me._resultMode, Me._dic設定, Me._lstJyokenMeisai, EH補正区分, "", "各種", 名称対象)


                            Dim resultFirst As KisoTanka = objViewModel.KisoKensaku(str取得価格D下限区分, Me._lstKisoTanka, "", Me._dic設定).FirstOrDefault

                            Dim 規格対象 As String = ""
                            Dim str絞込対象 As String = ""

                            Dim h_名称 As String
                            Dim h_規格 As String
                            Dim h_単位 As String

                            Dim 名称 As String = 名称対象
                            Dim 規格 As String = ""

                            Dim 単価 As Decimal
                            Dim 名称対象2 As String = ""

                            ' Name, spec, unit and price come from the grid item when it is a
                            ' Tankahyou_Meisai, else from the list entry; the h_ values keep these
                            ' originals for the org keys.
                            If Not tnk999 Is Nothing Then
                                単価 = tnk999.C014
                                h_名称 = tnk999.名称
                                h_規格 = tnk999.規格
                                h_単位 = tnk999.単位
                                名称 = tnk999.名称
                                規格 = tnk999.規格
                            Else
                                単価 = _lstTankahyoMeisai(int行_m040).C014
                                h_名称 = _lstTankahyoMeisai(int行_m040).名称
                                h_規格 = _lstTankahyoMeisai(int行_m040).規格
                                h_単位 = _lstTankahyoMeisai(int行_m040).単位
                                名称 = _lstTankahyoMeisai(int行_m040).名称
                                規格 = _lstTankahyoMeisai(int行_m040).規格
                            End If

                            If Not String.IsNullOrEmpty(名称対象2) Then
                                規格 = 名称対象2
                            End If

                            規格 = skData.skReplace(規格, "　", " ")
                            規格 = StrConv(規格, VbStrConv.Narrow)

                            ' The spec is first converted to half-width, with full-width spaces
                            ' turned into half-width ones, and any text from [絞込 onward is
                            ' removed.
                            If 規格.Contains("[絞込") Then
                                規格 = 規格.Substring(0, 規格.IndexOf("[絞込"))
                            End If


                            Dim objKensaku As New H2Classes.ViewModel.ViewModel_Kensaku
                            Dim t1, t2 As String
                            ' Name and spec are compared after MojiSeiri_Itigenka and removal of
                            ' all spaces; a spec already contained in the name is dropped, e.g.
                            ' name A 撤去 with spec 撤去 yields an empty spec.
                            t1 = skData.skReplace(skData.skReplace(objKensaku.MojiSeiri_Itigenka(名称), "　", ""), " ", "")
                            t2 = skData.skReplace(skData.skReplace(objKensaku.MojiSeiri_Itigenka(規格), "　", ""), " ", "")

                            If t1.Length > 0 AndAlso t1.Contains(t2) Then
                                規格 = ""

                            End If

                            ' The replacement is stored under SPKijyun_Code plus _置換 as
                            ' semicolon-separated M900_ key=value pairs: edited name, spec and
                            ' unit, the same values again as A011, A012 and A014, and the
                            ' originals as the org keys; units come from the list entry.
                            H2_SP_Yobidashi.gdicGakusyu(t040_code & "_置換") = "M900_名称編集=" & 名称 & ";" &
                                                           "M900_規格編集=" & 規格 & ";" &
                                                           "M900_単位編集=" & _lstTankahyoMeisai(int行_m040).単位 & ";" &
                                                           "M900_A011=" & 名称 & ";" &
                                                           "M900_A012=" & 規格 & ";" &
                                                           "M900_A014=" & _lstTankahyoMeisai(int行_m040).単位 & ";" &
                                                           "M900_A011org=" & h_名称 & ";" &
                                                           "M900_A012org=" & h_規格 & ";" &
                                                           "M900_A014org=" & h_単位

                        End If

                        '選択単価反映
                        Me._intClose = 1

                        ' _intClose is set to 1 before Close_Jiko, and the method returns without
                        ' redrawing the grid.
                        Close_Jiko()

                        Exit Sub
                    End If

                End If
            End If


            ' Redraws the grid from the updated data on every path that reaches this point.
            Disp_dgr()


        Catch ex As Exception
            ' The message is written to the event log and the file log as a warning with event id
            ' 1, and then shown to the user.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("パラメータ明細_設定" & vbCrLf & ex.Message)
        End Try

    End Sub

#End Region


End Class

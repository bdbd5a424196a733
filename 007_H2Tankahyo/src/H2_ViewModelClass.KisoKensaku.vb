' Resolves the standard unit price code (基準単価) for each of the fifteen slots Z1–Z4, R1–R4, K1–K4
' and S1–S3 of a condition record. KijyunCode reads the first condition, asks makeDicCode_Kijyun
' for each slot, maps every result through CodeOkikae with gdicT041, then passes the dictionary to
' 歩車道境界ブロック_変換. makeDicCode_Kijyun finds the slot's ordering party, searches that party's base
' code with KisoKensaku, and uses 複数名称同一コード判定 to reject ambiguous hits in H2 mode. KisoKensaku
' also rewrites price fields on a single hit whose code is listed in the 賃料長期割引なしコード setting.
' Behavior depends on the shared globals gblnH2Mode and gstrMode, and failures are logged and
' turned into fallback values instead of propagating.
Imports System.Windows
Imports H2.Kiniri.Ctl
Imports H2Classes.Model
Imports H2Classes.View
Imports H2Classes.ViewModel

Imports SkClasses.Common
Imports SkClasses.Common.Extensions
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath


''' <summary>
''' コマンド、内部処理、外部処理、変数等
''' </summary>
Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' ###55 2021/10/19 基準単価の自動選択のCODEを作る
    ''' </summary>
    Public Sub KijyunCode(ByVal dic設定 As Dictionary(Of String, Object),
                          ByRef dicCode As Dictionary(Of String, String),
                          ByVal lstJyoken As List(Of JyokenClass),
                          ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                          ByVal lstKisoTanka As List(Of KisoTanka))

        Try
            ' Only the first condition record is read, so an empty lstJyoken throws here and lands
            ' in the catch. Add also throws if the caller's dicCode already holds one of these
            ' keys, which leaves it partly filled.
            dicCode.Add("Z1", makeDicCode_Kijyun("Z1", lstJyoken(0).Z1_SP_code, lstJyoken(0), lstKisoTanka, dic設定))
            dicCode.Add("Z2", makeDicCode_Kijyun("Z2", lstJyoken(0).Z2_SP_code, lstJyoken(0), lstKisoTanka, dic設定))
            dicCode.Add("Z3", makeDicCode_Kijyun("Z3", lstJyoken(0).Z3_SP_code, lstJyoken(0), lstKisoTanka, dic設定))
            dicCode.Add("Z4", makeDicCode_Kijyun("Z4", lstJyoken(0).Z4_SP_code, lstJyoken(0), lstKisoTanka, dic設定))
            dicCode.Add("R1", makeDicCode_Kijyun("R1", lstJyoken(0).R1_SP_code, lstJyoken(0), lstKisoTanka, dic設定))
            dicCode.Add("R2", makeDicCode_Kijyun("R2", lstJyoken(0).R2_SP_code, lstJyoken(0), lstKisoTanka, dic設定))
            dicCode.Add("R3", makeDicCode_Kijyun("R3", lstJyoken(0).R3_SP_code, lstJyoken(0), lstKisoTanka, dic設定))
            dicCode.Add("R4", makeDicCode_Kijyun("R4", lstJyoken(0).R4_SP_code, lstJyoken(0), lstKisoTanka, dic設定))
            dicCode.Add("K1", makeDicCode_Kijyun("K1", lstJyoken(0).K1_SP_code, lstJyoken(0), lstKisoTanka, dic設定))
            dicCode.Add("K2", makeDicCode_Kijyun("K2", lstJyoken(0).K2_SP_code, lstJyoken(0), lstKisoTanka, dic設定))
            dicCode.Add("K3", makeDicCode_Kijyun("K3", lstJyoken(0).K3_SP_code, lstJyoken(0), lstKisoTanka, dic設定))
            dicCode.Add("K4", makeDicCode_Kijyun("K4", lstJyoken(0).K4_SP_code, lstJyoken(0), lstKisoTanka, dic設定))
            dicCode.Add("S1", makeDicCode_Kijyun("S1", lstJyoken(0).S1_SP_code, lstJyoken(0), lstKisoTanka, dic設定))
            dicCode.Add("S2", makeDicCode_Kijyun("S2", lstJyoken(0).S2_SP_code, lstJyoken(0), lstKisoTanka, dic設定))
            dicCode.Add("S3", makeDicCode_Kijyun("S3", lstJyoken(0).S3_SP_code, lstJyoken(0), lstKisoTanka, dic設定))

            '###1495 退避ディクショナリーを作成
            Dim dicTaihi = New Dictionary(Of String, String)

            '###1497
            For Each pair In dicCode
                'pair.Valueをcode置き換え
                Dim v = CodeOkikae(gdicT041, pair.Value)
                ' Mapped values go into a separate dictionary so that dicCode is not modified
                ' while it is being enumerated.
                dicTaihi.Add(pair.Key, v)
            Next
            ' dicCode is ByRef, so the caller now holds this new instance rather than the one it
            ' passed in.
            dicCode = dicTaihi  ' 退避ディクショナリーを本番に詰め替え

            '###1016 追加 Start -----------------------------------------------------------


            歩車道境界ブロック_変換(dic設定, dicCode, lstJyoken, lstJyokenMeisai)


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)

            ' The condition count in the message shows whether an empty lstJyoken caused the
            ' failure.
            MessageBox.Show("KijyunCode の一覧作成に失敗しました。 条件件数⇒" & lstJyoken.Count)

        End Try

    End Sub
#Region "###55 2021/10/18"

    ''' <summary>
    ''' ###55 2021/10/18
    ''' </summary>
    Public Function makeDicCode_Kijyun(ByVal strKubun As String,
                                      ByVal strCode As String,
                                      ByVal recJyoken As JyokenClass,
                                      ByVal lstKisoTanka As List(Of KisoTanka),
                                      ByVal dic設定 As Dictionary(Of String, Object)) As Object

        Try

            Dim stringData As New SkStringData
            ' The party is read from the condition's Tanka text under the key C_ plus the slot
            ' name, for example C_Z1, with a comma as separator.
            Dim 発注者 = stringData.PrmGet(recJyoken.Tanka, "C_" + strKubun, ",")

            ' No party, or a slot code starting with B, keeps the slot code unchanged. Because of
            ' OrElse, an empty strCode is only indexed when a party was found; Substring then
            ' throws and the catch returns Nothing.
            If 発注者 = "" OrElse strCode.Substring(0, 1) = "B" Then
                Return strCode
            End If
            If Not gdic発注者別_基準単価.ContainsKey(発注者) Then
                Return strCode
            End If

            ' The party's record supplies the base code to search for, under its A001 parameter.
            Dim strRec = gdic発注者別_基準単価(発注者)
            Dim 基準CODE = stringData.PrmGet(strRec, "A001")
            Dim strMes As String = ""

            Dim Enume = KisoKensaku(基準CODE, lstKisoTanka, strMes, dic設定)

            ' This runs before the null check. With a Nothing result in H2 mode it fails
            ' internally and returns False, and the Nothing test below then yields an empty
            ' string.
            Dim 同一コード判定結果 = Me.複数名称同一コード判定(Enume)

            ' Outside H2 mode any hit returns the first code. In H2 mode several hits are accepted
            ' only if all share one A001, so an ambiguous match returns an empty string.
            If Enume IsNot Nothing AndAlso Enume.Any() AndAlso (gblnH2Mode = False OrElse Enume.Count = 1 OrElse (gblnH2Mode AndAlso Enume.Count > 1 AndAlso 同一コード判定結果 <> False)) Then
                Return Enume.First.A001
            Else
                Return ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & "strKubun=" & strKubun & "  strCode=" & strCode &
                            "  recJyoken.C_code=" & recJyoken.C_code & "  lstKisoTanka.count=" & lstKisoTanka.Count)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            ' Nothing is returned on failure, distinct from the empty string used for an ambiguous
            ' or missing match.
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' ###59
    ''' 選択された複数名称の同一コード判定
    ''' </summary>
    Public Function 複数名称同一コード判定(Enume As IEnumerable(Of KisoTanka)) As Boolean
        Try

            Dim 同一コード判定 As Boolean = True '初期値True（同一）

            ' Outside H2 mode, or with zero or one item, the result stays True without
            ' enumerating.
            If gblnH2Mode AndAlso Enume.Count > 1 Then    '複数名称
                Dim swp As String = Enume.First.A001
                For Each k In Enume
                    ' swp only changes when the values are equal, so every item is effectively
                    ' compared with the first. For A001 values X, X, Y the loop stops at the third
                    ' item with False.
                    If k.A001 <> swp Then
                        '進行中にA001の値が異なった場合
                        同一コード判定 = False

                        Exit For
                    End If
                    swp = k.A001
                Next
            End If

            Return 同一コード判定 '初期値True（同一）

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)

            ' A failure counts as "not the same code", so makeDicCode_Kijyun returns an empty
            ' string for multiple hits in H2 mode.
            Return False

        End Try

    End Function


    '### 855 戻り値を配列⇒IEnumerable(Of 施工歩掛).First

    Public Function KisoKensaku(ByVal strCode As String,
                                 ByVal lstKisoTanka As List(Of KisoTanka),
                                 ByRef strMes As String,
                                 ByVal dic設定 As Dictionary(Of String, Object)) _
                                       As IEnumerable(Of KisoTanka)
        Try
            Dim stringData As New SkStringData
            Dim sc As New SkClasses.Common.Dictionary
            Dim temp As Decimal  '一時保存用
            ' Outside H2 mode an empty list returns an empty sequence at once.
            If gblnH2Mode = False AndAlso lstKisoTanka.Count = 0 Then
                Return Enumerable.Empty(Of KisoTanka)()
            End If

            '末尾の「0」を「#」または「$」にする
            strCode = kisotikan(strCode)
            ' This T002 lookup only decides which code to use; the returned items are queried
            ' separately further down.
            Dim Enume = lstKisoTanka.Where(Function(x) x.dicNo = "T002" AndAlso
                                             x.A001 = strCode)

            '### 761 Start -------------------------------------------------------------------------------------
            If Enume.Count = 0 Then

                ' When the code has no T002 entry, variants are tried in order B, D, H, each with
                ' an added character of space, K, N or U. The first variant that has a T002 entry
                ' replaces strCode.
                Dim tankaCode() = Split("B,D,H", ",")
                For Each tanka In tankaCode
                    Dim kodo1() = Split(" ,K,N,U", ",")
                    For Each kodo2 In kodo1
                        ' The variant is the letter, then 0, then the added character, then
                        ' strCode from its third character on. For B and K with strCode D0xyz this
                        ' gives B0Kxyz. A strCode shorter than two characters throws here.
                        Dim 対象コード = tanka.Trim & "0" & kodo2 & strCode.Substring(2)
                        Enume = lstKisoTanka.Where(Function(x) x.dicNo = "T002" AndAlso
                                                     x.A001 = 対象コード)
                        If Enume.Count > 0 Then
                            strCode = 対象コード
                            Exit For
                        End If
                    Next
                    If Enume.Count > 0 Then
                        Exit For
                    End If
                Next

            End If
            '### 761 End ---------------------------------------------------------------------------------------

            Enume = lstKisoTanka.Where(Function(x) x.dicNo <> "T002" AndAlso
                                        x.A001 = strCode)
            ' Enume is now a deferred query over non-T002 entries with the final strCode. Every
            ' Count or First below rescans lstKisoTanka, so items added to that list object in the
            ' meantime are included.
            strMes = "件数=" & Enume.Count
            ' KisoKensaku_get returns False only when it caught an exception, so this detail is
            ' appended only in that case.
            If sc.ValueGet(dic設定, "検索一覧", "") = "True" AndAlso gblnH2Mode AndAlso KisoKensaku_get(strCode, lstKisoTanka, strMes, dic設定) = False Then
                strMes = strMes & ";詳細=コード" & strCode & "が見つかりません。(KisoKensaku②)件数⇒" & Enume.Count
            End If

            If Enume.Count = 0 Then
                ' With zero hits in H2 mode, KisoKensaku_get runs again here, even if it already
                ' ran above.
                If Enume.Count = 0 AndAlso gblnH2Mode AndAlso KisoKensaku_get(strCode, lstKisoTanka, strMes, dic設定) = False Then
                    strMes = strMes & ";詳細=コード" & strCode & "が見つかりません。(KisoKensaku②)件数⇒" & Enume.Count
                End If
            Else
                ' Outside H2 mode during 再計算, one specific code triggers a check that a companion
                ' code has exactly one T002 entry; otherwise a message is shown. The returned
                ' Enume is unchanged.
                If gblnH2Mode = False AndAlso gstrMode = "再計算" AndAlso strCode = "D0 D009330300500000000000" Then

                    Dim strCode2 = "D0 D009330300001000000000"     '###1035

                    '### 1035 ＜1000 c=2000はコード違いで除外 Start -------------
                    'NGコード="施工数量≧1.00 ２ｔ積"
                    'OKコード= "施工数量≧1.00 ４ｔ積"

                    Dim c As Integer = lstKisoTanka.Where(Function(x) x.dicNo = "T002" AndAlso
                                                                 x.A001 = strCode2).Count
                    If c <> 1 Then
                        MessageBox.Show("コード" & strCode & "が見つかりません。(KisoKensaku①)件数⇒" & c)
                    End If

                ElseIf Enume.Count = 1 Then
                    '### Start ###2797 変更セット
                    Dim Setteicode As String = sc.ValueGet(dic設定, "賃料長期割引なしコード", "")
                    '##2813 "賃料長期割引なしコード"に複数コードを許可する。 対象コードに含まれていればそのまま入る。
                    If Setteicode.Length > 3 Then
                        ' VB's Split treats [,] as a literal three-character separator. The first
                        ' two characters of each entry are the discount marker (strKamikake) and
                        ' the rest is the code. That code is compared with strCode after both pass
                        ' through コード_先頭3バイト削除; entries of three characters or fewer are skipped.
                        Dim setCodearray = Split(Setteicode, "[,]")
                        Dim strKamikake As String = Nothing, strCheckCode As String
                        Dim IsCheck As Boolean = False
                        For Each CodeElement In setCodearray
                            If Not String.IsNullOrWhiteSpace(CodeElement) AndAlso CodeElement.Length > 3 Then
                                Setteicode = CodeElement.Substring(2)
                                strCheckCode = コード_先頭3バイト削除(Setteicode)
                                If strCheckCode = コード_先頭3バイト削除(strCode) Then
                                    IsCheck = True
                                    strKamikake = CodeElement.Substring(0, 2)
                                    Exit For
                                End If
                            End If
                            '######
                        Next
                        If IsCheck Then
                            Dim strM900 As String = Enume.First.M900
                            Dim strTori As String = ""

                            ' The price record is taken from gdicT010 or gdicT055 depending on the
                            ' prefix of the hit's dicNo. Any other prefix leaves strTori empty.
                            If Enume.First.dicNo.StartsWith("T010") Then
                                strTori = sc.ValueGet(gdicT010, Enume.First.dicNo, "")
                            ElseIf Enume.First.dicNo.StartsWith("T055") Then
                                strTori = sc.ValueGet(gdicT055, Enume.First.dicNo, "")
                            End If

                            ' C011 and C014 are the tab-separated fields used as the comparison
                            ' price and the design price.
                            Dim tanka比較 As Decimal = stringData.PrmGet(strTori, "C011", vbTab)
                            Dim tanka設計 As Decimal = stringData.PrmGet(strTori, "C014", vbTab)

                            ' With the marker なし, a 賃料長期割引なし value in M900 of the form a:b
                            ' overrides both prices; for example, 1200:1500 gives 比較 1200 and 設計
                            ' 1500. A non-numeric side keeps its table value.
                            If (strKamikake = "なし") AndAlso
                               Split(stringData.PrmGet(strM900, "賃料長期割引なし"), ":").Count = 2 Then
                                If IsNumeric(Split(stringData.PrmGet(strM900, "賃料長期割引なし"), ":")(0)) Then
                                    tanka比較 = Split(stringData.PrmGet(strM900, "賃料長期割引なし"), ":")(0)
                                End If

                                If IsNumeric(Split(stringData.PrmGet(strM900, "賃料長期割引なし"), ":")(1)) Then
                                    tanka設計 = Split(stringData.PrmGet(strM900, "賃料長期割引なし"), ":")(1)
                                End If

                            End If

                            'add 2023/05/15 ###2627 施工プラント登録
                            If IsNumeric(stringData.PrmGet(strM900, "率掛額率")) Then
                                ' 率掛額率 is a percentage, so 80 becomes 0.8. A missing or
                                ' non-numeric value means 1.
                                temp = CDec(stringData.PrmGet(strM900, "率掛額率")) / 100

                            Else
                                temp = 1

                            End If

                            ' The design price is derived from the comparison price: a rate of 0.8
                            ' with 比較 1200 gives 1500. A rate of 1 copies 比較, so it also replaces
                            ' a 設計 taken from the a:b pair. A rate of 0 keeps the earlier 設計.
                            If CDbl(temp) = 1 Then
                                'CDbl で 0.99 を避ける
                                tanka設計 = tanka比較
                            ElseIf temp <> 0 Then
                                '因数0の時は割算のエラーになるので割算しない
                                tanka設計 = tanka比較 / temp
                            End If

                            ' These values are written onto the matched KisoTanka itself, so the
                            ' caller's list entry carries the adjusted prices.
                            Enume.First.比較単価 = tanka比較
                            Enume.First.C014 = tanka設計
                        End If
                        '######
                    End If
                    '### End  ###2797
                End If
            End If

            ' The deferred query is returned as is. Nothing comes only from the catch, which
            ' makeDicCode_Kijyun tests for.
            Return Enume

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' 以下に該当するCODEを検索し施工歩掛に追加する。
    ''' </summary>
    Public Function KisoKensaku_get(ByVal strCode As String,
                                      ByRef lstKisoTanka As List(Of KisoTanka),
                                      ByRef strMes As String,
                                      ByVal dic設定 As Dictionary(Of String, Object)) As Boolean

        Try
            ' The five-argument overload is called with an empty first argument. A False result
            ' from it only adds a note to strMes.
            If KisoKensaku_get("", strCode, lstKisoTanka, strMes, dic設定) = False Then
                strMes = strMes & ";詳細=コード" & strCode & "が見つかりません。"
            End If
            ' True is returned even when nothing was found; only a caught exception yields False.
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)

            Return False

        End Try


    End Function
#End Region

End Class

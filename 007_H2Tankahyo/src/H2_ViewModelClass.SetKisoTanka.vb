' Builds the basic unit price list (KisoTanka) from the contract breakdown dictionary, whose
' values are tab-separated parameter strings. The five-argument overload only routes to the IH or
' CT variant according to gblnH2Mode. The three-argument overload indexes the existing list by
' code, name, spec and unit, then walks dicT010 in padded-key order. Each non-blank entry becomes
' a KisoTanka that either replaces a matching item or is appended. Afterwards the comparison price
' of an extra price item is zeroed, and the resulting list is also published through
' glstKisotanka.
Option Strict Off
Imports System.Windows
Imports SkClasses
Imports SkClasses.Common.DB
Imports H2.Kihon.namEnum
Imports SkClasses.WPF.ParentClass
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2.Sekisan
Imports H2Classes.WPF.Design
Imports SkClasses.DB
Partial Public Class H2_ViewModelClass

    ''' <summary>ロジック再編成2018年6月時点で改名　旧Set_lstKisoTankaIH　機能は同じ
    ''' 基礎単価データを設定する。
    ''' 工事予定価格算定資料システムの場合
    ''' </summary>
    ''' <param name="lstKisoTanka">基礎単価データ</param>
    ''' <param name="dicT010">請負代金内訳を表すディクショナリ</param>
    ''' <param name="dicT040">機械経費</param>
    ''' <param name="dicHosei">補正</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Set_lstKisoTanka(ByRef lstKisoTanka As List(Of KisoTanka), _
                                               ByRef dicT010 As Dictionary(Of String, String), _
                                               ByRef dicT040 As Dictionary(Of String, String), _
                                               ByRef dicHosei As Dictionary(Of String, Decimal), _
                                               ByVal dic設定 As Dictionary(Of String, Object)) As Object

        ' Only gblnH2Mode decides the route; the IH variant is not given dicT040, so machine costs
        ' reach only the CT variant.
        If gblnH2Mode = True Then
            Return Set_lstKisoTanka_IH(lstKisoTanka, dicT010, dicHosei, dic設定)
        Else
            Return Set_lstKisoTanka_CT(lstKisoTanka, dicT010, dicT040, dicHosei, dic設定)
        End If


    End Function

    ''' <summary>ロジック再編成2018年6月時点で改名　旧Set_lstKisoTanka　機能は同じ。
    ''' </summary>
    ''' <param name="lstKisoTanka">基礎単価データ</param>
    ''' <param name="dicT010">請負代金内訳を表すディクショナリ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Set_lstKisoTanka(ByRef lstKisoTanka As List(Of KisoTanka), _
                                             ByRef dicT010 As Dictionary(Of String, String), _
                                             ByVal dic設定 As Dictionary(Of String, Object)) As Boolean


        ' Any exception, such as a malformed dicT010 key or an empty list at the final step, ends
        ' in the Catch, which returns False; changes already made to lstKisoTanka and dicT010
        ' stay, because both are changed in place.
        Try


            Dim skStr As New SkClasses.Common.SkStringMath.SkStringData
            Dim JavaDIC As New SkClasses.Common.Dictionary

            Dim dicDetatexKisoKey As New Dictionary(Of String, String)

            ' 行 is a String under Option Strict Off, so 行 += 1 converts it to a number and back,
            ' giving row numbers "1", "2" and so on, counted only over non-blank entries.
            Dim 行 As String = 0



            ' Maps each existing item's key (code, name, spec and unit joined by spaces) to its
            ' list index, so an incoming entry with the same key replaces that item in place; a
            ' duplicate key only raises a message box, and the first index is kept.
            Dim dicNewLst As New Dictionary(Of String, Integer)
            For i = 0 To lstKisoTanka.Count - 1
                If dicNewLst.ContainsKey(lstKisoTanka(i).A001 & " " & lstKisoTanka(i).名称 & " " & lstKisoTanka(i).規格 & " " & lstKisoTanka(i).単位) Then
                    MessageBox.Show("キーが重複")
                Else
                    dicNewLst.Add(lstKisoTanka(i).A001 & " " & lstKisoTanka(i).名称 & " " & lstKisoTanka(i).規格 & " " & lstKisoTanka(i).単位, i)
                End If
            Next

            Dim sdicT010 As SortedDictionary(Of String, String) = New SortedDictionary(Of String, String)
            Dim dicOrgKey As New Dictionary(Of String, String)
            For Each de In dicT010
                Dim T010Key As String = de.Key
                '2016/02/08 デフォルトのkeyが機能しない対応
                If Split(de.Key, "_")(1).Length < 3 Then
                    ' Keys are expected as prefix_number; a number shorter than three digits is
                    ' left-padded with zeros under a T010_ prefix, so T010_5 becomes T010_005 and
                    ' sorts before T010_010. A key without an underscore throws, and two keys that
                    ' pad to the same value make Add throw; both end in the Catch.
                    T010Key = "T010_" & "000".Substring(0, 3 - Split(de.Key, "_")(1).Length) & Split(de.Key, "_")(1)
                End If
                sdicT010.Add(T010Key, de.Value)
                ' Maps the padded key back to the caller's key, so results are written to the
                ' original dicT010 entry.
                dicOrgKey(T010Key) = de.Key
            Next

            ' Iterating the sorted copy lets dicT010 itself be written inside the loop without
            ' disturbing the enumeration.
            For Each de In sdicT010

                Dim dicKey As String
                Dim 名称規格単位key As String

                Dim M900 As String
                Dim A006 As String
                Dim A007 As String
                Dim A008 As String
                Dim A013 As String
                Dim A004 As String
                Dim 採用単価名 As String
                Dim 資料名 As String

                Dim Kisotanka As KisoTanka

                Dim tempint16 As Integer

                ' Blank values produce no item and do not advance 行.
                If Not String.IsNullOrWhiteSpace(de.Value) Then

                    dicKey = de.Value

                    行 += 1

                    M900 = skStr.PrmGet(dicKey, "M900", vbTab)
                    ' Appending a space before taking the first character turns a missing A006,
                    ' A007 or A008 into a single space rather than an empty string.
                    A006 = Mid(skStr.PrmGet(dicKey, "A006", vbTab) & " ", 1, 1)
                    A007 = Mid(skStr.PrmGet(dicKey, "A007", vbTab) & " ", 1, 1)
                    A008 = Mid(skStr.PrmGet(dicKey, "A008", vbTab) & " ", 1, 1)
                    A013 = skStr.PrmGet(dicKey, "A013", vbTab)
                    A004 = skStr.PrmGet(dicKey, "A004", vbTab)
                    採用単価名 = skStr.PrmGet(M900, "採用単価名")
                    資料名 = skStr.PrmGet(M900, "資料名")

                    '請負代金内訳書から使用している仮単価を取得する
                    Dim cd As String = MakeKisoCode(dicKey)
                    ' In H2 mode, a D0W code with 専用単価 supplied as 支給品費 gets user aggregation
                    ' category 支給品費 added to M900, unless M900 already carries that key; only the
                    ' item's M900 changes, while dicKey stays as read.
                    If gblnH2Mode AndAlso cd.Contains("D0W") AndAlso 採用単価名 = "専用単価" AndAlso skStr.PrmGet(dicKey, "A040", vbTab) = "支給品費" AndAlso Not M900.Contains("登録単価明細ユーザー集計区分=") Then
                        M900 = skStr.PrmSet(M900, "登録単価明細ユーザー集計区分=支給品費")
                    End If

                    Kisotanka = New KisoTanka
                    Kisotanka.A001 = cd

                    Kisotanka.コード = A004
                    Kisotanka.都市コード = ""
                    Kisotanka.対象年月日 = skStr.PrmGet(dicKey, "D000", vbTab)
                    ' Joins name and spec with a line break; this field is later used to find an
                    ' item to overwrite.
                    Kisotanka.名称_規格 = skStr.PrmGet(dicKey, "A011", vbTab) & vbCrLf & skStr.PrmGet(dicKey, "A012", vbTab)
                    Kisotanka.名称 = skStr.PrmGet(dicKey, "A011", vbTab)
                    Kisotanka.規格 = skStr.PrmGet(dicKey, "A012", vbTab)
                    Kisotanka.単位 = skStr.PrmGet(dicKey, "A014", vbTab)

                    Kisotanka.基準単価 = skStr.PrmGet(dicKey, "C015", vbTab)
                    Kisotanka.比較単価 = skStr.PrmGet(dicKey, "C011", vbTab)

                    ' dicNo keeps the caller's original key, not the padded one.
                    Kisotanka.dicNo = dicOrgKey(de.Key)
                    Kisotanka.行 = 行
                    Kisotanka.区分 = A006
                    Kisotanka.ユーザー = A007
                    Kisotanka.タイプ = A008
                    Kisotanka.備考 = A013
                    Kisotanka.単価コード = A004
                    Kisotanka.採用単価名 = 採用単価名
                    Kisotanka.資料名 = 資料名
                    Kisotanka.M900 = M900

                    Kisotanka.C014 = skStr.PrmGet(dicKey, "C014", vbTab)
                    Kisotanka.並替項目 = tempint16

                    Kisotanka.I020 = skStr.PrmGet(dicKey, "I020", vbTab)
                    Kisotanka.M010 = skStr.PrmGet(dicKey, "M010", vbTab)
                    Kisotanka.M011 = skStr.PrmGet(dicKey, "M011", vbTab)
                    Kisotanka.M013 = skStr.PrmGet(dicKey, "M013", vbTab)
                    Kisotanka.M014 = skStr.PrmGet(dicKey, "M014", vbTab)

                    Dim 名称 As String = skStr.PrmGet(dicKey, "A011", vbTab)
                    Dim 規格 As String = skStr.PrmGet(dicKey, "A012", vbTab)
                    Dim 単位 As String = skStr.PrmGet(dicKey, "A014", vbTab)
                    名称規格単位key = cd & " " & 名称 & " " & 規格 & " " & 単位

                    ' The first entry for a given code and A004 pair is added or replaces the
                    ' indexed item; later entries with the same pair go to the overwrite branch
                    ' below.
                    If Not dicDetatexKisoKey.ContainsKey(cd & " " & A004) Then


                        dicDetatexKisoKey.Add(cd & " " & A004, de.Key)

                        Dim sc As String = skStr.PrmGet(M900, "spTanka").Trim
                        If Not String.IsNullOrWhiteSpace(skStr.PrmGet(M900, "spTanka").Trim) Then
                            If sc <> "見積単価" And sc <> "直接単価入力" Then
                            End If
                        End If

                        ' An item already in the caller's list with the same code, name, spec and
                        ' unit is replaced at its position; otherwise the new item goes to the
                        ' end.
                        If dicNewLst.ContainsKey(名称規格単位key) Then
                            lstKisoTanka(dicNewLst(名称規格単位key)) = Kisotanka
                        Else
                            lstKisoTanka.Add(Kisotanka)
                        End If

                        ' de.Key is the padded key, so the original dicT010 key is looked up
                        ' and that entry is updated.
                        dicT010(dicOrgKey(de.Key)) = dicKey

                    Else
                        '既存の基礎単価を読込
                        Dim 上書き対象 As List(Of KisoTanka) = lstKisoTanka.Where(Function(n) n.名称_規格 = Kisotanka.名称_規格 And n.規格 = Kisotanka.規格 And n.単位 = Kisotanka.単位 And n.比較単価 = Kisotanka.比較単価).ToList()
                        ' A single item with the same 名称_規格, spec, unit and comparison price is
                        ' removed and the new one appended, so the entry moves to the end of the
                        ' list.
                        If 上書き対象.Count = 1 Then
                            lstKisoTanka.Remove(上書き対象(0))
                            lstKisoTanka.Add(Kisotanka)
                            dicDetatexKisoKey(cd & " " & A004) = de.Key
                            dicT010(dicOrgKey(de.Key)) = dicKey
                        Else
                            '2020/12/8 A004がく単価番号変わっていたとき
                            For Each k In 上書き対象
                                ' With several or no candidates, only the first candidate whose
                                ' code, name, spec and unit key matches is replaced; if none
                                ' matches, nothing changes.
                                If k.A001 & " " & k.名称 & " " & k.規格 & " " & k.単位 = 名称規格単位key Then
                                    lstKisoTanka.Remove(k)
                                    lstKisoTanka.Add(Kisotanka)

                                    dicDetatexKisoKey(cd & " " & A004) = de.Key
                                    dicT010(dicOrgKey(de.Key)) = dicKey
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Next

            Dim 追加単価項目 As New Dictionary(Of String, String)
            ' Set_lstKisoTanka_各種 fills 追加単価項目; the block below runs only if that dictionary
            ' contains the A001 of the first dicT010 value.
            Set_lstKisoTanka_各種(追加単価項目)
            '最終行に2017単価を加える

            If 追加単価項目.ContainsKey(skStr.PrmGet(dicT010.Values(0), "A001", vbTab)) Then
                Dim tempD080 As Decimal

                tempD080 = 0
                ' Every branch yields 0, so the comparison price written below is 0.
                If gblnEH公土研 Then
                    tempD080 = 0
                Else
                    tempD080 = 0
                End If


                ' Targets the last item in lstKisoTanka; an empty list makes the index -1, which
                ' throws into the Catch.
                lstKisoTanka(lstKisoTanka.Count - 1).C014 = tempD080
                lstKisoTanka(lstKisoTanka.Count - 1).比較単価 = tempD080
                ' Both C011 and C014 are rewritten in the first dicT010 entry, keeping the stored
                ' string in step with the item's 比較単価 and C014.
                dicT010(dicT010.Keys(0)) = skStr.PrmSet(dicT010.Values(0), "C011=" & tempD080.ToString, vbTab)
                dicT010(dicT010.Keys(0)) = skStr.PrmSet(dicT010.Values(0), "C014=" & tempD080.ToString, vbTab)

            End If


            ' glstKisotanka now refers to the same list object as the caller, so later changes
            ' made through either are seen by both.
            glstKisotanka = lstKisoTanka

            Return True

        Catch ex As Exception
            ' Only the exception message is logged, to both the event log and the file log, before
            ' the user is told and False is returned.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("Set_lstKisoTanka に失敗しました。データを確認してください。")
            Return False
        End Try


    End Function


End Class

' Turns stored rounding (端数処理) settings into editable rows and applies them to numbers. Packed
' parameter strings are unpacked into 計算設定明細 rows, and rows are regrouped per fixed classification
' into 端数処理 rows by building 名称_ID keys from each classification's 名称. Matching rows are picked by
' category, parent and item name, and passed to HasuKeisan to produce a rounded value. The
' dicHasuKeta lookup must be built by Sakusei_dicHasuKeta before GetHasuKeta is used. Some methods
' share the _明細ユーザー集計端数処理設定Index field, which records how many user aggregation entries were read.
Imports H2.Kihon.Kihon_Model
Imports H2Classes.Model
Imports SkClasses.Common
Imports SkClasses.Common.extensions
Imports SkClasses.Common.SkLog
Imports System.Collections.Specialized
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Linq
Imports SkClasses.WPF.Collections

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements INotifyPropertyChanged, IDisposable


#Region "端数処理計算"


    ''' <summary>
    ''' Maps a place label plus method word (optionally prefixed with ※) to a digit position; it is
    ''' Nothing until Sakusei_dicHasuKeta fills it.
    ''' </summary>
    Protected dicHasuKeta As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Reads numbered user aggregation entries from a packed parameter string and expands each
    ''' entry into four 計算設定明細 rows. It also leaves _明細ユーザー集計端数処理設定Index at the last entry number
    ''' read.
    ''' </summary>
    Private Function GetListユーザー集計端数処理設定明細(ByVal M031_端数処理_集計 As String) As List(Of Row_KeisanSettei_Meisai)


        Dim lst As New List(Of Row_KeisanSettei_Meisai)

        Dim myStringData As New SkStringMath.SkStringData
        Dim str集計区分 As String

        Try

            Dim iKey As Integer = 1

            ' Blank input yields an empty list and resets the shared index to 0, so callers see no
            ' user entries.
            If String.IsNullOrWhiteSpace(M031_端数処理_集計) = True Then
                _明細ユーザー集計端数処理設定Index = 0
                Return lst
            End If


            ' Keys are numbered from 1 with no gaps: the loop stops at the first number whose
            ' 110-TE key yields an empty string. For example, if entries 1 and 2 exist and 3 is
            ' empty, the list gets 8 rows and the index ends at 2.
            Do
                str集計区分 = myStringData.PrmGet(M031_端数処理_集計, String.Format("110-TE-{0}", iKey))
                If str集計区分.Length > 0 Then
                    Dim _ユーザー集計端数処理 As Row_KeisanSettei_SyukeiHasuSyori = New Row_KeisanSettei_SyukeiHasuSyori
                    _ユーザー集計端数処理.設定Index = iKey
                    _ユーザー集計端数処理.集計区分 = str集計区分

                    ' Each entry's 名称_ID embeds the 集計区分 read above, so two entries with the same
                    ' 集計区分 would produce duplicate IDs, and an ID lookup would find only the
                    ' first.
                    Dim 端数処理 As String = myStringData.PrmGet(M031_端数処理_集計, String.Format("110-BM-{0}", iKey))
                    Dim _計算設定明細Mj As New Row_KeisanSettei_Meisai
                    _計算設定明細Mj.設定値 = 端数処理
                    _計算設定明細Mj.名称_ID = $"ユーザー集計端数処理_{str集計区分}_明細_金額_丸め桁"
                    _計算設定明細Mj.名称 = "明細_金額_丸め桁"
                    _計算設定明細Mj.設定区分 = "集計端数処理"
                    _計算設定明細Mj.分類１ = str集計区分
                    _計算設定明細Mj.名称_表示用 = $"{str集計区分}_明細_金額_丸め桁"

                    lst.Add(_計算設定明細Mj)

                    端数処理 = myStringData.PrmGet(M031_端数処理_集計, String.Format("110-BH-{0}", iKey))
                    Dim _計算設定明細Bh As New Row_KeisanSettei_Meisai With
                        {
                          .名称_ID = $"ユーザー集計端数処理_{str集計区分}_明細_金額_端数処理方法",
                          .名称 = "明細_金額_端数処理方法",
                          .設定区分 = "集計端数処理",
                          .分類１ = str集計区分,
                          .名称_表示用 = $"{str集計区分}_明細_金額_端数処理方法"
                          }
                    ' Method values go through HasusyoriConvertFromOldDataToString; when it
                    ' reports failure the value is stored as an empty string rather than the raw
                    ' parameter.
                    If HasusyoriConvertFromOldDataToString("端数処理方法", 端数処理, _計算設定明細Bh.設定値) = False Then
                        _計算設定明細Bh.設定値 = ""
                    End If
                    lst.Add(_計算設定明細Bh)

                    端数処理 = myStringData.PrmGet(M031_端数処理_集計, String.Format("110-HM-{0}", iKey))
                    ' The 丸め桁 values (BM and HM keys) are stored as read, without conversion.
                    Dim _計算設定明細Hm As New Row_KeisanSettei_Meisai With
                        {
                          .設定値 = 端数処理,
                          .名称_ID = $"ユーザー集計端数処理_{str集計区分}_表題_単位当り金額_丸め桁",
                          .名称 = "表題_単位当り金額_丸め桁",
                          .分類１ = str集計区分,
                          .名称_表示用 = $"{str集計区分}_表題_単位当り金額_丸め桁",
                          .設定区分 = "集計端数処理"
                        }
                    lst.Add(_計算設定明細Hm)

                    端数処理 = myStringData.PrmGet(M031_端数処理_集計, String.Format("110-HH-{0}", iKey))
                    Dim _計算設定明細Hh As New Row_KeisanSettei_Meisai With
                        {
                          .名称_ID = $"ユーザー集計端数処理_{str集計区分}_表題_単位当り金額_端数処理方法",
                          .名称 = "表題_単位当り金額_端数処理方法",
                          .分類１ = str集計区分,
                          .名称_表示用 = $"{str集計区分}_表題_単位当り金額_端数処理方法",
                          .設定区分 = "集計端数処理"
                        }
                    If HasusyoriConvertFromOldDataToString("端数処理方法", 端数処理, _計算設定明細Hh.設定値) = False Then
                        _計算設定明細Hh.設定値 = ""
                    End If
                    lst.Add(_計算設定明細Hh)

                    ' The index is updated only after all four rows are added, so it always names
                    ' the last fully expanded entry.
                    _明細ユーザー集計端数処理設定Index = iKey
                    iKey += 1
                End If
            Loop While str集計区分.Length > 0
        Catch ex As Exception
            Throw
        End Try
        Return lst
    End Function

    ''' <summary>
    ''' Delegates parsing to GetList集計端数処理 with the "110" prefix. The shared index is zeroed first
    ''' and then set to the number of rows returned, so a thrown exception leaves it at 0.
    ''' </summary>
    Private Function GetListユーザー集計端数処理(ByVal M031_端数処理_集計 As String) As List(Of row_KeisanSettei_SyukeiHasuSyori)
        Dim myStringData As New SkStringMath.SkStringData
        Try
            _明細ユーザー集計端数処理設定Index = 0

            Dim lst As List(Of row_KeisanSettei_SyukeiHasuSyori) = GetList集計端数処理(M031_端数処理_集計, "110")

            _明細ユーザー集計端数処理設定Index = lst.Count
            Return lst
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' 計算設定端数処理テーブルのRowオブジェクトのArrayを取得する
    ''' </summary>
    ''' <param name="計算設定明細Collection"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Get計算設定端数処理From計算設定明細(ByVal 計算設定明細Collection As ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)) As ItemPropertyChangedObservableCollection(Of row_KeisanSettei_HasuSyori)

        Try
            ' Rows are appended in a fixed order: quantity, unit price, amount, then per-unit
            ' amount, each in the order of its classification list.
            Dim hasuList As New ItemPropertyChangedObservableCollection(Of row_KeisanSettei_HasuSyori)
            Dim lstBunrui As List(Of 明細分類)

#Region "明細数量"
            ''静的な分類の端数処理の処理
            lstBunrui = Get明細数量端数処理_明細分類()
            For Each itemBunrui In lstBunrui
                Dim str名称 As String = itemBunrui.名称
                Dim row明細In明細数量端数処理 As New row_KeisanSettei_HasuSyori
                With row明細In明細数量端数処理
                    .分類１ = itemBunrui.分類１
                    .分類２ = itemBunrui.分類２
                    .分類３ = itemBunrui.分類３
                    .名称 = itemBunrui.名称
                    .項目名 = "明細_数量"


                    ' The 強制 flag is read from the row whose 名称_ID is 名称 plus "_明細_数量_端数処理強制"; a
                    ' missing row or non-Boolean text leaves the flag False.
                    If Boolean.TryParse(
                        Get設定(itemBunrui.名称 & "_明細_数量_端数処理強制", 計算設定明細Collection),
                        .強制チェック) = False Then
                        .強制チェック = False
                    End If

                    ' Besides the parsed values, each source row found is attached through Add設定値
                    ' (Nothing when no row matches the ID), alongside the copied 設定値.
                    .Add設定値("強制チェック", GetKeisanSettei_Meisai(itemBunrui.名称 & "_明細_数量_端数処理強制", 計算設定明細Collection))
                    .端数処理 = Get設定(itemBunrui.名称 & "_明細_数量_端数処理", 計算設定明細Collection)
                    .Add設定値("端数処理", GetKeisanSettei_Meisai(itemBunrui.名称 & "_明細_数量_端数処理", 計算設定明細Collection))
                End With

                hasuList.Add(row明細In明細数量端数処理)
            Next
#End Region

#Region "明細単価"
            ''静的な分類の端数処理の処理
            lstBunrui = Get明細単価端数処理_明細分類()
            For Each itemBunrui In lstBunrui
                Dim str名称 As String = itemBunrui.名称

                Dim row明細In明細単価端数処理 As New row_KeisanSettei_HasuSyori
                With row明細In明細単価端数処理
                    .分類１ = itemBunrui.分類１
                    .分類２ = itemBunrui.分類２
                    .分類３ = itemBunrui.分類３
                    .名称 = itemBunrui.名称
                    .項目名 = "明細_単価"
                    .端数処理 = Get設定(itemBunrui.名称 & "_明細_単価_端数処理", 計算設定明細Collection)
                    .Add設定値("端数処理", GetKeisanSettei_Meisai(itemBunrui.名称 & "_明細_単価_端数処理", 計算設定明細Collection))
                End With
                hasuList.Add(row明細In明細単価端数処理)
            Next
#End Region
#Region "明細金額"
            '静的な分類の端数処理の処理
            lstBunrui = Get明細金額端数処理_明細分類()

            For Each itemBunrui In lstBunrui
                Dim str名称 As String = itemBunrui.名称
                Dim row明細In明細金額端数処理 As New row_KeisanSettei_HasuSyori
                With row明細In明細金額端数処理
                    .分類１ = itemBunrui.分類１
                    .分類２ = itemBunrui.分類２
                    .分類３ = itemBunrui.分類３
                    .名称 = itemBunrui.名称
                    .項目名 = "明細_金額"

                    ' A missing or non-numeric 丸め桁 defaults 端数処理桁数 to 10. For example, "機械運転" with
                    ' no "機械運転_明細_金額_丸め桁" row gets 10.
                    If Integer.TryParse(
                        Get設定(itemBunrui.名称 & "_明細_金額_丸め桁", 計算設定明細Collection),
                        .端数処理桁数) = False Then .端数処理桁数 = 10

                    .Add設定値("端数処理丸め桁", GetKeisanSettei_Meisai(itemBunrui.名称 & "_明細_金額_丸め桁", 計算設定明細Collection))
                    .端数処理 = Get設定(itemBunrui.名称 & "_明細_金額_端数処理", 計算設定明細Collection)
                    .Add設定値("端数処理", GetKeisanSettei_Meisai(itemBunrui.名称 & "_明細_金額_端数処理", 計算設定明細Collection))

                End With
                hasuList.Add(row明細In明細金額端数処理)
            Next
#End Region

#Region "単位当たり金額"
            ''静的な分類の端数処理の処理
            lstBunrui = Get単位当たり金額端数処理_明細分類()

            For Each itemBunrui In lstBunrui
                Dim str名称 As String = itemBunrui.名称

                Dim row明細In単位当たり金額端数処理 As New row_KeisanSettei_HasuSyori
                With row明細In単位当たり金額端数処理
                    .分類１ = itemBunrui.分類１
                    .分類２ = itemBunrui.分類２
                    .分類３ = itemBunrui.分類３
                    .名称 = itemBunrui.名称
                    .項目名 = "単位当り金額"
                    ' An unparseable 有効桁数 defaults to -1; Get端数処理計算 also uses -1 as its unset
                    ' value.
                    If System.Int32.TryParse(
                        Get設定(itemBunrui.名称 & "_単位当り金額_有効桁数", 計算設定明細Collection),
                        .端数処理有効桁) = False Then .端数処理有効桁 = -1
                    .Add設定値("端数処理有効桁", GetKeisanSettei_Meisai(itemBunrui.名称 & "_単位当り金額_有効桁数", 計算設定明細Collection))
                    .端数処理 = Get設定(itemBunrui.名称 & "_単位当り金額_端数処理", 計算設定明細Collection)
                    .Add設定値("端数処理", GetKeisanSettei_Meisai(itemBunrui.名称 & "_単位当り金額_端数処理", 計算設定明細Collection))

                End With
                hasuList.Add(row明細In単位当たり金額端数処理)
            Next
#End Region
            Return hasuList
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the 設定値 of the first row whose 名称_ID matches, or an empty string when none does, so
    ''' callers' TryParse falls back to their defaults.
    ''' </summary>
    Private Function Get設定(ByVal str端数処理設定項目ID As String, ByVal lst計算設定明細 As IEnumerable(Of Row_KeisanSettei_Meisai)) As String
        Dim row As Row_KeisanSettei_Meisai = GetKeisanSettei_Meisai(str端数処理設定項目ID, lst計算設定明細)
        If row Is Nothing Then Return ""
        Return row.設定値
    End Function

    Private Function GetKeisanSettei_Meisai(ByVal str端数処理設定項目ID As String, ByVal lst計算設定明細 As IEnumerable(Of Row_KeisanSettei_Meisai)) As Row_KeisanSettei_Meisai

        ' A null or empty source returns Nothing before filtering. With duplicate IDs, the first
        ' row in enumeration order wins.
        If lst計算設定明細 Is Nothing OrElse lst計算設定明細.Count = 0 Then
            Return Nothing
        End If

        Dim row As Row_KeisanSettei_Meisai = lst計算設定明細.
          Where(Function(a) a.名称_ID = str端数処理設定項目ID).ToArray.
          FirstOrDefault

        Return row
    End Function

    ''' <summary>
    ''' Fixed list of 13 classifications used for quantity rounding; each 名称 is the prefix of the
    ''' 名称_ID keys looked up in Get計算設定端数処理From計算設定明細.
    ''' </summary>
    Private Function Get明細数量端数処理_明細分類() As List(Of 明細分類)
        Dim lstBunrui As New List(Of 明細分類) From
            {New 明細分類 With {.名称 = "単価表_単価表", .分類１ = "単価表", .分類２ = "単価表"},
            New 明細分類 With {.名称 = "単価表_機械運転", .分類１ = "単価表", .分類２ = "機械運転"},
            New 明細分類 With {.名称 = "単価表_基礎単価_材料費", .分類１ = "単価表", .分類２ = "基礎単価 - 材料費"},
            New 明細分類 With {.名称 = "単価表_基礎単価_労務費", .分類１ = "単価表", .分類２ = "基礎単価 - 労務費"},
            New 明細分類 With {.名称 = "単価表_基礎単価_経費", .分類１ = "単価表", .分類２ = "基礎単価 - 経費"},
            New 明細分類 With {.名称 = "単価表_基礎単価_損料単価", .分類１ = "単価表", .分類２ = "基礎単価 - 損料単価"},
            New 明細分類 With {.名称 = "単価表_基礎単価_市場単価", .分類１ = "単価表", .分類２ = "基礎単価 - 市場単価"},
            New 明細分類 With {.名称 = "単価表_基礎単価_実行単価", .分類１ = "単価表", .分類２ = "基礎単価 - 実行単価"},
            New 明細分類 With {.名称 = "機械運転_損料", .分類１ = "機械運転", .分類２ = "損　料"},
            New 明細分類 With {.名称 = "機械運転_燃料", .分類１ = "機械運転", .分類２ = "燃　料"},
            New 明細分類 With {.名称 = "機械運転_損耗費", .分類１ = "機械運転", .分類２ = "損耗費"},
            New 明細分類 With {.名称 = "機械運転_賃料", .分類１ = "機械運転", .分類２ = "賃　料"},
            New 明細分類 With {.名称 = "機械運転_労務費", .分類１ = "機械運転", .分類２ = "労務費"}}

        Return lstBunrui
    End Function

    ''' <summary>
    ''' Seven classifications for amount rounding; Get単位当たり金額端数処理_明細分類 reuses the same list.
    ''' </summary>
    Private Function Get明細金額端数処理_明細分類() As List(Of 明細分類)
        Dim lstBunrui As New List(Of 明細分類) From
            {New 明細分類 With {.名称 = "直工_内訳表_含右大_N階層", .分類１ = "内訳表", .分類２ = "直工　内訳表 レベル≦N階層"},
            New 明細分類 With {.名称 = "直工_内訳表_左大_N階層", .分類１ = "内訳表", .分類２ = "直工　内訳表 レベル＞N階層"},
            New 明細分類 With {.名称 = "共通仮設費_内訳表_含右大_N階層", .分類１ = "内訳表", .分類２ = "共通仮設費　内訳表 レベル≦N階層"},
            New 明細分類 With {.名称 = "共通仮設費_内訳表_左大_N階層", .分類１ = "内訳表", .分類２ = "共通仮設費　内訳表 レベル＞N階層"},
            New 明細分類 With {.名称 = "標準単価表", .分類１ = "単価表", .分類２ = "標準単価表"},
            New 明細分類 With {.名称 = "特別単価表", .分類１ = "特別単価表", .分類２ = "特別単価表"},
            New 明細分類 With {.名称 = "機械運転", .分類１ = "機械運転", .分類２ = "機械運転"}
            }

        Return lstBunrui
    End Function

    ''' <summary>
    ''' Four classifications for unit price rounding, each with 分類２ "共通".
    ''' </summary>
    Private Function Get明細単価端数処理_明細分類() As List(Of 明細分類)
        Dim lstBunrui As New List(Of 明細分類) From
            {New 明細分類 With {.名称 = "内訳", .分類１ = "内訳表", .分類２ = "共通"},
            New 明細分類 With {.名称 = "標準単価表", .分類１ = "標準単価表", .分類２ = "共通"},
            New 明細分類 With {.名称 = "特別単価表", .分類１ = "特別単価表", .分類２ = "共通"},
            New 明細分類 With {.名称 = "機械運転", .分類１ = "機械運転", .分類２ = "共通"}
            }
        Return lstBunrui
    End Function

    Private Function Get単位当たり金額端数処理_明細分類() As List(Of 明細分類)
        ' A new list is built on each call, so callers may change it without affecting the amount
        ' list.
        Return Get明細金額端数処理_明細分類()
    End Function

    ''' <summary>
    ''' Fills a 端数処理 row from a display string such as "※小数第２位四捨五入": 方法 becomes 四捨五入, 桁自動位下げ becomes
    ''' True and 桁数 is reset to 0. Null-flagged or empty input leaves the row untouched.
    ''' </summary>
    Private Sub GetHasusyoriSetteiFromString(ByVal HasuSyuoriSettei As row_KeisanSettei_HasuSyori,
                                             ByVal strHasuSyori As String,
                                             ByVal IsNull As Boolean)
        If IsNull = False AndAlso String.IsNullOrEmpty(strHasuSyori) = False Then
            With HasuSyuoriSettei
                .端数処理桁数 = 0
                Select Case True
                    ' Only the trailing method word is matched; any other ending sets 端数処理方法 to an
                    ' empty string.
                    Case strHasuSyori.EndsWith("四捨五入")
                        .端数処理方法 = "四捨五入"
                    Case strHasuSyori.EndsWith("切り上げ")
                        .端数処理方法 = "切り上げ"
                    Case strHasuSyori.EndsWith("切り捨て")
                        .端数処理方法 = "切り捨て"
                    Case Else
                        .端数処理方法 = ""

                End Select

                .端数処理桁自動位下げ = strHasuSyori.StartsWith("※")

            End With

        End If
    End Sub

    ''' <summary>
    ''' 計算設定端数処理画面で値の一致を調べるために使用する端数処理数値のディクショナリを作成する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Sakusei_dicHasuKeta()
        ' Each call replaces the dictionary. It gets 60 keys: 10 place labels times 3 methods,
        ' each with and without a leading ※.
        dicHasuKeta = New Dictionary(Of String, Integer)
        Dim lstHasuSyori() As String = New String() {"切り捨て", "切り上げ", "四捨五入"}
        Dim lstKurai() As String = New String() {"小数第５位", "小数第４位", "小数第３位", "小数第２位", "小数第１位", "１", "１０", "１００", "１０００", "１００００"}
        For iKey = 0 To lstKurai.Length - 1
            For Each str As String In lstHasuSyori
                ' The value is 5 minus the label's position. For example, "小数第５位切り捨て" maps to 5,
                ' "１四捨五入" to 0 and "１００００切り上げ" to -4.
                dicHasuKeta.Add(lstKurai(iKey) & str, 5 - iKey)
            Next
        Next

        For iKey = 0 To lstKurai.Length - 1
            For Each str As String In lstHasuSyori
                ' Keys with ※ map to the same digit as those without it, so the prefix does not
                ' change the digit.
                dicHasuKeta.Add("※" & lstKurai(iKey) & str, 5 - iKey)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Unknown keys return -99, which lies outside the 5 to -4 range stored in the dictionary, so
    ''' callers can tell a miss apart.
    ''' </summary>
    Private Function GetHasuKeta(ByVal strKey As String) As Integer
        If dicHasuKeta.ContainsKey(strKey) Then
            Return dicHasuKeta(strKey)
        Else
            Return -99
        End If
    End Function

#End Region
#Region "端数処理を取得"

    ''' <summary>
    ''' 端数処理設定を取得する
    ''' </summary>
    ''' <param name="str区分"></param>
    ''' <param name="str親区分"></param>
    ''' <param name="str集計区分">内訳表集計の場合集計区分=親区分かつ親行</param>
    ''' <param name="str項目名"></param>
    ''' <param name="str端数処理設定値名"></param>
    ''' <param name="KeisanSetteiData"></param>
    ''' <param name="KeisanSetteiList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Get計算設定_端数処理Data(ByVal str区分 As String,
                                         ByVal str親区分 As String,
                                         ByVal str集計区分 As String,
                                         ByVal str項目名 As String,
                                         ByVal str端数処理設定値名 As String,
                                         ByVal KeisanSetteiData As String,
                                         ByVal KeisanSetteiList As List(Of Row_KeisanSettei_Meisai)) As Row_KeisanSettei_Meisai
        ' Narrows the settings step by step (明細端数処理 category, parent, 分類１, 分類３) and returns the
        ' first row whose 端数処理項目名 matches, or Nothing.
        Try

            Dim lst As IEnumerable(Of Row_KeisanSettei_Meisai) = KeisanSetteiList.Where(
                    Function(a) a.設定区分 = "明細端数処理")

            ' A blank 親区分 keeps only rows without a parent. Otherwise rows whose parent is "-" or
            ' blank are kept.
            If String.IsNullOrWhiteSpace(str親区分) Then
                'Case 内訳表用のデータで表題行の場合

                lst = lst.Where(
                    Function(a) a.親区分 Is Nothing OrElse
                            String.IsNullOrWhiteSpace(a.親区分))

                Dim str明細属性type表題 As String = 明細属性type.表題.ToString("F")

            Else


                'Case 内訳表用の明細行の場合'共通仮設費内訳表用の場合
                lst = lst.Where(Function(a) a.親区分 = "-" OrElse String.IsNullOrWhiteSpace(a.親区分))
                Dim str明細属性type明細 As String = 明細属性type.明細.ToString("F")
            End If

            ' Blank 区分 or 集計区分 arguments skip their filters instead of matching blanks.
            If Not String.IsNullOrWhiteSpace(str区分) Then
                lst = lst.Where(Function(a) a.分類１ = str区分)
            End If


            If String.IsNullOrWhiteSpace(str集計区分) = False Then
                lst = lst.Where(Function(a) a.分類３ = str集計区分)
            End If


            Get計算設定_端数処理Data = lst.Where(
                         Function(a) a.端数処理項目名 = str端数処理設定値名).FirstOrDefault

        Catch ex As Exception
            ' Failures are written to the event log and the file log before being rethrown to the
            ' caller.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Throw
        Finally

        End Try
    End Function


#End Region


    Private Sub _KeisanSettei_HasusyoriCollection_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _KeisanSettei_HasusyoriCollection.CollectionChanged
        Select Case e.Action
            Case NotifyCollectionChangedAction.Add
            Case NotifyCollectionChangedAction.Remove
            Case NotifyCollectionChangedAction.Replace
            Case NotifyCollectionChangedAction.Move
            Case NotifyCollectionChangedAction.Reset
        End Select

    End Sub


    Private Sub _KeisanSettei_HasusyoriCollection_ItemPropertyChanged(sender As Object, args As ItemPropertyChangedEventArgs) Handles _KeisanSettei_HasusyoriCollection.ItemPropertyChanged
        Dim propname As String = args.PropertyName
        Select Case propname
            Case "名称"
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' 「単価表」 is treated as 「標準単価表」 before the sample type is stored.
    ''' </summary>
    Public Sub 計算設定サンプル明細表示Change(ByVal サンプル明細区分 As String)

        '「単価表」で呼ばれたときは「標準単価表」に変更する
        Select Case サンプル明細区分
            Case "単価表"
                サンプル明細区分 = "標準単価表"
        End Select


        ' The type is stored before the notifications, so bound views re-read the 表題 and 明細詳細
        ' properties against the new type.
        Current計算設定_端数処理設定_明細Type = サンプル明細区分
        OnPropertyChanged("Current計算設定_端数処理_表題")
        OnPropertyChanged("Current計算設定_端数処理_明細詳細")
        OnPropertyChanged("Current計算設定_端数処理設定_明細Type")
    End Sub


    Private Sub _Current端数処理個別詳細設定Collection_ItemPropertyChanged(sender As Object, args As ItemPropertyChangedEventArgs)
        Dim propname As String = args.PropertyName

        '処理レベルテーブルが更新された場合
        Dim row計算設定明細 = TryCast(args.Item, Row_KeisanSettei_Meisai)

        ' Each item property change is traced with a millisecond timestamp and the row's new 設定値.
        Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":端数処理設定変更 " & propname & " = " & row計算設定明細.設定値)

        ' Raising 端数処理後数値 makes bindings recompute the rounded sample from the current settings.
        OnPropertyChanged("端数処理後数値") 'HasusyoriCollectionからデータを取得して計算を行う

    End Sub

    ''' <summary>
    ''' 端数処理を行う
    ''' </summary>
    ''' <param name="originalValue">処理を行う数値</param>
    ''' <param name="CalValue">計算結果の数値</param>
    ''' <param name="collectionHasuSettei">端数処理設定</param>
    ''' <returns>計算成功の場合True</returns>
    ''' <remarks></remarks>
    Private Function Get端数処理計算(ByVal originalValue As Decimal,
                                ByRef CalValue As Decimal,
                                ByVal collectionHasuSettei As ICollection(Of Row_KeisanSettei_Meisai)) As Boolean

        Dim str端数処理項目名 As String = ""
        Dim str端数処理方法 As String = ""
        Dim int端数処理桁 As Integer = 0
        Dim int端数処理有効桁 As Integer = -1
        Dim bln端数処理強制 As Boolean = False
        Dim bln端数処理桁自動位下 As Boolean = False
        Dim Error端数処理 As String = Nothing

        Dim myh2Hasukeisan As New HasuKeisan

        Try

            ' With no settings the input is passed through unchanged and False is returned, the
            ' same result as a failed calculation.
            If collectionHasuSettei Is Nothing OrElse collectionHasuSettei.Count = 0 Then
                '処理対象がない場合
                CalValue = originalValue
                Return False
            End If

            '一度に複数の設定項目が返るので、そこから設定項目をもとめて、設定する。
            For Each row端数処理設定 As Row_KeisanSettei_Meisai In collectionHasuSettei


                str端数処理項目名 = row端数処理設定.端数処理項目名 'データ取得時点ですでに文字変換済み

                Select Case str端数処理項目名
                    ' A combined "端数処理" row ends the loop at once: its 設定値 goes straight to
                    ' HasuKeisan.端数処理計算, and any rows after it are not read.
                    Case "端数処理"
                        _current端数処理中計算設定明細 = row端数処理設定
                        Dim retValue As Boolean = myh2Hasukeisan.端数処理計算(
                                originalValue, row端数処理設定.設定値,
                                マイナス金額端数処理, CalValue, Error端数処理)
                        ' A False result with an error text becomes an ApplicationException; a
                        ' False result without one is returned as is.
                        If retValue = False AndAlso Error端数処理 IsNot Nothing Then
                            Throw New ApplicationException("端数処理計算エラー" & vbCrLf & Error端数処理)
                        End If

                        Return retValue

                    Case 端数処理設定項目名.丸め桁.ToString("F"), "丸め桁"
                        If Integer.TryParse(row端数処理設定.設定値, int端数処理桁) = False Then
                            int端数処理桁 = 0
                        End If

                    Case 端数処理設定項目名.端数処理方法.ToString("F")
                        str端数処理方法 = row端数処理設定.設定値
                        If str端数処理方法 Is Nothing = False Then
                            ' A leading ※ turns on automatic digit lowering and is removed; a
                            ' trailing ※ is only stripped. For example, "※切り捨て" gives 切り捨て with
                            ' the flag on.
                            If str端数処理方法.StartsWith("※") Then
                                bln端数処理桁自動位下 = True
                                str端数処理方法 = str端数処理方法.Substring(1)
                            ElseIf str端数処理方法.EndsWith("※") Then
                                str端数処理方法 = str端数処理方法.TrimEnd("※".ToCharArray)
                            End If
                        End If

                    Case 端数処理設定項目名.端数処理有効桁.ToString("F"), "有効桁数"
                        If Integer.TryParse(row端数処理設定.設定値, int端数処理有効桁) = False Then
                            int端数処理有効桁 = -1
                        End If

                    Case 端数処理設定項目名.端数処理強制.ToString("F"), "端数処理強制"
                        If Boolean.TryParse(row端数処理設定.設定値, bln端数処理強制) = False Then
                            bln端数処理強制 = False
                        End If

                    Case 端数処理設定項目名.有効数字で.ToString("F")
                        If Boolean.TryParse(row端数処理設定.設定値, bln端数処理桁自動位下) = False Then
                            bln端数処理桁自動位下 = False
                        End If

                    Case "諸雑費有効桁"
                        '無視する

                    Case Else
                        ' Any item name not listed above aborts the whole calculation.
                        Throw New ArgumentException(str端数処理項目名 & "は未対応の設定項目です。")

                End Select

            Next

            ' A digit above 10000 also carries a significant-digit count when none was set. For
            ' example, 10003 gives 有効桁 3, and 10003 is still passed as the digit.
            If int端数処理桁 > 10000 AndAlso int端数処理有効桁 = -1 Then
                int端数処理有効桁 = int端数処理桁 - 10000
            End If

            ' The negative-value argument is True unless マイナス金額端数処理 is そのまま.
            CalValue = myh2Hasukeisan.Get端数処理計算結果(originalValue,
                                                         str端数処理方法, int端数処理桁, int端数処理有効桁,
                                                         マイナス金額端数処理 <> マイナス金額計算処理.そのまま, bln端数処理桁自動位下)

            Return True
        Catch ex As Exception

            Throw
        Finally
        End Try

    End Function

End Class

' Joins the rows of tables T000 and T040 in ds_Sekkeisyo that carry the requested L000 value, and
' appends one Row_U000_U040 per joined pair to the caller's list. Each table's matching rows are
' first indexed by a composite key of two numbers. The T000 index is then walked and each key is
' looked up in the T040 index, so only keys present in both tables produce output. Each pair is
' copied column by column, with nulls turned into Nothing, zero, an empty string or a fixed date,
' and three text columns are resolved through parameter-string fallbacks. Any exception is logged
' and shown, and the result is False.
Option Strict Off
Imports System.Diagnostics
Imports System.Windows
Imports H2.Kihon
Imports H2Classes.Model
Imports SkClasses.Common

Partial Public Class Innsatu_ViewModel

''' <summary>
''' DataSet_Sekkeisyo から List(Of Row_U000_U040) = lstU000_U040 に設定する
''' </summary>
Public Function GetList_T000_T040_L000(
         ByVal ds_Sekkeisyo As DataSet_Sekkeisyo,
         ByRef lstU000_U040 As List(Of Row_U000_U040),
         ByVal L000 As Integer) As Boolean

  ' All of the work, including the row copying, runs inside this Try. An exception from any step
  ' ends the whole call with False, and any rows already appended to lstU000_U040 before the
  ' failure stay in the list.
  Try

    ' sk is used only for its PrmGet and KeywordHenkanToKey calls, which resolve U040_A011_名称,
    ' U040_A012_規格 and U040_A016_明細備考 further down.
    Dim sk As New SkClasses.Common.SkStringMath.SkStringData

    ' Both tables must exist. If either one is missing, the function returns False before the list
    ' is touched.
    If ds_Sekkeisyo.T040 Is Nothing Or ds_Sekkeisyo.T000 Is Nothing Then
      Return False
    End If

    ' Maps the composite key of each T000 row with this L000 to that row's position in
    ' ds_Sekkeisyo.T000, so the row can be fetched by index once its T040 partner is known.
    Dim dic_L001_L000 As New Dictionary(Of String, Integer)
    ' Same kind of mapping for T040, built from L002_階層ID and L001_積算No so that its keys line up
    ' with the T000 keys in the join below.
    Dim dic_L001_L000_2 As New Dictionary(Of String, Integer)

    ' cnt advances for every row, matching or not, so the stored value is the row's position in
    ' the whole table. Counting only matching rows would point the later index reads at the wrong
    ' rows. Example: if rows 0 and 2 carry this L000 and row 1 does not, the stored positions are
    ' 0 and 2, not 0 and 1.
    Dim cnt As Integer = 0
    For Each r In ds_Sekkeisyo.T000
      If r.L000_設計書No = L000 Then
        ' The key joins L002 and L001 with a carriage return between them, so L002 = 3 and L001 =
        ' 15 give "3", CR, "15". The separator keeps pairs such as 1/23 and 12/3 apart.
        ' Dictionary.Add throws on a repeated key, so two T000 rows with the same pair under this
        ' L000 send the call to the Catch, which returns False.
        dic_L001_L000.Add(r.L002_設計書階層カウントNo.ToString & Chr(13) & r.L001_設計書階層積算No.ToString, cnt)
      End If
      cnt += 1
    Next
    ' cnt restarts at zero so that the T040 positions are counted from that table's first row.
    cnt = 0
    For Each r In ds_Sekkeisyo.T040
      If r.L000_設計書No = L000 Then
        ' The T040 key is built in the same order as the T000 key, L002 first and L001 second,
        ' which is what lets a T000 key find its T040 partner. A repeated pair here also throws
        ' from Add.
        dic_L001_L000_2.Add(r.L002_階層ID.ToString & Chr(13) & r.L001_積算No.ToString, cnt)
      End If
      cnt += 1
    Next

    ' Output order follows the enumeration of the T000 index, which is filled in T000 row order.
    ' T000 keys with no T040 partner produce nothing, and T040 rows with no T000 partner are never
    ' visited.
    For Each kvp As KeyValuePair(Of String, Integer) In dic_L001_L000
      Dim strL001_L000 As String = kvp.Key
      Dim L000Index As Integer = kvp.Value
      Dim L000IndexInL001 As Integer
      ' L000IndexInL001 is assigned only when the key exists, and the block below runs under the
      ' same condition, so every T040 read in the block uses a position that was found.
      If dic_L001_L000_2.ContainsKey(strL001_L000) Then L000IndexInL001 = dic_L001_L000_2(strL001_L000)
      If dic_L001_L000_2.ContainsKey(strL001_L000) Then
        ' One Row_U000_U040 per matched pair carries the T000 columns under U000_ names and the
        ' T040 columns under U040_ names.
        Dim newData As New Row_U000_U040

        ' Nullable columns follow one pattern: test the typed row's IsXxxNull method before
        ' reading, and assign Nothing when it reports null. Nothing becomes null for nullable
        ' properties and the type's default for plain value types.
        If ds_Sekkeisyo.T000(L000Index).IsB000_制御Null = True Then
          newData.U000_B000_制御 = Nothing
        Else
          newData.U000_B000_制御 = ds_Sekkeisyo.T000(L000Index).B000_制御 'B000_制御 As Byte  必須項目 0

        End If

        ' The three key columns are read without a null test, so every T000 row that reaches this
        ' point is expected to hold values in them.
        newData.U000_L000_設計書No = ds_Sekkeisyo.T000(L000Index).L000_設計書No 'L000_設計書No As Integer 必須項目 採番 \00_Prm_MST.H2
        newData.U000_L001_設計書階層積算No = ds_Sekkeisyo.T000(L000Index).L001_設計書階層積算No 'L001_設計書階層積算No As Integer 必須項目 採番 \00_Prm_MST.H2
        newData.U000_L002_設計書階層カウントNo = ds_Sekkeisyo.T000(L000Index).L002_設計書階層カウントNo 'L002_設計書階層カウントNo As Integer 必須項目 採番 \00_Prm_MST.H2
        If ds_Sekkeisyo.T000(L000Index).IsL004_設計書階層親NoNull = True Then
          newData.U000_L004_設計書階層親No = Nothing
        Else
          newData.U000_L004_設計書階層親No = ds_Sekkeisyo.T000(L000Index).L004_設計書階層親No 'L004_設計書階層親No As Integer null可
        End If
        If ds_Sekkeisyo.T000(L000Index).IsL003_設計書階層行Null = True Then
          newData.U000_L003_設計書階層行 = Nothing
        Else
          newData.U000_L003_設計書階層行 = ds_Sekkeisyo.T000(L000Index).L003_設計書階層行 'L003_設計書階層行 As Integer null可
        End If
        If ds_Sekkeisyo.T000(L000Index).IsL005_設計書階引用IDNull = True Then
          newData.U000_L005_設計書階引用ID = Nothing
        Else
          newData.U000_L005_設計書階引用ID = ds_Sekkeisyo.T000(L000Index).L005_設計書階引用ID 'L005_設計書階引用ID As Integer null可
        End If
        If ds_Sekkeisyo.T000(L000Index).IsL006_設計書新積算_階層IDNull = True Then
          newData.U000_L006_設計書新積算_階層ID = Nothing
        Else
          newData.U000_L006_設計書新積算_階層ID = ds_Sekkeisyo.T000(L000Index).L006_設計書新積算_階層ID 'L006_設計書新積算_階層ID As Integer null可
        End If
        ' L007_子設計書ID and L008_孫設計書ID are copied as plain integers, and a null stays Nothing.
        If ds_Sekkeisyo.T000(L000Index).IsL007_子設計書IDNull = True Then
          newData.U000_L007_子設計書ID = Nothing
        Else
          newData.U000_L007_子設計書ID = ds_Sekkeisyo.T000(L000Index).L007_子設計書ID 'L007_子設計書ID As Integer null可
        End If
        If ds_Sekkeisyo.T000(L000Index).IsL008_孫設計書IDNull = True Then
          newData.U000_L008_孫設計書ID = Nothing
        Else
          newData.U000_L008_孫設計書ID = ds_Sekkeisyo.T000(L000Index).L008_孫設計書ID 'L008_孫設計書ID As Integer null可
        End If
        ' The I000, I001 and I006 codes are copied as stored. Their numeric meanings are not
        ' checked or translated here.
        If ds_Sekkeisyo.T000(L000Index).IsI000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可Null = True Then
          newData.U000_I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可 = Nothing
        Else
          newData.U000_I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可 = ds_Sekkeisyo.T000(L000Index).I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可 'I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可 As short? null可
        End If
        If ds_Sekkeisyo.T000(L000Index).IsI001_設計書新積算_0_選択可能_1_選択不可_2_必須Null = True Then
          newData.U000_I001_設計書新積算_0_選択可能_1_選択不可_2_必須 = Nothing
        Else
          newData.U000_I001_設計書新積算_0_選択可能_1_選択不可_2_必須 = ds_Sekkeisyo.T000(L000Index).I001_設計書新積算_0_選択可能_1_選択不可_2_必須 'I001_設計書新積算_0_選択可能_1_選択不可_2_必須 As short? null可
        End If
        If ds_Sekkeisyo.T000(L000Index).IsI006_設計書新積算_0_通常_1_標準_2_ユーザーNull = True Then
          newData.U000_I006_設計書新積算_0_通常_1_標準_2_ユーザー = Nothing
        Else
          newData.U000_I006_設計書新積算_0_通常_1_標準_2_ユーザー = ds_Sekkeisyo.T000(L000Index).I006_設計書新積算_0_通常_1_標準_2_ユーザー 'I006_設計書新積算_0_通常_1_標準_2_ユーザー As short? null可
        End If
        If ds_Sekkeisyo.T000(L000Index).IsI010_設計書新積算階層条件の有無_0_なし_1_ありNull = True Then
          newData.U000_I010_設計書新積算階層条件の有無_0_なし_1_あり = Nothing
        Else
          newData.U000_I010_設計書新積算階層条件の有無_0_なし_1_あり = ds_Sekkeisyo.T000(L000Index).I010_設計書新積算階層条件の有無_0_なし_1_あり 'I010_設計書新積算階層条件の有無_0_なし_1_あり As short? null可
        End If
        If ds_Sekkeisyo.T000(L000Index).IsI011_設計書新積算フロー図の有無_0_なし_1_ありNull = True Then
          newData.U000_I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり = Nothing
        Else
          newData.U000_I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり = ds_Sekkeisyo.T000(L000Index).I011_設計書新積算フロー図の有無_0_なし_1_あり 'I011_設計書新積算フロー図の有無_0_なし_1_あり As short? null可
        End If
        ' L010_設計書新積算階層条件の明細行 follows the same null-to-Nothing rule as the other T000 integer
        ' columns.
        If ds_Sekkeisyo.T000(L000Index).IsL010_設計書新積算階層条件の明細行Null = True Then
          newData.U000_L010_設計書新積算階層条件の明細行 = Nothing
        Else
          newData.U000_L010_設計書新積算階層条件の明細行 = ds_Sekkeisyo.T000(L000Index).L010_設計書新積算階層条件の明細行 'L010_設計書新積算階層条件の明細行 As Integer null可
        End If
        ' Unlike the other T000 columns, a null M900_M_予備1 becomes an empty string rather than
        ' Nothing.
        If ds_Sekkeisyo.T000(L000Index).IsM900_M_予備1Null = False Then
          newData.U000_M900_M_予備1 = ds_Sekkeisyo.T000(L000Index).M900_M_予備1
        Else
          newData.U000_M900_M_予備1 = ""
        End If
        ' From here on, the source row is the T040 row at L000IndexInL001, the position found
        ' through the shared key.
        If ds_Sekkeisyo.T040(L000IndexInL001).IsB000_制御Null = True Then
          newData.U040_B000_制御 = Nothing
        Else
          newData.U040_B000_制御 = ds_Sekkeisyo.T040(L000IndexInL001).B000_制御 'B000_制御 As Byte  必須項目 0
        End If

        ' As on the T000 side, the T040 key columns are copied without a null test.
        newData.U040_L000_設計書No = ds_Sekkeisyo.T040(L000IndexInL001).L000_設計書No 'L000_設計書No As Integer 必須項目 採番 \00_Prm_MST.H2
        newData.U040_L001_積算No = ds_Sekkeisyo.T040(L000IndexInL001).L001_積算No 'L001_積算No As Integer 必須項目 採番 \00_Prm_MST.H2
        newData.U040_L002_階層ID = ds_Sekkeisyo.T040(L000IndexInL001).L002_階層ID 'L002_階層ID As Integer 必須項目 採番 \00_Prm_MST.H2
        If ds_Sekkeisyo.T040(L000IndexInL001).IsL005_実行単価カウントNoNull = True Then
          newData.U040_L005_実行単価カウントNo = Nothing
        Else
          newData.U040_L005_実行単価カウントNo = ds_Sekkeisyo.T040(L000IndexInL001).L005_実行単価カウントNo 'L005_実行単価カウントNo As Integer 必須項目 0
        End If
        ' Date columns use a different default: a null date becomes the fixed date parsed by CDate
        ' instead of Nothing, so U040_D000_対象年月日 always holds a date value.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsD000_対象年月日Null()) = False Then
          newData.U040_D000_対象年月日 = ds_Sekkeisyo.T040(L000IndexInL001).D000_対象年月日 'D000_対象年月日 As Date 必須項目 "2000/1/1"
        Else
          newData.U040_D000_対象年月日 = CDate("2000/1/1")
        End If
        If ds_Sekkeisyo.T040(L000IndexInL001).IsI000_条件完了_経費明細_積上区分Null = True Then
          newData.U040_I000_条件完了_経費明細_積上区分 = Nothing
        Else
          newData.U040_I000_条件完了_経費明細_積上区分 = ds_Sekkeisyo.T040(L000IndexInL001).I000_条件完了_経費明細_積上区分 'I000_条件完了_経費明細_積上区分 As short 必須項目 0
        End If
        If ds_Sekkeisyo.T040(L000IndexInL001).IsI001_再計算_経費明細_手修正区分Null = True Then
          newData.U040_I001_再計算_経費明細_手修正区分 = Nothing
        Else
          newData.U040_I001_再計算_経費明細_手修正区分 = ds_Sekkeisyo.T040(L000IndexInL001).I001_再計算_経費明細_手修正区分 'I001_再計算_経費明細_手修正区分 As short 必須項目 0
        End If
        If ds_Sekkeisyo.T040(L000IndexInL001).IsI002_単価表更新区分Null = True Then
          newData.U040_I002_単価表更新区分 = Nothing
        Else
          newData.U040_I002_単価表更新区分 = ds_Sekkeisyo.T040(L000IndexInL001).I002_単価表更新区分 'I002_単価表更新区分 As short 必須項目 0
        End If
        ' The string columns from A000 to A010 keep Nothing for null. The M010 to M015 formula
        ' columns further down default to an empty string instead.
        If ds_Sekkeisyo.T040(L000IndexInL001).IsA000_カウントIDNull = True Then
          newData.U040_A000_カウントID = Nothing
        Else
          newData.U040_A000_カウントID = ds_Sekkeisyo.T040(L000IndexInL001).A000_カウントID 'A000_カウントID As String
        End If
        If ds_Sekkeisyo.T040(L000IndexInL001).IsA001_明細IDNull = True Then
          newData.U040_A001_明細ID = Nothing
        Else
          newData.U040_A001_明細ID = ds_Sekkeisyo.T040(L000IndexInL001).A001_明細ID 'A001_明細ID As String
        End If
        ' The A003, A004, A006 and A007 strings pass through unchanged when present. Nothing in
        ' this function compares or normalises them.
        If ds_Sekkeisyo.T040(L000IndexInL001).IsA003_ユーザー_標準ユーザーNull() = True Then
          newData.U040_A003_ユーザー_標準ユーザー = Nothing
        Else
          newData.U040_A003_ユーザー_標準ユーザー = ds_Sekkeisyo.T040(L000IndexInL001).A003_ユーザー_標準ユーザー 'A003_ユーザー_標準ユーザー As String
        End If
        If ds_Sekkeisyo.T040(L000IndexInL001).IsA004_ユーザーIDNull() = True Then
          newData.U040_A004_ユーザーID = Nothing
        Else
          newData.U040_A004_ユーザーID = ds_Sekkeisyo.T040(L000IndexInL001).A004_ユーザーID 'A004_ユーザーID As String
        End If
        If ds_Sekkeisyo.T040(L000IndexInL001).IsA006_区分Null() = True Then
          newData.U040_A006_区分 = Nothing
        Else
          newData.U040_A006_区分 = ds_Sekkeisyo.T040(L000IndexInL001).A006_区分 'A006_区分 As String
        End If
        If ds_Sekkeisyo.T040(L000IndexInL001).IsA007_標準ユーザーNull() = True Then
          newData.U040_A007_標準ユーザー = Nothing
        Else
          newData.U040_A007_標準ユーザー = ds_Sekkeisyo.T040(L000IndexInL001).A007_標準ユーザー 'A007_標準ユーザー As String
        End If
        If ds_Sekkeisyo.T040(L000IndexInL001).IsA008_TypeNull() = True Then
          newData.U040_A008_Type = Nothing
        Else
          newData.U040_A008_Type = ds_Sekkeisyo.T040(L000IndexInL001).A008_Type 'A008_Type As String
        End If
        ' U040_A010_カナ名 is copied raw. Unlike U040_A011_名称 just below, it has no parameter
        ' override.
        If ds_Sekkeisyo.T040(L000IndexInL001).IsA010_カナ名Null() = True Then
          newData.U040_A010_カナ名 = Nothing
        Else
          newData.U040_A010_カナ名 = ds_Sekkeisyo.T040(L000IndexInL001).A010_カナ名 'A010_カナ名 As String
        End If
        ' U040_A011_名称 is resolved in three steps, each of which runs only when the previous one
        ' left str empty. The first uses an edit value found in M900_M_予備2, the second the A011
        ' entry of M032_M_予備1, and the third the A011_名称 column itself.
        Dim str As String = ""
        ' The edit step needs a non-null M900_M_予備2. The Contains test keeps PrmGet from being
        ' called when that key text is absent from the string.
        If Not ds_Sekkeisyo.T040(L000IndexInL001).IsM900_M_予備2Null Then
          If ds_Sekkeisyo.T040(L000IndexInL001).M900_M_予備2.Contains("名称編集") Then
            str = sk.PrmGet(ds_Sekkeisyo.T040(L000IndexInL001).M900_M_予備2, "名称編集")
          End If
          ' The key written with an underscore is the second choice. It is tried only when the
          ' first key produced nothing, or only whitespace.
          If String.IsNullOrWhiteSpace(str) AndAlso ds_Sekkeisyo.T040(L000IndexInL001).M900_M_予備2.Contains("名称_編集") Then
            str = sk.PrmGet(ds_Sekkeisyo.T040(L000IndexInL001).M900_M_予備2, "名称_編集")
          End If
          ' Only a value with visible characters goes through KeywordHenkanToKey. A
          ' whitespace-only value is left as it is, and because it is not empty it also skips both
          ' fallbacks below and becomes the stored value.
          If Not String.IsNullOrWhiteSpace(str) Then str = sk.KeywordHenkanToKey(str)
        End If

        ' This second step reads the entry keyed A011 from M032_M_予備1 and converts it with
        ' KeywordHenkanToKey before the next empty test.
        If String.IsNullOrEmpty(str) Then
          If Not ds_Sekkeisyo.T040(L000IndexInL001).IsM032_M_予備1Null Then
            str = sk.PrmGet(ds_Sekkeisyo.T040(L000IndexInL001).M032_M_予備1, "A011")
            str = sk.KeywordHenkanToKey(str)
          End If
        End If

        ' Last fallback: the stored A011_名称, or an empty string when that column is null, so
        ' U040_A011_名称 never ends up as Nothing.
        If String.IsNullOrEmpty(str) Then
          If ds_Sekkeisyo.T040(L000IndexInL001).IsA011_名称Null() Then
            str = ""
          Else
            str = ds_Sekkeisyo.T040(L000IndexInL001).A011_名称 'A011_名称 As String
          End If
        End If
        newData.U040_A011_名称 = str

        ' str is reset so that the U040_A012_規格 resolution starts empty. It repeats the three
        ' steps above with the keys 規格編集 and 規格_編集, the M032 entry A012 and the A012_規格 column.
        str = ""
        If Not ds_Sekkeisyo.T040(L000IndexInL001).IsM900_M_予備2Null Then
          If ds_Sekkeisyo.T040(L000IndexInL001).M900_M_予備2.Contains("規格編集") Then
            str = sk.PrmGet(ds_Sekkeisyo.T040(L000IndexInL001).M900_M_予備2, "規格編集")
          End If
          ' As with the name, the underscore key is consulted only when the first key gave a blank
          ' result.
          If String.IsNullOrWhiteSpace(str) AndAlso ds_Sekkeisyo.T040(L000IndexInL001).M900_M_予備2.Contains("規格_編集") Then
            str = sk.PrmGet(ds_Sekkeisyo.T040(L000IndexInL001).M900_M_予備2, "規格_編集")
          End If
          ' Example: M900_M_予備2 holds 規格編集 with a non-blank value, so that value is converted and
          ' used, and neither M032_M_予備1 nor A012_規格 is consulted.
          If Not String.IsNullOrWhiteSpace(str) Then str = sk.KeywordHenkanToKey(str)
        End If

        If String.IsNullOrEmpty(str) Then
          ' Reached only when the edit step left str empty, for instance when M900_M_予備2 is null
          ' or holds neither spec key.
          If Not ds_Sekkeisyo.T040(L000IndexInL001).IsM032_M_予備1Null Then
            str = sk.PrmGet(ds_Sekkeisyo.T040(L000IndexInL001).M032_M_予備1, "A012")
            str = sk.KeywordHenkanToKey(str)
          End If
        End If

        If String.IsNullOrEmpty(str) Then
          ' Example: with both edit keys absent and M032_M_予備1 null, str is still empty here, so
          ' the stored A012_規格 is used, or an empty string if that column is null too.
          If ds_Sekkeisyo.T040(L000IndexInL001).IsA012_規格Null() Then
            str = ""
          Else
            str = ds_Sekkeisyo.T040(L000IndexInL001).A012_規格 'A012_規格 As String
          End If
        End If
        newData.U040_A012_規格 = str

        ' U040_A013_備考, U040_A014_単位 and U040_A015 keep Nothing for null and take no part in the
        ' parameter fallbacks.
        If ds_Sekkeisyo.T040(L000IndexInL001).IsA013_備考Null() = True Then
          newData.U040_A013_備考 = Nothing
        Else
          newData.U040_A013_備考 = ds_Sekkeisyo.T040(L000IndexInL001).A013_備考 'A013_備考 As String
        End If
        If ds_Sekkeisyo.T040(L000IndexInL001).IsA014_単位Null = True Then
          newData.U040_A014_単位 = Nothing
        Else
          newData.U040_A014_単位 = ds_Sekkeisyo.T040(L000IndexInL001).A014_単位 'A014_単位 As String
        End If
        If ds_Sekkeisyo.T040(L000IndexInL001).IsA015_キーワード_経費明細_最低制限価格_調整変数Null = True Then
          newData.U040_A015_キーワード_経費明細_最低制限価格_調整変数 = Nothing
        Else
          newData.U040_A015_キーワード_経費明細_最低制限価格_調整変数 = ds_Sekkeisyo.T040(L000IndexInL001).A015_キーワード_経費明細_最低制限価格_調整変数 'A015_キーワード_経費明細_最低制限価格_調整変数 As String
        End If

        ' U040_A016_明細備考 has only two steps: the A016 entry of M032_M_予備1, then the A016_明細備考
        ' column. M900_M_予備2 gives no edit override for it.
        str = ""
        If String.IsNullOrEmpty(str) Then
          If Not ds_Sekkeisyo.T040(L000IndexInL001).IsM032_M_予備1Null Then
            str = sk.PrmGet(ds_Sekkeisyo.T040(L000IndexInL001).M032_M_予備1, "A016")
            str = sk.KeywordHenkanToKey(str)
          End If
        End If

        ' Example: when M032_M_予備1 is null, str is still empty here, so the A016_明細備考 column is
        ' used, or an empty string if it is null as well.
        If String.IsNullOrEmpty(str) Then
          If ds_Sekkeisyo.T040(L000IndexInL001).IsA016_明細備考Null() Then
            str = ""
          Else
            str = ds_Sekkeisyo.T040(L000IndexInL001).A016_明細備考 'A016_明細備考 As String
          End If
        End If
        newData.U040_A016_明細備考 = str

        ' A017 to A019 follow the plain string rule: copy when present, Nothing when null.
        If ds_Sekkeisyo.T040(L000IndexInL001).IsA017_数量計算式端数処理Null() = True Then
          newData.U040_A017_数量計算式端数処理 = Nothing
        Else
          newData.U040_A017_数量計算式端数処理 = ds_Sekkeisyo.T040(L000IndexInL001).A017_数量計算式端数処理 'A017_数量計算式端数処理 As String
        End If
        If ds_Sekkeisyo.T040(L000IndexInL001).IsA018_施工箇所_メモNull() = True Then
          newData.U040_A018_施工箇所_メモ = Nothing
        Else
          newData.U040_A018_施工箇所_メモ = ds_Sekkeisyo.T040(L000IndexInL001).A018_施工箇所_メモ 'A018_施工箇所_メモ As String
        End If
        If ds_Sekkeisyo.T040(L000IndexInL001).IsA019_施工方法等Null() = True Then
          newData.U040_A019_施工方法等 = Nothing
        Else
          newData.U040_A019_施工方法等 = ds_Sekkeisyo.T040(L000IndexInL001).A019_施工方法等 'A019_施工方法等 As String
        End If
        ' The update date and the three spare date columns share the same fixed fallback date as
        ' D000, so none of these four output dates is left unset.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsD010_更新日Null()) = False Then
          newData.U040_D010_更新日 = ds_Sekkeisyo.T040(L000IndexInL001).D010_更新日 'D010_更新日 As Date 必須項目 "2000/1/1"
        Else
          newData.U040_D010_更新日 = CDate("2000/1/1")
        End If

        If (ds_Sekkeisyo.T040(L000IndexInL001).IsD011_D_予備1Null()) = False Then
          newData.U040_D011_D_予備1 = ds_Sekkeisyo.T040(L000IndexInL001).D011_D_予備1 'D011_D_予備1 As Date 必須項目 "2000/1/1"
        Else
          newData.U040_D011_D_予備1 = CDate("2000/1/1")
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsD012_D_予備2Null()) = False Then
          newData.U040_D012_D_予備2 = ds_Sekkeisyo.T040(L000IndexInL001).D012_D_予備2 'D012_D_予備2 As Date 必須項目 "2000/1/1"
        Else
          newData.U040_D012_D_予備2 = CDate("2000/1/1")
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsD013_D_予備3Null()) = False Then
          newData.U040_D013_D_予備3 = ds_Sekkeisyo.T040(L000IndexInL001).D013_D_予備3 'D013_D_予備3 As Date 必須項目 "2000/1/1"
        Else
          newData.U040_D013_D_予備3 = CDate("2000/1/1")
        End If
        ' The decimal quantities, prices, amounts and corrections from C010 to C035 become 0 when
        ' null, so these output fields always carry a number.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC010_数量Null()) = False Then
          newData.U040_C010_数量 = ds_Sekkeisyo.T040(L000IndexInL001).C010_数量 'C010_数量 As Decimal 必須項目 0
        Else
          newData.U040_C010_数量 = 0
        End If
        ' The source column is read into the output property whose name differs in its last part.
        ' The value itself is copied unchanged, and null gives 0.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になるNull()) = False Then
          newData.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる = ds_Sekkeisyo.T040(L000IndexInL001).C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になる 'C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になる As Decimal 必須項目 0
        Else
          newData.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC012_金額Null()) = False Then
          newData.U040_C012_金額 = ds_Sekkeisyo.T040(L000IndexInL001).C012_金額 'C012_金額 As Decimal 必須項目 0
        Else
          newData.U040_C012_金額 = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC013_表題数量_経費明細_最低制限価格_調整率Null()) = False Then
          newData.U040_C013_表題数量_経費明細_最低制限価格_調整率 = ds_Sekkeisyo.T040(L000IndexInL001).C013_表題数量_経費明細_最低制限価格_調整率 'C013_表題数量_経費明細_最低制限価格_調整率 As Decimal 必須項目 0
        Else
          newData.U040_C013_表題数量_経費明細_最低制限価格_調整率 = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC014_表題合計_経費明細_最低制限価格_調整金額Null()) = False Then
          newData.U040_C014_表題合計_経費明細_最低制限価格_調整金額 = ds_Sekkeisyo.T040(L000IndexInL001).C014_表題合計_経費明細_最低制限価格_調整金額 'C014_表題合計_経費明細_最低制限価格_調整金額 As Decimal 必須項目 0
        Else
          newData.U040_C014_表題合計_経費明細_最低制限価格_調整金額 = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC015_C_予備1Null()) = False Then
          newData.U040_C015_C_予備1 = ds_Sekkeisyo.T040(L000IndexInL001).C015_C_予備1 'C015_C_予備1 As Decimal 必須項目 0
        Else
          newData.U040_C015_C_予備1 = 0
        End If
        ' The O0xx hierarchy values come from Double columns and likewise default to 0 when null.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsO010_階層数量Null()) = False Then
          newData.U040_O010_階層数量 = ds_Sekkeisyo.T040(L000IndexInL001).O010_階層数量 'O010_階層数量 As Double 必須項目 0
        Else
          newData.U040_O010_階層数量 = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC020_係数Null()) = False Then
          newData.U040_C020_係数 = ds_Sekkeisyo.T040(L000IndexInL001).C020_係数 'C020_係数 As Decimal 必須項目 0
        Else
          newData.U040_C020_係数 = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC030_労務補正_時間外Null()) = False Then
          newData.U040_C030_労務補正_時間外 = ds_Sekkeisyo.T040(L000IndexInL001).C030_労務補正_時間外 'C030_労務補正_時間外 As Decimal 必須項目 0
        Else
          newData.U040_C030_労務補正_時間外 = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC031_労務補正_深夜Null()) = False Then
          newData.U040_C031_労務補正_深夜 = ds_Sekkeisyo.T040(L000IndexInL001).C031_労務補正_深夜 'C031_労務補正_深夜 As Decimal 必須項目 0
        Else
          newData.U040_C031_労務補正_深夜 = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC032_労務補正_休日Null()) = False Then
          newData.U040_C032_労務補正_休日 = ds_Sekkeisyo.T040(L000IndexInL001).C032_労務補正_休日 'C032_労務補正_休日 As Decimal 必須項目 0
        Else
          newData.U040_C032_労務補正_休日 = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC033_低入札用元数量Null()) = False Then
          newData.U040_C033_低入札用元数量 = ds_Sekkeisyo.T040(L000IndexInL001).C033_低入札用元数量 'C033_低入札用元数量 As Decimal 必須項目 0
        Else
          newData.U040_C033_低入札用元数量 = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC034_低入札用元単価Null()) = False Then
          newData.U040_C034_低入札用元単価 = ds_Sekkeisyo.T040(L000IndexInL001).C034_低入札用元単価 'C034_低入札用元単価 As Decimal 必須項目 0
        Else
          newData.U040_C034_低入札用元単価 = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC035_水替え数量Null()) = False Then
          newData.U040_C035_水替え数量 = ds_Sekkeisyo.T040(L000IndexInL001).C035_水替え数量 'C035_水替え数量 As Decimal 必須項目 0
        Else
          newData.U040_C035_水替え数量 = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsO030_階層時間外数量Null()) = False Then
          newData.U040_O030_階層時間外数量 = ds_Sekkeisyo.T040(L000IndexInL001).O030_階層時間外数量 'O030_階層時間外数量 As Double 必須項目 0
        Else
          newData.U040_O030_階層時間外数量 = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsO031_階層深夜数量Null()) = False Then
          newData.U040_O031_階層深夜数量 = ds_Sekkeisyo.T040(L000IndexInL001).O031_階層深夜数量 'O031_階層深夜数量 As Double 必須項目 0
        Else
          newData.U040_O031_階層深夜数量 = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsO035_階層水替え数量Null()) = False Then
          newData.U040_O035_階層水替え数量 = ds_Sekkeisyo.T040(L000IndexInL001).O035_階層水替え数量 'O035_階層水替え数量 As Double 必須項目 0
        Else
          newData.U040_O035_階層水替え数量 = 0
        End If
        ' The short flags from I010 to I015 fall back to 0S, the Short literal zero, which matches
        ' the column type.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI010_被系Null()) = False Then
          newData.U040_I010_被系 = ds_Sekkeisyo.T040(L000IndexInL001).I010_被系 'I010_被系 As short 必須項目 0
        Else
          newData.U040_I010_被系 = 0S
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI011_集計Null()) = False Then
          newData.U040_I011_集計 = ds_Sekkeisyo.T040(L000IndexInL001).I011_集計 'I011_集計 As short 必須項目 0
        Else
          newData.U040_I011_集計 = 0S
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI012_出力フラグ_出力する_出力しないNull()) = False Then
          newData.U040_I012_出力フラグ_出力する_出力しない = ds_Sekkeisyo.T040(L000IndexInL001).I012_出力フラグ_出力する_出力しない 'I012_出力フラグ_出力する_出力しない As short 必須項目 0
        Else
          newData.U040_I012_出力フラグ_出力する_出力しない = 0S
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI013_分割Null()) = False Then
          newData.U040_I013_分割 = ds_Sekkeisyo.T040(L000IndexInL001).I013_分割 'I013_分割 As short 必須項目 0
        Else
          newData.U040_I013_分割 = 0S
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI014_レベル4印刷_する_しないNull()) = False Then
          newData.U040_I014_レベル3印刷_する_しない = ds_Sekkeisyo.T040(L000IndexInL001).I014_レベル4印刷_する_しない 'I014_レベル4印刷_する_しない As short 必須項目 0
        Else
          newData.U040_I014_レベル3印刷_する_しない = 0S
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI015_置換え候補_経費明細_最低制限価格_調整項目Null()) = False Then
          newData.U040_I015_置換え候補_経費明細_最低制限価格_調整項目 = ds_Sekkeisyo.T040(L000IndexInL001).I015_置換え候補_経費明細_最低制限価格_調整項目 'I015_置換え候補_経費明細_最低制限価格_調整項目 As short 必須項目 0
        Else
          newData.U040_I015_置換え候補_経費明細_最低制限価格_調整項目 = 0S
        End If
        ' The formula columns M010 to M015 become String.Empty when null, so text handling on the
        ' output needs no null test for them.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsM010_名称計算式Null()) = False Then
          newData.U040_M010_名称計算式 = ds_Sekkeisyo.T040(L000IndexInL001).M010_名称計算式 'M010_名称計算式 As String 必須項目 ""
        Else
          newData.U040_M010_名称計算式 = String.Empty
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsM011_規格計算式Null()) = False Then
          newData.U040_M011_規格計算式 = ds_Sekkeisyo.T040(L000IndexInL001).M011_規格計算式 'M011_規格計算式 As String 必須項目 ""
        Else
          newData.U040_M011_規格計算式 = String.Empty
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsM012_数量計算式Null()) = False Then
          newData.U040_M012_数量計算式 = ds_Sekkeisyo.T040(L000IndexInL001).M012_数量計算式 'M012_数量計算式 As String 必須項目 ""
        Else
          newData.U040_M012_数量計算式 = String.Empty
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsM013_単位計算式Null()) = False Then
          newData.U040_M013_単位計算式 = ds_Sekkeisyo.T040(L000IndexInL001).M013_単位計算式 'M013_単位計算式 As String 必須項目 ""
        Else
          newData.U040_M013_単位計算式 = String.Empty
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsM014_単価計算式_経費明細_金額計算式Null()) = False Then
          newData.U040_M014_単価計算式_経費明細_金額計算式 = ds_Sekkeisyo.T040(L000IndexInL001).M014_単価計算式_経費明細_金額計算式 'M014_単価計算式_経費明細_金額計算式 As String 必須項目 ""
        Else
          newData.U040_M014_単価計算式_経費明細_金額計算式 = String.Empty
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsM015_係数計算式_経費明細_最低制限価格計算式Null()) = False Then
          newData.U040_M015_係数計算式_経費明細_最低制限価格計算式 = ds_Sekkeisyo.T040(L000IndexInL001).M015_係数計算式_経費明細_最低制限価格計算式 'M015_係数計算式_経費明細_最低制限価格計算式 As String 必須項目 ""
        Else
          newData.U040_M015_係数計算式_経費明細_最低制限価格計算式 = String.Empty
        End If
        ' From I020 on, most codes are nullable in the source, and a null is carried over as
        ' Nothing rather than replaced by a default.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI020_集計区分_材料費_労務費_経費_損料_市場単価Null()) = False Then
          newData.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = ds_Sekkeisyo.T040(L000IndexInL001).I020_集計区分_材料費_労務費_経費_損料_市場単価 'I020_集計区分_材料費_労務費_経費_損料_市場単価 As short? null可
        Else
          newData.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI021_特殊製品_標準_特殊製品Null()) = False Then
          newData.U040_I021_特殊製品_標準_特殊製品 = ds_Sekkeisyo.T040(L000IndexInL001).I021_特殊製品_標準_特殊製品 'I021_特殊製品_標準_特殊製品 As short? null可
        Else
          newData.U040_I021_特殊製品_標準_特殊製品 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI022_一覧優先_設定しない_する_一覧で上にくるかどうかNull()) = False Then
          newData.U040_I022_一覧優先_設定しない_する_一覧で上にくるかどうか = ds_Sekkeisyo.T040(L000IndexInL001).I022_一覧優先_設定しない_する_一覧で上にくるかどうか 'I022_一覧優先_設定しない_する_一覧で上にくるかどうか As short? null可
        Else
          newData.U040_I022_一覧優先_設定しない_する_一覧で上にくるかどうか = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI023_単価区分_基礎価格区分Null()) = False Then
          newData.U040_I023_単価区分_基礎価格区分 = ds_Sekkeisyo.T040(L000IndexInL001).I023_単価区分_基礎価格区分 'I023_単価区分_基礎価格区分 As short? null可
        Else
          newData.U040_I023_単価区分_基礎価格区分 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI024_共通仮設費_設定する_しないNull()) = False Then
          newData.U040_I024_共通仮設費_設定する_しない = ds_Sekkeisyo.T040(L000IndexInL001).I024_共通仮設費_設定する_しない 'I024_共通仮設費_設定する_しない As short? null可
        Else
          newData.U040_I024_共通仮設費_設定する_しない = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI025_現場管理費_設定する_しないNull()) = False Then
          newData.U040_I025_現場管理費_設定する_しない = ds_Sekkeisyo.T040(L000IndexInL001).I025_現場管理費_設定する_しない 'I025_現場管理費_設定する_しない As short? null可
        Else
          newData.U040_I025_現場管理費_設定する_しない = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI026_一般管理費_設定する_しないNull()) = False Then
          newData.U040_I026_一般管理費_設定する_しない = ds_Sekkeisyo.T040(L000IndexInL001).I026_一般管理費_設定する_しない 'I026_一般管理費_設定する_しない As short? null可
        Else
          newData.U040_I026_一般管理費_設定する_しない = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI027_燃料区分_計算式区分Null()) = False Then
          newData.U040_I027_燃料区分_計算式区分 = ds_Sekkeisyo.T040(L000IndexInL001).I027_燃料区分_計算式区分 'I027_燃料区分_計算式区分 As short? null可
        Else
          newData.U040_I027_燃料区分_計算式区分 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI028_歩掛集計分類Null()) = False Then
          newData.U040_I028_歩掛集計分類 = ds_Sekkeisyo.T040(L000IndexInL001).I028_歩掛集計分類 'I028_歩掛集計分類 As short? null可
        Else
          newData.U040_I028_歩掛集計分類 = Nothing
        End If
        ' A020 is a string that keeps Nothing for null, in line with the nullable block around it.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsA020_ユーザー集計区分_経費明細_変数名Null()) = False Then
          newData.U040_A020_ユーザー集計区分_経費明細_変数名 = ds_Sekkeisyo.T040(L000IndexInL001).A020_ユーザー集計区分_経費明細_変数名 'A020_ユーザー集計区分_経費明細_変数名 As String null可
        Else
          newData.U040_A020_ユーザー集計区分_経費明細_変数名 = Nothing
        End If
        ' C040 breaks the pattern of this block and falls back to 0, like the earlier decimal
        ' columns.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC040_労務歩掛_集計区分eq市場単価のときのみNull()) = False Then
          newData.U040_C040_労務歩掛_集計区分eq市場単価のときのみ = ds_Sekkeisyo.T040(L000IndexInL001).C040_労務歩掛_集計区分eq市場単価のときのみ 'C040_労務歩掛_集計区分eq市場単価のときのみ As Decimal 必須項目 0
        Else
          newData.U040_C040_労務歩掛_集計区分eq市場単価のときのみ = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsO040_階層労務歩掛Null()) = False Then
          newData.U040_O040_階層労務歩掛 = ds_Sekkeisyo.T040(L000IndexInL001).O040_階層労務歩掛 'O040_階層労務歩掛 As Double? null可
        Else
          newData.U040_O040_階層労務歩掛 = Nothing
        End If
        ' M100 and M150 are nullable strings and keep Nothing, unlike the M0xx formula columns.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsM100_最優先基礎単価Null()) = False Then
          newData.U040_M100_最優先基礎単価 = ds_Sekkeisyo.T040(L000IndexInL001).M100_最優先基礎単価 'M100_最優先基礎単価 As String null可
        Else
          newData.U040_M100_最優先基礎単価 = Nothing
        End If

        If (ds_Sekkeisyo.T040(L000IndexInL001).IsM150_最優先損料単価Null()) = False Then
          newData.U040_M150_最優先損料単価 = ds_Sekkeisyo.T040(L000IndexInL001).M150_最優先損料単価 'M150_最優先損料単価 As String null可
        Else
          newData.U040_M150_最優先損料単価 = Nothing
        End If

        If (ds_Sekkeisyo.T040(L000IndexInL001).IsA030_外注Null()) = False Then
          newData.U040_A030_外注 = ds_Sekkeisyo.T040(L000IndexInL001).A030_外注 'A030_外注 As String null可
        Else
          newData.U040_A030_外注 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI030_諸雑費計上_する_しないNull()) = False Then
          newData.U040_I030_諸雑費計上_する_しない = ds_Sekkeisyo.T040(L000IndexInL001).I030_諸雑費計上_する_しない 'I030_諸雑費計上_する_しない As short? null可
        Else
          newData.U040_I030_諸雑費計上_する_しない = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI031_水替対象_しない_するNull()) = False Then
          newData.U040_I031_水替対象_しない_する = ds_Sekkeisyo.T040(L000IndexInL001).I031_水替対象_しない_する 'I031_水替対象_しない_する As short? null可
        Else
          newData.U040_I031_水替対象_しない_する = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI032_水替明細_しない_水替え日数計算Null()) = False Then
          newData.U040_I032_水替明細_しない_水替え日数計算 = ds_Sekkeisyo.T040(L000IndexInL001).I032_水替明細_しない_水替え日数計算 'I032_水替明細_しない_水替え日数計算 As Integer? null可
        Else
          newData.U040_I032_水替明細_しない_水替え日数計算 = Nothing
        End If

        ' M030 to M033 use the empty-string default again, while M034, right after them, keeps
        ' Nothing for null.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsM030_船舶供用係数Null()) = False Then
          newData.U040_M030_船舶供用係数 = ds_Sekkeisyo.T040(L000IndexInL001).M030_船舶供用係数 'M030_船舶供用係数 As String 必須項目 ""
        Else
          newData.U040_M030_船舶供用係数 = String.Empty
        End If

        If (ds_Sekkeisyo.T040(L000IndexInL001).IsM031_施工日数集計フラグNull()) = False Then
          newData.U040_M031_施工日数集計フラグ = ds_Sekkeisyo.T040(L000IndexInL001).M031_施工日数集計フラグ 'M031_施工日数集計フラグ As String 必須項目 ""
        Else
          newData.U040_M031_施工日数集計フラグ = String.Empty
        End If

        If (ds_Sekkeisyo.T040(L000IndexInL001).IsM032_M_予備1Null()) = False Then
          newData.U040_M032_M_予備1 = ds_Sekkeisyo.T040(L000IndexInL001).M032_M_予備1 'M032_M_予備1 As String 必須項目 ""
        Else
          newData.U040_M032_M_予備1 = String.Empty
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsM033_労務費一括割増Null()) = False Then
          newData.U040_M033_労務費一括割増 = ds_Sekkeisyo.T040(L000IndexInL001).M033_労務費一括割増 'M033_労務費一括割増 As String 必須項目 ""
        Else
          newData.U040_M033_労務費一括割増 = String.Empty
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsM034_機械損料一括補正Null()) = False Then
          newData.U040_M034_機械損料一括補正 = ds_Sekkeisyo.T040(L000IndexInL001).M034_機械損料一括補正 'M034_機械損料一括補正 As String null可
        Else
          newData.U040_M034_機械損料一括補正 = Nothing
        End If
        ' I033 to I035 are nullable codes copied as stored, and a null stays Nothing.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI033_共通仮設費_明細の設定_対象にする_対象にしないNull()) = False Then
          newData.U040_I033_共通仮設費_明細の設定_対象にする_対象にしない = ds_Sekkeisyo.T040(L000IndexInL001).I033_共通仮設費_明細の設定_対象にする_対象にしない 'I033_共通仮設費_明細の設定_対象にする_対象にしない As short? null可
        Else
          newData.U040_I033_共通仮設費_明細の設定_対象にする_対象にしない = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI034_現場管理費_明細の設定_対象にする_対象にしないNull()) = False Then
          newData.U040_I034_現場管理費_明細の設定_対象にする_対象にしない = ds_Sekkeisyo.T040(L000IndexInL001).I034_現場管理費_明細の設定_対象にする_対象にしない 'I034_現場管理費_明細の設定_対象にする_対象にしない As short? null可
        Else
          newData.U040_I034_現場管理費_明細の設定_対象にする_対象にしない = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI035_一般管理費_明細の設定_対象にする_対象にしないNull()) = False Then
          newData.U040_I035_一般管理費_明細の設定_対象にする_対象にしない = ds_Sekkeisyo.T040(L000IndexInL001).I035_一般管理費_明細の設定_対象にする_対象にしない 'I035_一般管理費_明細の設定_対象にする_対象にしない As short? null可
        Else
          newData.U040_I035_一般管理費_明細の設定_対象にする_対象にしない = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsA040_明細ユーザー集計区分Null()) = False Then
          newData.U040_A040_明細ユーザー集計区分 = ds_Sekkeisyo.T040(L000IndexInL001).A040_明細ユーザー集計区分 'A040_明細ユーザー集計区分 As String null可
        Else
          newData.U040_A040_明細ユーザー集計区分 = Nothing
        End If

        ' The codes from I040 to I049 all keep Nothing for null. None of them is given a numeric
        ' default.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI040_設計区分Null()) = False Then
          newData.U040_I040_設計区分 = ds_Sekkeisyo.T040(L000IndexInL001).I040_設計区分 'I040_設計区分 As short? null可
        Else
          newData.U040_I040_設計区分 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI041_管理費区分_経費明細_最低制限価格_表示明細Null()) = False Then
          newData.U040_I041_管理費区分_経費明細_最低制限価格_表示明細 = ds_Sekkeisyo.T040(L000IndexInL001).I041_管理費区分_経費明細_最低制限価格_表示明細 'I041_管理費区分_経費明細_最低制限価格_表示明細 As short? null可
        Else
          newData.U040_I041_管理費区分_経費明細_最低制限価格_表示明細 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI042_主たる工種Null()) = False Then
          newData.U040_I042_主たる工種 = ds_Sekkeisyo.T040(L000IndexInL001).I042_主たる工種 'I042_主たる工種 As short? null可
        Else
          newData.U040_I042_主たる工種 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI043_集計区分Null()) = False Then
          newData.U040_I043_集計区分 = ds_Sekkeisyo.T040(L000IndexInL001).I043_集計区分 'I043_集計区分 As short? null可
        Else
          newData.U040_I043_集計区分 = Nothing
        End If

        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI044_設備分類番号Null()) = False Then
          newData.U040_I044_設備分類番号 = ds_Sekkeisyo.T040(L000IndexInL001).I044_設備分類番号 'I044_設備分類番号 As short null可
        Else
          newData.U040_I044_設備分類番号 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI045_処分費_0_設定しない_1_設定するNull()) = False Then
          newData.U040_I045_処分費_0_設定しない_1_設定する = ds_Sekkeisyo.T040(L000IndexInL001).I045_処分費_0_設定しない_1_設定する 'I045_処分費_0_設定しない_1_設定する As short null可
        Else
          newData.U040_I045_処分費_0_設定しない_1_設定する = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI046_スクラップ費_0_設定しない_1_設定するNull()) = False Then
          newData.U040_I046_スクラップ費_0_設定しない_1_設定する = ds_Sekkeisyo.T040(L000IndexInL001).I046_スクラップ費_0_設定しない_1_設定する 'I046_スクラップ費_0_設定しない_1_設定する As short null可
        Else
          newData.U040_I046_スクラップ費_0_設定しない_1_設定する = Nothing
        End If

        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI047_I_予備1Null()) = False Then
          newData.U040_I047_I_予備1 = ds_Sekkeisyo.T040(L000IndexInL001).I047_I_予備1 'I047_I_予備1 As short null可
        Else
          newData.U040_I047_I_予備1 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI048_I_予備2Null()) = False Then
          newData.U040_I048_I_予備2 = ds_Sekkeisyo.T040(L000IndexInL001).I048_I_予備2 'I048_I_予備2 As short null可
        Else
          newData.U040_I048_I_予備2 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI049_I_予備3Null()) = False Then
          newData.U040_I049_I_予備3 = ds_Sekkeisyo.T040(L000IndexInL001).I049_I_予備3 'I049_I_予備3 As short null可
        Else
          newData.U040_I049_I_予備3 = Nothing
        End If

        ' A050 to A053 are copied as text and keep Nothing for null.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsA050_総括表用単位Null()) = False Then
          newData.U040_A050_総括表用単位 = ds_Sekkeisyo.T040(L000IndexInL001).A050_総括表用単位 'A050_総括表用単位 As String null可
        Else
          newData.U040_A050_総括表用単位 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsA051_明細メモNull()) = False Then
          newData.U040_A051_明細メモ = ds_Sekkeisyo.T040(L000IndexInL001).A051_明細メモ
        Else
          newData.U040_A051_明細メモ = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsA052_低入札用数量Null()) = False Then
          newData.U040_A052_低入札用数量 = ds_Sekkeisyo.T040(L000IndexInL001).A052_低入札用数量
        Else
          newData.U040_A052_低入札用数量 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsA053_低入札用単価Null()) = False Then
          newData.U040_A053_低入札用単価 = ds_Sekkeisyo.T040(L000IndexInL001).A053_低入札用単価
        Else
          newData.U040_A053_低入札用単価 = Nothing
        End If

        ' C050 and the C051 to C053 unit-price amounts stay Nothing when null, unlike the 0 used
        ' for C010 to C035.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC050_総括表用数量Null()) = False Then
          newData.U040_C050_総括表用数量 = ds_Sekkeisyo.T040(L000IndexInL001).C050_総括表用数量 'C050_総括表用数量 As Decimal null可
        Else
          newData.U040_C050_総括表用数量 = Nothing
        End If

        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC051_単位当り_ユニットプライスNull()) = False Then
          newData.U040_C051_単位当り_ユニットプライス_ = ds_Sekkeisyo.T040(L000IndexInL001).C051_単位当り_ユニットプライス 'C051_単位当り_ユニットプライス As Decimal null可
        Else
          newData.U040_C051_単位当り_ユニットプライス_ = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC052_共通仮設費率額_ユニットプライスNull()) = False Then
          newData.U040_C052_共通仮設費率額_ユニットプライス = ds_Sekkeisyo.T040(L000IndexInL001).C052_共通仮設費率額_ユニットプライス 'C052_共通仮設費率額_ユニットプライス As Decimal null可
        Else
          newData.U040_C052_共通仮設費率額_ユニットプライス = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC053_現場管理費率額_ユニットプライスNull()) = False Then
          newData.U040_C053_現場管理費率額_ユニットプライス = ds_Sekkeisyo.T040(L000IndexInL001).C053_現場管理費率額_ユニットプライス 'C053_現場管理費率額_ユニットプライス As Decimal null可
        Else
          newData.U040_C053_現場管理費率額_ユニットプライス = Nothing
        End If

        ' The rate-handling codes from I050 to I055 are nullable and copied without
        ' interpretation.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI050_率掛処理_0_設定しない_1_対象にする_2_対象にしないNull()) = False Then
          newData.U040_I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない = ds_Sekkeisyo.T040(L000IndexInL001).I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない 'I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない As short? null可
        Else
          newData.U040_I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI051_率掛処理_明細の設定_対象にする_対象にしないNull()) = False Then
          newData.U040_I051_率掛処理_明細の設定_対象にする_対象にしない = ds_Sekkeisyo.T040(L000IndexInL001).I051_率掛処理_明細の設定_対象にする_対象にしない 'I051_率掛処理_明細の設定_対象にする_対象にしない As short? null可
        Else
          newData.U040_I051_率掛処理_明細の設定_対象にする_対象にしない = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI052_率掛処理区分Null()) = False Then
          newData.U040_I052_率掛処理区分 = ds_Sekkeisyo.T040(L000IndexInL001).I052_率掛処理区分 'I052_率掛処理区分 As short? null可
        Else
          newData.U040_I052_率掛処理区分 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI053_諸経費_設定する_しないNull()) = False Then
          newData.U040_I053_諸経費_設定する_しない = ds_Sekkeisyo.T040(L000IndexInL001).I053_諸経費_設定する_しない 'I053_諸経費_設定する_しない As short? null可
        Else
          newData.U040_I053_諸経費_設定する_しない = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI054_諸経費_明細の設定_対象にする_対象にしないNull()) = False Then
          newData.U040_I054_諸経費_明細の設定_対象にする_対象にしない = ds_Sekkeisyo.T040(L000IndexInL001).I054_諸経費_明細の設定_対象にする_対象にしない 'I054_諸経費_明細の設定_対象にする_対象にしない As short? null可
        Else
          newData.U040_I054_諸経費_明細の設定_対象にする_対象にしない = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsI055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方Null()) = False Then
          newData.U040_I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方 = ds_Sekkeisyo.T040(L000IndexInL001).I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方 'I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方 As short? null可
        Else
          newData.U040_I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方 = Nothing
        End If
        ' The per-day quantity and the construction-day figures from C060 to C065 are nullable
        ' decimals, so a null is carried over as Nothing.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC060_日当施工数量Null()) = False Then
          newData.U040_C060_日当施工数量 = ds_Sekkeisyo.T040(L000IndexInL001).C060_日当施工数量 'C060_日当施工数量 As Decimal null可
        Else
          newData.U040_C060_日当施工数量 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC061_施工日数Null()) = False Then
          newData.U040_C061_施工日数 = ds_Sekkeisyo.T040(L000IndexInL001).C061_施工日数 'C061_施工日数 As Decimal null可
        Else
          newData.U040_C061_施工日数 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC062_施工日数_編集Null()) = False Then
          newData.U040_C062_施工日数_編集 = ds_Sekkeisyo.T040(L000IndexInL001).C062_施工日数_編集 'C062_施工日数_編集 As Decimal null可
        Else
          newData.U040_C062_施工日数_編集 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC063_施工日数補正率Null()) = False Then
          newData.U040_C063_施工日数補正率 = ds_Sekkeisyo.T040(L000IndexInL001).C063_施工日数補正率 'C063_施工日数補正率 As Decimal null可
        Else
          newData.U040_C063_施工日数補正率 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC064_補正後施工日数Null()) = False Then
          newData.U040_C064_補正後施工日数 = ds_Sekkeisyo.T040(L000IndexInL001).C064_補正後施工日数 'C064_補正後施工日数 As Decimal null可
        Else
          newData.U040_C064_補正後施工日数 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsC065_誘導員配置人数Null()) = False Then
          newData.U040_C065_誘導員配置人数 = ds_Sekkeisyo.T040(L000IndexInL001).C065_誘導員配置人数 'C065_誘導員配置人数 As Decimal null可
        Else
          newData.U040_C065_誘導員配置人数 = Nothing
        End If

        ' Among the rate columns, S010 and S030 default to 0 when null, while S031 to S039 keep
        ' Nothing.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsS010_率掛処理_PercentNull()) = False Then
          newData.U040_S010_率掛処理Percent = ds_Sekkeisyo.T040(L000IndexInL001).S010_率掛処理_Percent 'S010_率掛処理_Percent As Float 必須項目 0
        Else
          newData.U040_S010_率掛処理Percent = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsS030_率掛処理_材料Null()) = False Then
          newData.U040_S030_率掛処理_材料 = ds_Sekkeisyo.T040(L000IndexInL001).S030_率掛処理_材料 'S030_率掛処理_材料 As Float 必須項目 0
        Else
          newData.U040_S030_率掛処理_材料 = 0
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsS031_率掛処理_労務費Null()) = False Then
          newData.U040_S031_率掛処理_労務費 = ds_Sekkeisyo.T040(L000IndexInL001).S031_率掛処理_労務費 'S031_率掛処理_労務費 As Float
        Else
          newData.U040_S031_率掛処理_労務費 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsS032_率掛処理_経費Null()) = False Then
          newData.U040_S032_率掛処理_経費 = ds_Sekkeisyo.T040(L000IndexInL001).S032_率掛処理_経費 'S032_率掛処理_経費 As Float
        Else
          newData.U040_S032_率掛処理_経費 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsS033_率掛処理_損料Null()) = False Then
          newData.U040_S033_率掛処理_損料 = ds_Sekkeisyo.T040(L000IndexInL001).S033_率掛処理_損料 'S033_率掛処理_損料 As Float
        Else
          newData.U040_S033_率掛処理_損料 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsS034_率掛処理_市場単価Null()) = False Then
          newData.U040_S034_率掛処理_市場単価 = ds_Sekkeisyo.T040(L000IndexInL001).S034_率掛処理_市場単価 'S034_率掛処理_市場単価 As Float
        Else
          newData.U040_S034_率掛処理_市場単価 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsS035_率掛処理_実行単価Null()) = False Then
          newData.U040_S035_率掛処理_実行単価 = ds_Sekkeisyo.T040(L000IndexInL001).S035_率掛処理_実行単価 'S035_率掛処理_実行単価 As Float
        Else
          newData.U040_S035_率掛処理_実行単価 = Nothing
        End If

        If (ds_Sekkeisyo.T040(L000IndexInL001).IsS036_共通仮設費率_ユニットプライスNull()) = False Then
          newData.U040_S036_共通仮設費率_ユニットプライス = ds_Sekkeisyo.T040(L000IndexInL001).S036_共通仮設費率_ユニットプライス 'S036_共通仮設費率_ユニットプライス As Float null可
        Else
          newData.U040_S036_共通仮設費率_ユニットプライス = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsS037_現場管理費率_ユニットプライスNull()) = False Then
          newData.U040_S037_現場管理費率_ユニットプライス = ds_Sekkeisyo.T040(L000IndexInL001).S037_現場管理費率_ユニットプライス 'S037_現場管理費率_ユニットプライス As Float null可
        Else
          newData.U040_S037_現場管理費率_ユニットプライス = Nothing
        End If

        ' The spare S038 and S039 values follow the same nullable rule as S036 and S037.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsS038_S_予備1Null()) = False Then
          newData.U040_S038_S_予備1 = ds_Sekkeisyo.T040(L000IndexInL001).S038_S_予備1 'S038_S_予備1 As Float null可
        Else
          newData.U040_S038_S_予備1 = Nothing
        End If
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsS039_S_予備2Null()) = False Then
          newData.U040_S039_S_予備2 = ds_Sekkeisyo.T040(L000IndexInL001).S039_S_予備2 'S039_S_予備2 As Float null可
        Else
          newData.U040_S039_S_予備2 = Nothing
        End If

        ' The raw M900_M_予備2 text, whose edit entries were read for U040_A011_名称 and U040_A012_規格
        ' above, is also stored as a whole, and becomes an empty string when null.
        If (ds_Sekkeisyo.T040(L000IndexInL001).IsM900_M_予備2Null()) = False Then
          newData.U040_M900_M_予備2 = ds_Sekkeisyo.T040(L000IndexInL001).M900_M_予備2 'M900_M_予備2 As String null可
        Else
          newData.U040_M900_M_予備2 = String.Empty
        End If
        ' The row is appended only after every column is copied. A failure partway through a pair
        ' therefore leaves no half-filled row, although rows from earlier pairs remain.
        lstU000_U040.Add(newData)
      End If
    Next

    ' True is returned even when no key matched and nothing was added. The caller's list is only
    ' appended to, never cleared, so two calls with the same list add the rows twice.
    Return True
  Catch ex As Exception
    ' The exception message is written as a warning to the event log, then to the file log, then
    ' shown in a modal message box with a fixed marker string in front. The call does not return
    ' False until the box is closed.
    myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
    myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
    MessageBox.Show("⑥-1-1-2" & ex.Message)
    Return False
  End Try
End Function

End Class

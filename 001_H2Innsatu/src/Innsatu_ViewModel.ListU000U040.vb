Option Explicit On
Imports System.Windows.Controls
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.Windows.Input
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid.Editor
Imports SkClasses
Imports SkClasses.Controls
Imports H2Classes
Imports H2Classes.Model


Partial Public Class Innsatu_ViewModel
  ''' <summary>
  ''' Builds one combined row for each U000 section of document L000 that has a U040 detail row with
  ''' the same key, and appends it to lstU000_U040. A section without a detail, or a detail without
  ''' a section, produces nothing. Returns False when either table is Nothing or any step throws.
  ''' Rows appended before an exception stay in the list. The list is only appended to, never
  ''' cleared, so it must already exist. A caller wanting a fresh result has to empty it first.
  ''' </summary>
  Public Function GetList_U000_U040_L000(ds_Sagyo As DataSet_Sagyo, ByRef lstU000_U040 As List(Of Row_U000_U040), L000 As Integer) As Boolean
    ' There is no per-row error handling: one failing row ends the loop, and any later sections
    ' are not tried. lstU000_U040 is passed ByRef but is never reassigned, so the caller keeps the
    ' same list object and sees only the Add calls made on it.
    Try
      ' Created once and reused for every row's name, spec and note lookups.
      Dim SkStrMath As New SkClasses.Common.SkStringMath.SkStringData
      ' Or evaluates both sides. If ds_Sagyo itself is Nothing, the read throws and the catch
      ' returns False.
      If (ds_Sagyo.U040 Is Nothing) Or (ds_Sagyo.U000 Is Nothing) Then Return False
      ' Both maps go from a composite key to the row's index in its whole table. Dictionary.Add
      ' throws on a repeated key. So if two rows of one document share a key pair, the call
      ' returns False before any combined row is added.
      Dim keyList As New Dictionary(Of String, Integer)
      ' The U040 keys use the same "first part" & vbCr & "second part" shape as the U000 keys. A
      ' section and a detail pair only when their ToString texts are identical; the values are not
      ' compared as numbers.
      Dim keyList_U40 As New Dictionary(Of String, Integer)
      ' r advances for every row, including rows of other documents, so the stored value stays a
      ' valid index into ds_Sagyo.U000. For example, rows for documents 5, 7, 5 with L000 = 5
      ' store indexes 0 and 2. Counting only matching rows would make U000(RowU000) read the wrong
      ' row.
      Dim r = 0

      ' For Each visits rows in the same order the integer indexer ds_Sagyo.U000(i) uses, which is
      ' why the counter r can serve as that index. L000_設計書No is read on every row, not only on
      ' rows of the requested document. So a row in the Deleted state, or a null L000 in any row,
      ' throws and sends the call to the Catch.
      For Each rU000 As DataSet_Sagyo.U000Row In ds_Sagyo.U000
        ' The vbCr separator keeps keys distinct. L002 = 12 and L001 = 3 give "12" & vbCr & "3",
        ' which cannot equal the key for L002 = 1 and L001 = 23. Plain concatenation would make
        ' both "123".
        If rU000.L000_設計書No = L000 Then keyList.Add(rU000.L002_設計書階層カウントNo.ToString & vbCr & rU000.L001_設計書階層積算No.ToString, r)
        ' The two key columns are read only when L000 matches, because a single-line If evaluates
        ' the Add call only when its test is true. Nulls in L001 or L002 on rows of other
        ' documents are therefore never touched.
        r += 1
      Next
      ' This reset is required. After the first loop, r equals the U000 row count. Without the
      ' reset, every U040 index would be shifted by that count. With 10 U000 rows, the first U040
      ' row would be stored as 10, and U040(10) would read the wrong row or throw.
      r = 0
      ' The U040 scan does not depend on the U000 scan. The two tables can differ in size and
      ' order, and only the key text links them. A repeated detail key in this document makes Add
      ' throw, just as a repeated section key does.
      For Each rU40 As DataSet_Sagyo.U040Row In ds_Sagyo.U040
        ' The U040 key puts 階層ID where the U000 key has its カウントNo, and 積算No where U000 has its
        ' 積算No. A section and a detail pair only when both parts match.
        If rU40.L000_設計書No = L000 Then keyList_U40.Add(rU40.L002_階層ID.ToString & vbCr & rU40.L001_積算No.ToString, r)
        ' Counted for every U040 row, for the same reason as in the first loop, so the stored
        ' value stays equal to the row's position in ds_Sagyo.U040.
        r += 1
      Next
      ' The output follows the enumeration order of keyList. U040 rows whose key has no U000 entry
      ' are never visited.
      For Each kv In keyList
        ' The same key text is used in both maps, so it can be looked up in keyList_U40 without
        ' any conversion.
        Dim Key As String = kv.Key
        ' RowU000 is a position in the whole U000 table, not a count of matches, and every field
        ' read below indexes ds_Sagyo.U000 with it.
        Dim RowU000 As Integer = kv.Value
        ' keyList_U40 holds each key at most once, so each section pairs with at most one detail
        ' and yields at most one combined row. For example, two sections whose keys differ only in
        ' 積算No, with a single detail matching the second of them, give exactly one row.
        If keyList_U40.ContainsKey(Key) Then
          ' This returns the position in ds_Sagyo.U040 that the second loop stored for this key.
          Dim RowU040 As Integer = keyList_U40(Key)
          ' A new object is created for each match, so no two entries in the list share one
          ' instance.
          Dim newU000_040 As New Row_U000_U040
          ' For the U000 fields, a null column gives Nothing. The exception is M900 below, which
          ' becomes an empty string.
          If ds_Sagyo.U000(RowU000).IsB000_制御Null Then
            ' Assigning Nothing in VB gives the target its default value. If this property is a
            ' non-nullable value type, it receives 0 or False rather than a null.
            newU000_040.U000_B000_制御 = Nothing
          Else
            newU000_040.U000_B000_制御 = ds_Sagyo.U000(RowU000).B000_制御
          End If
          ' L000, L001 and L002 were already read without a null check while the keys were built,
          ' so any row that reaches this point has them.
          newU000_040.U000_L000_設計書No = ds_Sagyo.U000(RowU000).L000_設計書No
          newU000_040.U000_L001_設計書階層積算No = ds_Sagyo.U000(RowU000).L001_設計書階層積算No
          newU000_040.U000_L002_設計書階層カウントNo = ds_Sagyo.U000(RowU000).L002_設計書階層カウントNo
          ' Each of these assignments reads only its own column, so their order does not matter. A
          ' null in one column never affects another.
          If ds_Sagyo.U000(RowU000).IsL004_設計書階層親NoNull Then
            newU000_040.U000_L004_設計書階層親No = Nothing
          Else
            newU000_040.U000_L004_設計書階層親No = ds_Sagyo.U000(RowU000).L004_設計書階層親No
          End If
          If ds_Sagyo.U000(RowU000).IsL003_設計書階層行Null Then
            newU000_040.U000_L003_設計書階層行 = Nothing
          Else
            newU000_040.U000_L003_設計書階層行 = ds_Sagyo.U000(RowU000).L003_設計書階層行
          End If
          If ds_Sagyo.U000(RowU000).IsL005_設計書階引用IDNull Then
            newU000_040.U000_L005_設計書階引用ID = Nothing
          Else
            newU000_040.U000_L005_設計書階引用ID = ds_Sagyo.U000(RowU000).L005_設計書階引用ID
          End If
          ' L006 is not part of the pairing. The match uses L002_設計書階層カウントなし either; it uses
          ' L002_設計書階層カウントNo together with L001, whatever L006 holds.
          If ds_Sagyo.U000(RowU000).IsL006_設計書新積算_階層IDNull Then
            newU000_040.U000_L006_設計書新積算_階層ID = Nothing
          Else
            newU000_040.U000_L006_設計書新積算_階層ID = ds_Sagyo.U000(RowU000).L006_設計書新積算_階層ID
          End If
          ' The test is written negated here, but the outcome is the same as for the other U000
          ' fields: the value when present, and Nothing when null.
          If Not ds_Sagyo.U000(RowU000).IsL007_子設計書IDNull Then
            newU000_040.U000_L007_子設計書ID = ds_Sagyo.U000(RowU000).L007_子設計書ID
          Else
            newU000_040.U000_L007_子設計書ID = Nothing
          End If
          If Not ds_Sagyo.U000(RowU000).IsL008_孫設計書IDNull Then
            newU000_040.U000_L008_孫設計書ID = ds_Sagyo.U000(RowU000).L008_孫設計書ID
          Else
            newU000_040.U000_L008_孫設計書ID = Nothing
          End If
          ' The I000 and I001 values are copied exactly as stored. This method does not interpret
          ' them.
          If ds_Sagyo.U000(RowU000).IsI000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可Null Then
            newU000_040.U000_I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可 = Nothing
          Else
            newU000_040.U000_I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可 = ds_Sagyo.U000(RowU000).I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可
          End If
          If ds_Sagyo.U000(RowU000).IsI001_設計書新積算_0_選択可能_1_選択不可_2_必須Null Then
            newU000_040.U000_I001_設計書新積算_0_選択可能_1_選択不可_2_必須 = Nothing
          Else
            newU000_040.U000_I001_設計書新積算_0_選択可能_1_選択不可_2_必須 = ds_Sagyo.U000(RowU000).I001_設計書新積算_0_選択可能_1_選択不可_2_必須
          End If
          If ds_Sagyo.U000(RowU000).IsI006_設計書新積算_0_通常_1_標準_2_ユーザーNull Then
            newU000_040.U000_I006_設計書新積算_0_通常_1_標準_2_ユーザー = Nothing
          Else
            newU000_040.U000_I006_設計書新積算_0_通常_1_標準_2_ユーザー = ds_Sagyo.U000(RowU000).I006_設計書新積算_0_通常_1_標準_2_ユーザー
          End If
          If ds_Sagyo.U000(RowU000).IsI010_設計書新積算階層条件の有無_0_なし_1_ありNull Then
            newU000_040.U000_I010_設計書新積算階層条件の有無_0_なし_1_あり = Nothing
          Else
            newU000_040.U000_I010_設計書新積算階層条件の有無_0_なし_1_あり = ds_Sagyo.U000(RowU000).I010_設計書新積算階層条件の有無_0_なし_1_あり
          End If
          If ds_Sagyo.U000(RowU000).IsI011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_ありNull Then
            newU000_040.U000_I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり = Nothing
          Else
            newU000_040.U000_I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり = ds_Sagyo.U000(RowU000).I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり
          End If
          ' L010 is copied as stored. The I010 flag above is not consulted to decide whether to
          ' keep it.
          If ds_Sagyo.U000(RowU000).IsL010_設計書新積算階層条件の明細行Null Then
            newU000_040.U000_L010_設計書新積算階層条件の明細行 = Nothing
          Else
            newU000_040.U000_L010_設計書新積算階層条件の明細行 = ds_Sagyo.U000(RowU000).L010_設計書新積算階層条件の明細行
          End If
          ' M900 is the one U000 field whose null becomes "". Code reading U000_M900_M_予備1 from a
          ' row built here can therefore call string methods on it without first testing for
          ' Nothing.
          If Not ds_Sagyo.U000(RowU000).IsM900_M_予備1Null Then
            newU000_040.U000_M900_M_予備1 = ds_Sagyo.U000(RowU000).M900_M_予備1
          Else
            newU000_040.U000_M900_M_予備1 = ""
          End If
          ' Every column is checked with its IsXxxNull method before it is read, because reading a
          ' null column of a typed DataRow throws.
          If ds_Sagyo.U040(RowU040).IsB000_制御Null Then
            newU000_040.U040_B000_制御 = Nothing
          Else
            newU000_040.U040_B000_制御 = ds_Sagyo.U040(RowU040).B000_制御
          End If
          ' Both maps were filtered by the L000 argument. So U000_L000 and U040_L000 of every
          ' combined row equal that argument, and the two are always equal to each other.
          newU000_040.U040_L000_設計書No = ds_Sagyo.U040(RowU040).L000_設計書No
          ' L001_積算No and L002_階層ID are the detail's halves of the key. Their text therefore
          ' matches the section's L001 and L002 copied above.
          newU000_040.U040_L001_積算No = ds_Sagyo.U040(RowU040).L001_積算No
          newU000_040.U040_L002_階層ID = ds_Sagyo.U040(RowU040).L002_階層ID
          If ds_Sagyo.U040(RowU040).IsL005_実行単価カウントNoNull Then
            newU000_040.U040_L005_実行単価カウントNo = Nothing
          Else
            newU000_040.U040_L005_実行単価カウントNo = ds_Sagyo.U040(RowU040).L005_実行単価カウントNo
          End If
          ' If the target property is not a String, VB converts the "2000/1/1" literal at run time
          ' when assigning it.
          If Not ds_Sagyo.U040(RowU040).IsD000_対象年月日Null Then
            newU000_040.U040_D000_対象年月日 = ds_Sagyo.U040(RowU040).D000_対象年月日
          Else
            ' A null date is stored as 2000/1/1 rather than Nothing. The same default applies to
            ' D010 to D013 below.
            newU000_040.U040_D000_対象年月日 = "2000/1/1"
          End If
          If ds_Sagyo.U040(RowU040).IsI000_条件完了_経費明細_積上区分Null Then
            newU000_040.U040_I000_条件完了_経費明細_積上区分 = Nothing
          Else
            newU000_040.U040_I000_条件完了_経費明細_積上区分 = ds_Sagyo.U040(RowU040).I000_条件完了_経費明細_積上区分
          End If
          If ds_Sagyo.U040(RowU040).IsI001_再計算_経費明細_手修正区分Null Then
            newU000_040.U040_I001_再計算_経費明細_手修正区分 = Nothing
          Else
            newU000_040.U040_I001_再計算_経費明細_手修正区分 = ds_Sagyo.U040(RowU040).I001_再計算_経費明細_手修正区分
          End If
          If ds_Sagyo.U040(RowU040).IsI002_単価表更新区分Null Then
            newU000_040.U040_I002_単価表更新区分 = Nothing
          Else
            newU000_040.U040_I002_単価表更新区分 = ds_Sagyo.U040(RowU040).I002_単価表更新区分
          End If
          ' The A00x identifiers and classifications that follow have no defaults: a null becomes
          ' Nothing.
          If ds_Sagyo.U040(RowU040).IsA000_カウントIDNull Then
            newU000_040.U040_A000_カウントID = Nothing
          Else
            newU000_040.U040_A000_カウントID = ds_Sagyo.U040(RowU040).A000_カウントID
          End If
          If ds_Sagyo.U040(RowU040).IsA001_明細IDNull Then
            newU000_040.U040_A001_明細ID = Nothing
          Else
            newU000_040.U040_A001_明細ID = ds_Sagyo.U040(RowU040).A001_明細ID
          End If
          If ds_Sagyo.U040(RowU040).IsA003_ユーザー_標準ユーザーNull Then
            newU000_040.U040_A003_ユーザー_標準ユーザー = Nothing
          Else
            newU000_040.U040_A003_ユーザー_標準ユーザー = ds_Sagyo.U040(RowU040).A003_ユーザー_標準ユーザー
          End If
          If ds_Sagyo.U040(RowU040).IsA004_ユーザーIDNull Then
            newU000_040.U040_A004_ユーザーID = Nothing
          Else
            newU000_040.U040_A004_ユーザーID = ds_Sagyo.U040(RowU040).A004_ユーザーID
          End If
          If ds_Sagyo.U040(RowU040).IsA006_区分Null Then
            newU000_040.U040_A006_区分 = Nothing
          Else
            newU000_040.U040_A006_区分 = ds_Sagyo.U040(RowU040).A006_区分
          End If
          If ds_Sagyo.U040(RowU040).IsA007_標準ユーザーNull Then
            newU000_040.U040_A007_標準ユーザー = Nothing
          Else
            newU000_040.U040_A007_標準ユーザー = ds_Sagyo.U040(RowU040).A007_標準ユーザー
          End If
          If ds_Sagyo.U040(RowU040).IsA008_TypeNull Then
            newU000_040.U040_A008_Type = Nothing
          Else
            newU000_040.U040_A008_Type = ds_Sagyo.U040(RowU040).A008_Type
          End If
          ' A010 is copied straight from the row. Unlike the name and spec below, it has no M900
          ' or M032 override.
          If ds_Sagyo.U040(RowU040).IsA010_カナ名Null Then
            newU000_040.U040_A010_カナ名 = Nothing
          Else
            newU000_040.U040_A010_カナ名 = ds_Sagyo.U040(RowU040).A010_カナ名
          End If
          ' The display name is resolved in this order: the M900 override 名称編集, then 名称_編集, then
          ' parameter A011 from M032, then the stored A011_名称, and otherwise an empty string. The
          ' Contains test skips PrmGet when the key text does not appear in the field.
          Dim a011 = ""
          ' The override path needs M900_M_予備2 to be non-null. When it is null, this whole block
          ' is skipped and a011 stays "", so the M032 step below runs.
          If Not ds_Sagyo.U040(RowU040).IsM900_M_予備2Null Then
            ' String.Contains is an ordinal, case-sensitive test on the whole M900 text. The key
            ' text matching anywhere in that text is enough to let PrmGet run, and PrmGet's result
            ' decides what a011 holds.
            If ds_Sagyo.U040(RowU040).M900_M_予備2.Contains("名称編集") Then
              ' A Nothing or blank value returned by PrmGet is caught by the whitespace test that
              ' follows, so it does not block the second key.
              a011 = SkStrMath.PrmGet(ds_Sagyo.U040(RowU040).M900_M_予備2, "名称編集")
            End If
            ' The second spelling is tried only when the first gave nothing but blanks.
            If String.IsNullOrWhiteSpace(a011) Then
              ' The text 名称_編集 is not contained in 名称編集, nor the reverse. A text holding only the
              ' underscored form fails the first Contains test and is found here.
              If ds_Sagyo.U040(RowU040).M900_M_予備2.Contains("名称_編集") Then
                a011 = SkStrMath.PrmGet(ds_Sagyo.U040(RowU040).M900_M_予備2, "名称_編集")
              End If
            End If
            ' Keyword conversion runs only on a non-blank override.
            If Not String.IsNullOrWhiteSpace(a011) Then
              ' The converted text becomes the name. The raw, unconverted M900 text is what gets
              ' stored in U040_M900_M_予備2 near the end.
              a011 = SkStrMath.KeywordHenkanToKey(a011)
            End If
          End If
          ' This check uses IsNullOrEmpty, so a whitespace-only override from M900 counts as set.
          ' It is kept as the name, and the M032 and stored values are not consulted.
          If String.IsNullOrEmpty(a011) Then
            ' This is reached when no usable override was found: M900 is null, neither key is
            ' present, PrmGet gave an empty result, or the conversion returned an empty string.
            If Not ds_Sagyo.U040(RowU040).IsM032_M_予備1Null Then
              ' Here the M032 value goes through KeywordHenkanToKey even when it is empty. An
              ' empty result falls through to the stored column.
              a011 = SkStrMath.PrmGet(ds_Sagyo.U040(RowU040).M032_M_予備1, "A011")
              a011 = SkStrMath.KeywordHenkanToKey(a011)
            End If
            ' For example, if both M900 and M032 are null, a011 is still "" here. The stored
            ' A011_名称 is then used, or "" when that column is null too.
            If String.IsNullOrEmpty(a011) Then
              If (ds_Sagyo.U040(RowU040).IsA011_名称Null) Then
                a011 = ""
              Else
                ' The stored column is used as it is, without going through KeywordHenkanToKey.
                a011 = ds_Sagyo.U040(RowU040).A011_名称
              End If
            End If
          End If
          ' Whichever path was taken, an unresolved name ends as "" rather than Nothing. A010 and
          ' A013, by contrast, use Nothing for a null column.
          newU000_040.U040_A011_名称 = a011
          ' The spec follows the same order as the name, using keys 規格編集, 規格_編集 and A012, and
          ' falls back to A012_規格.
          Dim a012 = ""
          ' The spec is resolved on its own, without regard to where the name came from. A single
          ' row can take its name from M900 and its spec from M032 or from the stored column.
          If Not ds_Sagyo.U040(RowU040).IsM900_M_予備2Null Then
            ' As for the name, the key text must appear exactly as written, and the underscored
            ' spelling 規格_編集 is tested separately below.
            If ds_Sagyo.U040(RowU040).M900_M_予備2.Contains("規格編集") Then
              a012 = SkStrMath.PrmGet(ds_Sagyo.U040(RowU040).M900_M_予備2, "規格編集")
            End If
            If String.IsNullOrWhiteSpace(a012) Then
              If ds_Sagyo.U040(RowU040).M900_M_予備2.Contains("規格_編集") Then
                a012 = SkStrMath.PrmGet(ds_Sagyo.U040(RowU040).M900_M_予備2, "規格_編集")
              End If
            End If
            If Not String.IsNullOrWhiteSpace(a012) Then
              a012 = SkStrMath.KeywordHenkanToKey(a012)
            End If
          End If
          ' A whitespace-only spec override stops the fallback here, in the same way it does for
          ' the name.
          If String.IsNullOrEmpty(a012) Then
            If Not ds_Sagyo.U040(RowU040).IsM032_M_予備1Null Then
              ' Parameter A012 is taken from the same M032 text that gave A011 above.
              a012 = SkStrMath.PrmGet(ds_Sagyo.U040(RowU040).M032_M_予備1, "A012")
              a012 = SkStrMath.KeywordHenkanToKey(a012)
            End If
            If String.IsNullOrEmpty(a012) Then
              If (ds_Sagyo.U040(RowU040).IsA012_規格Null) Then
                a012 = ""
              Else
                ' The stored A012_規格 is used without keyword conversion. Only values taken from
                ' M900 or M032 go through KeywordHenkanToKey.
                a012 = ds_Sagyo.U040(RowU040).A012_規格
              End If
            End If
          End If
          ' As with the name, an unresolved spec is stored as "" and never as Nothing.
          newU000_040.U040_A012_規格 = a012
          ' The remarks and unit are copied straight from the row, with no parameter lookup, and a
          ' null gives Nothing rather than "".
          If ds_Sagyo.U040(RowU040).IsA013_備考Null Then
            newU000_040.U040_A013_備考 = Nothing
          Else
            newU000_040.U040_A013_備考 = ds_Sagyo.U040(RowU040).A013_備考
          End If
          If ds_Sagyo.U040(RowU040).IsA014_単位Null Then
            newU000_040.U040_A014_単位 = Nothing
          Else
            newU000_040.U040_A014_単位 = ds_Sagyo.U040(RowU040).A014_単位
          End If
          ' A015 is copied as stored, even though the name and spec next to it can be overridden
          ' from M900 and M032.
          If ds_Sagyo.U040(RowU040).IsA015_キーワード_経費明細_最低制限価格_調整変数Null Then
            newU000_040.U040_A015_キーワード_経費明細_最低制限価格_調整変数 = Nothing
          Else
            newU000_040.U040_A015_キーワード_経費明細_最低制限価格_調整変数 = ds_Sagyo.U040(RowU040).A015_キーワード_経費明細_最低制限価格_調整変数
          End If
          ' Detail notes have no M900 override. Only parameter A016 from M032 is used, then the
          ' stored A016_明細備考, then an empty string.
          Dim a016 = ""
          ' a016 starts as "", so this test always passes and the M032 step always runs for the
          ' note.
          If String.IsNullOrEmpty(a016) Then
            If Not ds_Sagyo.U040(RowU040).IsM032_M_予備1Null Then
              ' Parameter A016 is read from the same M032 text that supplied A011 and A012.
              a016 = SkStrMath.PrmGet(ds_Sagyo.U040(RowU040).M032_M_予備1, "A016")
              a016 = SkStrMath.KeywordHenkanToKey(a016)
            End If
            If String.IsNullOrEmpty(a016) Then
              If (ds_Sagyo.U040(RowU040).IsA016_明細備考Null) Then
                a016 = ""
              Else
                ' As with the name and spec, the stored note is used without conversion.
                a016 = ds_Sagyo.U040(RowU040).A016_明細備考
              End If
            End If
          End If
          ' The note stored here is never Nothing. When neither source has a value, it is "".
          newU000_040.U040_A016_明細備考 = a016
          If ds_Sagyo.U040(RowU040).IsA017_数量計算式端数処理Null Then
            newU000_040.U040_A017_数量計算式端数処理 = Nothing
          Else
            newU000_040.U040_A017_数量計算式端数処理 = ds_Sagyo.U040(RowU040).A017_数量計算式端数処理
          End If
          If ds_Sagyo.U040(RowU040).IsA018_施工箇所_メモNull Then
            newU000_040.U040_A018_施工箇所_メモ = Nothing
          Else
            newU000_040.U040_A018_施工箇所_メモ = ds_Sagyo.U040(RowU040).A018_施工箇所_メモ
          End If
          If ds_Sagyo.U040(RowU040).IsA019_施工方法等Null Then
            newU000_040.U040_A019_施工方法等 = Nothing
          Else
            newU000_040.U040_A019_施工方法等 = ds_Sagyo.U040(RowU040).A019_施工方法等
          End If
          If Not ds_Sagyo.U040(RowU040).IsD010_更新日Null Then
            newU000_040.U040_D010_更新日 = ds_Sagyo.U040(RowU040).D010_更新日
          Else
            newU000_040.U040_D010_更新日 = "2000/1/1"
          End If
          If Not ds_Sagyo.U040(RowU040).IsD011_D_予備1Null Then
            newU000_040.U040_D011_D_予備1 = ds_Sagyo.U040(RowU040).D011_D_予備1
          Else
            newU000_040.U040_D011_D_予備1 = "2000/1/1"
          End If
          If Not ds_Sagyo.U040(RowU040).IsD012_D_予備2Null Then
            newU000_040.U040_D012_D_予備2 = ds_Sagyo.U040(RowU040).D012_D_予備2
          Else
            newU000_040.U040_D012_D_予備2 = "2000/1/1"
          End If
          If Not ds_Sagyo.U040(RowU040).IsD013_D_予備3Null Then
            newU000_040.U040_D013_D_予備3 = ds_Sagyo.U040(RowU040).D013_D_予備3
          Else
            newU000_040.U040_D013_D_予備3 = "2000/1/1"
          End If
          If ds_Sagyo.U040(RowU040).IsI000_条件完了_経費明細_積上区分Null Then
            newU000_040.U040_I000_条件完了_経費明細_積上区分 = Nothing
          Else
            newU000_040.U040_I000_条件完了_経費明細_積上区分 = ds_Sagyo.U040(RowU040).I000_条件完了_経費明細_積上区分
          End If
          If ds_Sagyo.U040(RowU040).IsI001_再計算_経費明細_手修正区分Null Then
            newU000_040.U040_I001_再計算_経費明細_手修正区分 = Nothing
          Else
            newU000_040.U040_I001_再計算_経費明細_手修正区分 = ds_Sagyo.U040(RowU040).I001_再計算_経費明細_手修正区分
          End If
          If ds_Sagyo.U040(RowU040).IsI002_単価表更新区分Null Then
            newU000_040.U040_I002_単価表更新区分 = Nothing
          Else
            newU000_040.U040_I002_単価表更新区分 = ds_Sagyo.U040(RowU040).I002_単価表更新区分
          End If
          ' From C010 through C040, a null quantity, price, amount, rate, flag or hierarchy figure
          ' becomes 0. O040 and the later C05x and C06x columns become Nothing instead.
          If Not ds_Sagyo.U040(RowU040).IsC010_数量Null Then
            ' Because a null becomes 0 here, the combined row cannot tell a missing quantity from
            ' a zero one. Code that needs that difference has to read the U040 table itself.
            newU000_040.U040_C010_数量 = ds_Sagyo.U040(RowU040).C010_数量
          Else
            newU000_040.U040_C010_数量 = 0
          End If
          If Not ds_Sagyo.U040(RowU040).IsC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になるNull Then
            newU000_040.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる = ds_Sagyo.U040(RowU040).C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる
          Else
            newU000_040.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる = 0
          End If
          ' C012 is copied as stored. It is not recomputed from C010 and C011, even though both
          ' are at hand.
          If Not ds_Sagyo.U040(RowU040).IsC012_金額Null Then
            newU000_040.U040_C012_金額 = ds_Sagyo.U040(RowU040).C012_金額
          Else
            newU000_040.U040_C012_金額 = 0
          End If
          If Not ds_Sagyo.U040(RowU040).IsC013_表題数量_経費明細_最低制限価格_調整率Null Then
            newU000_040.U040_C013_表題数量_経費明細_最低制限価格_調整率 = ds_Sagyo.U040(RowU040).C013_表題数量_経費明細_最低制限価格_調整率
          Else
            newU000_040.U040_C013_表題数量_経費明細_最低制限価格_調整率 = 0
          End If
          If Not ds_Sagyo.U040(RowU040).IsC014_表題合計_経費明細_最低制限価格_調整金額Null Then
            newU000_040.U040_C014_表題合計_経費明細_最低制限価格_調整金額 = ds_Sagyo.U040(RowU040).C014_表題合計_経費明細_最低制限価格_調整金額
          Else
            newU000_040.U040_C014_表題合計_経費明細_最低制限価格_調整金額 = 0
          End If
          If Not ds_Sagyo.U040(RowU040).IsC015_C_予備1Null Then
            newU000_040.U040_C015_C_予備1 = ds_Sagyo.U040(RowU040).C015_C_予備1
          Else
            newU000_040.U040_C015_C_予備1 = 0
          End If
          ' The O0xx hierarchy figures are copied from the detail row. None of them is derived
          ' from the section's U000 data.
          If Not ds_Sagyo.U040(RowU040).IsO010_階層数量Null Then
            newU000_040.U040_O010_階層数量 = ds_Sagyo.U040(RowU040).O010_階層数量
          Else
            ' 0.0 is a Double literal, while the C columns use the Integer literal 0. Either one
            ' is converted to the property's type on assignment.
            newU000_040.U040_O010_階層数量 = 0.0
          End If
          If Not ds_Sagyo.U040(RowU040).IsC020_係数Null Then
            newU000_040.U040_C020_係数 = ds_Sagyo.U040(RowU040).C020_係数
          Else
            newU000_040.U040_C020_係数 = 0
          End If
          ' The C03x corrections default to 0, just like the quantities above, so a null
          ' correction and a zero correction look the same afterwards.
          If Not ds_Sagyo.U040(RowU040).IsC030_労務補正_時間外Null Then
            newU000_040.U040_C030_労務補正_時間外 = ds_Sagyo.U040(RowU040).C030_労務補正_時間外
          Else
            newU000_040.U040_C030_労務補正_時間外 = 0
          End If
          If Not ds_Sagyo.U040(RowU040).IsC031_労務補正_深夜Null Then
            newU000_040.U040_C031_労務補正_深夜 = ds_Sagyo.U040(RowU040).C031_労務補正_深夜
          Else
            newU000_040.U040_C031_労務補正_深夜 = 0
          End If
          If Not ds_Sagyo.U040(RowU040).IsC032_労務補正_休日Null Then
            newU000_040.U040_C032_労務補正_休日 = ds_Sagyo.U040(RowU040).C032_労務補正_休日
          Else
            newU000_040.U040_C032_労務補正_休日 = 0
          End If
          If Not ds_Sagyo.U040(RowU040).IsC033_低入札用元数量Null Then
            newU000_040.U040_C033_低入札用元数量 = ds_Sagyo.U040(RowU040).C033_低入札用元数量
          Else
            newU000_040.U040_C033_低入札用元数量 = 0
          End If
          If Not ds_Sagyo.U040(RowU040).IsC034_低入札用元単価Null Then
            newU000_040.U040_C034_低入札用元単価 = ds_Sagyo.U040(RowU040).C034_低入札用元単価
          Else
            newU000_040.U040_C034_低入札用元単価 = 0
          End If
          If Not ds_Sagyo.U040(RowU040).IsC035_水替え数量Null Then
            newU000_040.U040_C035_水替え数量 = ds_Sagyo.U040(RowU040).C035_水替え数量
          Else
            newU000_040.U040_C035_水替え数量 = 0
          End If
          If Not ds_Sagyo.U040(RowU040).IsO030_階層時間外数量Null Then
            newU000_040.U040_O030_階層時間外数量 = ds_Sagyo.U040(RowU040).O030_階層時間外数量
          Else
            newU000_040.U040_O030_階層時間外数量 = 0.0
          End If
          If Not ds_Sagyo.U040(RowU040).IsO031_階層深夜数量Null Then
            newU000_040.U040_O031_階層深夜数量 = ds_Sagyo.U040(RowU040).O031_階層深夜数量
          Else
            newU000_040.U040_O031_階層深夜数量 = 0.0
          End If
          If Not ds_Sagyo.U040(RowU040).IsO035_階層水替え数量Null Then
            newU000_040.U040_O035_階層水替え数量 = ds_Sagyo.U040(RowU040).O035_階層水替え数量
          Else
            newU000_040.U040_O035_階層水替え数量 = 0.0
          End If
          ' These I01x flags default to 0. From I020 onward, a null flag becomes Nothing.
          If Not ds_Sagyo.U040(RowU040).IsI010_被系Null Then
            newU000_040.U040_I010_被系 = ds_Sagyo.U040(RowU040).I010_被系
          Else
            newU000_040.U040_I010_被系 = 0
          End If
          If Not ds_Sagyo.U040(RowU040).IsI011_集計Null Then
            newU000_040.U040_I011_集計 = ds_Sagyo.U040(RowU040).I011_集計
          Else
            newU000_040.U040_I011_集計 = 0
          End If
          ' As with the other I01x flags, a null output flag becomes 0, so it reads the same as a
          ' stored 0.
          If Not ds_Sagyo.U040(RowU040).IsI012_出力フラグ_出力する_出力しないNull Then
            newU000_040.U040_I012_出力フラグ_出力する_出力しない = ds_Sagyo.U040(RowU040).I012_出力フラグ_出力する_出力しない
          Else
            newU000_040.U040_I012_出力フラグ_出力する_出力しない = 0
          End If
          If Not ds_Sagyo.U040(RowU040).IsI013_分割Null Then
            newU000_040.U040_I013_分割 = ds_Sagyo.U040(RowU040).I013_分割
          Else
            newU000_040.U040_I013_分割 = 0
          End If
          If Not ds_Sagyo.U040(RowU040).IsI014_レベル3印刷_する_しないNull Then
            newU000_040.U040_I014_レベル3印刷_する_しない = ds_Sagyo.U040(RowU040).I014_レベル3印刷_する_しない
          Else
            newU000_040.U040_I014_レベル3印刷_する_しない = 0
          End If
          If Not ds_Sagyo.U040(RowU040).IsI015_置換え候補_経費明細_最低制限価格_調整項目Null Then
            newU000_040.U040_I015_置換え候補_経費明細_最低制限価格_調整項目 = ds_Sagyo.U040(RowU040).I015_置換え候補_経費明細_最低制限価格_調整項目
          Else
            newU000_040.U040_I015_置換え候補_経費明細_最低制限価格_調整項目 = 0
          End If
          ' A null formula text becomes String.Empty.
          If Not ds_Sagyo.U040(RowU040).IsM010_名称計算式Null Then
            newU000_040.U040_M010_名称計算式 = ds_Sagyo.U040(RowU040).M010_名称計算式
          Else
            newU000_040.U040_M010_名称計算式 = String.Empty
          End If
          ' Every formula text gets the same String.Empty default, so the whole M010 to M015 group
          ' can be handled as strings without checking for Nothing.
          If Not ds_Sagyo.U040(RowU040).IsM011_規格計算式Null Then
            newU000_040.U040_M011_規格計算式 = ds_Sagyo.U040(RowU040).M011_規格計算式
          Else
            newU000_040.U040_M011_規格計算式 = String.Empty
          End If
          If Not ds_Sagyo.U040(RowU040).IsM012_数量計算式Null Then
            newU000_040.U040_M012_数量計算式 = ds_Sagyo.U040(RowU040).M012_数量計算式
          Else
            newU000_040.U040_M012_数量計算式 = String.Empty
          End If
          If Not ds_Sagyo.U040(RowU040).IsM013_単位計算式Null Then
            newU000_040.U040_M013_単位計算式 = ds_Sagyo.U040(RowU040).M013_単位計算式
          Else
            newU000_040.U040_M013_単位計算式 = String.Empty
          End If
          If Not ds_Sagyo.U040(RowU040).IsM014_単価計算式_経費明細_金額計算式Null Then
            newU000_040.U040_M014_単価計算式_経費明細_金額計算式 = ds_Sagyo.U040(RowU040).M014_単価計算式_経費明細_金額計算式
          Else
            newU000_040.U040_M014_単価計算式_経費明細_金額計算式 = String.Empty
          End If
          If Not ds_Sagyo.U040(RowU040).IsM015_係数計算式_経費明細_最低制限価格計算式Null Then
            newU000_040.U040_M015_係数計算式_経費明細_最低制限価格計算式 = ds_Sagyo.U040(RowU040).M015_係数計算式_経費明細_最低制限価格計算式
          Else
            newU000_040.U040_M015_係数計算式_経費明細_最低制限価格計算式 = String.Empty
          End If
          If Not ds_Sagyo.U040(RowU040).IsI020_集計区分_材料費_労務費_経費_損料_市場単価Null Then
            newU000_040.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = ds_Sagyo.U040(RowU040).I020_集計区分_材料費_労務費_経費_損料_市場単価
          Else
            newU000_040.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI021_特殊製品_標準_特殊製品Null Then
            newU000_040.U040_I021_特殊製品_標準_特殊製品 = ds_Sagyo.U040(RowU040).I021_特殊製品_標準_特殊製品
          Else
            newU000_040.U040_I021_特殊製品_標準_特殊製品 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI022_一覧優先_設定しない_する_一覧で上にくるかどうかNull Then
            newU000_040.U040_I022_一覧優先_設定しない_する_一覧で上にくるかどうか = ds_Sagyo.U040(RowU040).I022_一覧優先_設定しない_する_一覧で上にくるかどうか
          Else
            newU000_040.U040_I022_一覧優先_設定しない_する_一覧で上にくるかどうか = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI023_単価区分_基礎価格区分Null Then
            newU000_040.U040_I023_単価区分_基礎価格区分 = ds_Sagyo.U040(RowU040).I023_単価区分_基礎価格区分
          Else
            newU000_040.U040_I023_単価区分_基礎価格区分 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI024_共通仮設費_設定する_しないNull Then
            newU000_040.U040_I024_共通仮設費_設定する_しない = ds_Sagyo.U040(RowU040).I024_共通仮設費_設定する_しない
          Else
            newU000_040.U040_I024_共通仮設費_設定する_しない = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI025_現場管理費_設定する_しないNull Then
            newU000_040.U040_I025_現場管理費_設定する_しない = ds_Sagyo.U040(RowU040).I025_現場管理費_設定する_しない
          Else
            newU000_040.U040_I025_現場管理費_設定する_しない = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI026_一般管理費_設定する_しないNull Then
            newU000_040.U040_I026_一般管理費_設定する_しない = ds_Sagyo.U040(RowU040).I026_一般管理費_設定する_しない
          Else
            newU000_040.U040_I026_一般管理費_設定する_しない = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI027_燃料区分_計算式区分Null Then
            newU000_040.U040_I027_燃料区分_計算式区分 = ds_Sagyo.U040(RowU040).I027_燃料区分_計算式区分
          Else
            newU000_040.U040_I027_燃料区分_計算式区分 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI028_歩掛集計分類Null Then
            newU000_040.U040_I028_歩掛集計分類 = ds_Sagyo.U040(RowU040).I028_歩掛集計分類
          Else
            newU000_040.U040_I028_歩掛集計分類 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsA020_ユーザー集計区分_経費明細_変数名Null Then
            newU000_040.U040_A020_ユーザー集計区分_経費明細_変数名 = ds_Sagyo.U040(RowU040).A020_ユーザー集計区分_経費明細_変数名
          Else
            newU000_040.U040_A020_ユーザー集計区分_経費明細_変数名 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsC040_労務歩掛_集計区分eq市場単価のときのみNull Then
            newU000_040.U040_C040_労務歩掛_集計区分eq市場単価のときのみ = ds_Sagyo.U040(RowU040).C040_労務歩掛_集計区分eq市場単価のときのみ
          Else
            newU000_040.U040_C040_労務歩掛_集計区分eq市場単価のときのみ = 0
          End If
          If Not ds_Sagyo.U040(RowU040).IsO040_階層労務歩掛Null Then
            newU000_040.U040_O040_階層労務歩掛 = ds_Sagyo.U040(RowU040).O040_階層労務歩掛
          Else
            newU000_040.U040_O040_階層労務歩掛 = Nothing
          End If
          ' M100 and M150 are copied as stored. No parameter lookup or keyword conversion is
          ' applied to them.
          If Not ds_Sagyo.U040(RowU040).IsM100_最優先基礎単価Null Then
            newU000_040.U040_M100_最優先基礎単価 = ds_Sagyo.U040(RowU040).M100_最優先基礎単価
          Else
            newU000_040.U040_M100_最優先基礎単価 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsM150_最優先損料単価Null Then
            newU000_040.U040_M150_最優先損料単価 = ds_Sagyo.U040(RowU040).M150_最優先損料単価
          Else
            newU000_040.U040_M150_最優先損料単価 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsA030_外注Null Then
            newU000_040.U040_A030_外注 = ds_Sagyo.U040(RowU040).A030_外注
          Else
            newU000_040.U040_A030_外注 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI030_諸雑費計上_する_しないNull Then
            newU000_040.U040_I030_諸雑費計上_する_しない = ds_Sagyo.U040(RowU040).I030_諸雑費計上_する_しない
          Else
            newU000_040.U040_I030_諸雑費計上_する_しない = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI031_水替対象_しない_するNull Then
            newU000_040.U040_I031_水替対象_しない_する = ds_Sagyo.U040(RowU040).I031_水替対象_しない_する
          Else
            newU000_040.U040_I031_水替対象_しない_する = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI032_水替明細_しない_水替え日数計算Null Then
            newU000_040.U040_I032_水替明細_しない_水替え日数計算 = ds_Sagyo.U040(RowU040).I032_水替明細_しない_水替え日数計算
          Else
            newU000_040.U040_I032_水替明細_しない_水替え日数計算 = Nothing
          End If
          ' M030 to M033 default to String.Empty, but M034 defaults to Nothing.
          If Not ds_Sagyo.U040(RowU040).IsM030_船舶供用係数Null Then
            newU000_040.U040_M030_船舶供用係数 = ds_Sagyo.U040(RowU040).M030_船舶供用係数
          Else
            newU000_040.U040_M030_船舶供用係数 = String.Empty
          End If
          If Not ds_Sagyo.U040(RowU040).IsM031_施工日数集計フラグNull Then
            newU000_040.U040_M031_施工日数集計フラグ = ds_Sagyo.U040(RowU040).M031_施工日数集計フラグ
          Else
            newU000_040.U040_M031_施工日数集計フラグ = String.Empty
          End If
          ' This raw M032 text is the source of the A011, A012 and A016 lookups above, and it is
          ' stored unconverted. A null becomes String.Empty here, whereas those lookups simply
          ' skipped a null M032.
          If Not ds_Sagyo.U040(RowU040).IsM032_M_予備1Null Then
            newU000_040.U040_M032_M_予備1 = ds_Sagyo.U040(RowU040).M032_M_予備1
          Else
            newU000_040.U040_M032_M_予備1 = String.Empty
          End If
          If Not ds_Sagyo.U040(RowU040).IsM033_労務費一括割増Null Then
            newU000_040.U040_M033_労務費一括割増 = ds_Sagyo.U040(RowU040).M033_労務費一括割増
          Else
            newU000_040.U040_M033_労務費一括割増 = String.Empty
          End If
          If Not ds_Sagyo.U040(RowU040).IsM034_機械損料一括補正Null Then
            newU000_040.U040_M034_機械損料一括補正 = ds_Sagyo.U040(RowU040).M034_機械損料一括補正
          Else
            newU000_040.U040_M034_機械損料一括補正 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI033_共通仮設費_明細の設定_対象にする_対象にしないNull Then
            newU000_040.U040_I033_共通仮設費_明細の設定_対象にする_対象にしない = ds_Sagyo.U040(RowU040).I033_共通仮設費_明細の設定_対象にする_対象にしない
          Else
            newU000_040.U040_I033_共通仮設費_明細の設定_対象にする_対象にしない = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI034_現場管理費_明細の設定_対象にする_対象にしないNull Then
            newU000_040.U040_I034_現場管理費_明細の設定_対象にする_対象にしない = ds_Sagyo.U040(RowU040).I034_現場管理費_明細の設定_対象にする_対象にしない
          Else
            newU000_040.U040_I034_現場管理費_明細の設定_対象にする_対象にしない = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI035_一般管理費_明細の設定_対象にする_対象にしないNull Then
            newU000_040.U040_I035_一般管理費_明細の設定_対象にする_対象にしない = ds_Sagyo.U040(RowU040).I035_一般管理費_明細の設定_対象にする_対象にしない
          Else
            newU000_040.U040_I035_一般管理費_明細の設定_対象にする_対象にしない = Nothing
          End If
          ' A040 keeps a null as Nothing, like A020 above. Neither of them is given a "" default.
          If Not ds_Sagyo.U040(RowU040).IsA040_明細ユーザー集計区分Null Then
            newU000_040.U040_A040_明細ユーザー集計区分 = ds_Sagyo.U040(RowU040).A040_明細ユーザー集計区分
          Else
            newU000_040.U040_A040_明細ユーザー集計区分 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI040_設計区分Null Then
            newU000_040.U040_I040_設計区分 = ds_Sagyo.U040(RowU040).I040_設計区分
          Else
            newU000_040.U040_I040_設計区分 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI041_管理費区分_経費明細_最低制限価格_表示明細Null Then
            newU000_040.U040_I041_管理費区分_経費明細_最低制限価格_表示明細 = ds_Sagyo.U040(RowU040).I041_管理費区分_経費明細_最低制限価格_表示明細
          Else
            newU000_040.U040_I041_管理費区分_経費明細_最低制限価格_表示明細 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI042_主たる工種Null Then
            newU000_040.U040_I042_主たる工種 = ds_Sagyo.U040(RowU040).I042_主たる工種
          Else
            newU000_040.U040_I042_主たる工種 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI043_集計区分Null Then
            newU000_040.U040_I043_集計区分 = ds_Sagyo.U040(RowU040).I043_集計区分
          Else
            newU000_040.U040_I043_集計区分 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI044_設備分類番号Null Then
            newU000_040.U040_I044_設備分類番号 = ds_Sagyo.U040(RowU040).I044_設備分類番号
          Else
            newU000_040.U040_I044_設備分類番号 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI045_処分費_0_設定しない_1_設定するNull Then
            newU000_040.U040_I045_処分費_0_設定しない_1_設定する = ds_Sagyo.U040(RowU040).I045_処分費_0_設定しない_1_設定する
          Else
            newU000_040.U040_I045_処分費_0_設定しない_1_設定する = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI046_スクラップ費_0_設定しない_1_設定するNull Then
            newU000_040.U040_I046_スクラップ費_0_設定しない_1_設定する = ds_Sagyo.U040(RowU040).I046_スクラップ費_0_設定しない_1_設定する
          Else
            newU000_040.U040_I046_スクラップ費_0_設定しない_1_設定する = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI047_I_予備1Null Then
            newU000_040.U040_I047_I_予備1 = ds_Sagyo.U040(RowU040).I047_I_予備1
          Else
            newU000_040.U040_I047_I_予備1 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI048_I_予備2Null Then
            newU000_040.U040_I048_I_予備2 = ds_Sagyo.U040(RowU040).I048_I_予備2
          Else
            newU000_040.U040_I048_I_予備2 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI049_I_予備3Null Then
            newU000_040.U040_I049_I_予備3 = ds_Sagyo.U040(RowU040).I049_I_予備3
          Else
            newU000_040.U040_I049_I_予備3 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsA050_総括表用単位Null Then
            newU000_040.U040_A050_総括表用単位 = ds_Sagyo.U040(RowU040).A050_総括表用単位
          Else
            newU000_040.U040_A050_総括表用単位 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsA051_明細メモNull Then
            newU000_040.U040_A051_明細メモ = ds_Sagyo.U040(RowU040).A051_明細メモ
          Else
            newU000_040.U040_A051_明細メモ = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsA052_低入札用数量Null Then
            newU000_040.U040_A052_低入札用数量 = ds_Sagyo.U040(RowU040).A052_低入札用数量
          Else
            newU000_040.U040_A052_低入札用数量 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsA053_低入札用単価Null Then
            newU000_040.U040_A053_低入札用単価 = ds_Sagyo.U040(RowU040).A053_低入札用単価
          Else
            newU000_040.U040_A053_低入札用単価 = Nothing
          End If
          ' From C050 onward, a null figure is kept as Nothing, so code reading these fields must
          ' allow for Nothing wherever the property type admits it.
          If Not ds_Sagyo.U040(RowU040).IsC050_総括表用数量Null Then
            newU000_040.U040_C050_総括表用数量 = ds_Sagyo.U040(RowU040).C050_総括表用数量
          Else
            newU000_040.U040_C050_総括表用数量 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsC051_単位当り_ユニットプライス_Null Then
            newU000_040.U040_C051_単位当り_ユニットプライス_ = ds_Sagyo.U040(RowU040).C051_単位当り_ユニットプライス_
          Else
            newU000_040.U040_C051_単位当り_ユニットプライス_ = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsC052_共通仮設費率額_ユニットプライスNull Then
            newU000_040.U040_C052_共通仮設費率額_ユニットプライス = ds_Sagyo.U040(RowU040).C052_共通仮設費率額_ユニットプライス
          Else
            newU000_040.U040_C052_共通仮設費率額_ユニットプライス = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsC053_現場管理費率額_ユニットプライスNull Then
            newU000_040.U040_C053_現場管理費率額_ユニットプライス = ds_Sagyo.U040(RowU040).C053_現場管理費率額_ユニットプライス
          Else
            newU000_040.U040_C053_現場管理費率額_ユニットプライス = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI050_率掛処理_0_設定しない_1_対象にする_2_対象にしないNull Then
            newU000_040.U040_I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない = ds_Sagyo.U040(RowU040).I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない
          Else
            newU000_040.U040_I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI051_率掛処理_明細の設定_対象にする_対象にしないNull Then
            newU000_040.U040_I051_率掛処理_明細の設定_対象にする_対象にしない = ds_Sagyo.U040(RowU040).I051_率掛処理_明細の設定_対象にする_対象にしない
          Else
            newU000_040.U040_I051_率掛処理_明細の設定_対象にする_対象にしない = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI052_率掛処理区分Null Then
            newU000_040.U040_I052_率掛処理区分 = ds_Sagyo.U040(RowU040).I052_率掛処理区分
          Else
            newU000_040.U040_I052_率掛処理区分 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI053_諸経費_設定する_しないNull Then
            newU000_040.U040_I053_諸経費_設定する_しない = ds_Sagyo.U040(RowU040).I053_諸経費_設定する_しない
          Else
            newU000_040.U040_I053_諸経費_設定する_しない = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI054_諸経費_明細の設定_対象にする_対象にしないNull Then
            newU000_040.U040_I054_諸経費_明細の設定_対象にする_対象にしない = ds_Sagyo.U040(RowU040).I054_諸経費_明細の設定_対象にする_対象にしない
          Else
            newU000_040.U040_I054_諸経費_明細の設定_対象にする_対象にしない = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsI055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方Null Then
            newU000_040.U040_I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方 = ds_Sagyo.U040(RowU040).I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方
          Else
            newU000_040.U040_I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方 = Nothing
          End If
          ' C060 to C065 are copied independently of one another. No value is computed here from
          ' the others.
          If Not ds_Sagyo.U040(RowU040).IsC060_日当施工数量Null Then
            newU000_040.U040_C060_日当施工数量 = ds_Sagyo.U040(RowU040).C060_日当施工数量
          Else
            newU000_040.U040_C060_日当施工数量 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsC061_施工日数Null Then
            newU000_040.U040_C061_施工日数 = ds_Sagyo.U040(RowU040).C061_施工日数
          Else
            newU000_040.U040_C061_施工日数 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsC062_施工日数_編集Null Then
            newU000_040.U040_C062_施工日数_編集 = ds_Sagyo.U040(RowU040).C062_施工日数_編集
          Else
            newU000_040.U040_C062_施工日数_編集 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsC063_施工日数補正率Null Then
            newU000_040.U040_C063_施工日数補正率 = ds_Sagyo.U040(RowU040).C063_施工日数補正率
          Else
            newU000_040.U040_C063_施工日数補正率 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsC064_補正後施工日数Null Then
            newU000_040.U040_C064_補正後施工日数 = ds_Sagyo.U040(RowU040).C064_補正後施工日数
          Else
            newU000_040.U040_C064_補正後施工日数 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsC065_誘導員配置人数Null Then
            newU000_040.U040_C065_誘導員配置人数 = ds_Sagyo.U040(RowU040).C065_誘導員配置人数
          Else
            newU000_040.U040_C065_誘導員配置人数 = Nothing
          End If
          ' Only S010 and S030 default to 0.0. S031 to S039 default to Nothing.
          If Not ds_Sagyo.U040(RowU040).IsS010_率掛処理PercentNull Then
            newU000_040.U040_S010_率掛処理Percent = ds_Sagyo.U040(RowU040).S010_率掛処理Percent
          Else
            newU000_040.U040_S010_率掛処理Percent = 0.0
          End If
          If Not ds_Sagyo.U040(RowU040).IsS030_率掛処理_材料Null Then
            newU000_040.U040_S030_率掛処理_材料 = ds_Sagyo.U040(RowU040).S030_率掛処理_材料
          Else
            newU000_040.U040_S030_率掛処理_材料 = 0.0
          End If
          If Not ds_Sagyo.U040(RowU040).IsS031_率掛処理_労務費Null Then
            newU000_040.U040_S031_率掛処理_労務費 = ds_Sagyo.U040(RowU040).S031_率掛処理_労務費
          Else
            newU000_040.U040_S031_率掛処理_労務費 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsS032_率掛処理_経費Null Then
            newU000_040.U040_S032_率掛処理_経費 = ds_Sagyo.U040(RowU040).S032_率掛処理_経費
          Else
            newU000_040.U040_S032_率掛処理_経費 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsS033_率掛処理_損料Null Then
            newU000_040.U040_S033_率掛処理_損料 = ds_Sagyo.U040(RowU040).S033_率掛処理_損料
          Else
            newU000_040.U040_S033_率掛処理_損料 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsS034_率掛処理_市場単価Null Then
            newU000_040.U040_S034_率掛処理_市場単価 = ds_Sagyo.U040(RowU040).S034_率掛処理_市場単価
          Else
            newU000_040.U040_S034_率掛処理_市場単価 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsS035_率掛処理_実行単価Null Then
            newU000_040.U040_S035_率掛処理_実行単価 = ds_Sagyo.U040(RowU040).S035_率掛処理_実行単価
          Else
            newU000_040.U040_S035_率掛処理_実行単価 = Nothing
          End If
          ' S036 and S037 are copied as stored, next to C052 and C053 above. No rate is applied to
          ' any amount in this method.
          If Not ds_Sagyo.U040(RowU040).IsS036_共通仮設費率_ユニットプライスNull Then
            newU000_040.U040_S036_共通仮設費率_ユニットプライス = ds_Sagyo.U040(RowU040).S036_共通仮設費率_ユニットプライス
          Else
            newU000_040.U040_S036_共通仮設費率_ユニットプライス = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsS037_現場管理費率_ユニットプライスNull Then
            newU000_040.U040_S037_現場管理費率_ユニットプライス = ds_Sagyo.U040(RowU040).S037_現場管理費率_ユニットプライス
          Else
            newU000_040.U040_S037_現場管理費率_ユニットプライス = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsS038_S_予備1Null Then
            newU000_040.U040_S038_S_予備1 = ds_Sagyo.U040(RowU040).S038_S_予備1
          Else
            newU000_040.U040_S038_S_予備1 = Nothing
          End If
          If Not ds_Sagyo.U040(RowU040).IsS039_S_予備2Null Then
            newU000_040.U040_S039_S_予備2 = ds_Sagyo.U040(RowU040).S039_S_予備2
          Else
            newU000_040.U040_S039_S_予備2 = Nothing
          End If
          ' The raw M900 text is kept alongside the name and spec already resolved from it.
          If Not ds_Sagyo.U040(RowU040).IsM900_M_予備2Null Then
            newU000_040.U040_M900_M_予備2 = ds_Sagyo.U040(RowU040).M900_M_予備2
          Else
            newU000_040.U040_M900_M_予備2 = String.Empty
          End If
          ' The row is added only after every field has been filled, so a row that throws partway
          ' through is never appended.
          lstU000_U040.Add(newU000_040)
        End If
      Next
      ' True means the scan finished without an exception, not that anything was added. An L000
      ' with no sections, or with sections but no matching details, still returns True and leaves
      ' the list unchanged.
      Return True
    Catch ex As Exception
      ' Only the message is logged, as a warning, to both the event log and the file log. The
      ' caller sees just False.
      myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
      ' An exception thrown while writing to either log is not caught here. It leaves the method
      ' and reaches the caller instead of producing False.
      myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
      ' The exception is not rethrown. Callers learn of a failure only from this False value and
      ' from the logged message.
      Return False
    End Try
  End Function
End Class

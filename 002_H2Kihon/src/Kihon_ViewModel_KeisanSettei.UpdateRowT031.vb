' Copies the calculation settings held in _KeisanSettei_MeisaiCollection into a Row_T031_設計書_積算
' record. It returns True on success, or False after logging any exception. Each row is dispatched
' first on 名称_ID and then on 設定区分. Some cases assign typed T031 fields through the Get設定値To
' conversions, while others fold name=value entries into two working strings, 価の１ (from
' T031_M900_M_予備8) and 価の２ (from T031_M031_端数処理_集計), through KeisanGlobal.PrmSet. After the loop a
' parameter-center string is built from the sub-ViewModels and recorded only if it changed, and
' both working strings are written back last.
Option Strict Off
Option Explicit On
Imports System.ComponentModel
Imports System.Windows
Imports H2Classes.Model
Imports SkClasses.Common
Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' T031の設定値を更新する
    ''' </summary>
    Protected Overridable Function Update_ViewModel設計書_Row_T031(
ByVal RowT031 As Row_T031_設計書_積算) As Boolean
        ' Scratch output for HasusyoriConvertToOldData; every branch reads it only after that call
        ' has returned True.
        Dim val As String
        ' A fresh SkStringData for each call, used only for the PrmGet, PrmSet and
        ' KeywordHenkanToWord helpers that read and rebuild the parameter strings.
        Dim KeisanGlobal As New SkStringMath.SkStringData
        ' Shared integer scratch for every TryParse in the loop; it is not reset between rows, so
        ' each branch sets it before reading it.
        Dim n As Integer
        ' Parameter-center value as stored before this update, read from the original 予備8 text; it
        ' is compared with the rebuilt paramCenter at the end so that an unchanged value is not
        ' written again.
        Dim paramCenter2 As String = ""
        ' Built up from empty by Setパラメータセンタ設定Sub設定. The 施工パッケージ設定 and 積み上げ条件自動設定 rows add to it
        ' inside the loop, then each sub-ViewModel adds to it after the loop, so its content
        ' depends on row order and on which sub-ViewModels exist.
        Dim paramCenter As String = ""
        Try
            ' One lookup object per call, shared by every branch that resolves a 設定値 into rounding
            ' digits and method, either through ContainsKey and Item or by being passed to
            ' Get端数丸め桁端数処理.
            Dim h2端数処理 As New 端数処理ItemsWith有効桁And五捨五入
            ' Working copy of T031_M900_M_予備8; every PrmSet result is assigned back to it, and the
            ' record is only updated after the loop, so a failure before the write-back leaves the
            ' stored text unchanged.
            Dim 価の１ As String = RowT031.T031_M900_M_予備8
            ' Working copy of T031_M031_端数処理_集計, the second parameter string; the 集計 and alias
            ' rows append raw text to it and 経費対象外集計 sets an entry in it.
            Dim 価の２ As String = RowT031.T031_M031_端数処理_集計
            paramCenter2 = KeisanGlobal.PrmGet(価の１, "パラメータセンタ設定")
            ' A missing 集計 string is treated as empty, so the DataClear helpers and the += appends
            ' start from a String rather than Nothing.
            If 価の２ Is Nothing Then
                価の２ = ""
            End If
            ' The T400 rounding list is loaded on the first call only and then kept in the field;
            ' every 表題 branch passes it to HasusyoriConvertToOldData for the value conversion.
            If _lstT400端数処理有効桁 Is Nothing Then
                _lstT400端数処理有効桁 = Get_端数処理選択リストFromT400()
            End If
            ' Each row passes through two independent dispatches, first on 名称_ID and then on 設定区分,
            ' so one row can update both a field and a parameter. Rows are handled in collection
            ' order, and later rows can read what earlier ones wrote: the 諸雑費有効桁 branch below
            ' reads the 表題端数処理 entry back from 価の１. When two rows assign the same T031 field, the
            ' later one wins.
            For Each Row As Row_KeisanSettei_Meisai In _KeisanSettei_MeisaiCollection
                Dim 名称_ID As String = Row.名称_ID
                ' IDs not listed here fall through this block with no effect; several IDs near the
                ' end are listed with empty bodies and so also change nothing here.
                Select Case 名称_ID
                    ' The 率掛 rates are stored as Single through Get設定値ToSingle; only the category
                    ' selector 率掛け_種類 is stored as an integer.
                    Case "率掛処理_Percent"
                        RowT031.T031_S010_率掛処理_Percent = Row.Get設定値ToSingle
                    Case "率掛け_種類"
                        RowT031.T031_I052_率掛処理区分 = Row.Get設定値ToInteger
                    Case "率掛処理_材料"
                        RowT031.T031_S030_率掛処理_材料 = Row.Get設定値ToSingle
                    Case "率掛処理_労務"
                        RowT031.T031_S031_率掛処理_労務費 = Row.Get設定値ToSingle
                    Case "率掛処理_経費"
                        RowT031.T031_S032_率掛処理_経費 = Row.Get設定値ToSingle
                    Case "率掛処理_損料"
                        RowT031.T031_S033_率掛処理_損料 = Row.Get設定値ToSingle
                    Case "率掛処理_市場単価"
                        RowT031.T031_S034_率掛処理_市場単価 = Row.Get設定値ToSingle
                    Case "率掛処理_実行単価"
                        RowT031.T031_S035_率掛処理_実行単価 = Row.Get設定値ToSingle
                    ' Pattern shared by the four 内訳表 明細 amount cases: Get端数丸め桁端数処理 fills the digit
                    ' and method strings from the row and the lookup. A numeric digit goes into
                    ' the 丸め桁 field, and a non-numeric one leaves that field as it was. The 価の１
                    ' entry name ends in 明細端数処理 rather than the ID's 明細_金額_端数処理.
                    Case "直工_内訳表_含右大_N階層_明細_金額_端数処理"
                        Dim strハダメ桁数 As String
                        Dim strハダメ端数処理 As String
                        Dim prmカ1名 As String = "直工_内訳表_含右大_N階層_明細端数処理"
                        strハダメ桁数 = ""
                        strハダメ端数処理 = ""
                        ' When the lookup fails, neither field is touched and only the 価の１ entry
                        ' is given an empty value, so earlier field values remain.
                        If Get端数丸め桁端数処理(strハダメ桁数, strハダメ端数処理, Row, h2端数処理) = True Then
                            If Integer.TryParse(strハダメ桁数, n) = True Then
                                RowT031.T031_I010_明細_直工_内訳表_含右大_N階層_丸め桁 = n
                            End If
                            ' A numeric method is kept in the integer field and the 価の１ entry is
                            ' given an empty value; for example '2' sets I011 to 2. A keyword
                            ' instead leaves I011 unchanged and is stored, converted by
                            ' KeywordHenkanToWord, as the entry's value, so in this case only one
                            ' of the two carries the method.
                            If Integer.TryParse(strハダメ端数処理, n) = True Then
                                RowT031.T031_I011_明細_直工_内訳表_含右大_階層_端数処理 = n
                                価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=")
                            Else
                                strハダメ端数処理 = KeisanGlobal.KeywordHenkanToWord(strハダメ端数処理)
                                価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=" & strハダメ端数処理)
                            End If
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=")
                        End If
                    ' Hierarchy depths for both 直工 and 共通仮設費 are stored as integers from
                    ' Get設定値ToInteger.
                    Case "直工_内訳表_階層数"
                        RowT031.T031_L010_明細_直工_内訳表_含右大_N階層_階層数 = Row.Get設定値ToInteger
                    ' Same handling as the 含右大 case above, writing the 左大 I015 and I016 fields and
                    ' the 左大 明細端数処理 entry.
                    Case "直工_内訳表_左大_N階層_明細_金額_端数処理"
                        Dim strハダメ桁数 As String
                        Dim strハダメ端数処理 As String
                        Dim prmカ1名 As String = "直工_内訳表_左大_N階層_明細端数処理"
                        strハダメ桁数 = ""
                        strハダメ端数処理 = ""
                        If Get端数丸め桁端数処理(strハダメ桁数, strハダメ端数処理, Row, h2端数処理) = True Then
                            If Integer.TryParse(strハダメ桁数, n) = True Then
                                RowT031.T031_I015_明細_直工_内訳表_左大_N階層_丸め桁 = n
                            End If
                            If Integer.TryParse(strハダメ端数処理, n) = True Then
                                RowT031.T031_I016_明細_直工_内訳表_左大_N階層_端数処理 = n
                                価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=")
                            Else
                                strハダメ端数処理 = KeisanGlobal.KeywordHenkanToWord(strハダメ端数処理)
                                価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=" & strハダメ端数処理)
                            End If
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=")
                        End If
                    ' Title-row rounding for the four 内訳表 表題 cases: HasusyoriConvertToOldData
                    ' converts the stored setting under the 表題_単位当り金額_端数処理 category with the T400
                    ' list. The field is always assigned. It takes 0 both when conversion fails
                    ' and when the converted text is not an integer, so an unrecognised setting
                    ' resets it to 0.
                    Case "直工_内訳表_含右大_N階層_表題_単位当たり_小数端数処理"
                        If HasusyoriConvertToOldData("表題_単位当り金額_端数処理",
                               Row.設定値, val, _lstT400端数処理有効桁) = True Then
                            If Integer.TryParse(val, n) = False Then
                                n = 0
                            End If
                        Else
                            n = 0
                        End If
                        RowT031.T031_I061_表題_直工_内訳表_含右大_N階層_端数処理 = n
                    ' 左大 counterpart of the case above, writing I062.
                    Case "直工_内訳表_左大_N階層_表題_単位当たり_小数端数処理"
                        If HasusyoriConvertToOldData("表題_単位当り金額_端数処理",
                                Row.設定値, val, _lstT400端数処理有効桁) = True Then
                            If Integer.TryParse(val, n) = False Then
                                n = 0
                            End If
                        Else
                            n = 0
                        End If
                        RowT031.T031_I062_表題_直工_内訳表_左大_N階層_端数処理 = n
                    Case "共通仮設費_内訳表_階層数"
                        RowT031.T031_L011_明細_共通仮設費_内訳表_含右大_N階層_階層数 = Row.Get設定値ToInteger
                    ' 共通仮設費 version of the 明細 amount pattern, writing I012 and I013 and its own
                    ' entry name.
                    Case "共通仮設費_内訳表_含右大_N階層_明細_金額_端数処理"
                        Dim strハダメ桁数 As String
                        Dim strハダメ端数処理 As String
                        Dim prmカ1名 As String = "共通仮設費_内訳表_含右大_N階層_明細端数処理"
                        strハダメ桁数 = ""
                        strハダメ端数処理 = ""
                        If Get端数丸め桁端数処理(strハダメ桁数, strハダメ端数処理, Row, h2端数処理) = True Then
                            If Integer.TryParse(strハダメ桁数, n) = True Then
                                RowT031.T031_I012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁 = n
                            End If
                            If Integer.TryParse(strハダメ端数処理, n) = True Then
                                RowT031.T031_I013_明細_共通仮設費_内訳表_含右大_N階層_端数処理 = n
                                価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=")
                            Else
                                strハダメ端数処理 = KeisanGlobal.KeywordHenkanToWord(strハダメ端数処理)
                                価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=" & strハダメ端数処理)
                            End If
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=")
                        End If
                    ' 共通仮設費 左大 version of the same pattern, writing I017 and I018.
                    Case "共通仮設費_内訳表_左大_N階層_明細_金額_端数処理"
                        Dim strハダメ桁数 As String
                        Dim strハダメ端数処理 As String
                        Dim prmカ1名 As String = "共通仮設費_内訳表_左大_N階層_明細端数処理"
                        strハダメ桁数 = ""
                        strハダメ端数処理 = ""
                        If Get端数丸め桁端数処理(strハダメ桁数, strハダメ端数処理, Row, h2端数処理) = True Then
                            If Integer.TryParse(strハダメ桁数, n) = True Then
                                RowT031.T031_I017_明細_共通仮設費_内訳表_左大_N階層_丸め桁 = n
                            End If
                            If Integer.TryParse(strハダメ端数処理, n) = True Then
                                RowT031.T031_I018_明細_共通仮設費_内訳表_左大_N階層_端数処理 = n
                                価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=")
                            Else
                                strハダメ端数処理 = KeisanGlobal.KeywordHenkanToWord(strハダメ端数処理)
                                価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=" & strハダメ端数処理)
                            End If
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=")
                        End If
                    ' 共通仮設費 含右大 title rounding into I063, with 0 on any failed conversion.
                    Case "共通仮設費_内訳表_含右大_N階層_表題_単位当たり_小数端数処理"
                        If HasusyoriConvertToOldData("表題_単位当り金額_端数処理",
                               Row.設定値, val, _lstT400端数処理有効桁) = True Then
                            If Integer.TryParse(val, n) = False Then
                                n = 0
                            End If
                        Else
                            n = 0
                        End If
                        RowT031.T031_I063_表題_共通仮設費_含右大_N階層_端数処理 = n
                    Case "共通仮設費_内訳表_左大_N階層_表題_単位当たり_小数端数処理"
                        If HasusyoriConvertToOldData("表題_単位当り金額_端数処理",
                               Row.設定値, val, _lstT400端数処理有効桁) = True Then
                            If Integer.TryParse(val, n) = False Then
                                n = 0
                            End If
                        Else
                            n = 0
                        End If
                        RowT031.T031_I064_表題_共通仮設費_左大_N階層_端数処理 = n
                    ' The 明細 amount cases of the 単価表 kinds resolve the setting directly: the 設定値
                    ' is the key into h2端数処理, and the found entry's 端数処理方法 is converted with the
                    ' overload that takes no T400 list. An unknown key writes 0 to both fields.
                    Case "特別単価表_明細_金額_端数処理"
                        Dim cls As 端数処理Parameter
                        If h2端数処理.ContainsKey(Row.設定値) = True Then
                            cls = h2端数処理.Item(Row.設定値)
                            If HasusyoriConvertToOldData("端数処理方法", cls.端数処理方法, val) = True Then
                                If Integer.TryParse(val, n) = False Then
                                    n = 0
                                End If
                            Else
                                n = 0
                            End If
                            ' The rounding digit is stored negated; for example an entry whose
                            ' 端数処理丸め桁 is 2 gives I030 = -2, and 0 stays 0.
                            RowT031.T031_I030_明細_特別単価表_丸め桁 = -cls.端数処理丸め桁
                        Else
                            RowT031.T031_I030_明細_特別単価表_丸め桁 = 0
                            n = 0
                        End If
                        ' Assigned on every path, so n is 0 whenever the key was missing or the
                        ' method could not be converted.
                        RowT031.T031_I031_明細_特別単価表_端数処理 = n
                    ' Both spellings of the ID feed the same field, so whichever such row comes
                    ' later in the collection decides I032.
                    Case "特別単価表_表題_単位当り金額_端数処理", "特別単価表_表題_単位当たり_小数端数処理"
                        If HasusyoriConvertToOldData("表題_単位当り金額_端数処理",
                            Row.設定値, val, _lstT400端数処理有効桁) = True Then
                            If Integer.TryParse(val, n) = False Then
                                n = 0
                            End If
                        Else
                            n = 0
                        End If
                        RowT031.T031_I032_表題_特別単価表_端数処理 = n
                    ' Both spellings set I033 as an integer.
                    Case "特別単価表_表題_単位当り金額_諸雑費有効桁", "特別単価表_表題_単位当たり_諸雑費有効桁"
                        RowT031.T031_I033_表題_特別単価表_有効桁数 = Row.Get設定値ToInteger
                    ' Same lookup pattern as 特別単価表, writing I020 with the negated digit and I021
                    ' with the method.
                    Case "標準単価表_明細_金額_端数処理"
                        Dim cls As 端数処理Parameter
                        If h2端数処理.ContainsKey(Row.設定値) = True Then
                            cls = h2端数処理.Item(Row.設定値)
                            If HasusyoriConvertToOldData("端数処理方法", cls.端数処理方法, val) = True Then
                                If Integer.TryParse(val, n) = False Then
                                    n = 0
                                End If
                            Else
                                n = 0
                            End If
                            RowT031.T031_I020_明細_標準単価表_丸め桁 = -cls.端数処理丸め桁
                        Else
                            RowT031.T031_I020_明細_標準単価表_丸め桁 = 0
                            n = 0
                        End If
                        RowT031.T031_I021_明細_標準単価表_端数処理 = n
                    Case "標準単価表_表題_単位当り金額_端数処理", "標準単価表_表題_単位当たり_小数端数処理"
                        If HasusyoriConvertToOldData("表題_単位当り金額_端数処理",
                            Row.設定値, val, _lstT400端数処理有効桁) = True Then
                            If Integer.TryParse(val, n) = False Then
                                n = 0
                            End If
                        Else
                            n = 0
                        End If
                        RowT031.T031_I022_表題_標準単価表_端数処理 = n
                    Case "標準単価表_表題_単位当り金額_諸雑費有効桁数", "標準単価表_表題_単位当たり_諸雑費有効桁"
                        RowT031.T031_I023_表題_標準単価表_有効桁数 = Row.Get設定値ToInteger
                    ' Same lookup pattern for 機械運転, writing I040 and I041.
                    Case "機械運転_明細_金額_端数処理"
                        Dim cls As 端数処理Parameter
                        If h2端数処理.ContainsKey(Row.設定値) = True Then
                            cls = h2端数処理.Item(Row.設定値)
                            If HasusyoriConvertToOldData("端数処理方法", cls.端数処理方法, val) = True Then
                                If Integer.TryParse(val, n) = False Then
                                    n = 0
                                End If
                            Else
                                n = 0
                            End If
                            RowT031.T031_I040_明細_機械運転_丸め桁 = -cls.端数処理丸め桁
                        Else
                            RowT031.T031_I040_明細_機械運転_丸め桁 = 0
                            n = 0
                        End If
                        RowT031.T031_I041_明細_機械運転_端数処理 = n
                    Case "機械運転_表題_単位当り金額_端数処理", "機械運転_表題_単位当たり_小数端数処理"
                        If HasusyoriConvertToOldData("表題_単位当り金額_端数処理",
                            Row.設定値, val, _lstT400端数処理有効桁) = True Then
                            If Integer.TryParse(val, n) = False Then
                                n = 0
                            End If
                        Else
                            n = 0
                        End If
                        RowT031.T031_I042_表題_機械運転_端数処理 = n
                    Case "機械運転_表題_単位当り金額_諸雑費有効桁", "機械運転_表題_単位当たり_諸雑費有効桁"
                        RowT031.T031_I043_表題_機械運転_有効桁数 = Row.Get設定値ToInteger
                    ' The 施工Ｐ amount setting has no T031 field and goes into 価の１ as two entries,
                    ' 施工Ｐ明細丸め桁 and 施工Ｐ明細端数処理. A Nothing value is handled before the lookup and,
                    ' like an unknown key, records 丸め桁=0 and 端数処理=0. A found entry with 端数処理丸め桁 3
                    ' records 施工Ｐ明細丸め桁=-3.
                    Case "施工Ｐ_明細_金額_端数処理"
                        Dim cls As 端数処理Parameter
                        If Row.設定値 Is Nothing Then
                            価の１ = KeisanGlobal.PrmSet(価の１, "施工Ｐ明細丸め桁=" & CType(0, String))
                            n = 0
                        Else
                            If h2端数処理.ContainsKey(Row.設定値) = True Then
                                cls = h2端数処理.Item(Row.設定値)
                                If HasusyoriConvertToOldData("端数処理方法", cls.端数処理方法, val) = True Then
                                    If Integer.TryParse(val, n) = False Then
                                        n = 0
                                    End If
                                Else
                                    n = 0
                                End If
                                価の１ = KeisanGlobal.PrmSet(価の１, "施工Ｐ明細丸め桁=" & CType(-cls.端数処理丸め桁, String))
                            Else
                                価の１ = KeisanGlobal.PrmSet(価の１, "施工Ｐ明細丸め桁=" & CType(0, String))
                                n = 0
                            End If
                        End If
                        価の１ = KeisanGlobal.PrmSet(価の１, "施工Ｐ明細端数処理=" & CType(n, String))
                    ' Unlike the field-based title cases, the result is written as text, so a
                    ' failed conversion records the value 0 rather than an empty entry.
                    Case "施工Ｐ_表題_単位当り金額_端数処理", "施工Ｐ_表題_単位当たり_小数端数処理"
                        If HasusyoriConvertToOldData("表題_単位当り金額_端数処理",
                                Row.設定値, val, _lstT400端数処理有効桁) = True Then
                            If Integer.TryParse(val, n) = False Then
                                n = 0
                            End If
                        Else
                            n = 0
                        End If
                        価の１ = KeisanGlobal.PrmSet(価の１, "施工Ｐ表題端数処理=" & CType(n, String))
                    ' The digit count is recorded as the text of Get設定値ToInteger.
                    Case "施工Ｐ_表題_単位当り金額_諸雑費有効桁", "施工Ｐ_表題_単位当たり_諸雑費有効桁"
                        価の１ = KeisanGlobal.PrmSet(価の１, "施工Ｐ表題有効桁数=" & CType(Row.Get設定値ToInteger, String))
                    ' The four 諸雑費有効桁 IDs share one branch and build the entry name from Row.名称,
                    ' not from 名称_ID. For example a 名称 containing both 共通仮設費 and 含右大 gives
                    ' 共通仮設費_内訳_含右大_N階層_表題_有効桁数=, and a 名称 containing neither falls to
                    ' 直工_内訳_左大_N階層_表題_有効桁数=.
                    Case "直工_内訳表_含右大_N階層_表題_単位当たり_諸雑費有効桁",
                        "直工_内訳表_左大_N階層_表題_単位当たり_諸雑費有効桁",
                        "共通仮設費_内訳表_含右大_N階層_表題_単位当たり_諸雑費有効桁",
                        "共通仮設費_内訳表_左大_N階層_表題_単位当たり_諸雑費有効桁"
                        Dim 直工 As String
                        If Row.名称.Contains("共通仮設費") = True Then
                            直工 = "共通仮設費_内訳_"
                        Else
                            直工 = "直工_内訳_"
                        End If
                        If Row.名称.Contains("含右大") = True Then
                            直工 = 直工 & "含右大_N階層_表題_有効桁数="
                        Else
                            直工 = 直工 & "左大_N階層_表題_有効桁数="
                        End If
                        ' A blank or whitespace value records the name with nothing after '=';
                        ' otherwise the trimmed value follows.
                        If String.IsNullOrWhiteSpace(Row.設定値) Then
                            価の１ = KeisanGlobal.PrmSet(価の１, 直工)
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, 直工 & Row.設定値.Trim)
                        End If
                    ' The 補正 selections are copied as raw strings, including Nothing, with no
                    ' conversion or trimming.
                    Case "基礎単価_賃料地域補正"
                        RowT031.T031_M010_基礎単価_賃料地域補正 = Row.設定値
                    Case "基礎単価_亜熱帯補正"
                        RowT031.T031_M011_基礎単価_亜熱帯補正 = Row.設定値
                    Case "基礎単価_冬期補正"
                        RowT031.T031_M012_基礎単価_冬期補正 = Row.設定値
                    Case "基礎単価_通勤補正"
                        RowT031.T031_M013_基礎単価_通勤補正 = Row.設定値
                    Case "基礎単価_機械賃貸長期割引"
                        RowT031.T031_M014_基礎単価_機械賃貸長期割引 = Row.設定値
                    Case "損料単価_風浪海域補正"
                        RowT031.T031_M020_損料単価_風浪海域補正 = Row.設定値
                    Case "損料単価_豪雪地域補正"
                        RowT031.T031_M021_損料単価_豪雪補正 = Row.設定値
                    Case "損料単価_被災地補正"
                        RowT031.T031_M022_損料単価_被災地補正 = Row.設定値
                    ' The labour overtime, night and holiday corrections are stored as Single
                    ' values.
                    Case "労務補正_時間外"
                        RowT031.T031_S020_労務補正_時間外 = Row.Get設定値ToSingle
                    Case "労務補正_深夜"
                        RowT031.T031_S021_労務補正_深夜 = Row.Get設定値ToSingle
                    Case "労務補正_休日"
                        RowT031.T031_S022_労務補正_休日 = Row.Get設定値ToSingle
                    Case "労務費一括割増"
                        RowT031.T031_M033_労務費一括割増 = Row.設定値
                    Case "労務補正端数処理"
                        RowT031.T031_A038_労務補正の端数処理 = Row.設定値
                    Case "港湾_船舶供用係数"
                        RowT031.T031_M030_機械運転_港湾船舶供用ランク = Row.設定値
                    ' The 歩掛 selection is stored as an integer, unlike the raw-text copies around
                    ' it.
                    Case "単価表_歩掛指定"
                        RowT031.T031_I060_単価表_歩掛_項目値 = Row.Get設定値ToInteger
                    Case "県別仕様区分"
                        RowT031.T031_A016_県別仕様区分_子設計書基本情報_事業名称 = Row.設定値
                    Case "基礎単価_スクラップ費自動設定"
                        ' The automatic scrap setting is stored in T031_I089_I_予備1 as the
                        ' Get設定値ToVB6Boolean value.
                        RowT031.T031_I089_I_予備1 = Row.Get設定値ToVB6Boolean
                    Case "基礎単価_スクラップ費設定"
                        ' Any nonzero boolean value records the entry with its own name as the
                        ' value, and zero records an empty value. The 支給品費 and 官貸費 cases below
                        ' follow the same rule.
                        If Row.Get設定値ToVB6Boolean <> 0 Then
                            価の１ = KeisanGlobal.PrmSet(価の１, "スクラップ費=スクラップ費")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, "スクラップ費=")
                        End If
                    ' Both IDs set I085.
                    Case "諸雑費端数処理計上", "諸雑費端数処理_合計金額1円の桁を0円に"
                        RowT031.T031_I085_諸雑費端数処理_合計金額1円の桁を0円に = Row.Get設定値ToVB6Boolean
                    Case "基礎単価_支給品費設定"
                        If Row.Get設定値ToVB6Boolean <> 0 Then
                            価の１ = KeisanGlobal.PrmSet(価の１, "支給品費=支給品費")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, "支給品費=")
                        End If
                    Case "基礎単価_官貸費設定"
                        If Row.Get設定値ToVB6Boolean <> 0 Then
                            価の１ = KeisanGlobal.PrmSet(価の１, "官貸費=官貸費")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, "官貸費=")
                        End If
                    ' Nothing gives an empty value; any other text, even blank text, is appended
                    ' untrimmed.
                    Case "タイヤ損耗費引継"
                        If Row.設定値 Is Nothing Then
                            価の１ = KeisanGlobal.PrmSet(価の１, "タイヤ損耗費引継=")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, "タイヤ損耗費引継=" & Row.設定値)
                        End If
                    Case "ユニット経費端数処理"
                        RowT031.T031_A018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2 = Row.設定値
                    Case "基礎単価、損料単価 明細_単価_端数処理"
                        RowT031.T031_A019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1 = Row.設定値
                    ' Stored as the Get設定値ToVB6Boolean value in I066, separate from the I085 flag
                    ' above.
                    Case "諸雑費端数処理"
                        RowT031.T031_I066_諸雑費端数処理 = Row.Get設定値ToVB6Boolean
                    Case "諸雑費端数処理計算対象", "端数処理計算対象"
                        ' Unlike most entries, a Nothing value here records 0 rather than an empty
                        ' value; both IDs write the same 端数処理計算対象 entry.
                        If Row.設定値 Is Nothing Then
                            価の１ = KeisanGlobal.PrmSet(価の１, "端数処理計算対象=0")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, "端数処理計算対象=" & Row.設定値)
                        End If
                    ' Only a boolean value of exactly 1 records '1'. Nothing and every other value
                    ' record an empty entry, so the Nothing check and the else branch produce the
                    ' same text.
                    Case "諸雑費行までの合計額"
                        If Row.設定値 Is Nothing Then
                            価の１ = KeisanGlobal.PrmSet(価の１, "諸雑費行までの合計額=")
                        Else
                            If Row.Get設定値ToVB6Boolean = 1 Then
                                価の１ = KeisanGlobal.PrmSet(価の１, "諸雑費行までの合計額=1")
                            Else
                                価の１ = KeisanGlobal.PrmSet(価の１, "諸雑費行までの合計額=")
                            End If
                        End If
                    ' Same three-way rule as the case above, for the 率または端数処理 total.
                    Case "諸雑費行「率または端数処理」までの合計額"
                        If Row.設定値 Is Nothing Then
                            価の１ = KeisanGlobal.PrmSet(価の１, "諸雑費行「率または端数処理」までの合計額=")
                        Else
                            If Row.Get設定値ToVB6Boolean = 1 Then
                                価の１ = KeisanGlobal.PrmSet(価の１, "諸雑費行「率または端数処理」までの合計額=1")
                            Else
                                価の１ = KeisanGlobal.PrmSet(価の１, "諸雑費行「率または端数処理」までの合計額=")
                            End If
                        End If
                    ' Stored as an integer from Get設定値ToInteger, not as a boolean.
                    Case "マイナス金額端数処理"
                        RowT031.T031_I056_マイナス金額端数処理 = Row.Get設定値ToInteger
                        '2014/03/06 施工パッケージ追加仕様 ココカラ
                    Case "基礎単価_特殊製品費自動設定", "基礎単価_管材費自動設定"
                        RowT031.T031_I067_特殊製品費自動設定_0_自動設定する_1_自動設定しない = Row.Get設定値ToVB6Boolean
                    ' The 端数処理強制 flags for each 単価表 and 基礎単価 line kind are stored one field each
                    ' as Get設定値ToVB6Boolean values.
                    Case "単価表_単価表_明細_数量_端数処理強制"
                        RowT031.T031_I070_単価表_明細数量端数処理強制_単価表 = Row.Get設定値ToVB6Boolean
                    Case "単価表_機械運転_明細_数量_端数処理強制"
                        RowT031.T031_I071_単価表_明細数量端数処理強制_機械運転 = Row.Get設定値ToVB6Boolean
                    Case "単価表_基礎単価_材料費_明細_数量_端数処理強制"
                        RowT031.T031_I072_単価表_明細数量端数処理強制_基礎単価_材料費 = Row.Get設定値ToVB6Boolean
                    Case "単価表_基礎単価_労務費_明細_数量_端数処理強制"
                        RowT031.T031_I073_単価表_明細数量端数処理強制_基礎単価_労務費 = Row.Get設定値ToVB6Boolean
                    Case "単価表_基礎単価_経費_明細_数量_端数処理強制"
                        RowT031.T031_I074_単価表_明細数量端数処理強制_基礎単価_経費 = Row.Get設定値ToVB6Boolean
                    Case "単価表_基礎単価_損料単価_明細_数量_端数処理強制"
                        RowT031.T031_I075_単価表_明細数量端数処理強制_基礎単価_損料単価 = Row.Get設定値ToVB6Boolean
                    Case "単価表_基礎単価_市場単価_明細_数量_端数処理強制"
                        RowT031.T031_I076_単価表_明細数量端数処理強制_基礎単価_市場単価 = Row.Get設定値ToVB6Boolean
                    Case "単価表_基礎単価_実行単価_明細_数量_端数処理強制"
                        RowT031.T031_I077_単価表_明細数量端数処理強制_基礎単価_実行単価 = Row.Get設定値ToVB6Boolean
                    Case "単価表_損料単価_明細_数量_端数処理強制"
                        RowT031.T031_I078_単価表_明細数量端数処理強制_損料単価 = Row.Get設定値ToVB6Boolean
                    ' The matching 数量 rounding selections are copied as raw strings into the A020
                    ' to A028 fields.
                    Case "単価表_単価表_明細_数量_端数処理"
                        RowT031.T031_A020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2 = Row.設定値
                    Case "単価表_機械運転_明細_数量_端数処理"
                        RowT031.T031_A021_単価表_明細数量端数処理2_機械運転 = Row.設定値
                    Case "単価表_基礎単価_材料費_明細_数量_端数処理"
                        RowT031.T031_A022_単価表_明細数量端数処理3_基礎単価_材料費 = Row.設定値
                    Case "単価表_基礎単価_労務費_明細_数量_端数処理"
                        RowT031.T031_A023_単価表_明細数量端数処理4_基礎単価_労務 = Row.設定値
                    Case "単価表_基礎単価_経費_明細_数量_端数処理"
                        RowT031.T031_A024_単価表_明細数量端数処理5_基礎単価_経費 = Row.設定値
                    Case "単価表_基礎単価_損料単価_明細_数量_端数処理"
                        RowT031.T031_A025_単価表_明細数量端数処理6_基礎単価_損料単価 = Row.設定値
                    Case "単価表_基礎単価_市場単価_明細_数量_端数処理"
                        RowT031.T031_A026_単価表_明細数量端数処理7_基礎単価_市場単価 = Row.設定値
                    Case "単価表_基礎単価_実行単価_明細_数量_端数処理"
                        RowT031.T031_A027_単価表_明細数量端数処理8_基礎単価_実行単価 = Row.設定値
                    Case "単価表_損料単価_明細_数量_端数処理"
                        RowT031.T031_A028_単価表_明細数量端数処理9_損料単価 = Row.設定値
                    ' 機械運転 quantity rounding selections go to A030 to A034 as raw strings, and the
                    ' force flags below go to I080 to I084.
                    Case "機械運転_損料_明細_数量_端数処理"
                        RowT031.T031_A030_機械運転_明細数量端数処理1_損料 = Row.設定値
                    Case "機械運転_燃料_明細_数量_端数処理"
                        RowT031.T031_A031_機械運転_明細数量端数処理2_燃料 = Row.設定値
                    Case "機械運転_損耗費_明細_数量_端数処理"
                        RowT031.T031_A032_機械運転_明細数量端数処理3_損耗費 = Row.設定値
                    Case "機械運転_賃料_明細_数量_端数処理"
                        RowT031.T031_A033_機械運転_明細数量端数処理4_賃料 = Row.設定値
                    Case "機械運転_労務費_明細_数量_端数処理"
                        RowT031.T031_A034_機械運転_明細数量端数処理5_労務費 = Row.設定値
                    Case "機械運転_損料_明細_数量_端数処理強制"
                        RowT031.T031_I080_機械運転_明細数量端数処理強制_損料 = Row.Get設定値ToVB6Boolean
                    Case "機械運転_燃料_明細_数量_端数処理強制"
                        RowT031.T031_I081_機械運転_明細数量端数処理強制_燃料 = Row.Get設定値ToVB6Boolean
                    Case "機械運転_損耗費_明細_数量_端数処理強制"
                        RowT031.T031_I082_機械運転_明細数量端数処理強制_損耗費 = Row.Get設定値ToVB6Boolean
                    Case "機械運転_賃料_明細_数量_端数処理強制"
                        RowT031.T031_I083_機械運転_明細数量端数処理強制_賃料 = Row.Get設定値ToVB6Boolean
                    Case "機械運転_労務費_明細_数量_端数処理強制"
                        RowT031.T031_I084_機械運転_明細数量端数処理強制_労務費 = Row.Get設定値ToVB6Boolean
                        '2014/03/06 施工パッケージ追加仕様 ココマデ
                    Case "内訳_明細_単価_端数処理"
                    Case "標準単価表_明細_単価_端数処理"
                    Case "特別単価表_明細_単価_端数処理"
                    Case "機械運転_明細_単価_端数処理"
                    Case "施工Ｐ_明細_単価_端数処理"
                    Case "標準単価表_表題_単位当たり_端数処理"
                    Case "特別単価表_表題_単位当たり_端数処理"
                    Case "機械運転_表題_単位当たり_端数処理"
                    Case "施工Ｐ_表題_単位当たり_端数処理"
                    Case "複合単価表_表題_単位当たり_端数処理"
                    Case "内訳_共通仮設費_左大_N階層_表題_合計_端数処理", _
                         "内訳_共通仮設費_含右大_N階層_表題_合計_端数処理", _
                         "内訳_共通仮設費_表題_合計_端数処理", _
                         "内訳_左大_N階層_表題_合計_端数処理", _
                         "内訳_含右大_N階層_表題_合計_端数処理", _
                         "内訳_表題_合計_端数処理", _
                         "内訳_共通仮設費_左大_N階層_明細_単価_端数処理", _
                         "内訳_共通仮設費_含右大_N階層_明細_単価_端数処理", _
                         "内訳_共通仮設費_明細_単価_端数処理", _
                         "内訳_左大_N階層_明細_単価_端数処理", _
                         "内訳_含右大_N階層_明細_単価_端数処理", _
                         "週休２日_労務費_端数処理", _
                         "週休２日_機械経費_賃料_端数処理", _
                         "週休２日_市場単価_端数処理", _
                         "週休２日_土木工事標準単価_端数処理"
                    Case "内訳_賃料_明細_単価_端数処理",
                         "標準単価表_賃料_明細_単価_端数処理",
                         "特別単価表_賃料_明細_単価_端数処理",
                         "機械運転_賃料_明細_単価_端数処理",
                         "施工Ｐ_賃料_明細_単価_端数処理"
                    Case "内訳_共通仮設費_左大_N階層_賃料_明細_単価_端数処理",
                         "内訳_共通仮設費_含右大_N階層_賃料_明細_単価_端数処理",
                         "内訳_共通仮設費_賃料_明細_単価_端数処理",
                         "内訳_左大_N階層_賃料_明細_単価_端数処理",
                         "内訳_含右大_N階層_賃料_明細_単価_端数処理"
                    Case "細目_代価表_明細_単価_端数処理",
                         "細目_未設定_明細_単価_端数処理",
                         "別紙明細_代価表_明細_単価_端数処理",
                         "別紙明細_未設定_明細_単価_端数処理"
                    ' 明細ユーザー集計端数処理設定DataClear is given 価の２ before the row's raw text is appended.
                    ' No separator is added here, and a Nothing 設定値 appends nothing because VB
                    ' string concatenation treats Nothing as empty.
                    Case "端数処理_集計"
                        明細ユーザー集計端数処理設定DataClear(価の２)
                        価の２ += Row.設定値
                    ' Alias text is handled the same way with its own DataClear helper.
                    Case "ｴｲﾘｱｽ関数"
                        エイリアス関数DataClear(価の２)
                        価の２ += Row.設定値
                    ' The rate goes into 価の１ as the text of Get設定値ToDecimal.
                    Case "供用日数割増率"
                        価の１ = KeisanGlobal.PrmSet(価の１, "供用日数割増率=" & CType(Row.Get設定値ToDecimal, String))
                    ' The three 集計 cases share 経費対象外集計端数処理設定DataClear and differ only in the code
                    ' argument, 60, 40 or 30, passed with 価の２ before the raw text is appended.
                    Case "経費対象外集計端数処理"
                        経費対象外集計端数処理設定DataClear(価の２, "60")
                        価の２ += Row.設定値
                    Case "ユーザー集計端数処理"
                        '2015/01/21 パラメータ分割改修（種別＝10のパラメータ除外）ココカラ
                        経費対象外集計端数処理設定DataClear(価の２, "40")
                        If Row.設定値 IsNot Nothing Then
                            価の２ += Row.設定値
                        End If
                        '2015/01/21 パラメータ分割改修（種別＝10のパラメータ除外）ココマデ
                    Case "部材集計端数処理"
                        '2015/01/21 パラメータ分割改修（種別＝10のパラメータ除外）ココカラ
                        経費対象外集計端数処理設定DataClear(価の２, "30")
                        If Row.設定値 IsNot Nothing Then
                            価の２ += Row.設定値
                        End If
                        '2015/01/21 パラメータ分割改修（種別＝10のパラメータ除外）ココマデ
                    Case "経費対象外集計"
                        価の２ = KeisanGlobal.PrmSet(価の２, "経費対象外集計=" & CType(Row.Get設定値ToVB6Boolean, String))
                    ' An empty 名称_ID is matched explicitly and ignored.
                    Case ""
                        '2014/03/06 施工パッケージ追加仕様 ココカラ
                    Case "施工パッケージ設定"
                        ' The package setting is written into 価の１ only when it differs from both
                        ' Me.施工P設定 and _Original施工P設定, but it is always added to paramCenter.
                        Dim s As String = Row.設定値
                        If s = Me.施工P設定 OrElse s = Me._Original施工P設定 Then
                            'パラメータ記録せず
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, "施工パッケージ設定=" & s)
                        End If
                        paramCenter = Me.Setパラメータセンタ設定Sub設定(paramCenter, "", s)
                    Case "積み上げ条件自動設定"
                        ' When the value differs from 積み上げ設定, only an empty 積み上げ条件自動設定 entry is
                        ' recorded, not the value itself. The clean-up after the loop removes
                        ' ';積み上げ条件自動設定=;' from the final text. The value always goes to
                        ' paramCenter.
                        Dim s As String = Row.設定値
                        If s = 積み上げ設定 Then
                            'パラメータ記録せず
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, "積み上げ条件自動設定=")
                        End If
                        paramCenter = Me.Setパラメータセンタ設定Sub設定(paramCenter, "", s)
                    ' Matched and ignored; the 価の１ parameter-center entry is set only after the
                    ' loop.
                    Case "パラメータセンタ設定"
                        '2015/10/26 06の④ パラメータセンタ　サブモード化 ココカラ
                        'Page37に移動 返しのパラメータセンタは省略
                        '2015/10/26 06の④ パラメータセンタ　サブモード化 ココマデ
                    Case "単位当り１円未満"
                        ' Only a boolean value of 1 records '1'; anything else records an empty
                        ' value.
                        If Row.Get設定値ToVB6Boolean = 1 Then
                            価の１ = KeisanGlobal.PrmSet(価の１, "単位当り１円未満=1")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, "単位当り１円未満=")
                        End If
                    Case "単価端数処理_一括区分別"
                        ' The entry name is the 名称_ID itself. Only the exact text '1' records 1,
                        ' and Nothing or any other text records an empty value.
                        If Row.設定値 IsNot Nothing AndAlso Row.設定値 = "1" Then
                            価の１ = KeisanGlobal.PrmSet(価の１, Row.名称_ID & "=1")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, Row.名称_ID & "=")
                        End If

                    ' These rounding IDs are recorded under their own 名称_ID: Nothing gives an
                    ' empty value, otherwise the raw 設定値 follows '='. The cases down to
                    ' 資材単価単位換算端数処理 repeat the same rule.
                    Case "基礎単価端数処理_材料費", "基礎単価端数処理_労務費", "基礎単価端数処理_経費", _
                         "基礎単価端数処理_損料単価", "基礎単価端数処理_市場単価", "基礎単価端数処理_実行単価"
                        If Row.設定値 Is Nothing Then
                            価の１ = KeisanGlobal.PrmSet(価の１, Row.名称_ID & "=")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, Row.名称_ID & "=" & Row.設定値)
                        End If
                    Case "損料単価端数処理", "補正単価端数処理", "補正単価端数処理_賃料"
                        If Row.設定値 Is Nothing Then
                            価の１ = KeisanGlobal.PrmSet(価の１, Row.名称_ID & "=")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, Row.名称_ID & "=" & Row.設定値)
                        End If
                    Case "土木工事標準単価端数処理"
                        If Row.設定値 Is Nothing Then
                            価の１ = KeisanGlobal.PrmSet(価の１, Row.名称_ID & "=")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, Row.名称_ID & "=" & Row.設定値)
                        End If
                        '2014/03/06 施工パッケージ追加仕様 ココマデ
                    Case "単価表明細、補正有り端数処理"
                        If Row.設定値 Is Nothing Then
                            価の１ = KeisanGlobal.PrmSet(価の１, Row.名称_ID & "=")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, Row.名称_ID & "=" & Row.設定値)
                        End If
                    Case "資材単価単位換算端数処理"
                        If Row.設定値 Is Nothing Then
                            価の１ = KeisanGlobal.PrmSet(価の１, Row.名称_ID & "=")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, Row.名称_ID & "=" & Row.設定値)
                        End If
                        '2014/02/27複合単価有効桁数及び単価表明細決定後の端数処理を追加 ここから
                    Case "複合単価表_表題_単位当たり_明細単価表算定単位当たり"
                        ' The entry name 複合単価表算定単位当たり is shorter than the ID; only a boolean 1
                        ' records '1'.
                        If Row.Get設定値ToVB6Boolean = 1 Then
                            価の１ = KeisanGlobal.PrmSet(価の１, "複合単価表算定単位当たり=1")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, "複合単価表算定単位当たり=")
                        End If
                    ' Converted like the other title cases and recorded as text, so a failed
                    ' conversion records 複合単価表表題端数処理=0.
                    Case "複合単価表_表題_単位当たり_小数端数処理"
                        If HasusyoriConvertToOldData("表題_単位当り金額_端数処理",
                               Row.設定値, val, _lstT400端数処理有効桁) = True Then
                            If Integer.TryParse(val, n) = False Then
                                n = 0
                            End If
                        Else
                            n = 0
                        End If
                        価の１ = KeisanGlobal.PrmSet(価の１, "複合単価表表題端数処理=" & CType(n, String))
                    ' Recorded as the integer text from Get設定値ToInteger.
                    Case "複合単価表_表題_単位当たり_諸雑費有効桁"
                        価の１ = KeisanGlobal.PrmSet(価の１, "複合単価表表題有効桁数=" & CType(Row.Get設定値ToInteger, String))
                    Case "標準単価表_表題_単位当たり_単位当たり後に端数処理"
                        ' When the flag equals 1, the recorded value is the flag itself, so the
                        ' entry reads '=1'.
                        If Row.Get設定値ToVB6Boolean = 1 Then
                            価の１ = KeisanGlobal.PrmSet(価の１, "標準単価表表題単位当たり後に端数処理=" & CType(Row.Get設定値ToVB6Boolean, String))
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, "標準単価表表題単位当たり後に端数処理=")
                        End If
                    Case "配管工の労務単価補正"
                        ' Accepts a percentage or a plain number. '15%' or '15％' is trimmed,
                        ' stripped of trailing percent signs, parsed as Decimal and divided by
                        ' 100, recording 0.15. A plain numeric value such as '0.15' is recorded
                        ' trimmed as given. Blank, non-numeric or unparsable text records an empty
                        ' value.
                        If String.IsNullOrWhiteSpace(Row.設定値) Then
                            価の１ = KeisanGlobal.PrmSet(価の１, "労務費_配管工_補正率=")
                        Else
                            If Row.設定値.Trim.EndsWith("%") OrElse Row.設定値.Trim.EndsWith("％") Then
                                Dim num As Decimal
                                ' TrimEnd removes every trailing percent sign of either width, so
                                ' '15%%' also parses as 15.
                                If Decimal.TryParse(Row.設定値.Trim.TrimEnd("%"c, "％"c), num) Then
                                    価の１ = KeisanGlobal.PrmSet(価の１, "労務費_配管工_補正率=" & ((CDbl(num) / 100).ToString))
                                Else
                                    価の１ = KeisanGlobal.PrmSet(価の１, "労務費_配管工_補正率=")
                                End If
                            ElseIf IsNumeric(Row.設定値.Trim) Then
                                価の１ = KeisanGlobal.PrmSet(価の１, "労務費_配管工_補正率=" & Row.設定値.Trim)
                            Else
                                価の１ = KeisanGlobal.PrmSet(価の１, "労務費_配管工_補正率=")
                            End If
                        End If
                    Case "配管工補正端数処理"
                        ' Blank text gives an empty value; otherwise the trimmed text is recorded.
                        If String.IsNullOrWhiteSpace(Row.設定値) Then
                            価の１ = KeisanGlobal.PrmSet(価の１, "労務費_配管工_補正端数処理=")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, "労務費_配管工_補正端数処理=" & Row.設定値.Trim)
                        End If
                    ' The keyword 端数処理 IDs are ignored here; only their keyword rows below record
                    ' entries.
                    Case "内訳_キーワード指定_表題_合計_端数処理", _
                         "内訳_共通仮設費_キーワード指定_表題_合計_端数処理"
                    Case "内訳_キーワード指定_表題_合計_キーワード"
                        ' The keyword entry name adds '_端数処理' before '_キーワード' in the ID. Blank
                        ' text gives an empty value, and other text is trimmed.
                        If String.IsNullOrWhiteSpace(Row.設定値) Then
                            価の１ = KeisanGlobal.PrmSet(価の１, "内訳_キーワード指定_表題_合計_端数処理_キーワード=")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, "内訳_キーワード指定_表題_合計_端数処理_キーワード=" & Row.設定値.Trim)
                        End If
                    Case "内訳_共通仮設費_キーワード指定_表題_合計_キーワード"
                        ' 共通仮設費 counterpart, with the same naming and blank rule.
                        If String.IsNullOrWhiteSpace(Row.設定値) Then
                            価の１ = KeisanGlobal.PrmSet(価の１, "内訳_共通仮設費_キーワード指定_表題_合計_端数処理_キーワード=")
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, "内訳_共通仮設費_キーワード指定_表題_合計_端数処理_キーワード=" & Row.設定値.Trim)
                        End If
                        '2014/02/27複合単価有効桁数及び単価表明細決定後の端数処理を追加 ここまで
                End Select
                '2014/02/27複合単価有効桁数及び単価表明細決定後の端数処理を追加 ここから
                Dim 判定Val As String
                ' Second dispatch, reached for every row whatever its 名称_ID matched above; entry
                ' names are composed from 分類１, 集計区分 and fixed words instead of coming from the ID.
                Select Case Row.設定区分
                    Case "明細種類別端数処理"
                        ' Within 明細種類別端数処理, 明細_単価 and 明細_数量 are matched with empty bodies, so only
                        ' 明細_金額, 表題_単位当たり and 基礎単価・損料単価 rows write here.
                        Select Case Row.分類２
                            Case "明細_単価"
                            Case "明細_金額"
                                Dim strハダメ桁数 As String = ""
                                Dim strハダメ端数処理 As String = ""
                                Dim prmカ1名 As String = ""
                                Dim prmカ2名 As String = ""
                                If Row.分類２ = "明細_単価" Then
                                    If String.IsNullOrWhiteSpace(Row.集計区分) Then
                                        prmカ1名 = Row.分類１ & "明細単価丸め桁"
                                        prmカ2名 = Row.分類１ & "明細単価端数処理"
                                    Else
                                        prmカ1名 = Row.分類１ & "明細" & Row.集計区分 & "丸め桁"
                                        prmカ2名 = Row.分類１ & "明細" & Row.集計区分 & "端数処理"
                                    End If
                                Else
                                    '2013/07/31 ヘッダ丸め処理分（ID用とIndex用2群追加）ここから
                                    If String.IsNullOrWhiteSpace(Row.集計区分) Then
                                        ' For amount rows the names are 分類１ plus fixed words; for
                                        ' example 分類１ 標準単価表 with a blank 集計区分 gives 標準単価表明細丸め桁 and
                                        ' 標準単価表明細端数処理.
                                        prmカ1名 = Row.分類１ & "明細丸め桁"
                                        prmカ2名 = Row.分類１ & "明細端数処理"
                                    Else
                                        ' With a 集計区分 of A, the names become 標準単価表明細A丸め桁 and
                                        ' 標準単価表明細A端数処理.
                                        prmカ1名 = Row.分類１ & "明細" & Row.集計区分 & "丸め桁"
                                        prmカ2名 = Row.分類１ & "明細" & Row.集計区分 & "端数処理"
                                    End If
                                End If
                                ' Unlike the ID-based amount cases, both parts go into 価の１. A
                                ' numeric digit or method is recorded as its number, a non-numeric
                                ' digit as an empty value, and a non-numeric method in its
                                ' KeywordHenkanToWord form. When the lookup fails, both entries
                                ' are emptied.
                                If Get端数丸め桁端数処理(strハダメ桁数, strハダメ端数処理, Row, h2端数処理) = True Then
                                    If Integer.TryParse(strハダメ桁数, n) = True Then
                                        価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=" & CType(n, String))
                                    Else
                                        価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=")
                                    End If
                                    If Integer.TryParse(strハダメ端数処理, n) = True Then
                                        価の１ = KeisanGlobal.PrmSet(価の１, prmカ2名 & "=" & CType(n, String))
                                    Else
                                        strハダメ端数処理 = KeisanGlobal.KeywordHenkanToWord(strハダメ端数処理)
                                        価の１ = KeisanGlobal.PrmSet(価の１, prmカ2名 & "=" & strハダメ端数処理)
                                    End If
                                Else
                                    価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=")
                                    価の１ = KeisanGlobal.PrmSet(価の１, prmカ2名 & "=")
                                End If
                            Case "明細_数量"
                            Case "表題_単位当たり"
                                ' Title rows are split by 分類３ into the rounding method and the
                                ' significant-digit setting.
                                Select Case Row.分類３
                                    Case "小数端数処理"
                                        ' The 明細種類別小数端数処理 category is tried first; on success the
                                        ' entry holds the integer text, or 0 when the converted
                                        ' text is not numeric.
                                        If HasusyoriConvertToOldData("明細種類別小数端数処理",
                                               Row.設定値, val, _lstT400端数処理有効桁) = True Then
                                            If Integer.TryParse(val, n) = False Then
                                                n = 0
                                            End If
                                            判定Val = n.ToString
                                        Else
                                            判定Val = ""
                                            ' Fallback when the category conversion fails:
                                            ' Get端数明細種類別小数端数処理 supplies a keyword, recorded in its
                                            ' KeywordHenkanToWord form, or an empty value when
                                            ' that also fails.
                                            If Get端数明細種類別小数端数処理(判定Val, Row) = True Then
                                                判定Val = KeisanGlobal.KeywordHenkanToWord(判定Val)
                                            Else
                                                判定Val = ""
                                            End If
                                            n = 0
                                        End If
                                        ' For example 分類１ 複合単価表 with a blank 集計区分 records a
                                        ' 複合単価表表題端数処理 entry; with a 集計区分 the section sits between
                                        ' 表題 and 端数処理.
                                        If String.IsNullOrWhiteSpace(Row.集計区分) Then
                                            価の１ = KeisanGlobal.PrmSet(価の１, Row.分類１ & "表題端数処理=" & 判定Val)
                                        Else
                                            価の１ = KeisanGlobal.PrmSet(価の１, Row.分類１ & "表題" & Row.集計区分 & "端数処理=" & 判定Val)
                                        End If
                                    ' The digit count is recorded only when the matching 表題端数処理
                                    ' entry already in 価の１ parses as an integer. The 小数端数処理 row
                                    ' for the same 分類１ and 集計区分 must therefore be processed first,
                                    ' or the entry must already exist in the stored text.
                                    Case "諸雑費有効桁"
                                        Dim 判定Key As String
                                        If String.IsNullOrWhiteSpace(Row.集計区分) Then
                                            判定Key = Row.分類１ & "表題有効桁数="
                                        Else
                                            判定Key = Row.分類１ & "表題" & Row.集計区分 & "有効桁数="
                                        End If
                                        ' Nothing records an empty digit entry without looking at
                                        ' the method.
                                        If Row.設定値 Is Nothing Then
                                            価の１ = KeisanGlobal.PrmSet(価の１, 判定Key)
                                        Else
                                            Dim strHasu As String
                                            If String.IsNullOrWhiteSpace(Row.集計区分) Then
                                                strHasu = KeisanGlobal.PrmGet(価の１, Row.分類１ & "表題端数処理")
                                            Else
                                                strHasu = KeisanGlobal.PrmGet(価の１, Row.分類１ & "表題" & Row.集計区分 & "端数処理")
                                            End If
                                            ' For example a method entry of '2' and a 設定値 of ' 3 '
                                            ' record 有効桁数=3, while a keyword method or an empty
                                            ' entry records an empty digit count.
                                            If Integer.TryParse(strHasu, n) = False Then
                                                価の１ = KeisanGlobal.PrmSet(価の１, 判定Key)
                                            Else
                                                価の１ = KeisanGlobal.PrmSet(価の１, 判定Key & Row.設定値.Trim)
                                            End If
                                        End If
                                End Select
                            ' Base and rental price rows only record the 基礎単価損料単価端数処理 entry; its
                            ' name gains 明細 and the 集計区分 when a section is given.
                            Case "基礎単価・損料単価"
                                Dim strハダメ桁数 As String = ""
                                Dim strハダメ端数処理 As String = ""
                                Dim prmカ1名 As String = ""
                                Dim prmカ2名 As String = ""
                                If String.IsNullOrWhiteSpace(Row.集計区分) Then
                                    prmカ1名 = Row.分類１ & "基礎単価損料単価丸め桁"
                                    prmカ2名 = Row.分類１ & "基礎単価損料単価端数処理"
                                Else
                                    prmカ1名 = Row.分類１ & "明細" & Row.集計区分 & "基礎単価損料単価丸め桁"
                                    prmカ2名 = Row.分類１ & "明細" & Row.集計区分 & "基礎単価損料単価端数処理"
                                End If
                                '2013/07/31 ヘッダ丸め処理分（ID用とIndex用2群追加）ここまで
                                If Row.設定値 = "計算式" Then
                                    ' When 設定値 is 計算式, the method comes from Get端数丸め桁端数処理 and is
                                    ' always passed through KeywordHenkanToWord, numeric or not.
                                    ' Any other value, Nothing included, is recorded as raw text
                                    ' after '='.
                                    If Get端数丸め桁端数処理(strハダメ桁数, strハダメ端数処理, Row, h2端数処理) = True Then
                                        strハダメ端数処理 = KeisanGlobal.KeywordHenkanToWord(strハダメ端数処理)
                                        価の１ = KeisanGlobal.PrmSet(価の１, prmカ2名 & "=" & strハダメ端数処理)
                                    Else
                                        価の１ = KeisanGlobal.PrmSet(価の１, prmカ2名 & "=")
                                    End If
                                Else
                                    価の１ = KeisanGlobal.PrmSet(価の１, prmカ2名 & "=" & Row.設定値)
                                End If
                        End Select
                    ' Rate rows use names without 明細: for 分類１ A the entries are A丸め桁 and A端数処理. A
                    ' numeric value is recorded as its number, a non-numeric digit as empty, and a
                    ' non-numeric method in its KeywordHenkanToWord form. A failed lookup empties
                    ' both.
                    Case "数量率端数処理", "単価率端数処理"
                        Dim prmカ1名 As String = ""
                        Dim strハダメ桁数 As String = ""
                        Dim strハダメ端数処理 As String = ""
                        prmカ1名 = Row.分類１ & "丸め桁"
                        If Get端数丸め桁端数処理(strハダメ桁数, strハダメ端数処理, Row, h2端数処理) = True Then
                            If Integer.TryParse(strハダメ桁数, n) = True Then
                                価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=" & CType(n, String))
                            Else
                                価の１ = KeisanGlobal.PrmSet(価の１, prmカ1名 & "=")
                            End If
                            If Integer.TryParse(strハダメ端数処理, n) = True Then
                                価の１ = KeisanGlobal.PrmSet(価の１, Row.分類１ & "端数処理=" & CType(n, String))
                            Else
                                strハダメ端数処理 = KeisanGlobal.KeywordHenkanToWord(strハダメ端数処理)
                                価の１ = KeisanGlobal.PrmSet(価の１, Row.分類１ & "端数処理=" & strハダメ端数処理)
                            End If
                        Else
                            価の１ = KeisanGlobal.PrmSet(価の１, Row.分類１ & "端数処理=")
                            価の１ = KeisanGlobal.PrmSet(価の１, Row.分類１ & "丸め桁=")
                        End If
                End Select
                '2014/02/27複合単価有効桁数及び単価表明細決定後の端数処理を追加 ここまで
            Next
            '省略なしは、この中で記録
            If Me.ViewModel_自動計上設定 IsNot Nothing Then
                ' Each sub-ViewModel that exists adds its saved settings to paramCenter under a
                ' fixed section name, in this fixed order and with the same (False, True)
                ' arguments; a Nothing sub-ViewModel adds nothing.
                paramCenter = Me.Setパラメータセンタ設定Sub設定(paramCenter, "自動計上設定", Me.ViewModel_自動計上設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
            End If
            If Me.ViewModel_設計書明細自動判定設定 IsNot Nothing Then
                paramCenter = Me.Setパラメータセンタ設定Sub設定(paramCenter, "設計書明細自動判定設定", Me.ViewModel_設計書明細自動判定設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
            End If
            If Me.ViewModel_基礎単価検索機能設定 IsNot Nothing Then
                paramCenter = Me.Setパラメータセンタ設定Sub設定(paramCenter, "検索機能設定", Me.ViewModel_基礎単価検索機能設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
            End If
            If Me.ViewModel_設計書比較設定 IsNot Nothing Then
                paramCenter = Me.Setパラメータセンタ設定Sub設定(paramCenter, "設計書比較設定", Me.ViewModel_設計書比較設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
            End If
            If Me.ViewModel_直工機能設定 IsNot Nothing Then
                paramCenter = Me.Setパラメータセンタ設定Sub設定(paramCenter, "直工機能設定", Me.ViewModel_直工機能設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
            End If
            If Me.ViewModel_単価表機能設定 IsNot Nothing Then
                paramCenter = Me.Setパラメータセンタ設定Sub設定(paramCenter, "単価表機能設定", Me.ViewModel_単価表機能設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
            End If
            If Me.ViewModel_基礎単価機能設定 IsNot Nothing Then
                paramCenter = Me.Setパラメータセンタ設定Sub設定(paramCenter, "基礎単価機能設定", Me.ViewModel_基礎単価機能設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
            End If
            If Me.ViewModel_印刷等出力機能設定 IsNot Nothing Then
                paramCenter = Me.Setパラメータセンタ設定Sub設定(paramCenter, "印刷等出力機能設定", Me.ViewModel_印刷等出力機能設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
            End If
            If Me.ViewModel_基本入力設定 IsNot Nothing Then
                paramCenter = Me.Setパラメータセンタ設定Sub設定(paramCenter, "基本入力設定", Me.ViewModel_基本入力設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
            End If
            If Me.ViewModel_自動読込設定 IsNot Nothing Then
                paramCenter = Me.Setパラメータセンタ設定Sub設定(paramCenter, "自動読込設定", Me.ViewModel_自動読込設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
            End If
            If Me.ViewModel_テーブルパラメータ IsNot Nothing Then
                paramCenter = Me.Setパラメータセンタ設定Sub設定(paramCenter, "テーブルパラメータ", Me.ViewModel_テーブルパラメータ.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
            End If
            ' The parameter-center entry is written only when the rebuilt text differs from the
            ' value read at the start and Checkパラメータセンタ設定比較 against _Originalパラメータセンタ設定 returns
            ' True. Otherwise, whatever entry 価の１ already held is kept.
            If paramCenter2 <> paramCenter Then
                If Me.Checkパラメータセンタ設定比較(_Originalパラメータセンタ設定, paramCenter) = True Then
                    価の１ = KeisanGlobal.PrmSet(価の１, "パラメータセンタ設定=" & paramCenter)
                End If
            End If
            ' The 集計 string is written back as built, without the separator clean-up applied to
            ' 価の１.
            RowT031.T031_M031_端数処理_集計 = 価の２
            ' A non-blank 価の１ is made to end with ';'.
            If String.IsNullOrWhiteSpace(価の１) = False Then
                If 価の１.EndsWith(";") = False Then
                    価の１ = 価の１ & ";"
                End If
            End If
            ' Doubled separators are collapsed; for example 'a=1;;b=2;' becomes 'a=1;b=2;'.
            If 価の１.Contains(";;") Then
                価の１ = 価の１.Replace(";;", ";")
            End If
            ' Removes the empty 積み上げ条件自動設定 entry recorded in the loop, but only where it is
            ' preceded by ';', so an occurrence at the very start of the text is kept.
            If 価の１.Contains(";積み上げ条件自動設定=;") Then
                価の１ = 価の１.Replace(";積み上げ条件自動設定=;", ";")
            End If
            ' The final text is assigned to the property and then passed to SetT031_M900_予備8.
            RowT031.T031_M900_M_予備8 = 価の１
            RowT031.SetT031_M900_予備8(価の１)
        Catch ex As Exception
            ' The message is logged with event id 1 and False is returned. T031 fields assigned in
            ' the loop before the exception keep their new values, while 予備8 and 端数処理_集計 keep
            ' their old ones unless the failure happened after their write-back.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Error, 1, Nothing, Nothing, Nothing)
            Return False
        End Try
        ' Reached only when every row and the write-back completed without an exception.
        Return True
    End Function

End Class

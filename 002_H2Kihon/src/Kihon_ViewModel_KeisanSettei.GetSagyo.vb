Imports System.Diagnostics
Imports SkClasses
Imports SkClasses.WPF.Collections
Imports H2Classes.Model

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements System.ComponentModel.INotifyPropertyChanged, IDisposable

#Region "GetKeisanStteiをFromSagyoへ"
    ''' <summary>
    ''' Builds the calculation-setting state of the view model for one 設計書No and 積算No pair from the
    ''' Sagyo data. It loads the U030 and U031 rows, takes 計算設定名称 from U030, and parses any saved
    ''' setting text in U031.M035 into a header and a list of saved 明細 rows. A loop over case
    ''' numbers 0 to 175 then handles each listed number: it reuses the saved row whose ID matches
    ''' or builds a default from a U031 column, and appends the row in ascending case order. The
    ''' finished 明細 collection is turned into the 端数処理 collection, and both fields are replaced
    ''' together at the end. Returns False after a message box when the U031 row is missing, or
    ''' after logging when the loop throws; otherwise True.
    ''' </summary>
    Public Function GetKeisanSettei_Sagyo(ByVal L000_SekkeiNo As Integer, ByVal L001_SekisanNo As Integer) As Boolean
        ' Every fill and row lookup in this method goes through this one data manager, built on
        ' the Global_Variable.CS_Sagyo setting. They all write into and read from the single
        ' ds_Sagyo dataset created a few lines below, so U030 and U031 come from the same
        ' in-memory copy.
        Dim dm_Sagyo = New H2Classes.Model.DataManager_Sagyo(Global_Variable.CS_Sagyo)
        ' Stays Nothing until GetRow_U031_L000_L001 succeeds. Every default built inside the loop
        ' reads a column of this row, which is why the method stops before the loop when that
        ' lookup fails.
        Dim dr_U031 As H2Classes.Model.DataSet_Sagyo.U031Row = Nothing
        ' Read only inside the branch where GetRow_U030_L000 returned True, so a design number
        ' without a U030 row never touches it.
        Dim dr_U030 As H2Classes.Model.DataSet_Sagyo.U030Row = Nothing
        ' A new dataset on each call, so rows loaded by an earlier call for another design number
        ' cannot be matched by the lookups below.
        Dim ds_Sagyo = New H2Classes.Model.DataSet_Sagyo
        Dim 金額端数処理桁items = New 金額端数処理桁数Items
        ' The field is created on first use and then kept, so repeated loads reuse the same
        ' instance. The 明細_金額 cases call its Get丸め桁String, so it has to exist before the loop
        ' starts.
        If _明細金額端数処理桁Items Is Nothing Then
            _明細金額端数処理桁Items = New 明細金額端数処理桁数Items
        End If
        ' Nullable digit value shared by the 明細_金額 cases (20, 23, 30, 40, 50, 120 and 123). A null
        ' U031 digit column leaves it Nothing, and Get丸め桁String then receives Nothing.
        Dim y0 As Integer?
        ' Converted 端数処理方法 text shared across the 明細_金額 cases. An empty string means no method is
        ' set, and the composition step then forces 設定値 to an empty string whatever the digit
        ' value is.
        Dim strHasunashi As String = Nothing
        ' Each row built in the loop opens its own nested With q, which takes over the leading
        ' dot. Inside the loop a dot therefore refers to the row being built, and this field is
        ' written out in full wherever it is used.
        With _明細金額端数処理桁Items
            ' Both tables are filled by design number alone. For U031 this loads every estimate
            ' row of the design, and GetRow_U031_L000_L001 then picks the one whose estimate
            ' number equals L001_SekisanNo.
            dm_Sagyo.U030_FillBy_L000(ds_Sagyo, L000_SekkeiNo)
            dm_Sagyo.U031_FillBy_L000(ds_Sagyo, L000_SekkeiNo)
            ' No default can be built without the U031 row, so the method shows both numbers in a
            ' message box and returns False. At this point only _明細金額端数処理桁Items may have changed;
            ' the header, the collections and 計算設定名称 keep their previous contents.
            If Not dm_Sagyo.GetRow_U031_L000_L001(ds_Sagyo, dr_U031, L000_SekkeiNo, L001_SekisanNo) Then
                System.Windows.MessageBox.Show(
                    "基本情報計算パラメータの取得に失敗しました。⇒設計書No" & L000_SekkeiNo & " 積算No：" & L001_SekisanNo)
                Return False
            End If
            ' The U030 lookup uses only the design number. When no row exists the branch is
            ' skipped and 計算設定名称 keeps the value it already had.
            If dm_Sagyo.GetRow_U030_L000(ds_Sagyo, dr_U030, L000_SekkeiNo) Then
                ' A null A008 name is replaced by fixed placeholder text instead of an empty
                ' value, so the name has text whenever a U030 row exists.
                If dr_U030.IsA008_初期値名称Null Then
                    計算設定名称 = "ここに計算設定名称を表示する。"
                Else
                    計算設定名称 = dr_U030.A008_初期値名称
                End If

            End If
            ' Selection list passed to the four-argument HasusyoriConvertFromOldDataToString calls
            ' in the 表題_単位当り金額 cases. The 明細_金額 cases use the three-argument form and do not pass
            ' it.
            Dim x10_選択ItemsResult As List(Of H2Classes.Model.Row_T400) = Get_端数処理選択リストFromT400()
            ' Only a placeholder. After the loop it is replaced by the collection derived from
            ' c20, so the instance created here is never stored in a field.
            Dim c10_端数処理CollectionFromHasuSyoriCollection = New ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_HasuSyori)
            ' Ordered output of the loop. Each handled case number appends its row, or rows, here,
            ' so the final order follows ascending case numbers and not the order of rows in the
            ' saved M035 text.
            Dim c20_端数処理CollectionFromMeisaiCollection = New ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)
            Dim Item0 = New 端数処理to端数処理Parameter変換Items
            'M035を分解して計算設定明細項目を中に充てる
            Dim M0145_下位情報And代価表明細計算設定String = ""
            ' Source for every Get計算設定明細 lookup in the loop. After the If below it is never
            ' Nothing: it is either the parsed list or an empty list when nothing was saved or the
            ' saved text could not be read.
            Dim ListDoKeisanMeisai As List(Of H2Classes.Model.Row_KeisanSettei_Meisai) = Nothing
            ' A null M035 means nothing was saved for this estimate. The lookup list stays empty
            ' and every case falls back to its U031 column default.
            If dr_U031.IsM035_M_予備7Null Then
                M0145_下位情報And代価表明細計算設定String = ""
                ListDoKeisanMeisai = New List(Of H2Classes.Model.Row_KeisanSettei_Meisai)
                ' A new header carries the requested design and estimate numbers, 階層ID 0 and an
                ' empty 計算設定ID, so the view model has a header even when nothing was saved.
                Dim Row_KeisanSettei_Header = New H2Classes.Model.Row_KeisanSettei_Header
                With Row_KeisanSettei_Header
                    .階層ID = 0
                    .設計書No = L000_SekkeiNo
                    .積算No = L001_SekisanNo
                    .計算設定ID = ""
                End With
                ' Assigned before the Try, so this header stays in place even if the loop later
                ' throws and the method returns False.
                _Row_KeisanSettei_Header = Row_KeisanSettei_Header
            Else
                ' The M035 text is the serialized form of the settings. It is parsed into
                ' r10_U135, and its 明細 list then takes precedence over the U031 columns for every
                ' ID it contains.
                M0145_下位情報And代価表明細計算設定String = dr_U031.M035_M_予備7
                Dim r10_U135 = New H2Classes.Model.Row_KeisanSettei_Header
                Dim Loadand = New KeisanSettei_LoadAndSave
                ' Keisansetei_Read_Main signals success through its Boolean result while it fills
                ' r10_U135. Only on success does its Row_KeisanSettei_Meisai1 list become the
                ' lookup source.
                If Loadand.Keisansetei_Read_Main(M0145_下位情報And代価表明細計算設定String, r10_U135) Then
                    ListDoKeisanMeisai = r10_U135.Row_KeisanSettei_Meisai1
                Else
                    ' A failed parse falls back to an empty list, so every case uses its U031
                    ' default. r10_U135 is still used as the header, carrying whatever the parse
                    ' left in it apart from the two numbers corrected below.
                    ListDoKeisanMeisai = New List(Of H2Classes.Model.Row_KeisanSettei_Meisai)
                End If
                ' Stored numbers that differ from the request are overwritten, so the header names
                ' the requested pair. For example, a saved 設計書No of 5 loaded for request 7 becomes
                ' 7. 積算No is handled the same way just below.
                If r10_U135.設計書No <> L000_SekkeiNo Then
                    r10_U135.設計書No = L000_SekkeiNo
                End If
                If r10_U135.積算No <> L001_SekisanNo Then
                    r10_U135.積算No = L001_SekisanNo
                End If
                ' Like the empty-settings branch, the header is replaced before the Try. A later
                ' exception in the loop does not undo this assignment.
                _Row_KeisanSettei_Header = r10_U135
            End If
            ' Only the loop and the final assignments are protected. Exceptions from the fills,
            ' the row lookups or the M035 parse above are not caught here and reach the caller.
            Try


                ' Walks every number from 0 to 175 and lets Select Case pick the handled ones. The
                ' gaps (0 to 14, 17 to 19 and so on) do nothing. A setting added under an unused
                ' number lands in c20 at the position its number implies. After a full pass c20
                ' holds 87 rows: one for each handled case, except 169 and 175, which add four
                ' each.
                For i As Integer = 0 To 175
                    ' Every case follows the same contract: look up the saved row by its ID, build
                    ' a default from U031 only when the lookup returns Nothing, and then append
                    ' the row to c20 in either case.
                    Select Case i
                        Case 15
                            ' Saved rows win. When ListDoKeisanMeisai already holds 率掛処理_Percent,
                            ' its stored 設定値 is used as it is and S010 is not read.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "率掛処理_Percent")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "率掛け処理-一律指定"
                                    .名称_ID = "率掛処理_Percent"
                                    .設定区分 = "率掛け処理"
                                    .集計区分 = "一律"
                                    ' A null S010 becomes 0, so a default-built 一律 row has a
                                    ' numeric rate.
                                    If dr_U031.IsS010_率掛処理_PercentNull Then
                                        .設定値 = 0
                                    Else
                                        .設定値 = dr_U031.S010_率掛処理_Percent
                                    End If
                                End With
                            End If
                            ' The Add sits after the If, so reused and newly built rows are
                            ' appended alike and case 15 contributes exactly one row, the first in
                            ' c20.
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 16
                            ' The 指定方法 row of 率掛け処理 uses the same lookup-or-default pattern, and
                            ' its default comes from I052. It becomes the second row in c20.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "率掛け_種類")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "率掛け処理-種類"
                                    .名称_ID = "率掛け_種類"
                                    .設定区分 = "率掛け処理"
                                    .集計区分 = "指定方法"
                                    ' A null I052 gives 0, the same fallback as the 一律 rate above.
                                    If dr_U031.IsI052_率掛処理区分Null Then
                                        .設定値 = 0
                                    Else
                                        .設定値 = dr_U031.I052_率掛処理区分
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 20
                            ' y0 is cleared when the case starts, even when a saved row is found,
                            ' so a digit value left by an earlier iteration cannot reach this
                            ' case's composition.
                            y0 = Nothing
                            ' The lookup key and the 名称_ID of the default are identical here, so a
                            ' row saved by an earlier session under this ID is found on the next
                            ' load.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "直工_内訳表_含右大_N階層_明細_金額_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "直工_内訳表_含右大_N階層_明細_金額_端数処理"
                                    .名称_ID = "直工_内訳表_含右大_N階層_明細_金額_端数処理"
                                    .分類１ = "内訳表"
                                    .分類２ = "直工　内訳表≦N階層"
                                    .区分 = ""
                                    .設定区分 = "端数処理_明細_金額"
                                    .集計区分 = ""
                                    ' I010 supplies the digit part. When it is null, y0 stays
                                    ' Nothing and only the method text decides whether 設定値 ends up
                                    ' empty.
                                    If dr_U031.IsI010_明細_直工_内訳表_含右大_N階層_丸め桁Null Then
                                        y0 = Nothing
                                    Else
                                        y0 = dr_U031.I010_明細_直工_内訳表_含右大_N階層_丸め桁
                                    End If
                                    ' I011 supplies the method part. It is converted to text with
                                    ' the 端数処理方法 kind, and a null column is handled exactly like a
                                    ' failed conversion.
                                    If dr_U031.IsI011_明細_直工_内訳表_含右大_階層_端数処理Null Then
                                        strHasunashi = ""
                                    Else
                                        ' When HasusyoriConvertFromOldDataToString returns False,
                                        ' strHasunashi is reset to an empty string, so no partial
                                        ' text from the call is used.
                                        If HasusyoriConvertFromOldDataToString("端数処理方法", dr_U031.I011_明細_直工_内訳表_含右大_階層_端数処理.ToString, strHasunashi) = False Then
                                            strHasunashi = ""
                                        End If
                                    End If
                                    ' Composition rule: 設定値 is Get丸め桁String(y0) directly followed
                                    ' by the method text, with no separator. If the method text is
                                    ' empty the whole value is empty even when I010 holds a digit;
                                    ' for example, I010 set with I011 null gives an empty 設定値.
                                    If strHasunashi = "" Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = _明細金額端数処理桁Items.Get丸め桁String(y0) & strHasunashi
                                    End If
                                End With
                            End If
                            ' Appended after the If. The case 20 row is therefore the third row of
                            ' c20, right after the two 率掛け処理 rows.
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 22
                            ' Case 22 holds the 直工 layer count, stored under 設定区分 直工_N階層 next to
                            ' the ≦N and ＞N 直工 rows of cases 20 and 23.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "直工_内訳表_階層数")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "直工_内訳表_階層数"
                                    .名称_ID = "直工_内訳表_階層数"
                                    .分類１ = "内訳表"
                                    .分類２ = "直工　内訳表≦N階層"
                                    .区分 = ""
                                    .設定区分 = "直工_N階層"
                                    .集計区分 = ""
                                    ' A null L010 gives 0 here. The 共通仮設費 count in case 122
                                    ' instead falls back to Short.MaxValue.
                                    If dr_U031.IsL010_明細_直工_内訳表_含右大_N階層_階層数Null Then
                                        .設定値 = 0
                                    Else
                                        .設定値 = dr_U031.L010_明細_直工_内訳表_含右大_N階層_階層数
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 23
                            ' Case 23 is the ＞N counterpart of case 20 and repeats its
                            ' composition: I015 gives the digit, I016 gives the method, and an
                            ' empty method text empties the whole value.
                            y0 = Nothing
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "直工_内訳表_左大_N階層_明細_金額_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "直工_内訳表_左大_N階層_明細_金額_端数処理"
                                    .名称_ID = "直工_内訳表_左大_N階層_明細_金額_端数処理"
                                    .分類１ = "内訳表"
                                    .分類２ = "直工　内訳表＞N階層"
                                    .区分 = ""
                                    .設定区分 = "端数処理_明細_金額"
                                    .集計区分 = ""
                                    If dr_U031.IsI015_明細_直工_内訳表_左大_N階層_丸め桁Null Then
                                        y0 = Nothing
                                    Else
                                        y0 = dr_U031.I015_明細_直工_内訳表_左大_N階層_丸め桁
                                    End If
                                    If dr_U031.IsI016_明細_直工_内訳表_左大_N階層_端数処理Null Then
                                        strHasunashi = ""
                                    Else
                                        ' A failed conversion of I016 ends in the same empty
                                        ' method text as a null I016.
                                        If HasusyoriConvertFromOldDataToString("端数処理方法", dr_U031.I016_明細_直工_内訳表_左大_N階層_端数処理.ToString, strHasunashi) = False Then
                                            strHasunashi = ""
                                        End If
                                    End If
                                    If strHasunashi = "" Then
                                        .設定値 = ""
                                    Else
                                        ' Same digit-then-method concatenation as case 20, here
                                        ' using the ＞N columns.
                                        .設定値 = _明細金額端数処理桁Items.Get丸め桁String(y0) & strHasunashi
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 25
                            ' Case 25 opens the 表題_単位当り金額 group. These cases convert the stored
                            ' value with the 端数処理 kind and the T400 selection list and write the
                            ' result straight into 設定値, with no separate digit part.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "直工_内訳表_含右大_N階層_表題_単位当り金額_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "直工_内訳表_含右大_N階層_表題_単位当り金額_端数処理"
                                    .名称_ID = "直工_内訳表_含右大_N階層_表題_単位当り金額_端数処理"
                                    .分類１ = "内訳表"
                                    .分類２ = "直工　内訳表≦N階層"
                                    .区分 = ""
                                    .設定区分 = "端数処理_表題_単位当り金額"
                                    .集計区分 = ""
                                    ' A null I061 gives an empty setting; no conversion is
                                    ' attempted.
                                    If dr_U031.IsI061_表題_直工_内訳表_含右大_N階層_端数処理Null Then
                                        .設定値 = ""
                                    Else
                                        ' The third argument is the output, as with strHasunashi
                                        ' in the 明細 cases. Because 設定値 is a property passed by
                                        ' reference, Visual Basic copies the result back into it
                                        ' after the call, and on False it is then overwritten with
                                        ' an empty string.
                                        If HasusyoriConvertFromOldDataToString(
                                            "端数処理", dr_U031.I061_表題_直工_内訳表_含右大_N階層_端数処理.ToString, .設定値, x10_選択ItemsResult) = False Then
                                            .設定値 = ""
                                        End If
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 26
                            ' Case 26 is the ＞N 直工 表題 setting. Its default comes from I062 through
                            ' the same 端数処理 conversion as case 25.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "直工_内訳表_左大_N階層_表題_単位当り金額_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "直工_内訳表_左大_N階層_表題_単位当り金額_端数処理"
                                    .名称_ID = "直工_内訳表_左大_N階層_表題_単位当り金額_端数処理"
                                    .分類１ = "内訳表"
                                    .分類２ = "直工　内訳表＞N階層"
                                    .区分 = ""
                                    .設定区分 = "端数処理_表題_単位当り金額"
                                    .集計区分 = ""
                                    ' A null I062 leaves the 表題 setting empty instead of
                                    ' converting a missing value.
                                    If dr_U031.IsI062_表題_直工_内訳表_左大_N階層_端数処理Null Then
                                        .設定値 = ""
                                    Else
                                        If HasusyoriConvertFromOldDataToString(
                                            "端数処理", dr_U031.I062_表題_直工_内訳表_左大_N階層_端数処理.ToString, .設定値, x10_選択ItemsResult) = False Then
                                            .設定値 = ""
                                        End If
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 27
                            ' Case 27 moves from 直工 to 共通仮設費 for the ≦N 表題 setting, defaulting
                            ' from I063 with the same conversion.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "共通仮設費_内訳表_含右大_N階層_表題_単位当り金額_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "共通仮設費_内訳表_含右大_N階層_表題_単位当り金額_端数処理"
                                    .名称_ID = "共通仮設費_内訳表_含右大_N階層_表題_単位当り金額_端数処理"
                                    .分類１ = "内訳表"
                                    .分類２ = "共通仮設費　内訳表≦N階層"
                                    .区分 = ""
                                    .設定区分 = "端数処理_表題_単位当り金額"
                                    .集計区分 = ""
                                    If dr_U031.IsI063_表題_共通仮設費_含右大_N階層_端数処理Null Then
                                        .設定値 = ""
                                    Else
                                        If HasusyoriConvertFromOldDataToString(
                                            "端数処理", dr_U031.I063_表題_共通仮設費_含右大_N階層_端数処理.ToString, .設定値, x10_選択ItemsResult) = False Then
                                            .設定値 = ""
                                        End If
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 28
                            ' Case 28 is the ＞N 共通仮設費 表題 setting, defaulting from I064 and closing
                            ' the 内訳表 表題 group before the 特別単価表 cases.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "共通仮設費_内訳表_左大_N階層_表題_単位当り金額_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "共通仮設費_内訳表_左大_N階層_表題_単位当り金額_端数処理"
                                    .名称_ID = "共通仮設費_内訳表_左大_N階層_表題_単位当り金額_端数処理"
                                    .分類１ = "内訳表"
                                    .分類２ = "共通仮設費　内訳表＞N階層"
                                    .区分 = ""
                                    .設定区分 = "端数処理_表題_単位当り金額"
                                    .集計区分 = ""
                                    If dr_U031.IsI064_表題_共通仮設費_左大_N階層_端数処理Null Then
                                        .設定値 = ""
                                    Else
                                        If HasusyoriConvertFromOldDataToString(
                                            "端数処理", dr_U031.I064_表題_共通仮設費_左大_N階層_端数処理.ToString, .設定値, x10_選択ItemsResult) = False Then
                                            .設定値 = ""
                                        End If
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 30
                            ' y0 is cleared before the lookup, as in case 20. The lookup key
                            ' equals the 名称_ID given to the default; the 名称 carries an extra 明細
                            ' that plays no part in the lookup call.
                            y0 = Nothing
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "特別単価表_金額_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "特別単価表_明細_金額_端数処理"
                                    .名称_ID = "特別単価表_金額_端数処理"
                                    .分類１ = "特別単価表"
                                    .分類２ = "特別単価表"
                                    .区分 = ""
                                    .設定区分 = "端数処理_明細_金額"
                                    .集計区分 = ""
                                    ' I030 is the digit part and I031 the method part for 特別単価表.
                                    ' Each is handled as in case 20.
                                    If dr_U031.IsI030_明細_特別単価表_丸め桁Null Then
                                        y0 = Nothing
                                    Else
                                        y0 = dr_U031.I030_明細_特別単価表_丸め桁
                                    End If
                                    If dr_U031.IsI031_明細_特別単価表_端数処理Null Then
                                        strHasunashi = ""
                                    Else
                                        If HasusyoriConvertFromOldDataToString("端数処理方法", dr_U031.I031_明細_特別単価表_端数処理.ToString, strHasunashi) = False Then
                                            strHasunashi = ""
                                        End If
                                    End If
                                    If strHasunashi = "" Then
                                        .設定値 = ""
                                    Else
                                        ' An example of the composition: with I031 converted to a
                                        ' non-empty method text, 設定値 is the digit text from
                                        ' Get丸め桁String followed by that method text. With I031
                                        ' null, 設定値 is empty.
                                        .設定値 = _明細金額端数処理桁Items.Get丸め桁String(y0) & strHasunashi
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 32
                            ' Case 32 is the 特別単価表 表題 setting. Its default goes through the 端数処理
                            ' conversion with the T400 list, like cases 25 to 28.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "特別単価表_表題_単位当り金額_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "特別単価表_表題_単位当り金額_端数処理"
                                    .名称_ID = "特別単価表_表題_単位当り金額_端数処理"
                                    .分類１ = "特別単価表"
                                    .分類２ = "特別単価表"
                                    .区分 = ""
                                    .設定区分 = "端数処理_表題_単位当り金額"
                                    .集計区分 = ""
                                    If dr_U031.IsI032_表題_特別単価表_端数処理Null Then
                                        .設定値 = ""
                                    Else
                                        If HasusyoriConvertFromOldDataToString(
                                            "端数処理", dr_U031.I032_表題_特別単価表_端数処理.ToString, .設定値, x10_選択ItemsResult) = False Then
                                            .設定値 = ""
                                        End If
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 33 '特別単価表・諸雑費有効桁数
                            ' Case 33 copies I033 into 設定値 without any conversion. A null I033
                            ' gives an empty string, not 0.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "特別単価表_表題_単位当り金額_諸雑費有効桁")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "特別単価表_表題_単位当り金額_諸雑費有効桁"
                                    .名称_ID = "特別単価表_表題_単位当り金額_諸雑費有効桁"
                                    .分類１ = "特別単価表"
                                    .分類２ = "特別単価表"
                                    .区分 = ""
                                    .設定区分 = "端数処理_表題_単位当り金額"
                                    .集計区分 = ""
                                    If dr_U031.IsI033_表題_特別単価表_有効桁数Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.I033_表題_特別単価表_有効桁数
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 40
                            y0 = Nothing
                            ' Case 40 repeats the 明細_金額 pattern for 標準単価表, using I020 as the digit
                            ' and I021 as the method.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "標準単価表_金額_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "標準単価表_明細_金額_端数処理"
                                    .名称_ID = "標準単価表_金額_端数処理"
                                    .分類１ = "標準単価表"
                                    .分類２ = "標準単価表"
                                    .区分 = ""
                                    .設定区分 = "端数処理_明細_金額"
                                    .集計区分 = ""
                                    If dr_U031.IsI020_明細_標準単価表_丸め桁Null Then
                                        y0 = Nothing
                                    Else
                                        y0 = dr_U031.I020_明細_標準単価表_丸め桁
                                    End If
                                    If dr_U031.IsI021_明細_標準単価表_端数処理Null Then
                                        strHasunashi = ""
                                    Else
                                        ' As in the other 明細_金額 cases, a False result from the
                                        ' conversion empties strHasunashi and therefore the whole
                                        ' setting.
                                        If HasusyoriConvertFromOldDataToString("端数処理方法", dr_U031.I021_明細_標準単価表_端数処理.ToString, strHasunashi) = False Then
                                            strHasunashi = ""
                                        End If
                                    End If
                                    If strHasunashi = "" Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = _明細金額端数処理桁Items.Get丸め桁String(y0) & strHasunashi
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 42
                            ' Case 42 is the 標準単価表 表題 setting, converted from I022 with the T400
                            ' selection list.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "標準単価表_表題_単位当り金額_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "標準単価表_表題_単位当り金額_端数処理"
                                    .名称_ID = "標準単価表_表題_単位当り金額_端数処理"
                                    .分類１ = "標準単価表"
                                    .分類２ = "標準単価表"
                                    .区分 = ""
                                    .設定区分 = "端数処理_表題_単位当り金額"
                                    .集計区分 = ""
                                    If dr_U031.IsI022_表題_標準単価表_端数処理Null Then
                                        .設定値 = ""
                                    Else
                                        If HasusyoriConvertFromOldDataToString(
                                            "端数処理", dr_U031.I022_表題_標準単価表_端数処理.ToString, .設定値, x10_選択ItemsResult) = False Then
                                            .設定値 = ""
                                        End If
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)

                        Case 43 '標準単価表・諸雑費有効桁数
                            ' Case 43 copies I023 unchanged, the same way case 33 copies I033.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "標準単価表_表題_単位当り金額_諸雑費有効桁")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "標準単価表_表題_単位当り金額_諸雑費有効桁"
                                    .名称_ID = "標準単価表_表題_単位当り金額_諸雑費有効桁"
                                    .分類１ = "標準単価表"
                                    .分類２ = "標準単価表"
                                    .区分 = ""
                                    .設定区分 = "端数処理_表題_単位当り金額"
                                    .集計区分 = ""
                                    If dr_U031.IsI023_表題_標準単価表_有効桁数Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.I023_表題_標準単価表_有効桁数
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 50 '機械運転丸め桁
                            y0 = Nothing
                            ' Case 50 repeats the 明細_金額 pattern for 機械運転, using I040 as the digit
                            ' and I041 as the method. y0 is cleared before the lookup.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "機械運転_金額_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "機械運転_明細_金額_端数処理"
                                    .名称_ID = "機械運転_金額_端数処理"
                                    .分類１ = "機械運転"
                                    .分類２ = "機械運転"
                                    .区分 = ""
                                    .設定区分 = "端数処理_明細_金額"
                                    .集計区分 = ""
                                    If dr_U031.IsI040_明細_機械運転_丸め桁Null Then
                                        y0 = Nothing
                                    Else
                                        y0 = dr_U031.I040_明細_機械運転_丸め桁
                                    End If
                                    If dr_U031.IsI041_明細_機械運転_端数処理Null Then
                                        strHasunashi = ""
                                    Else
                                        If HasusyoriConvertFromOldDataToString("端数処理方法", dr_U031.I041_明細_機械運転_端数処理.ToString, strHasunashi) = False Then
                                            strHasunashi = ""
                                        End If
                                    End If
                                    If strHasunashi = "" Then
                                        .設定値 = ""
                                    Else
                                        ' Same concatenation rule: the digit text comes first and
                                        ' the method text is appended directly after it.
                                        .設定値 = _明細金額端数処理桁Items.Get丸め桁String(y0) & strHasunashi
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 52
                            ' Case 52 is the 機械運転 表題 setting, converted from I042 with the T400
                            ' selection list.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "機械運転_表題_単位当り金額_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "機械運転_表題_単位当り金額_端数処理"
                                    .名称_ID = "機械運転_表題_単位当り金額_端数処理"
                                    .分類１ = "機械運転"
                                    .分類２ = "機械運転"
                                    .区分 = ""
                                    .設定区分 = "端数処理_表題_単位当り金額"
                                    .集計区分 = ""
                                    If dr_U031.IsI042_表題_機械運転_端数処理Null Then
                                        .設定値 = ""
                                    Else
                                        If HasusyoriConvertFromOldDataToString(
                                            "端数処理", dr_U031.I042_表題_機械運転_端数処理.ToString, .設定値, x10_選択ItemsResult) = False Then
                                            .設定値 = ""
                                        End If
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 53 '機械運転・諸雑費有効桁数
                            ' Case 53 copies I043 unchanged, matching cases 33 and 43.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "機械運転_表題_単位当り金額_諸雑費有効桁")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "機械運転_表題_単位当り金額_諸雑費有効桁"
                                    .名称_ID = "機械運転_表題_単位当り金額_諸雑費有効桁"
                                    .分類１ = "機械運転"
                                    .分類２ = "機械運転"
                                    .区分 = ""
                                    .設定区分 = "端数処理_表題_単位当り金額"
                                    .集計区分 = ""
                                    If dr_U031.IsI043_表題_機械運転_有効桁数Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.I043_表題_機械運転_有効桁数
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 60 '賃料地域補正

                            ' Case 60 starts the 基礎単価 correction rows. The default copies M010 as
                            ' it is, and a null column gives an empty string. Unlike cases 61 to
                            ' 64, this row also sets 分類２.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "基礎単価_賃料地域補正")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "賃料地域補正"
                                    .名称_ID = "基礎単価_賃料地域補正"
                                    .分類１ = "基礎単価"
                                    .分類２ = "賃料地域補正"
                                    .区分 = "DE"
                                    .設定区分 = "単価補正"
                                    .集計区分 = ""
                                    If dr_U031.IsM010_基礎単価_賃料地域補正Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.M010_基礎単価_賃料地域補正
                                    End If

                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 61
                            ' The default for case 61 copies M011. Its 設定区分 is 労務補正, unlike cases
                            ' 60 and 62 to 64, which use 単価補正.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "基礎単価_亜熱帯補正")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "亜熱帯補正"
                                    .名称_ID = "基礎単価_亜熱帯補正"
                                    .分類１ = "基礎単価"
                                    .区分 = "DE"
                                    .設定区分 = "労務補正"
                                    .集計区分 = ""
                                    If dr_U031.IsM011_基礎単価_亜熱帯補正Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.M011_基礎単価_亜熱帯補正
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 62
                            ' The default for case 62 copies M012, and a null column gives an
                            ' empty string.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "基礎単価_冬期補正")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "冬期補正"
                                    .名称_ID = "基礎単価_冬期補正"
                                    .分類１ = "基礎単価"
                                    .区分 = "DE"
                                    .設定区分 = "単価補正"
                                    .集計区分 = ""
                                    If dr_U031.IsM012_基礎単価_冬期補正Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.M012_基礎単価_冬期補正
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 63
                            ' The default for case 63 copies M013 with the same null handling.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "基礎単価_通勤補正")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "通勤補正"
                                    .名称_ID = "基礎単価_通勤補正"
                                    .分類１ = "基礎単価"
                                    .区分 = "DE"
                                    .設定区分 = "単価補正"
                                    .集計区分 = ""
                                    If dr_U031.IsM013_基礎単価_通勤補正Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.M013_基礎単価_通勤補正
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 64
                            ' The default for case 64 copies M014 and closes the 基礎単価 correction
                            ' group before the 損料単価 rows.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "基礎単価_機械賃貸長期割引")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "機械賃貸長期割引"
                                    .名称_ID = "基礎単価_機械賃貸長期割引"
                                    .分類１ = "基礎単価"
                                    .区分 = "DE"
                                    .設定区分 = "単価補正"
                                    .集計区分 = ""
                                    If dr_U031.IsM014_基礎単価_機械賃貸長期割引Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.M014_基礎単価_機械賃貸長期割引
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 70 '風浪海域補正
                            ' Case 70 starts the 損料単価 corrections, copying M020 with an empty
                            ' string for null.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "損料単価_風浪海域補正")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "風浪海域補正"
                                    .名称_ID = "損料単価_風浪海域補正"
                                    .分類１ = "損料単価"
                                    .区分 = "DE"
                                    .設定区分 = "単価補正"
                                    .集計区分 = ""
                                    If dr_U031.IsM020_損料単価_風浪海域補正Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.M020_損料単価_風浪海域補正
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 71
                            ' The lookup key for case 71 is 損料単価_豪雪地域補正, while its default is
                            ' taken from the M021 column.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "損料単価_豪雪地域補正")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "豪雪地域補正"
                                    .名称_ID = "損料単価_豪雪地域補正"
                                    .分類１ = "損料単価"
                                    .区分 = "DE"
                                    .設定区分 = "単価補正"
                                    .集計区分 = ""
                                    If dr_U031.IsM021_損料単価_豪雪補正Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.M021_損料単価_豪雪補正
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 80 '時間外割増係数
                            ' Case 80 and the next two cases default to 0, not an empty string,
                            ' when their S column is null, so a default-built row holds a number.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "労務補正_時間外")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "時間外割増係数"
                                    .名称_ID = "労務補正_時間外"
                                    .分類１ = "労務補正"
                                    .分類２ = "時間外"
                                    .区分 = "DE"
                                    .設定区分 = "労務補正"
                                    .集計区分 = ""
                                    If dr_U031.IsS020_労務補正_時間外Null Then
                                        .設定値 = 0
                                    Else
                                        .設定値 = dr_U031.S020_労務補正_時間外
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 81 '深夜割増係数
                            ' Case 81 takes its default from S021 and falls back to 0 when it is
                            ' null.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "労務補正_深夜")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "深夜割増係数"
                                    .名称_ID = "労務補正_深夜"
                                    .分類１ = "労務補正"
                                    .分類２ = "深夜"
                                    .区分 = "DE"
                                    .設定区分 = "労務補正"
                                    .集計区分 = ""
                                    If dr_U031.IsS021_労務補正_深夜Null Then
                                        .設定値 = 0
                                    Else
                                        .設定値 = dr_U031.S021_労務補正_深夜
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 82 '休日割増係数
                            ' Case 82 takes its default from S022 and falls back to 0 when it is
                            ' null.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "労務補正_休日")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "休日割増係数"
                                    .名称_ID = "労務補正_休日"
                                    .分類１ = "労務補正"
                                    .分類２ = "休日"
                                    .区分 = "DE"
                                    .設定区分 = "労務補正"
                                    .集計区分 = ""
                                    If dr_U031.IsS022_労務補正_休日Null Then
                                        .設定値 = 0
                                    Else
                                        .設定値 = dr_U031.S022_労務補正_休日
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 83
                            ' Case 83 is also a 労務補正 row, but a null M033 gives an empty string
                            ' instead of the 0 used by cases 80 to 82.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "労務費一括割増")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "労務費一括割増"
                                    .名称_ID = "労務費一括割増"
                                    .分類１ = "労務費一括割増"
                                    .区分 = "DE"
                                    .設定区分 = "労務補正"
                                    .集計区分 = ""
                                    If dr_U031.IsM033_労務費一括割増Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.M033_労務費一括割増
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 84
                            ' Case 84 copies A038 text unchanged as the 労務補正端数処理 default.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "労務補正端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "労務補正端数処理"
                                    .名称_ID = "労務補正端数処理"
                                    .分類１ = "端数処理"
                                    .区分 = "DE"
                                    .設定区分 = "労務補正"
                                    .集計区分 = ""
                                    If dr_U031.IsA038_A_予備5Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A038_A_予備5
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 90 '船舶供用係数
                            ' Case 90 copies the M030 value into 設定値 under the 機械運転 分類１.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "港湾_船舶供用係数")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "船舶供用係数"
                                    .名称_ID = "港湾_船舶供用係数"
                                    .分類１ = "機械運転"
                                    .区分 = ""
                                    .設定区分 = "単価補正"
                                    .集計区分 = ""
                                    If dr_U031.IsM030_機械運転_港湾船舶供用ランクNull Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.M030_機械運転_港湾船舶供用ランク
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 100 '単価表歩掛指定
                            ' Case 100 copies I060 unchanged, with an empty string for null.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_歩掛指定")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表　歩掛指定"
                                    .名称_ID = "単価表_歩掛指定"
                                    .分類１ = "単価表歩掛"
                                    .区分 = "DE"
                                    .設定区分 = "単価表_歩掛_項目値"
                                    .集計区分 = ""
                                    If dr_U031.IsI060_単価表_歩掛_項目値Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.I060_単価表_歩掛_項目値
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 101 '県別仕様区分
                            ' Case 101 copies A016. After the row is chosen, its 設定値 is also
                            ' mirrored into the 県別仕様区分 member of the view model.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "県別仕様区分")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "県別仕様区分"
                                    .名称_ID = "県別仕様区分"
                                    .分類１ = "県別仕様区分"
                                    .区分 = "DE"
                                    .設定区分 = "県別仕様区分"
                                    .集計区分 = ""
                                    If dr_U031.IsA016_県別仕様区分_子設計書基本情報_事業名称Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A016_県別仕様区分_子設計書基本情報_事業名称
                                    End If
                                End With
                            End If
                            県別仕様区分 = q.設定値
                            ' RemoveHandler and then AddHandler keep exactly one subscription. If
                            ' the same row object reaches this case again on a later call, the old
                            ' handler is dropped first, and RemoveHandler on a handler that is not
                            ' attached does nothing, so each change to this row calls
                            ' 県別仕様区分Changed once.
                            RemoveHandler q.PropertyChanged, AddressOf 県別仕様区分Changed
                            AddHandler q.PropertyChanged, AddressOf 県別仕様区分Changed

                            ' Appended after the handler is attached. Rows from cases 102 onward
                            ' follow it in c20.
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)

                        Case 102 'スクラップ費自動設定
                            ' Case 102 produces a Boolean: a nonzero I089 gives True and a null
                            ' I089 gives False. For example, I089 = 2 gives True.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "基礎単価_スクラップ費自動設定")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "スクラップ費自動設定"
                                    .名称_ID = "基礎単価_スクラップ費自動設定"
                                    .分類１ = "基礎単価"
                                    .区分 = ""
                                    .設定区分 = "単価補正"
                                    .集計区分 = ""
                                    Dim ss = New SkClasses.Common.SkStringMath.SkStringData
                                    If dr_U031.IsI089_I_予備2Null Then
                                        .設定値 = False
                                    Else
                                        .設定値 = dr_U031.I089_I_予備2 <> 0
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 103 '諸雑費端数処理計上
                            ' Case 103 mixes types. A null I085 assigns the Boolean False, while a
                            ' present value assigns the string "True" or "False"; for example,
                            ' I085 = 0 gives "False".
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "諸雑費端数処理計上")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "諸雑費端数処理計上"
                                    .名称_ID = "諸雑費端数処理計上"
                                    .分類１ = "単価表"
                                    .分類２ = "諸雑費"
                                    .区分 = ""
                                    .設定区分 = "端数処理共通"
                                    .集計区分 = ""
                                    If dr_U031.IsI085_I_予備1Null Then
                                        .設定値 = False
                                    Else
                                        .設定値 = (dr_U031.I085_I_予備1 <> 0).ToString
                                    End If

                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 104 '支給品費設定
                            ' Case 104 reads M900 through the SkStringData instance created on the
                            ' default path.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "基礎単価_支給品費設定")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "支給品費設定"
                                    .名称_ID = "基礎単価_支給品費設定"
                                    .分類１ = "基礎単価"
                                    .区分 = ""
                                    .設定区分 = "単価補正"
                                    .集計区分 = ""
                                    Dim ss = New SkClasses.Common.SkStringMath.SkStringData
                                    If dr_U031.IsM900_M_予備8Null Then
                                        .設定値 = False
                                    Else
                                        ' The flag is True only when the text that PrmGet returns
                                        ' from M900 for the key 支給品費, trimmed, equals 支給品費. Any
                                        ' other result, including an empty one, gives False.
                                        .設定値 = ss.PrmGet(
                                            dr_U031.M900_M_予備8 _
                                            , "支給品費"
                                        ).Trim = "支給品費"
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 105 'ユニット経費端数処理
                            ' Case 105 copies A018 text unchanged, with an empty string for null.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "ユニット経費端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "ユニット経費端数処理"
                                    .名称_ID = "ユニット経費端数処理"
                                    .分類１ = "ユニット経費"
                                    .分類２ = "金額端数処理"
                                    .区分 = ""
                                    .設定区分 = "端数処理共通"
                                    .集計区分 = ""
                                    If dr_U031.IsA018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 106 '基礎単価、損料単価 明細_単価_端数処理
                            ' Case 106 copies A019 text unchanged into the default row.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "基礎単価損料単価_明細単価端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "基礎単価、損料単価 明細_単価_端数処理"
                                    .名称_ID = "基礎単価、損料単価 明細_単価_端数処理"
                                    .分類１ = "基礎単価、損料単価"
                                    .分類２ = "明細_単価_端数処理"
                                    .区分 = ""
                                    .設定区分 = "端数処理"
                                    .集計区分 = ""
                                    If dr_U031.IsA019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1
                                    End If

                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 107 '諸雑費端数処理
                            ' Case 107 turns I066 into the string "True" or "False"; a null I066
                            ' gives an empty string.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "諸雑費端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "諸雑費端数処理"
                                    .名称_ID = "諸雑費端数処理"
                                    .分類１ = "単価表"
                                    .分類２ = "諸雑費"
                                    .区分 = ""
                                    .設定区分 = "端数処理共通"
                                    .集計区分 = ""
                                    If dr_U031.IsI066_諸雑費端数処理Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = (dr_U031.I066_諸雑費端数処理 <> 0).ToString
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)

                        Case 108 'マイナス金額端数処理
                            ' Case 108 is the only case that also writes a view model field, and
                            ' it does so only while building a default.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "マイナス金額端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "マイナス金額端数処理"
                                    .名称_ID = "マイナス金額端数処理"
                                    .分類１ = "マイナス金額端数処理"
                                    .区分 = ""
                                    .設定区分 = "端数処理共通"
                                    .集計区分 = ""
                                    If dr_U031.IsI056_マイナス金額端数処理Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = (dr_U031.I056_マイナス金額端数処理 <> 0).ToString
                                        ' Only this branch writes the field; a saved row or a null
                                        ' I056 leaves the previous value. For example, I056 = 3
                                        ' gives (3 <> 0) = True, so the field becomes -1 and 設定値
                                        ' becomes "True".
                                        _マイナス金額端数処理 = CInt(dr_U031.I056_マイナス金額端数処理 <> 0) 'VisualBasicの真はー1 
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 109 '特殊製品費自動設定
                            ' In case 109 a null I067 assigns the integer 0, while a present value
                            ' assigns a Boolean; for example, I067 = 1 gives True.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "基礎単価_特殊製品費自動設定")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "特殊製品費自動設定"
                                    .名称_ID = "基礎単価_特殊製品費自動設定"
                                    .分類１ = "基礎単価"
                                    .区分 = ""
                                    .設定区分 = "単価補正"
                                    .集計区分 = ""
                                    Dim ss = New SkClasses.Common.SkStringMath.SkStringData
                                    If dr_U031.IsI067_特殊製品費自動設定_0_自動設定する_1_自動設定しないNull Then
                                        .設定値 = 0
                                    Else
                                        .設定値 = dr_U031.I067_特殊製品費自動設定_0_自動設定する_1_自動設定しない <> 0
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 110
                            ' The instance created on the declaration is replaced by the lookup
                            ' result on the next line, so the Is Nothing test below still decides
                            ' whether a default is built. Cases 111 and 114 are written the same
                            ' way.
                            Dim q As Row_KeisanSettei_Meisai = New Row_KeisanSettei_Meisai
                            q = Get計算設定明細(ListDoKeisanMeisai, "", "率掛処理_材料")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "率掛け処理-費目別指定"
                                    .名称_ID = "率掛処理_材料"
                                    .設定区分 = "率掛け処理"
                                    .集計区分 = "材料費"

                                    ' The 材料費 rate defaults to 0 when S030 is null, matching the
                                    ' 一律 rate in case 15.
                                    If dr_U031.IsS030_率掛処理_材料Null Then
                                        .設定値 = 0
                                    Else
                                        .設定値 = dr_U031.S030_率掛処理_材料
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 111
                            Dim q As Row_KeisanSettei_Meisai = New Row_KeisanSettei_Meisai
                            ' Case 111 is the 労務費 rate, defaulting from S031.
                            q = Get計算設定明細(ListDoKeisanMeisai, "", "率掛処理_労務")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "率掛け処理-費目別指定"
                                    .名称_ID = "率掛処理_労務"
                                    .設定区分 = "率掛け処理"
                                    .集計区分 = "労務費"

                                    ' A null S031 gives 0.
                                    If dr_U031.IsS031_率掛処理_労務費Null Then
                                        .設定値 = 0
                                    Else
                                        .設定値 = dr_U031.S031_率掛処理_労務費
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 112
                            ' Case 112 is the 経費 rate. Its default comes from S032, with 0 for
                            ' null.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "率掛処理_経費")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "率掛け処理-費目別指定"
                                    .名称_ID = "率掛処理_経費"
                                    .設定区分 = "率掛け処理"
                                    .集計区分 = "経費"

                                    If dr_U031.IsS032_率掛処理_経費Null Then
                                        .設定値 = 0
                                    Else
                                        .設定値 = dr_U031.S032_率掛処理_経費
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 113
                            ' Case 113 is the 損料 rate. Its default comes from S033, with 0 for
                            ' null.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "率掛処理_損料")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "率掛け処理-費目別指定"
                                    .名称_ID = "率掛処理_損料"
                                    .設定区分 = "率掛け処理"
                                    .集計区分 = "損料"

                                    If dr_U031.IsS033_率掛処理_損料Null Then
                                        .設定値 = 0
                                    Else
                                        .設定値 = dr_U031.S033_率掛処理_損料
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 114
                            Dim q As Row_KeisanSettei_Meisai = New Row_KeisanSettei_Meisai
                            ' Case 114 is the 市場単価 rate. Its default comes from S034, with 0 for
                            ' null.
                            q = Get計算設定明細(ListDoKeisanMeisai, "", "率掛処理_市場単価")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "率掛け処理-費目別指定"
                                    .名称_ID = "率掛処理_市場単価"
                                    .設定区分 = "率掛け処理"
                                    .集計区分 = "市場単価"

                                    If dr_U031.IsS034_率掛処理_市場単価Null Then
                                        .設定値 = 0
                                    Else
                                        .設定値 = dr_U031.S034_率掛処理_市場単価
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 115
                            ' Case 115 is the last 費目別 rate. Its default comes from S035, with 0
                            ' for null.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "率掛処理_実行単価")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "率掛け処理-費目別指定"
                                    .名称_ID = "率掛処理_実行単価"
                                    .設定区分 = "率掛け処理"
                                    .集計区分 = "実行単価"

                                    If dr_U031.IsS035_率掛処理_実行単価Null Then
                                        .設定値 = 0
                                    Else
                                        .設定値 = dr_U031.S035_率掛処理_実行単価
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)


                        Case 120
                            ' Case 120 does not clear y0 at the start, unlike case 20. Both
                            ' branches of the I012 test below assign y0 before the composition, so
                            ' no value from an earlier case is used.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "共通仮設費_内訳表_含右大_N階層_明細_金額_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "共通仮設費_内訳表_含右大_N階層_明細_金額_端数処理"
                                    .名称_ID = "共通仮設費_内訳表_含右大_N階層_明細_金額_端数処理"
                                    .設定区分 = "端数処理_明細_金額"
                                    .集計区分 = ""
                                    .分類１ = "内訳表"
                                    .分類２ = "共通仮設費　内訳表≦N階層"
                                    If dr_U031.IsI012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁Null Then
                                        y0 = Nothing
                                    Else
                                        y0 = dr_U031.I012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁
                                    End If
                                    If dr_U031.IsI013_明細_共通仮設費_内訳表_含右大_N階層_端数処理Null Then
                                        strHasunashi = ""
                                    Else
                                        ' I013 is converted with the 端数処理方法 kind; a failure
                                        ' empties the method text and therefore the setting.
                                        If HasusyoriConvertFromOldDataToString("端数処理方法", dr_U031.I013_明細_共通仮設費_内訳表_含右大_N階層_端数処理.ToString, strHasunashi) = False Then
                                            strHasunashi = ""
                                        End If
                                    End If
                                    If strHasunashi = "" Then
                                        .設定値 = ""
                                    Else
                                        ' Same concatenation as case 20, using the 共通仮設費 ≦N
                                        ' columns.
                                        .設定値 = _明細金額端数処理桁Items.Get丸め桁String(y0) & strHasunashi
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 122
                            ' Case 122 holds the 共通仮設費 layer count, defaulting from L011.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "共通仮設費_内訳表_階層数")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "共通仮設費_内訳表_階層数"
                                    .名称_ID = "共通仮設費_内訳表_階層数"
                                    .設定区分 = "共通仮設費_N階層"
                                    .集計区分 = ""
                                    .分類１ = "内訳表"
                                    .分類２ = "共通仮設費　内訳表≦N階層"
                                    If dr_U031.IsL011_明細_共通仮設費_内訳表_含右大_N階層_階層数Null Then
                                        ' A null L011 gives Short.MaxValue (32767), not the 0 used
                                        ' for the 直工 count in case 22.
                                        .設定値 = Short.MaxValue
                                    Else
                                        .設定値 = dr_U031.L011_明細_共通仮設費_内訳表_含右大_N階層_階層数
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 123
                            ' Case 123 is the ＞N 共通仮設費 明細 setting, using I017 as the digit and
                            ' I018 as the method. It also sets 分類３ to an empty string.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "共通仮設費_内訳表_左大_N階層_明細_金額_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "共通仮設費_内訳表_左大_N階層_明細_金額_端数処理"
                                    .名称_ID = "共通仮設費_内訳表_左大_N階層_明細_金額_端数処理"
                                    .設定区分 = "端数処理_明細_金額"
                                    .分類１ = "内訳表"
                                    .分類２ = "共通仮設費　内訳表＞N階層"
                                    .分類３ = ""
                                    .集計区分 = ""
                                    If dr_U031.IsI017_明細_共通仮設費_内訳表_左大_N階層_丸め桁Null Then
                                        y0 = Nothing
                                    Else
                                        y0 = dr_U031.I017_明細_共通仮設費_内訳表_左大_N階層_丸め桁
                                    End If
                                    If dr_U031.IsI018_明細_共通仮設費_内訳表_左大_N階層_端数処理Null Then
                                        strHasunashi = ""
                                    Else
                                        If HasusyoriConvertFromOldDataToString("端数処理方法", dr_U031.I018_明細_共通仮設費_内訳表_左大_N階層_端数処理.ToString, strHasunashi) = False Then
                                            strHasunashi = ""
                                        End If
                                    End If
                                    If strHasunashi = "" Then
                                        .設定値 = ""
                                    Else
                                        ' Same concatenation as case 20: a non-empty method text
                                        ' is appended to the digit text from Get丸め桁String.
                                        .設定値 = _明細金額端数処理桁Items.Get丸め桁String(y0) & strHasunashi
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 130
                            ' Case 130 starts the 強制 flags for 単価表 quantities. Each default is the
                            ' string "True" or "False".
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_単価表_明細_数量_端数処理強制")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_単価表_明細_数量_端数処理強制"
                                    .名称_ID = "単価表_単価表_明細_数量_端数処理強制"
                                    .分類１ = "単価表"
                                    .分類２ = "単価表"
                                    .設定区分 = "端数処理_明細_数量_強制"
                                    .集計区分 = ""
                                    ' Unlike cases 103 and 107, a null column here gives the
                                    ' string "False" through False.ToString, so a default-built 強制
                                    ' row holds either "True" or "False".
                                    If dr_U031.IsI070_単価表_明細数量端数処理強制_単価表Null Then
                                        .設定値 = False.ToString
                                    Else
                                        .設定値 = (dr_U031.I070_単価表_明細数量端数処理強制_単価表 <> 0).ToString
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 131
                            ' Case 131 applies the same flag conversion to I071 for 機械運転.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_機械運転_明細_数量_端数処理強制")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_機械運転_明細_数量_端数処理強制"
                                    .名称_ID = "単価表_機械運転_明細_数量_端数処理強制"
                                    .分類１ = "単価表"
                                    .分類２ = "機械運転"
                                    .設定区分 = "端数処理_明細_数量_強制"
                                    .集計区分 = ""
                                    If dr_U031.IsI071_単価表_明細数量端数処理強制_機械運転Null Then
                                        .設定値 = False.ToString
                                    Else
                                        .設定値 = (dr_U031.I071_単価表_明細数量端数処理強制_機械運転 <> 0).ToString
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 132
                            ' Case 132 is the first 基礎単価 flag. 分類３ names the cost type (材料費), and
                            ' the default comes from I072.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_基礎単価_材料費_明細_数量_端数処理強制")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_基礎単価_材料費_明細_数量_端数処理強制"
                                    .名称_ID = "単価表_基礎単価_材料費_明細_数量_端数処理強制"
                                    .分類１ = "単価表"
                                    .分類２ = "基礎単価"
                                    .分類３ = "材料費"
                                    .設定区分 = "端数処理_明細_数量_強制"
                                    .集計区分 = ""
                                    If dr_U031.IsI072_単価表_明細数量端数処理強制_基礎単価_材料費Null Then
                                        .設定値 = False.ToString
                                    Else
                                        .設定値 = (dr_U031.I072_単価表_明細数量端数処理強制_基礎単価_材料費 <> 0).ToString
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 133
                            ' Case 133 is the 労務費 flag, converted from I073.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_基礎単価_労務費_明細_数量_端数処理強制")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_基礎単価_労務費_明細_数量_端数処理強制"
                                    .名称_ID = "単価表_基礎単価_労務費_明細_数量_端数処理強制"
                                    .分類１ = "単価表"
                                    .分類２ = "基礎単価"
                                    .分類３ = "労務費"
                                    .設定区分 = "端数処理_明細_数量_強制"
                                    .集計区分 = ""
                                    If dr_U031.IsI073_単価表_明細数量端数処理強制_基礎単価_労務費Null Then
                                        .設定値 = False.ToString
                                    Else
                                        .設定値 = (dr_U031.I073_単価表_明細数量端数処理強制_基礎単価_労務費 <> 0).ToString
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 134
                            ' Case 134 is the 経費 flag, converted from I074.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_基礎単価_経費_明細_数量_端数処理強制")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_基礎単価_経費_明細_数量_端数処理強制"
                                    .名称_ID = "単価表_基礎単価_経費_明細_数量_端数処理強制"
                                    .分類１ = "単価表"
                                    .分類２ = "基礎単価"
                                    .分類３ = "経費"
                                    .設定区分 = "端数処理_明細_数量_強制"
                                    .集計区分 = ""
                                    If dr_U031.IsI074_単価表_明細数量端数処理強制_基礎単価_経費Null Then
                                        .設定値 = False.ToString
                                    Else
                                        .設定値 = (dr_U031.I074_単価表_明細数量端数処理強制_基礎単価_経費 <> 0).ToString
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 135
                            ' Case 135 is the 損料単価 flag under 基礎単価, converted from I075.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_基礎単価_損料単価_明細_数量_端数処理強制")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_基礎単価_損料単価_明細_数量_端数処理強制"
                                    .名称_ID = "単価表_基礎単価_損料単価_明細_数量_端数処理強制"
                                    .分類１ = "単価表"
                                    .分類２ = "基礎単価"
                                    .分類３ = "損料単価"
                                    .設定区分 = "端数処理_明細_数量_強制"
                                    .集計区分 = ""
                                    If dr_U031.IsI075_単価表_明細数量端数処理強制_基礎単価_損料単価Null Then
                                        .設定値 = False.ToString
                                    Else
                                        .設定値 = (dr_U031.I075_単価表_明細数量端数処理強制_基礎単価_損料単価 <> 0).ToString
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 136
                            ' Case 136 is the 市場単価 flag, converted from I076.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_基礎単価_市場単価_明細_数量_端数処理強制")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_基礎単価_市場単価_明細_数量_端数処理強制"
                                    .名称_ID = "単価表_基礎単価_市場単価_明細_数量_端数処理強制"
                                    .分類１ = "単価表"
                                    .分類２ = "基礎単価"
                                    .分類３ = "市場単価"
                                    .設定区分 = "端数処理_明細_数量_強制"
                                    .集計区分 = ""
                                    If dr_U031.IsI076_単価表_明細数量端数処理強制_基礎単価_市場単価Null Then
                                        .設定値 = False.ToString
                                    Else
                                        .設定値 = (dr_U031.I076_単価表_明細数量端数処理強制_基礎単価_市場単価 <> 0).ToString
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 137
                            ' Case 137 is the 実行単価 flag, converted from I077.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_基礎単価_実行単価_明細_数量_端数処理強制")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_基礎単価_実行単価_明細_数量_端数処理強制"
                                    .名称_ID = "単価表_基礎単価_実行単価_明細_数量_端数処理強制"
                                    .分類１ = "単価表"
                                    .分類２ = "基礎単価"
                                    .分類３ = "実行単価"
                                    .設定区分 = "端数処理_明細_数量_強制"
                                    .集計区分 = ""
                                    If dr_U031.IsI077_単価表_明細数量端数処理強制_基礎単価_実行単価Null Then
                                        .設定値 = False.ToString
                                    Else
                                        .設定値 = (dr_U031.I077_単価表_明細数量端数処理強制_基礎単価_実行単価 <> 0).ToString
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 138
                            ' Case 138 is the standalone 損料単価 flag, with no 分類３, converted from
                            ' I078.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_損料単価_明細_数量_端数処理強制")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_損料単価_明細_数量_端数処理強制"
                                    .名称_ID = "単価表_損料単価_明細_数量_端数処理強制"
                                    .分類１ = "単価表"
                                    .分類２ = "損料単価"
                                    .設定区分 = "端数処理_明細_数量_強制"
                                    .集計区分 = ""
                                    If dr_U031.IsI078_単価表_明細数量端数処理強制_損料単価Null Then
                                        .設定値 = False.ToString
                                    Else
                                        .設定値 = (dr_U031.I078_単価表_明細数量端数処理強制_損料単価 <> 0).ToString
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)


                        Case 140
                            ' Cases 140 to 148 mirror 130 to 138 for the non-forced quantity
                            ' settings. Their defaults copy A020 to A028 text unchanged instead of
                            ' converting to a flag.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_単価表_明細_数量_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_単価表_明細_数量_端数処理"
                                    .名称_ID = "単価表_単価表_明細_数量_端数処理"
                                    .分類１ = "単価表"
                                    .分類２ = "単価表"
                                    .設定区分 = "端数処理_明細_数量"
                                    .集計区分 = ""
                                    If dr_U031.IsA020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 141
                            ' Case 141 copies A021 for 機械運転.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_機械運転_明細_数量_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_機械運転_明細_数量_端数処理"
                                    .名称_ID = "単価表_機械運転_明細_数量_端数処理"
                                    .分類１ = "単価表"
                                    .分類２ = "機械運転"
                                    .設定区分 = "端数処理_明細_数量"
                                    .集計区分 = ""
                                    If dr_U031.IsA021_単価表_明細数量端数処理2_機械運転Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A021_単価表_明細数量端数処理2_機械運転
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 142
                            ' Case 142 copies A022 for 基礎単価 材料費.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_基礎単価_材料費_明細_数量_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_基礎単価_材料費_明細_数量_端数処理"
                                    .名称_ID = "単価表_基礎単価_材料費_明細_数量_端数処理"
                                    .分類１ = "単価表"
                                    .分類２ = "基礎単価"
                                    .分類３ = "材料費"
                                    .設定区分 = "端数処理_明細_数量"
                                    .集計区分 = ""
                                    If dr_U031.IsA022_単価表_明細数量端数処理3_基礎単価_材料費Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A022_単価表_明細数量端数処理3_基礎単価_材料費
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 143
                            ' Case 143 copies A023 for 基礎単価 労務費.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_基礎単価_労務費_明細_数量_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_基礎単価_労務費_明細_数量_端数処理"
                                    .名称_ID = "単価表_基礎単価_労務費_明細_数量_端数処理"
                                    .分類１ = "単価表"
                                    .分類２ = "基礎単価"
                                    .分類３ = "労務費"
                                    .設定区分 = "端数処理_明細_数量"
                                    .集計区分 = ""
                                    If dr_U031.IsA023_単価表_明細数量端数処理4_基礎単価_労務Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A023_単価表_明細数量端数処理4_基礎単価_労務
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 144
                            ' Case 144 copies A024 for 基礎単価 経費.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_基礎単価_経費_明細_数量_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_基礎単価_経費_明細_数量_端数処理"
                                    .名称_ID = "単価表_基礎単価_経費_明細_数量_端数処理"
                                    .分類１ = "単価表"
                                    .分類２ = "基礎単価"
                                    .分類３ = "経費"
                                    .設定区分 = "端数処理_明細_数量"
                                    .集計区分 = ""
                                    If dr_U031.IsA024_単価表_明細数量端数処理5_基礎単価_経費Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A024_単価表_明細数量端数処理5_基礎単価_経費
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 145
                            ' Case 145 copies A025 for 基礎単価 損料単価.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_基礎単価_損料単価_明細_数量_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_基礎単価_損料単価_明細_数量_端数処理"
                                    .名称_ID = "単価表_基礎単価_損料単価_明細_数量_端数処理"
                                    .分類１ = "単価表"
                                    .分類２ = "基礎単価"
                                    .分類３ = "損料単価"
                                    .設定区分 = "端数処理_明細_数量"
                                    .集計区分 = ""
                                    If dr_U031.IsA025_単価表_明細数量端数処理6_基礎単価_損料単価Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A025_単価表_明細数量端数処理6_基礎単価_損料単価
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 146
                            ' Case 146 copies A026 for 基礎単価 市場単価.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_基礎単価_市場単価_明細_数量_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_基礎単価_市場単価_明細_数量_端数処理"
                                    .名称_ID = "単価表_基礎単価_市場単価_明細_数量_端数処理"
                                    .分類１ = "単価表"
                                    .分類２ = "基礎単価"
                                    .分類３ = "市場単価"
                                    .設定区分 = "端数処理_明細_数量"
                                    .集計区分 = ""
                                    If dr_U031.IsA026_単価表_明細数量端数処理7_基礎単価_市場単価Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A026_単価表_明細数量端数処理7_基礎単価_市場単価
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 147
                            ' Case 147 copies A027 for 基礎単価 実行単価.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_基礎単価_実行単価_明細_数量_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_基礎単価_実行単価_明細_数量_端数処理"
                                    .名称_ID = "単価表_基礎単価_実行単価_明細_数量_端数処理"
                                    .分類１ = "単価表"
                                    .分類２ = "基礎単価"
                                    .分類３ = "実行単価"
                                    .設定区分 = "端数処理_明細_数量"
                                    .集計区分 = ""
                                    If dr_U031.IsA027_単価表_明細数量端数処理8_基礎単価_実行単価Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A027_単価表_明細数量端数処理8_基礎単価_実行単価
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 148
                            ' Case 148 copies A028 for 損料単価 and ends the 単価表 quantity group.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "単価表_損料単価_明細_数量_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "単価表_損料単価_明細_数量_端数処理"
                                    .名称_ID = "単価表_損料単価_明細_数量_端数処理"
                                    .分類１ = "単価表"
                                    .分類２ = "損料単価"
                                    .設定区分 = "端数処理_明細_数量"
                                    .集計区分 = ""
                                    If dr_U031.IsA028_単価表_明細数量端数処理9_損料単価Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A028_単価表_明細数量端数処理9_損料単価
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)

                        Case 150
                            ' Cases 150 to 154 are the 機械運転 quantity settings. Their defaults copy
                            ' A030 to A034 text unchanged, with an empty string for null.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "機械運転_損料_明細_数量_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "機械運転_損料_明細_数量_端数処理"
                                    .名称_ID = "機械運転_損料_明細_数量_端数処理"
                                    .分類１ = "機械運転"
                                    .分類２ = "損料"
                                    .設定区分 = "端数処理_明細_数量"
                                    .集計区分 = ""
                                    If dr_U031.IsA030_機械運転_明細数量端数処理1_損料Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A030_機械運転_明細数量端数処理1_損料
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 151
                            ' Case 151 copies A031 for 燃料.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "機械運転_燃料_明細_数量_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "機械運転_燃料_明細_数量_端数処理"
                                    .名称_ID = "機械運転_燃料_明細_数量_端数処理"
                                    .分類１ = "機械運転"
                                    .分類２ = "燃料"
                                    .設定区分 = "端数処理_明細_数量"
                                    .集計区分 = ""
                                    If dr_U031.IsA031_機械運転_明細数量端数処理2_燃料Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A031_機械運転_明細数量端数処理2_燃料
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 152
                            ' Case 152 copies A032 for 損耗費.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "機械運転_損耗費_明細_数量_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "機械運転_損耗費_明細_数量_端数処理"
                                    .名称_ID = "機械運転_損耗費_明細_数量_端数処理"
                                    .分類１ = "機械運転"
                                    .分類２ = "損耗費"
                                    .設定区分 = "端数処理_明細_数量"
                                    .集計区分 = ""
                                    If dr_U031.IsA032_機械運転_明細数量端数処理3_損耗費Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A032_機械運転_明細数量端数処理3_損耗費
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 153
                            ' Case 153 copies A033 for 賃料.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "機械運転_賃料_明細_数量_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "機械運転_賃料_明細_数量_端数処理"
                                    .名称_ID = "機械運転_賃料_明細_数量_端数処理"
                                    .分類１ = "機械運転"
                                    .分類２ = "賃料"
                                    .設定区分 = "端数処理_明細_数量"
                                    .集計区分 = ""
                                    If dr_U031.IsA033_機械運転_明細数量端数処理4_賃料Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A033_機械運転_明細数量端数処理4_賃料
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 154
                            ' Case 154 copies A034 for 労務費.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "機械運転_労務費_明細_数量_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "機械運転_労務費_明細_数量_端数処理"
                                    .名称_ID = "機械運転_労務費_明細_数量_端数処理"
                                    .分類１ = "機械運転"
                                    .分類２ = "労務費"
                                    .設定区分 = "端数処理_明細_数量"
                                    .集計区分 = ""
                                    If dr_U031.IsA034_機械運転_明細数量端数処理5_労務費Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A034_機械運転_明細数量端数処理5_労務費
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 160
                            ' Cases 160 to 164 are the forced counterparts of 150 to 154. Their
                            ' defaults turn I080 to I084 into "True" or "False", with "False" for
                            ' null.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "機械運転_損料_明細_数量_端数処理強制")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "機械運転_損料_明細_数量_端数処理強制"
                                    .名称_ID = "機械運転_損料_明細_数量_端数処理強制"
                                    .分類１ = "機械運転"
                                    .分類２ = "損料"
                                    .設定区分 = "端数処理_明細_数量_強制"
                                    .集計区分 = ""
                                    If dr_U031.IsI080_機械運転_明細数量端数処理強制_損料Null Then
                                        .設定値 = False.ToString
                                    Else
                                        .設定値 = (dr_U031.I080_機械運転_明細数量端数処理強制_損料 <> 0).ToString
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 161
                            ' Case 161 converts I081 for 燃料.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "機械運転_燃料_明細_数量_端数処理強制")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "機械運転_燃料_明細_数量_端数処理強制"
                                    .名称_ID = "機械運転_燃料_明細_数量_端数処理強制"
                                    .分類１ = "機械運転"
                                    .分類２ = "燃料"
                                    .設定区分 = "端数処理_明細_数量_強制"
                                    .集計区分 = ""
                                    If dr_U031.IsI081_機械運転_明細数量端数処理強制_燃料Null Then
                                        .設定値 = False.ToString
                                    Else
                                        .設定値 = (dr_U031.I081_機械運転_明細数量端数処理強制_燃料 <> 0).ToString
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 162
                            ' Case 162 converts I082 for 損耗費.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "機械運転_損耗費_明細_数量_端数処理強制")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "機械運転_損耗費_明細_数量_端数処理強制"
                                    .名称_ID = "機械運転_損耗費_明細_数量_端数処理強制"
                                    .分類１ = "機械運転"
                                    .分類２ = "損耗費"
                                    .設定区分 = "端数処理_明細_数量_強制"
                                    .集計区分 = ""
                                    If dr_U031.IsI082_機械運転_明細数量端数処理強制_損耗費Null Then
                                        .設定値 = False.ToString
                                    Else
                                        .設定値 = (dr_U031.I082_機械運転_明細数量端数処理強制_損耗費 <> 0).ToString
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 163
                            ' Case 163 converts I083 for 賃料.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "機械運転_賃料_明細_数量_端数処理強制")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "機械運転_賃料_明細_数量_端数処理強制"
                                    .名称_ID = "機械運転_賃料_明細_数量_端数処理強制"
                                    .分類１ = "機械運転"
                                    .分類２ = "賃料"
                                    .設定区分 = "端数処理_明細_数量_強制"
                                    .集計区分 = ""
                                    If dr_U031.IsI083_機械運転_明細数量端数処理強制_賃料Null Then
                                        .設定値 = False.ToString
                                    Else
                                        .設定値 = (dr_U031.I083_機械運転_明細数量端数処理強制_賃料 <> 0).ToString
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 164
                            ' Case 164 converts I084 for 労務費.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "機械運転_労務費_明細_数量_端数処理強制")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "機械運転_労務費_明細_数量_端数処理強制"
                                    .名称_ID = "機械運転_労務費_明細_数量_端数処理強制"
                                    .分類１ = "機械運転"
                                    .分類２ = "労務費"
                                    .設定区分 = "端数処理_明細_数量_強制"
                                    .集計区分 = ""
                                    If dr_U031.IsI084_機械運転_明細数量端数処理強制_労務費Null Then
                                        .設定値 = False.ToString
                                    Else
                                        .設定値 = (dr_U031.I084_機械運転_明細数量端数処理強制_労務費 <> 0).ToString
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 169 '内訳　単価　明細端数処理
                            ' Case 169 appends four rows in a fixed order: 内訳, 標準単価表, 特別単価表, 機械運転.
                            ' None has a U031 column, so a default row sets only names,
                            ' classification and 設定区分, and its 設定値 keeps whatever
                            ' Row_KeisanSettei_Meisai starts with.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "内訳_明細_単価_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "内訳_明細_単価_端数処理"
                                    .分類１ = "明細_単価_端数処理"
                                    .分類２ = "内訳"
                                    .名称_ID = "内訳_明細_単価_端数処理"
                                    .設定区分 = "端数処理_明細_単価"
                                End With
                                ' Both branches append, so this slot always contributes its 内訳 row
                                ' whether or not one was saved.
                                c20_端数処理CollectionFromMeisaiCollection.Add(q)
                            Else
                                c20_端数処理CollectionFromMeisaiCollection.Add(q)
                            End If
                            ' q is reused for the next lookup. The previous row has already been
                            ' added, so reassigning the variable does not affect c20.
                            q = Get計算設定明細(ListDoKeisanMeisai, "", "標準単価表_明細_単価_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q

                                    .名称 = "標準単価表_明細_単価_端数処理"
                                    .分類１ = "明細_単価_端数処理"
                                    .分類２ = "標準単価表"
                                    .名称_ID = "標準単価表_明細_単価_端数処理"
                                    .設定区分 = "端数処理_明細_単価"
                                End With
                                c20_端数処理CollectionFromMeisaiCollection.Add(q)
                            Else
                                c20_端数処理CollectionFromMeisaiCollection.Add(q)
                            End If
                            ' Third of the four rows: the 特別単価表 明細 単価 setting, looked up and
                            ' appended in the same way.
                            q = Get計算設定明細(ListDoKeisanMeisai, "", "特別単価表_明細_単価_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "特別単価表_明細_単価_端数処理"
                                    .分類１ = "明細_単価_端数処理"
                                    .分類２ = "特別単価表"
                                    .名称_ID = "特別単価表_明細_単価_端数処理"
                                    .設定区分 = "端数処理_明細_単価"
                                End With
                                c20_端数処理CollectionFromMeisaiCollection.Add(q)
                            Else
                                c20_端数処理CollectionFromMeisaiCollection.Add(q)
                            End If
                            ' Last of the four rows: the 機械運転 明細 単価 setting.
                            q = Get計算設定明細(ListDoKeisanMeisai, "", "機械運転_明細_単価_端数処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "機械運転_明細_単価_端数処理"
                                    .分類１ = "明細_単価_端数処理"
                                    .分類２ = "機械運転"
                                    .名称_ID = "機械運転_明細_単価_端数処理"
                                    .設定区分 = "端数処理_明細_単価"
                                End With
                                c20_端数処理CollectionFromMeisaiCollection.Add(q)
                            Else
                                c20_端数処理CollectionFromMeisaiCollection.Add(q)
                            End If
                        Case 174
                            ' Case 174 copies M031 text unchanged, with an empty string for null.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "端数処理_集計")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "ユーザー集計端数処理"
                                    .名称_ID = "端数処理_集計"
                                    .分類１ = "ユーザー集計端数処理"
                                    .分類２ = ""
                                    .設定区分 = "ユーザー集計端数処理"
                                    .集計区分 = ""
                                    If dr_U031.IsM031_端数処理_集計Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.M031_端数処理_集計
                                    End If
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                        Case 175
                            ' Case 175 appends four rows. The first two have no U031 column, so
                            ' their defaults are the string "False" from Boolean.FalseString.
                            Dim q As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "合計金額諸雑費処理")
                            If q Is Nothing Then
                                q = New Row_KeisanSettei_Meisai
                                With q
                                    .名称 = "合計金額諸雑費処理"
                                    .名称_ID = "合計金額諸雑費処理"
                                    .分類１ = "合計金額諸雑費処理"
                                    .分類２ = ""
                                    .設定区分 = "端数処理共通"
                                    .集計区分 = ""
                                    .設定値 = Boolean.FalseString
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q)
                            ' The second row of case 175 uses a separate variable, q1, so the
                            ' first row's object is left unchanged.
                            Dim q1 As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "諸雑費数量ゼロ表題金額端数処理")
                            If q1 Is Nothing Then
                                q1 = New Row_KeisanSettei_Meisai
                                With q1
                                    .名称 = "諸雑費数量ゼロ表題金額端数処理"
                                    .名称_ID = "諸雑費数量ゼロ表題金額端数処理"
                                    .分類１ = "諸雑費数量0の表題金額端数処理"
                                    .分類２ = ""
                                    .設定区分 = "端数処理共通"
                                    .集計区分 = ""
                                    .設定値 = Boolean.FalseString
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q1)
                            ' The third row has no U031 column either, and its default is an empty
                            ' string.
                            Dim q2 As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "機械運転計算式ｔ端数処理")
                            If q2 Is Nothing Then
                                q2 = New Row_KeisanSettei_Meisai
                                With q2
                                    .名称 = "機械運転計算式ｔの端数処理"
                                    .名称_ID = "機械運転計算式ｔ端数処理"
                                    .分類１ = "機械運転"
                                    .区分 = ""
                                    .設定区分 = "単価補正"
                                    .集計区分 = ""
                                    .設定値 = ""
                                End With
                            End If
                            c20_端数処理CollectionFromMeisaiCollection.Add(q2)
                            ' The fourth row's default copies A016, the same column that case 101
                            ' uses for 県別仕様区分. No change handler is attached to this row.
                            Dim q3 As Row_KeisanSettei_Meisai = Get計算設定明細(ListDoKeisanMeisai, "", "施工Ｐ区分")
                            If q3 Is Nothing Then
                                q3 = New Row_KeisanSettei_Meisai
                                With q3
                                    .名称 = "施工ﾊﾟｯｹｰｼﾞ単価表区分"
                                    .名称_ID = "施工Ｐ区分"
                                    .分類１ = "施工ﾊﾟｯｹｰｼﾞ単価表区分"
                                    .区分 = ""
                                    .設定区分 = "施工Ｐ区分"
                                    .集計区分 = ""
                                    If dr_U031.IsA016_県別仕様区分_子設計書基本情報_事業名称Null Then
                                        .設定値 = ""
                                    Else
                                        .設定値 = dr_U031.A016_県別仕様区分_子設計書基本情報_事業名称
                                    End If
                                End With
                                ' Appended in both branches, so case 175 contributes exactly four
                                ' rows.
                                c20_端数処理CollectionFromMeisaiCollection.Add(q3)
                            Else
                                c20_端数処理CollectionFromMeisaiCollection.Add(q3)
                            End If

                        ' Numbers without a case produce no row and leave c20 unchanged.
                        Case Else
                    End Select
                Next i
#Enable Warning BC42016 ' 暗黙的な型変換です。
                ' 設定値 received integers, strings and Booleans above and relied on implicit
                ' conversion for that, which is why the BC42016 warning is switched back on only
                ' here. The finished 明細 collection is now turned into the 端数処理 collection.
                c10_端数処理CollectionFromHasuSyoriCollection =
                    Get計算設定端数処理From計算設定明細(c20_端数処理CollectionFromMeisaiCollection)
                ' Both collection fields are replaced only after the loop finished, so a failure
                ' in the loop leaves the previous pair in place together.
                Me._KeisanSettei_HasusyoriCollection = c10_端数処理CollectionFromHasuSyoriCollection
                Me._KeisanSettei_MeisaiCollection = c20_端数処理CollectionFromMeisaiCollection
                ' True means both collections, the header and the derived values above were all
                ' set from this load.
                Return True
            Catch ex As Exception
                ' Only the exception message is logged as an error entry before returning False.
                ' The header, 計算設定名称 and 県別仕様区分 may already hold the new values, while the two
                ' collections keep their old ones.
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Error, 1, Nothing, Nothing, Nothing)
                Return False
            End Try

        End With

    End Function
#End Region

End Class 'Kihon_ViewModel_KeisanSettei

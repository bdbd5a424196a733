Option Explicit On
Imports H2.H2Common
Imports H2.H2Common.H2Common_File
Imports H2.H2Common.H2Common_Keisan
Imports H2.H2Common.H2Common_String
Imports SkClasses.Common
Imports SkClasses.SkSQLTraceFile
Imports SkClasses.WPF
Imports SkClasses.WPF.Collections
Imports SkClasses.WPF.Common.CommonClass
Imports SkClasses.WPF.ComponentModel
Imports SkClasses.WPF.Windows
Imports SkClasses.WPF.WindowsFORM.SkMessageBox
Imports System.Windows.Controls
Imports H2Classes.Model
Imports H2Classes.View
Imports SkClasses.Common.SkDateFormat
Imports H2Classes.ViewModel
Imports H2.H2Common.H2Common_MinuteisAndKotei

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements System.ComponentModel.INotifyPropertyChanged, IDisposable

    '計算設定項目  　Jsonでのセーブにしたため、廃止
    '262262:労務費補正計算方法追加
    Public Function GetKeisanSettei_Row_設計書(Row設計書T030 As Row_T030_設計書, Row設計書T031 As Row_T031_設計書_積算) As Object

        ' Scratch values shared by every case of the loop below. Each case that reads 丸め実数,
        ' 端数処理条件, 端数処理結果 or keytyoukoumeisaibjou丸め区分 assigns it first, so no value leaks from one
        ' case into the next. The rows themselves come from AlldataList when a saved row is found,
        ' and otherwise they are built here with fixed names and classifications.
        Dim tyoukoumeisaibjou丸め区分 As Integer?
        Dim keytyoukoumeisaibjou丸め区分 As String
        Dim 丸め実数 As Integer?
        Dim 端数処理条件 As String
        Dim 端数処理結果 As String

        Dim 金額端数処理桁 As New 金額端数処理桁数Items
        ' The digit-string helper is created once and then kept on the object. The local 明細金額端数処理桁
        ' below refers to the same instance, and every rounding conversion in this method receives
        ' it, including Get丸め桁String and the 丸め桁And端数処理 converters.
        If _明細金額端数処理桁Items Is Nothing Then
            _明細金額端数処理桁Items = New 明細金額端数処理桁数Items
        End If
        Dim 明細金額端数処理桁 = _明細金額端数処理桁Items

        ' SK reads named entries out of the packed text columns with PrmGet, mainly
        ' T031_M900_M_予備8 and T031_M031_端数処理_集計. It also turns keyword text into key form with
        ' KeywordHenkanToKey. Almost every PrmGet call below is guarded by a Nothing check on the
        ' packed column.
        Dim SK As New SkClasses.Common.SkStringMath.SkStringData
        ' Becomes True when the saved list lacks the 率掛け処理 percent row (case 15) or the タイヤ損耗費引継
        ' row (case 93). It is copied to GItoGYConvert only after the whole list has been built
        ' without an exception.
        Dim GItoGYConvertFlag As Boolean = False  ''<<ブックごとの計算式タイプ　統一変換用>>   セーブファイル名確定

        ''複合単価表_明細単価算定単位当たり
        ''複合単価表_表題_単位当たり_小数端数処理
        ''複合単価表_表題_単位当たり_諸雑費有効桁

        _計算設定DataUpdate = False
        計算設定名称 = ""

        ' In master mode the display name comes from the T030 initial-value name. The master list
        ' is not queried at all in that mode.
        If _Mode = "マスタ" Then
            計算設定名称 = Row設計書T030.T030_A008_初期値名称
        Else
            ' The calculation-setting master list is loaded only outside master mode. It is used
            ' only to resolve the display name and _計算設定マスタ for the ID stored in T031.
            Dim Slist計算設定Master = New H2.Select.Select_ViewModel_KeisanSettei()
            Dim selectedrow = Slist計算設定Master.GetMaster

            ' Both the master ID and the 標準ユーザー column must be present. If either is Nothing,
            ' 計算設定名称 stays "" and _計算設定マスタ keeps whatever value it had before.
            If Row設計書T031.T031_A042_計算設定マスター_ID IsNot Nothing AndAlso Row設計書T031.T031_A042_計算設定マスター_標準ユーザー IsNot Nothing Then
                If selectedrow IsNot Nothing Then
                    ' Takes the first master entry whose ID equals the stored ID. If no entry
                    ' matches, nothing below changes.
                    Dim mastername = (From a In selectedrow Where a.ID = Row設計書T031.T031_A042_計算設定マスター_ID).FirstOrDefault
                    If mastername IsNot Nothing Then
                        ' An ID that begins with "-" marks a user-customized copy. The name is
                        ' wrapped as "ユーザーカスタマイズ（ベース：" + master name + "）". Any other ID uses the
                        ' master name unchanged.
                        If Row設計書T031.T031_A042_計算設定マスター_ID.StartsWith("-") Then
                            計算設定名称 = "ユーザーカスタマイズ（ベース：" & mastername.Name & "）"
                        Else
                            計算設定名称 = mastername.Name
                        End If
                        ' Remembers the matched master entry. This happens only when a match
                        ' exists, for both the customized and the plain case.
                        _計算設定マスタ = mastername
                    End If
                End If
            End If
        End If

        ' The T400 rounding choices are loaded once. They are passed to every
        ' HasusyoriConvertFromOldDataToString call that uses the "端数処理" or "明細種類別小数端数処理"
        ' conversion, and to the alias lookup for unit-rate rounding.
        Dim T400_端数処理コンボMeisaiList = Get_端数処理選択リストFromT400()
        Dim KeisanSetteiHasusyoriCollection = New ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_HasuSyori)()
        ' Collects every row in the order the cases add them. At the end it becomes
        ' _KeisanSettei_MeisaiCollection, it is the source for the derived rounding collection,
        ' and it is serialized back into the header.
        Dim KeisanSetteiMeisaiCollection = New ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)()
        Dim CV = New 端数処理to端数処理Parameter変換Items

        Dim loadstring As String
        Dim AlldataList As List(Of Row_KeisanSettei_Meisai)
        Dim meisai As Row_KeisanSettei_Meisai

        ' There is no saved settings string. A fresh header is built, and AlldataList starts
        ' empty, so every case falls back to the defaults it builds itself.
        If Row設計書T031.T031_M035_M_予備7 Is Nothing Then
            loadstring = ""
            AlldataList = New List(Of Row_KeisanSettei_Meisai)
            ' The new header takes its 設計書 and 積算 numbers from T030 and its setting ID from T031.
            ' The resolved 計算設定名称 is kept in 備考.
            Dim hederkee As New Row_KeisanSettei_Header
            hederkee.階層ID = 0
            hederkee.設計書No = Row設計書T030.設計書No
            hederkee.積算No = Row設計書T030.積算ID
            hederkee.計算設定ID = Row設計書T031.T031_A042_計算設定マスター_ID
            hederkee.備考 = 計算設定名称
            _Row_KeisanSettei_Header = hederkee
            ' An empty original string records that nothing was saved for this estimate. It is
            ' replaced by the re-serialized text at the end if serialization succeeds.
            _OriginalKeisanSetteiString = ""
        Else
            ' The saved string is kept as the original before parsing. At the end it is replaced
            ' by the re-serialized form of the rebuilt header.
            loadstring = Row設計書T031.T031_M035_M_予備7
            _OriginalKeisanSetteiString = Row設計書T031.T031_M035_M_予備7
            Dim kee As New Row_KeisanSettei_Header
            Dim st = New KeisanSettei_LoadAndSave
            ' Keisansetei_Read_Main fills kee from the saved text. On success its detail rows
            ' become the lookup source. On failure the lookup list is empty, but kee is still used
            ' as the header below.
            If st.Keisansetei_Read_Main(loadstring, kee) Then
                AlldataList = kee.Row_KeisanSettei_Meisai1
            Else
                AlldataList = New List(Of Row_KeisanSettei_Meisai)
            End If

            ' The header is forced to match the current T030 row. A settings string copied from
            ' another estimate therefore ends up with this estimate's numbers.
            If kee.設計書No <> Row設計書T030.設計書No Then
                kee.設計書No = Row設計書T030.設計書No
            End If

            If kee.積算No <> Row設計書T030.積算ID Then
                kee.積算No = Row設計書T030.積算ID
            End If

            ' The setting ID is always taken from T031, whatever the saved header held.
            kee.計算設定ID = Row設計書T031.T031_A042_計算設定マスター_ID
            _Row_KeisanSettei_Header = kee

        End If

        ' Any exception while building the rows is logged and turns into a False result. The
        ' collections and the header list are assigned only after the loop and the detail-kind
        ' block have finished.
        Try

            ' Each paramcount value selects at most one Case. Values with no Case, such as 18 or
            ' 21, add nothing. The order of the rows in the collection follows the numeric order
            ' of paramcount, not the source order of the Cases. For example, cases 130–138 add
            ' their rows before cases 140–148, even though they are written after them.
            For paramcount As Integer = 0 To 178
                Select Case paramcount
                    ' Uniform rate multiplication. A row found in the saved list keeps its names.
                    ' Its value is always replaced from T031_S010, and Nothing becomes 0.
                    Case 15

                        '//S010.0_率掛け処理-一律指定

                        meisai = Get計算設定明細("", AlldataList)


                        ' A missing saved row here also marks the list for the formula-type
                        ' conversion through GItoGYConvertFlag.
                        If meisai Is Nothing Then
                            GItoGYConvertFlag = True  ''<<ブックごとの計算式タイプ　統一変換用>>
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "率掛け処理-一律指定"
                            meisai.名称_ID = "率掛処理_Percent"
                            meisai.設定区分 = "率掛け処理"
                            meisai.集計区分 = "一律"

                        End If

                        If Row設計書T031.T031_S010_率掛処理_Percent IsNot Nothing Then
                            meisai.設定値 = Row設計書T031.T031_S010_率掛処理_Percent
                        Else
                            meisai.設定値 = 0
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' The rate-multiplication mode row, with its value taken from T031_I052. The
                    ' existing comment gives 0 as per-cost-item and 1 as uniform. Nothing is
                    ' stored as 0.
                    Case 16

                        '//I052_率掛け処理-一律指定区分  　0:費目別指定　1：一律
                        meisai = Get計算設定明細("", AlldataList)


                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "率掛け処理-種類"
                            meisai.名称_ID = "率掛け_種類"
                            meisai.設定区分 = "率掛け処理"
                            meisai.集計区分 = "指定方法"

                        End If

                        ' The T031 column always overrides the saved value. Only the row's
                        ' metadata is reused from the saved list.
                        If Row設計書T031.T031_I052_率掛処理区分 IsNot Nothing Then
                            meisai.設定値 = Row設計書T031.T031_I052_率掛処理区分
                        Else
                            meisai.設定値 = 0
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Alias functions. The saved row's value is copied into _エイリアス関数Data first,
                    ' but both are then replaced from T031_M031 below.
                    Case 17
                        '//エイリアス関数

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "ｴｲﾘｱｽ関数"
                            meisai.名称_ID = "ｴｲﾘｱｽ関数"
                            meisai.分類１ = "ｴｲﾘｱｽ関数"
                            meisai.分類２ = ""
                            meisai.区分 = ""
                            meisai.設定区分 = "ｴｲﾘｱｽ関数"
                            meisai.集計区分 = ""
                        Else
                            _エイリアス関数Data = meisai.設定値
                        End If

                        ' With a non-blank M031, the alias text is extracted from it by
                        ' Getエイリアス関数Data. A blank or Nothing M031 clears both the row value and
                        ' _エイリアス関数Data.
                        If Not String.IsNullOrWhiteSpace(Row設計書T031.T031_M031_端数処理_集計) Then
                            _エイリアス関数Data = Getエイリアス関数Data(Row設計書T031.T031_M031_端数処理_集計)
                            meisai.設定値 = _エイリアス関数Data
                        Else
                            meisai.設定値 = ""
                            _エイリアス関数Data = ""
                        End If

                        ' This row object is kept on the view model so later code can reach the
                        ' alias row directly. It is also added to the collection.
                        _Row_KeisanSettei_Meisai_Alias関数 = meisai

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Amount rounding for 直工 inner-breakdown lines at or below the N-th level
                    ' (含右大).
                    Case 20

                        '局所官積算基準　総括表
                        '積算情報タブ


                        tyoukoumeisaibjou丸め区分 = Nothing

                        ' The existing comment above this case refers to the 総括表 and the 積算情報 tab.
                        ' The row lookup itself follows the same reuse-or-build pattern as the
                        ' other cases.
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "直工_内訳表_含右大_N階層_明細_金額_端数処理"
                            meisai.名称_ID = "直工_内訳表_含右大_N階層_明細_金額_端数処理"
                            meisai.分類１ = "内訳表"
                            meisai.分類２ = "直工　内訳表≦N階層"
                            meisai.区分 = ""
                            meisai.設定区分 = "端数処理_明細_金額"
                            meisai.集計区分 = ""
                        End If

                        ' The extra rounding key for this row is read from the packed M8 column
                        ' under this name. It is "" when M8 is Nothing.
                        Dim strparamname As String = "直工_内訳表_含右大_N階層_明細端数処理"
                        Dim outst As String = ""
                        Dim outst条件式 = ""

                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            keytyoukoumeisaibjou丸め区分 = ""
                        Else
                            keytyoukoumeisaibjou丸め区分 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, strparamname)
                        End If


                        ' The I010 digit count, the I011 rounding method and the M8 key are
                        ' combined into one setting string (outst) and one condition expression
                        ' (outst条件式). If the combination fails, the row falls back to "小数第１位四捨五入"
                        ' with an empty condition.
                        If Get明細金額端数処理From丸め桁And端数処理And明細端数処理(Row設計書T031.T031_I010_明細_直工_内訳表_含右大_N階層_丸め桁,
                                                                       Row設計書T031.T031_I011_明細_直工_内訳表_含右大_階層_端数処理,
                                                                       keytyoukoumeisaibjou丸め区分, outst, 明細金額端数処理桁,
                                                                       True, outst条件式) Then

                            meisai.設定値 = outst
                            meisai.条件式 = outst条件式
                        Else
                            meisai.設定値 = "小数第１位四捨五入"
                            meisai.条件式 = ""
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Level count for the 直工 breakdown. A new row sets its value inside the If
                    ' block, and the shared assignment after it sets the same value again. The
                    ' result is 0 when T031_L010 is Nothing and the column value otherwise.
                    Case 22

                        '//L010  直工_内訳表_含右大_N階層_階層数


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "直工_内訳表_階層数"
                            meisai.名称_ID = "直工_内訳表_階層数"
                            meisai.分類１ = "内訳表"
                            meisai.分類２ = "直工　内訳表≦N階層"
                            meisai.区分 = ""
                            meisai.設定区分 = "直工_N階層"
                            meisai.集計区分 = ""
                            meisai.名称_表示用 = "直工"

                            If Row設計書T031.T031_L010_明細_直工_内訳表_含右大_N階層_階層数 Is Nothing Then
                                meisai.設定値 = 0
                            Else
                                meisai.設定値 = Row設計書T031.T031_L010_明細_直工_内訳表_含右大_N階層_階層数
                            End If
                        End If

                        ' This is the assignment that counts for both saved and new rows.
                        If Row設計書T031.T031_L010_明細_直工_内訳表_含右大_N階層_階層数 Is Nothing Then
                            meisai.設定値 = 0
                        Else
                            meisai.設定値 = Row設計書T031.T031_L010_明細_直工_内訳表_含右大_N階層_階層数
                        End If


                        KeisanSetteiMeisaiCollection.Add(meisai)

                        ''''''''''''''''''''''''''''''''''''''

                    Case 23

                        tyoukoumeisaibjou丸め区分 = Nothing

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "直工_内訳表_左大_N階層_明細_金額_端数処理"
                            meisai.名称_ID = "直工_内訳表_左大_N階層_明細_金額_端数処理"
                            meisai.分類１ = "内訳表"
                            meisai.分類２ = "直工　内訳表＞N階層"
                            meisai.区分 = ""
                            meisai.設定区分 = "端数処理_明細_金額"
                            meisai.集計区分 = ""
                        End If

                        Dim strparamname As String = "直工_内訳表_左大_N階層_明細端数処理"
                        Dim outst As String = ""
                        Dim outst条件式 = ""


                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            keytyoukoumeisaibjou丸め区分 = ""
                        Else
                            keytyoukoumeisaibjou丸め区分 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, strparamname)
                        End If


                        ' This works like the 含右大 case, but with the 左大 digit and method columns.
                        ' On failure the value is "小数第１位四捨五入" and the condition is empty.
                        If Get明細金額端数処理From丸め桁And端数処理And明細端数処理(Row設計書T031.T031_I015_明細_直工_内訳表_左大_N階層_丸め桁,
                                                                           Row設計書T031.T031_I016_明細_直工_内訳表_左大_N階層_端数処理,
                                                                              keytyoukoumeisaibjou丸め区分, outst, 明細金額端数処理桁,
                                                                           True, outst条件式) Then

                            meisai.設定値 = outst
                            meisai.条件式 = outst条件式
                        Else
                            meisai.設定値 = "小数第１位四捨五入"
                            meisai.条件式 = ""
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)



                    ' Decimal rounding of the per-unit figure in 直工 headings at or below N levels.
                    ' The source is T031_I061, converted with the T400 list.
                    Case 25


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            meisai.名称 = "直工_内訳表_含右大_N階層_表題_単位当たり_小数端数処理"
                            meisai.名称_ID = "直工_内訳表_含右大_N階層_表題_単位当たり_小数端数処理"
                            meisai.分類１ = "内訳表"
                            meisai.分類２ = "直工　内訳表≦N階層"
                            meisai.区分 = ""
                            meisai.設定区分 = "端数処理_表題_単位当たり"
                            meisai.集計区分 = ""

                        End If

                        If Row設計書T031.T031_I061_表題_直工_内訳表_含右大_N階層_端数処理 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            ' HasusyoriConvertFromOldDataToString returns the converted text
                            ' through its third argument, which here is the row's value. A False
                            ' result blanks the value, so an unconvertible stored code shows as no
                            ' setting.
                            If Not HasusyoriConvertFromOldDataToString("端数処理", CType(Row設計書T031.T031_I061_表題_直工_内訳表_含右大_N階層_端数処理, String), meisai.設定値, T400_端数処理コンボMeisaiList) Then
                                meisai.設定値 = ""
                            End If
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' The 左大 counterpart of case 25, using T031_I062. For a new row the conversion
                    ' runs once inside the With block and then again below. The second run decides
                    ' the stored value.
                    Case 26


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            With meisai
                                .名称 = "直工_内訳表_左大_N階層_表題_単位当たり_小数端数処理"
                                .名称_ID = "直工_内訳表_左大_N階層_表題_単位当たり_小数端数処理"
                                .分類１ = "内訳表"
                                .分類２ = "直工　内訳表＞N階層"
                                .区分 = ""
                                .設定区分 = "端数処理_表題_単位当たり"
                                .集計区分 = ""

                                If Row設計書T031.T031_I062_表題_直工_内訳表_左大_N階層_端数処理 Is Nothing Then
                                    .設定値 = ""
                                Else

                                    '計算式変換2020
                                    If Not HasusyoriConvertFromOldDataToString("端数処理", CType(Row設計書T031.T031_I062_表題_直工_内訳表_左大_N階層_端数処理, String), meisai.設定値, T400_端数処理コンボMeisaiList) Then
                                        .設定値 = ""
                                    End If

                                End If

                            End With

                        End If

                        ' This conversion runs for both saved and new rows. A Nothing column gives
                        ' "", and a failed conversion also gives "".
                        If Row設計書T031.T031_I062_表題_直工_内訳表_左大_N階層_端数処理 Is Nothing Then
                            meisai.設定値 = ""
                        Else

                            '計算式変換2020
                            If Not HasusyoriConvertFromOldDataToString("端数処理", CType(Row設計書T031.T031_I062_表題_直工_内訳表_左大_N階層_端数処理, String), meisai.設定値, T400_端数処理コンボMeisaiList) Then
                                meisai.設定値 = ""
                            End If

                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Decimal rounding of per-unit headings for 共通仮設費 at or below N levels, from
                    ' T031_I063.
                    Case 27

                        '//I063_表題_共通仮設費_含右大_N階層_丸め桁 相当は仕様にない

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            meisai.名称 = "共通仮設費_内訳表_含右大_N階層_表題_単位当たり_小数端数処理"
                            meisai.名称_ID = "共通仮設費_内訳表_含右大_N階層_表題_単位当たり_小数端数処理"
                            meisai.分類１ = "内訳表"
                            meisai.分類２ = "共通仮設費　内訳表≦N階層"
                            meisai.区分 = ""
                            meisai.設定区分 = "端数処理_表題_単位当たり"
                            meisai.集計区分 = ""

                        End If

                        If Row設計書T031.T031_I063_表題_共通仮設費_含右大_N階層_端数処理 Is Nothing Then
                            meisai.設定値 = ""
                        Else

                            '計算式変換2020
                            If Not HasusyoriConvertFromOldDataToString("端数処理", CType(Row設計書T031.T031_I063_表題_共通仮設費_含右大_N階層_端数処理, String), meisai.設定値, T400_端数処理コンボMeisaiList) Then
                                meisai.設定値 = ""
                            End If

                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' The 左大 counterpart for 共通仮設費, from T031_I064.
                    Case 28


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            meisai.名称 = "共通仮設費_内訳表_左大_N階層_表題_単位当たり_小数端数処理"
                            meisai.名称_ID = "共通仮設費_内訳表_左大_N階層_表題_単位当たり_小数端数処理"
                            meisai.分類１ = "内訳表"
                            meisai.分類２ = "共通仮設費　内訳表＞N階層"
                            meisai.区分 = ""
                            meisai.設定区分 = "端数処理_表題_単位当たり"
                            meisai.集計区分 = ""
                        End If

                        If Row設計書T031.T031_I064_表題_共通仮設費_左大_N階層_端数処理 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            If Not HasusyoriConvertFromOldDataToString("端数処理", CType(Row設計書T031.T031_I064_表題_共通仮設費_左大_N階層_端数処理, String), meisai.設定値, T400_端数処理コンボMeisaiList) Then
                                meisai.設定値 = ""
                            End If
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Builds four rows in this order: 直工/左大, 直工/含右大, 共通仮設費/左大, 共通仮設費/含右大.
                    Case 29

                        For Each titlemei As String In {"直工", "共通仮設費"}
                            For Each kaisoumei As String In {"左大", "含右大"}

                                ' The row key uses "内訳表", but the M8 key read below uses "内訳". For
                                ' example, 直工 with 左大 gives the row
                                ' "直工_内訳表_左大_N階層_表題_単位当たり_諸雑費有効桁" and reads "直工_内訳_左大_N階層_表題_有効桁数"
                                ' from M8.
                                Dim keyname As String = String.Format("{0}_内訳表_{1}_N階層_表題_単位当たり_諸雑費有効桁", titlemei, kaisoumei)

                                ' Unlike most cases, this lookup passes the composed key name.
                                meisai = Get計算設定明細(keyname, AlldataList)

                                If meisai Is Nothing Then
                                    meisai = New Row_KeisanSettei_Meisai
                                    With meisai

                                        .名称 = keyname
                                        .名称_ID = keyname
                                        .分類１ = "内訳表"
                                        If kaisoumei = "左大" Then
                                            .分類２ = titlemei & "　内訳表＞N階層"
                                        ElseIf kaisoumei = "含右大" Then
                                            .分類２ = titlemei & "　内訳表≦N階層"
                                        End If
                                        .区分 = ""
                                        .設定区分 = "端数処理_表題_単位当たり"
                                        .集計区分 = ""

                                    End With

                                End If

                                ' The significant-digit value is the raw M8 text with no
                                ' conversion. A missing key yields whatever PrmGet returns.
                                If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                    meisai.設定値 = ""
                                Else
                                    meisai.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, String.Format("{0}_内訳_{1}_N階層_表題_有効桁数", titlemei, kaisoumei))

                                End If

                                KeisanSetteiMeisaiCollection.Add(meisai)

                            Next
                        Next


                    ' Amount rounding for 特別単価表 lines, built from a digit count (T031_I030) and a
                    ' method code (T031_I031).
                    Case 30

                        丸め実数 = Nothing

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "特別単価表_明細_金額_端数処理"
                                .名称_ID = "特別単価表_明細_金額_端数処理"
                                .分類１ = "特別単価表"
                                .分類２ = "特別単価表"
                                .区分 = ""
                                .設定区分 = "端数処理_明細_金額"
                                .集計区分 = ""
                            End With

                        End If

                        ' The stored digit count is negated before formatting. A stored 2 becomes
                        ' 丸め実数 -2, and a Nothing column becomes 0.
                        If Row設計書T031.T031_I030_明細_特別単価表_丸め桁 Is Nothing Then
                            丸め実数 = 0
                        Else
                            丸め実数 = Row設計書T031.T031_I030_明細_特別単価表_丸め桁 * -1
                        End If

                        端数処理条件 = ""
                        ' The method code goes through the "端数処理方法" conversion, which does not use
                        ' the T400 list. Failure or Nothing leaves 端数処理結果 as "".
                        If Row設計書T031.T031_I031_明細_特別単価表_端数処理 Is Nothing Then
                            端数処理結果 = ""
                        Else
                            If Not HasusyoriConvertFromOldDataToString("端数処理方法", Row設計書T031.T031_I031_明細_特別単価表_端数処理, 端数処理結果) Then
                                端数処理結果 = ""
                            Else
                                ' A leading ※ is moved out of the method text and into 端数処理条件.
                                ' TrimStart removes every leading ※, so "※※X" also becomes "X",
                                ' with 条件 "※".
                                If 端数処理結果.StartsWith("※") Then
                                    端数処理条件 = "※"
                                    端数処理結果 = 端数処理結果.TrimStart("※"c)
                                Else
                                    端数処理条件 = ""
                                End If
                            End If
                        End If

                        ' With no method text the row is blank, even if a digit count exists.
                        ' Otherwise the value is the ※ marker (or ""), then the digit string for
                        ' 丸め実数, then the method text.
                        If 端数処理結果 = "" Then
                            meisai.設定値 = ""
                        Else
                            '丸め桁+端数処理
                            meisai.設定値 = 端数処理条件 & 明細金額端数処理桁.Get丸め桁String(丸め実数) & 端数処理結果
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Decimal rounding of 特別単価表 per-unit headings, from T031_I032 via the T400
                    ' conversion.
                    Case 32


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "特別単価表_表題_単位当たり_小数端数処理"
                                .名称_ID = "特別単価表_表題_単位当たり_小数端数処理"
                                .分類１ = "特別単価表"
                                .分類２ = "特別単価表"
                                .区分 = ""
                                .設定区分 = "端数処理_表題_単位当たり"
                                .集計区分 = ""
                            End With
                        End If

                        If Row設計書T031.T031_I032_表題_特別単価表_端数処理 Is Nothing Then
                            meisai.設定値 = ""
                        Else

                            '計算式変換2020
                            If Not HasusyoriConvertFromOldDataToString("端数処理", CType(Row設計書T031.T031_I032_表題_特別単価表_端数処理, String), meisai.設定値, T400_端数処理コンボMeisaiList) Then
                                meisai.設定値 = ""
                            End If

                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' The significant-digit row for 特別単価表 headings. A saved row has its 名称 and
                    ' 設定区分 reset, so older saved names are replaced. The value is T031_I033, or ""
                    ' when that column is Nothing.
                    Case 33


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "特別単価表_表題_単位当たり_諸雑費有効桁"
                                .名称_ID = "特別単価表_表題_単位当たり_諸雑費有効桁"
                                .分類１ = "特別単価表"
                                .分類２ = "特別単価表"
                                .区分 = ""
                                .設定区分 = "端数処理_表題_単位当たり"
                                .集計区分 = ""
                            End With
                        Else
                            meisai.名称 = "特別単価表_表題_単位当たり_諸雑費有効桁"
                            meisai.設定区分 = "端数処理_表題_単位当たり"
                        End If

                        If Row設計書T031.T031_I033_表題_特別単価表_有効桁数 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_I033_表題_特別単価表_有効桁数
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Amount rounding for 標準単価表 lines. It works like case 30 but uses T031_I020
                    ' for the digits and T031_I021 for the method.
                    Case 40

                        '//''//I020_明細_標準単価表_丸め桁　 標準単価表　S011_丸め実数

                        丸め実数 = Nothing

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "標準単価表_明細_金額_端数処理"
                                .名称_ID = "標準単価表_明細_金額_端数処理"
                                .分類１ = "標準単価表"
                                .分類２ = "標準単価表"
                                .区分 = ""
                                .設定区分 = "端数処理_明細_金額"
                                .集計区分 = ""
                            End With

                        End If

                        ' Negated digit count: a stored 1 gives -1, and Nothing gives 0.
                        If Row設計書T031.T031_I020_明細_標準単価表_丸め桁 Is Nothing Then
                            丸め実数 = 0
                        Else
                            丸め実数 = Row設計書T031.T031_I020_明細_標準単価表_丸め桁 * -1
                        End If

                        端数処理条件 = ""
                        If Row設計書T031.T031_I021_明細_標準単価表_端数処理 Is Nothing Then
                            端数処理結果 = ""
                        Else
                            If Not HasusyoriConvertFromOldDataToString("端数処理方法", Row設計書T031.T031_I021_明細_標準単価表_端数処理, 端数処理結果) Then
                                端数処理結果 = ""
                            Else
                                ' The same ※ split as in case 30. The marker is kept in front of
                                ' the composed value.
                                If 端数処理結果.StartsWith("※") Then
                                    端数処理条件 = "※"
                                    端数処理結果 = 端数処理結果.TrimStart("※"c)
                                Else
                                    端数処理条件 = ""
                                End If
                            End If
                        End If

                        ' The value is empty unless a method text was produced. Otherwise it is 条件
                        ' + digit string + method.
                        If 端数処理結果 = "" Then
                            meisai.設定値 = ""
                        Else
                            '丸め桁+端数処理
                            meisai.設定値 = 端数処理条件 & 明細金額端数処理桁.Get丸め桁String(丸め実数) & 端数処理結果
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Decimal rounding of 標準単価表 per-unit headings, from T031_I022.
                    Case 42

                        '//I022_表題_標準単価表_端数処理


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "標準単価表_表題_単位当たり_小数端数処理"
                                .名称_ID = "標準単価表_表題_単位当たり_小数端数処理"
                                .分類１ = "標準単価表"
                                .分類２ = "標準単価表"
                                .区分 = ""
                                .設定区分 = "端数処理_表題_単位当たり"
                                .集計区分 = ""
                            End With

                        End If

                        If Row設計書T031.T031_I022_表題_標準単価表_端数処理 Is Nothing Then
                            meisai.設定値 = ""
                        Else

                            '計算式変換2020
                            If Not HasusyoriConvertFromOldDataToString("端数処理", CType(Row設計書T031.T031_I022_表題_標準単価表_端数処理, String), meisai.設定値, T400_端数処理コンボMeisaiList) Then
                                meisai.設定値 = ""
                            End If
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' The significant-digit row for 標準単価表 headings, from T031_I023. Nothing
                    ' becomes "".
                    Case 43

                        '//I023_表題_標準単価表_有効桁数


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "標準単価表_表題_単位当たり_諸雑費有効桁"
                                .名称_ID = "標準単価表_表題_単位当たり_諸雑費有効桁"
                                .分類１ = "標準単価表"
                                .分類２ = "標準単価表"
                                .区分 = ""
                                .設定区分 = "端数処理_表題_単位当たり"
                                .集計区分 = ""

                            End With

                        End If

                        If Row設計書T031.T031_I023_表題_標準単価表_有効桁数 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_I023_表題_標準単価表_有効桁数
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' 複合単価表 settings, read entirely from the packed M8 column. This case adds
                    ' three rows in order: the per-unit calculation flag, the heading decimal
                    ' rounding, and the heading significant digits. All three are classified under
                    ' 標準単価表.
                    Case 44

                        '//複合単価表_明細単価算定単位当たり
                        '//複合単価表_表題_単位当たり_小数端数処理
                        '//複合単価表_表題_単位当たり_

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "複合単価表_表題_単位当たり_明細単価表算定単位当たり"
                                .名称_ID = "複合単価表_表題_単位当たり_明細単価表算定単位当たり"
                                .分類１ = "標準単価表"
                                .分類２ = "標準単価表"
                                .区分 = ""
                                .設定区分 = "端数処理_表題_単位当たり"
                                .集計区分 = ""

                            End With

                        End If

                        ' Stored as the text "True" only when the M8 entry is exactly "1". A
                        ' missing column or any other value gives "False".
                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisai.設定値 = Boolean.FalseString
                        Else
                            If SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "複合単価表算定単位当たり") = "1" Then
                                meisai.設定値 = Boolean.TrueString
                            Else
                                meisai.設定値 = Boolean.FalseString
                            End If
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)



                        ' Second row of this case: the heading decimal rounding, converted from
                        ' the M8 entry "複合単価表表題端数処理" with the T400 list.
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "複合単価表_表題_単位当たり_小数端数処理"
                                .名称_ID = "複合単価表_表題_単位当たり_小数端数処理"
                                .分類１ = "標準単価表"
                                .分類２ = "標準単価表"
                                .区分 = ""
                                .設定区分 = "端数処理_表題_単位当たり"
                                .集計区分 = ""

                            End With

                        End If

                        ' A Nothing M8 column and a failed conversion both leave the value as "".
                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisai.設定値 = ""
                        Else


                            '計算式変換2020
                            If Not HasusyoriConvertFromOldDataToString("端数処理", SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "複合単価表表題端数処理"), meisai.設定値, T400_端数処理コンボMeisaiList) Then
                                meisai.設定値 = ""
                            End If

                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                        ' Third row: the heading significant digits, taken as raw text from
                        ' "複合単価表表題有効桁数".
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "複合単価表_表題_単位当たり_諸雑費有効桁"
                                .名称_ID = "複合単価表_表題_単位当たり_諸雑費有効桁"
                                .分類１ = "標準単価表"
                                .分類２ = "標準単価表"
                                .区分 = ""
                                .設定区分 = "端数処理_表題_単位当たり"
                                .集計区分 = ""

                            End With

                        End If

                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "複合単価表表題有効桁数")
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Amount rounding for 施工Ｐ lines. Unlike cases 30, 40 and 50, both the digits
                    ' and the method come from M8 entries instead of dedicated T031 columns.
                    Case 45

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "施工Ｐ_明細_金額_端数処理"
                                .名称_ID = "施工Ｐ_明細_金額_端数処理"
                                .分類１ = "施工ﾊﾟｯｹｰｼﾞ単価表"
                                .分類２ = "施工ﾊﾟｯｹｰｼﾞ単価表"
                                .区分 = ""
                                .設定区分 = "端数処理_明細_金額"
                                .集計区分 = ""
                            End With
                        End If

                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            丸め実数 = 0
                        Else


                            ' TryParse overwrites out whether it succeeds or not. A parsed "3"
                            ' gives 丸め実数 -3, and unparsable text gives 0.
                            Dim out As Integer = 丸め実数
                            If Int32.TryParse(SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "施工Ｐ明細丸め桁"), out) Then
                                丸め実数 = out * -1
                            Else
                                丸め実数 = 0
                            End If
                        End If

                        端数処理条件 = ""
                        ' The method text comes from "施工Ｐ明細端数処理" through the "端数処理方法" conversion,
                        ' and then gets the same ※ split as the other line-amount cases.
                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            端数処理結果 = ""
                        Else
                            If Not HasusyoriConvertFromOldDataToString("端数処理方法", SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "施工Ｐ明細端数処理"), 端数処理結果) Then
                                端数処理結果 = ""
                            Else
                                If 端数処理結果.StartsWith("※") Then
                                    端数処理条件 = "※"
                                    端数処理結果 = 端数処理結果.TrimStart("※"c)
                                Else
                                    端数処理条件 = ""
                                End If
                            End If
                        End If

                        ' The row is blank without a method. Otherwise it is 条件 + digit string +
                        ' method, as in cases 30 and 40.
                        If 端数処理結果 = "" Then
                            meisai.設定値 = ""
                        Else
                            '丸め桁+端数処理
                            meisai.設定値 = 端数処理条件 & 明細金額端数処理桁.Get丸め桁String(丸め実数) & 端数処理結果
                        End If


                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Decimal rounding of 施工Ｐ per-unit headings. The existing comment describes
                    ' the old numeric codes. The value is converted from the M8 entry "施工Ｐ表題端数処理"
                    ' with the T400 list.
                    Case 47
                        '//I091	施工Ｐ_表題_単位当たり_端数処理	施工Ｐ	端数処理共通/ｼｽﾃﾑ利用	0:円未満切り捨て、1,2，3 ･･･	0	
                        '//S--	施工Ｐ_表題_単位当たり_単位当たり後に端数処理を行う	施工Ｐ	端数処理共通			False	

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai

                                .名称 = "施工Ｐ_表題_単位当たり_小数端数処理"
                                .名称_ID = "施工Ｐ_表題_単位当たり_小数端数処理"
                                .分類１ = "施工ﾊﾟｯｹｰｼﾞ単価表"
                                .分類２ = "施工ﾊﾟｯｹｰｼﾞ単価表"
                                .区分 = ""
                                .設定区分 = "端数処理_表題_単位当たり"
                                .集計区分 = ""
                            End With

                        End If

                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisai.設定値 = ""
                        Else


                            '計算式変換2020
                            If Not HasusyoriConvertFromOldDataToString("端数処理", SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "施工Ｐ表題端数処理"), meisai.設定値, T400_端数処理コンボMeisaiList) Then
                                meisai.設定値 = ""
                            End If

                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' The significant-digit row for 施工Ｐ headings. A saved row has its 名称, 区分, 設定区分
                    ' and 集計区分 reset, but its 名称_ID and 分類 are kept.
                    Case 48

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "施工Ｐ_表題_単位当たり_諸雑費有効桁"
                                .名称_ID = "施工Ｐ_表題_単位当たり_諸雑費有効桁"
                                .分類１ = "施工ﾊﾟｯｹｰｼﾞ単価表"
                                .分類２ = "施工ﾊﾟｯｹｰｼﾞ単価表"

                                .区分 = ""
                                .設定区分 = "端数処理_表題_単位当たり"
                                .集計区分 = ""

                            End With
                        Else

                            With meisai
                                .名称 = "施工Ｐ_表題_単位当たり_諸雑費有効桁"

                                .区分 = ""
                                .設定区分 = "端数処理_表題_単位当たり"
                                .集計区分 = ""
                            End With


                        End If

                        ' The raw text of "施工Ｐ表題有効桁数" from M8, or "" when M8 is Nothing.
                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "施工Ｐ表題有効桁数")
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Amount rounding for 機械運転 lines, from T031_I040 (digits, negated) and
                    ' T031_I041 (method), following the same composition as case 30.
                    Case 50

                        丸め実数 = Nothing

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "機械運転_明細_金額_端数処理"
                                .名称_ID = "機械運転_明細_金額_端数処理"
                                .分類１ = "機械運転"
                                .分類２ = "機械運転"
                                .区分 = ""
                                .設定区分 = "端数処理_明細_金額"
                                .集計区分 = ""
                            End With
                        End If

                        ' A stored 2 gives 丸め実数 -2. Nothing gives 0.
                        If Row設計書T031.T031_I040_明細_機械運転_丸め桁 Is Nothing Then
                            丸め実数 = 0
                        Else

                            丸め実数 = Row設計書T031.T031_I040_明細_機械運転_丸め桁 * -1

                        End If

                        端数処理条件 = ""
                        ' The "端数処理方法" conversion without the T400 list. A leading ※ becomes
                        ' 端数処理条件.
                        If Row設計書T031.T031_I041_明細_機械運転_端数処理 Is Nothing Then
                            端数処理結果 = ""
                        Else

                            If Not HasusyoriConvertFromOldDataToString("端数処理方法", Row設計書T031.T031_I041_明細_機械運転_端数処理, 端数処理結果) Then
                                端数処理結果 = ""
                            Else
                                If 端数処理結果.StartsWith("※") Then
                                    端数処理条件 = "※"
                                    端数処理結果 = 端数処理結果.TrimStart("※"c)
                                Else
                                    端数処理条件 = ""
                                End If
                            End If
                        End If

                        ' Composed as 条件 + digit string + method, or blank when no method text
                        ' came back.
                        If 端数処理結果 = "" Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = 端数処理条件 & 明細金額端数処理桁.Get丸め桁String(丸め実数) & 端数処理結果
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Decimal rounding of 機械運転 per-unit headings, from T031_I042 via the T400
                    ' conversion. The existing comment lists the old numeric codes.
                    Case 52

                        '   I042_表題_機械運転_端数処理	機械運転	端数処理共通/ｼｽﾃﾑ利用	0:円未満切り捨て、1,2，3 ･･･	0	

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "機械運転_表題_単位当たり_小数端数処理"
                                .名称_ID = "機械運転_表題_単位当たり_小数端数処理"
                                .分類１ = "機械運転"
                                .分類２ = "機械運転"
                                .区分 = ""
                                .設定区分 = "端数処理_表題_単位当たり"
                                .集計区分 = ""

                            End With

                        End If

                        If Row設計書T031.T031_I042_表題_機械運転_端数処理 Is Nothing Then
                            meisai.設定値 = ""
                        Else


                            '計算式変換2020
                            If Not HasusyoriConvertFromOldDataToString("端数処理", CType(Row設計書T031.T031_I042_表題_機械運転_端数処理, String), meisai.設定値, T400_端数処理コンボMeisaiList) Then
                                meisai.設定値 = ""
                            End If

                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' The significant-digit row for 機械運転 headings. A saved row has its names and
                    ' classifications reset here as well, except 名称_ID. The value is T031_I043, or
                    ' "".
                    Case 53

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "機械運転_表題_単位当たり_諸雑費有効桁"
                                .名称_ID = "機械運転_表題_単位当たり_諸雑費有効桁"
                                .分類１ = "機械運転"
                                .分類２ = "機械運転"
                                .区分 = ""
                                .設定区分 = "端数処理_表題_単位当たり"
                                .集計区分 = ""
                            End With
                        Else

                            With meisai
                                .名称 = "機械運転_表題_単位当たり_諸雑費有効桁"
                                .分類１ = "機械運転"
                                .分類２ = "機械運転"
                                .区分 = ""
                                .設定区分 = "端数処理_表題_単位当たり"
                                .集計区分 = ""

                            End With

                        End If

                        If Row設計書T031.T031_I043_表題_機械運転_有効桁数 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_I043_表題_機械運転_有効桁数
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' The 賃料 regional correction for basic unit prices, copied from T031_M010. 区分
                    ' "DE" is set only on new rows.
                    Case 60

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "賃料地域補正"
                                .名称_ID = "基礎単価_賃料地域補正"
                                .分類１ = "基礎単価"
                                .分類２ = "賃料地域補正"
                                .区分 = "DE"
                                .設定区分 = "単価補正"
                                .集計区分 = ""

                            End With

                        End If

                        If Row設計書T031.T031_M010_基礎単価_賃料地域補正 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_M010_基礎単価_賃料地域補正
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' The subtropical correction, from T031_M011. New rows are classified as 労務補正,
                    ' while the other regional corrections in this group are 単価補正.
                    Case 61

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "亜熱帯補正"
                                .名称_ID = "基礎単価_亜熱帯補正"
                                .分類１ = "基礎単価"
                                .区分 = "DE"
                                .設定区分 = "労務補正"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_M011_基礎単価_亜熱帯補正 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_M011_基礎単価_亜熱帯補正
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' The winter correction, from T031_M012.
                    Case 62

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "冬期補正"
                                .名称_ID = "基礎単価_冬期補正"
                                .分類１ = "基礎単価"
                                .区分 = "DE"
                                .設定区分 = "単価補正"
                                .集計区分 = ""
                            End With
                        End If

                        If Row設計書T031.T031_M012_基礎単価_冬期補正 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_M012_基礎単価_冬期補正
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' The commuting correction, from T031_M013.
                    Case 63

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai

                                .名称 = "通勤補正"
                                .名称_ID = "基礎単価_通勤補正"
                                .分類１ = "基礎単価"
                                .区分 = "DE"
                                .設定区分 = "単価補正"
                                .集計区分 = ""

                            End With


                        End If

                        If Row設計書T031.T031_M013_基礎単価_通勤補正 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_M013_基礎単価_通勤補正
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' The long-term machine rental discount, from T031_M014.
                    Case 64

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "機械賃貸長期割引"
                                .名称_ID = "基礎単価_機械賃貸長期割引"
                                .分類１ = "基礎単価"
                                .区分 = "DE"
                                .設定区分 = "単価補正"
                                .集計区分 = ""

                            End With

                        End If

                        If Row設計書T031.T031_M014_基礎単価_機械賃貸長期割引 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_M014_基礎単価_機械賃貸長期割引
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' The 供用日数 surcharge rate. A saved row gets its display name reset. The value
                    ' is always a number parsed from M8.
                    Case 65

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "下水道 供用日数割増率"
                                .名称_ID = "供用日数割増率"
                                .分類１ = "単価表"
                                .区分 = ""
                                .設定区分 = "供用日数割増率"
                                .集計区分 = ""
                            End With
                        Else

                            meisai.名称 = "下水道 供用日数割増率"
                        End If


                        Dim out As Decimal

                        ' A missing column, unparsable text, a value of 10 or more, or a value of
                        ' 0 or less all become 1. For example, "1.5" stays 1.5, "12" becomes 1,
                        ' and "0" becomes 1.
                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            out = 1
                        Else
                            If Not Decimal.TryParse(SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "供用日数割増率"), out) Then
                                out = 1
                            Else

                                If out >= 10 Then
                                    out = 1
                                ElseIf out <= 0 Then
                                    out = 1
                                End If
                            End If
                        End If

                        meisai.設定値 = out


                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' The wind-and-wave sea-area correction for equipment rental prices, from
                    ' T031_M020.
                    Case 70

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "風浪海域補正"
                                .名称_ID = "損料単価_風浪海域補正"
                                .分類１ = "損料単価"
                                .区分 = "DE"
                                .設定区分 = "単価補正"
                                .集計区分 = ""
                            End With
                        End If

                        If Row設計書T031.T031_M020_損料単価_風浪海域補正 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_M020_損料単価_風浪海域補正
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' The heavy-snow area correction, from T031_M021.
                    Case 71

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "豪雪地域補正"
                                .名称_ID = "損料単価_豪雪地域補正"
                                .分類１ = "損料単価"
                                .区分 = "DE"
                                .設定区分 = "単価補正"
                                .集計区分 = ""
                            End With
                        End If

                        If Row設計書T031.T031_M021_損料単価_豪雪補正 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_M021_損料単価_豪雪補正
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' The disaster-area correction, from T031_M022.
                    Case 72

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "被災地補正"
                                .名称_ID = "損料単価_被災地補正"
                                .分類１ = "損料単価"
                                .区分 = "DE"
                                .設定区分 = "単価補正"
                                .集計区分 = ""
                            End With
                        End If

                        If Row設計書T031.T031_M022_損料単価_被災地補正 Is Nothing Then
                            meisai.設定値 = ""
                        Else

                            ' The literal "False" is treated as no setting. Note that this
                            ' assignment writes "" back into the caller's T031 row, not only into
                            ' the settings row.
                            If Row設計書T031.T031_M022_損料単価_被災地補正 = "False" Then
                                Row設計書T031.T031_M022_損料単価_被災地補正 = ""
                            End If


                            meisai.設定値 = Row設計書T031.T031_M022_損料単価_被災地補正
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' The per-unit "under 1 yen" flag. It is True whenever the M8 entry "単位当り１円未満"
                    ' is present and non-empty, whatever its text. A Nothing M8 gives False.
                    Case 73

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "算定単位当り"
                                .名称_ID = "単位当り１円未満"
                                .分類１ = "単価表"
                                .分類２ = "単位当り単価"
                                .区分 = ""
                                .設定区分 = "端数処理共通"
                                .集計区分 = ""

                            End With


                        End If

                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisai.設定値 = False
                        Else
                            meisai.設定値 = Not String.IsNullOrEmpty(SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "単位当り１円未満"))
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Overtime surcharge coefficient, from T031_S020. Nothing is stored as 0.
                    Case 80

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            With meisai
                                .名称 = "時間外割増係数"
                                .名称_ID = "労務補正_時間外"
                                .分類１ = "労務補正"
                                .分類２ = "時間外"
                                .区分 = "DE"
                                .設定区分 = "労務補正"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_S020_労務補正_時間外 Is Nothing Then
                            meisai.設定値 = 0
                        Else
                            meisai.設定値 = Row設計書T031.T031_S020_労務補正_時間外
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Late-night surcharge coefficient, from T031_S021. Nothing becomes 0.
                    Case 81

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            With meisai
                                .名称 = "深夜割増係数"
                                .名称_ID = "労務補正_深夜"
                                .分類１ = "労務補正"
                                .分類２ = "深夜"
                                .区分 = "DE"
                                .設定区分 = "労務補正"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_S021_労務補正_深夜 Is Nothing Then
                            meisai.設定値 = 0
                        Else
                            meisai.設定値 = Row設計書T031.T031_S021_労務補正_深夜
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Holiday surcharge coefficient, from T031_S022. Nothing becomes 0.
                    Case 82

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "休日割増係数"
                                .名称_ID = "労務補正_休日"
                                .分類１ = "労務補正"
                                .分類２ = "休日"
                                .区分 = "DE"
                                .設定区分 = "労務補正"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_S022_労務補正_休日 Is Nothing Then
                            meisai.設定値 = 0
                        Else
                            meisai.設定値 = Row設計書T031.T031_S022_労務補正_休日
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Lump-sum labor-cost surcharge, from T031_M033. Nothing becomes "".
                    Case 83

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "労務費一括割増"
                                .名称_ID = "労務費一括割増"
                                .分類１ = "労務費一括割増"
                                .区分 = "DE"
                                .設定区分 = "労務補正"
                                .集計区分 = ""

                            End With
                        End If


                        If Row設計書T031.T031_M033_労務費一括割増 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_M033_労務費一括割増
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Rounding for labor corrections, from T031_A038. Nothing becomes "".
                    Case 84

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "労務補正端数処理"
                                .名称_ID = "労務補正端数処理"
                                .分類１ = "端数処理"
                                .区分 = "DE"
                                .設定区分 = "労務補正"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A038_労務補正の端数処理 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A038_労務補正の端数処理
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Ship usage coefficient, taken from the harbor ship usage rank in T031_M030.
                    Case 90

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "船舶供用係数"
                                .名称_ID = "港湾_船舶供用係数"
                                .分類１ = "機械運転"
                                .区分 = ""
                                .設定区分 = "単価補正"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_M030_機械運転_港湾船舶供用ランク Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_M030_機械運転_港湾船舶供用ランク
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Tire wear cost carry-over for 施工パッケージ. A missing saved row also sets
                    ' GItoGYConvertFlag.
                    Case 93

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            GItoGYConvertFlag = True  ''<<ブックごとの計算式タイプ　統一変換用>>
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "施工パッケージ タイヤ損耗費引継"
                                .名称_ID = "タイヤ損耗費引継"
                                .分類１ = ""
                                .分類２ = ""
                                .区分 = ""
                                .設定区分 = "施工パッケージ単価表補正"
                                .集計区分 = ""

                            End With


                        End If

                        Dim tyairekei As String

                        ' A missing column, a missing entry or a blank entry all become "なし".
                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            tyairekei = "なし"
                        Else
                            tyairekei = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "タイヤ損耗費引継")

                            If String.IsNullOrWhiteSpace(tyairekei) Then
                                tyairekei = "なし"
                            End If

                        End If

                        meisai.設定値 = tyairekei

                        KeisanSetteiMeisaiCollection.Add(meisai)

                        ' Only the exact text "あり" turns the carry-over on. Case 175 passes this
                        ' flag to the 施工パッケージ view model, so this case must run before it, which
                        ' the numeric loop order guarantees.
                        If tyairekei = "あり" Then
                            _blnタイヤ損耗費引継ぎ = True
                        Else
                            _blnタイヤ損耗費引継ぎ = False
                        End If

                    ' Unit-table 歩掛 item selection, copied from T031_I060. The existing comment
                    ' lists the code meanings.
                    Case 100

                        '//I060_単価表_歩掛_項目値		DE	単価表_歩掛_項目値	0:歩掛指定なし 1-	0	"設定した単価表明細の選択に利用する
                        '                                                                                        1:取扱ヶ月 2:個数 3:ｔ 4:ｍ 5:m2 6:m3

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            With meisai
                                .名称 = "単価表　歩掛指定"
                                .名称_ID = "単価表_歩掛指定"
                                .分類１ = "単価表歩掛"
                                .区分 = "DE"
                                .設定区分 = "単価表_歩掛_項目値"
                                .集計区分 = ""

                            End With


                        End If

                        If Row設計書T031.T031_I060_単価表_歩掛_項目値 Is Nothing Then
                            meisai.設定値 = ""
                        Else

                            meisai.設定値 = Row設計書T031.T031_I060_単価表_歩掛_項目値
                        End If


                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Prefecture-specific variant. Its value is copied to the 県別仕様区分 property as
                    ' well as stored in the row.
                    Case 101

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "県別仕様区分"
                                .名称_ID = "県別仕様区分"
                                .分類１ = "県別仕様区分"
                                .区分 = "DE"
                                .設定区分 = "県別仕様区分"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A016_県別仕様区分_子設計書基本情報_事業名称 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A016_県別仕様区分_子設計書基本情報_事業名称
                        End If

                        県別仕様区分 = meisai.設定値

                        ' The handler is removed before it is added. A row object reused from the
                        ' saved list therefore gets exactly one subscription, even when this
                        ' method runs more than once.
                        RemoveHandler meisai.PropertyChanged, AddressOf 県別仕様区分Changed
                        AddHandler meisai.PropertyChanged, AddressOf 県別仕様区分Changed
                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Two scrap-cost rows: the automatic-setting flag first, then the scrap-cost
                    ' setting taken from M8.
                    Case 102

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "スクラップ費自動設定"
                                .名称_ID = "基礎単価_スクラップ費自動設定"
                                .分類１ = "基礎単価"
                                .区分 = ""
                                .設定区分 = "単価補正"
                                .集計区分 = ""
                            End With
                        End If

                        '押された選択項目インデックス　 0:自動設定する、1:自動設定しない
                        If Row設計書T031.T031_I089_I_予備1 Is Nothing Then
                            meisai.設定値 = False
                        Else
                            ' Any non-zero T031_I089 gives True and zero gives False. Converting
                            ' to Boolean and then comparing with 0 yields the same result as
                            ' testing the number against 0.
                            meisai.設定値 = CType(Row設計書T031.T031_I089_I_予備1, Boolean) <> 0
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                        ' Second row of this case. It is True only when the trimmed M8 entry
                        ' "スクラップ費" is exactly "スクラップ費".
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "スクラップ費設定"
                                .名称_ID = "基礎単価_スクラップ費設定"
                                .分類１ = "基礎単価"
                                .区分 = ""
                                .設定区分 = "単価補正"
                                .集計区分 = ""
                            End With
                        End If

                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisai.設定値 = False
                        Else
                            meisai.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "スクラップ費").Trim = "スクラップ費"
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Whether rounding of miscellaneous costs is posted, from T031_I085. A
                    ' non-null value is stored as the text "True" or "False". Nothing is stored as
                    ' False.
                    Case 103

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "諸雑費端数処理計上"
                                .名称_ID = "諸雑費端数処理計上"
                                .分類１ = "単価表"
                                .分類２ = "諸雑費"
                                .区分 = ""
                                .設定区分 = "端数処理共通"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_I085_諸雑費端数処理_合計金額1円の桁を0円に Is Nothing Then
                            meisai.設定値 = False
                        Else
                            meisai.設定値 = CType(Row設計書T031.T031_I085_諸雑費端数処理_合計金額1円の桁を0円に, Boolean).ToString
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Two supplied-item rows. Each is True only when the trimmed M8 entry equals
                    ' its own key text: "支給品費" for the first and "官貸費" for the second.
                    Case 104


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "支給品費設定"
                                .名称_ID = "基礎単価_支給品費設定"
                                .分類１ = "基礎単価"
                                .区分 = ""
                                .設定区分 = "単価補正"
                                .集計区分 = ""
                            End With
                        End If

                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisai.設定値 = False
                        Else
                            meisai.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "支給品費").Trim = "支給品費"
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                        ' Second row of this case: the 官貸費 flag, read the same way as the 支給品費
                        ' flag.
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "官貸費設定"
                                .名称_ID = "基礎単価_官貸費設定"
                                .分類１ = "基礎単価"
                                .区分 = ""
                                .設定区分 = "単価補正"
                                .集計区分 = ""
                            End With
                        End If

                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisai.設定値 = False
                        Else
                            meisai.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "官貸費").Trim = "官貸費"
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Unit-price expense rounding. A saved row is re-classified as 端数処理非表示. The
                    ' value comes from T031_A018 and is "" when Nothing.
                    Case 105


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai

                                .名称 = "ユニット経費端数処理"
                                .名称_ID = "ユニット経費端数処理"
                                .分類１ = "ユニット経費"
                                .分類２ = "金額端数処理"
                                .区分 = ""
                                .設定区分 = "端数処理非表示"
                                .集計区分 = ""
                            End With
                        Else
                            meisai.設定区分 = "端数処理非表示"
                        End If

                        If Row設計書T031.T031_A018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Line unit-price rounding for basic and rental unit prices, from T031_A019.
                    ' After this row, the case always builds new rows (not looked up) for the
                    ' per-category settings read from M8.
                    Case 106


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "基礎単価・損料単価 明細単価端数処理"
                                .名称_ID = "基礎単価、損料単価 明細_単価_端数処理"
                                .分類１ = "基礎単価、損料単価"
                                .分類２ = "明細_単価_端数処理"
                                .区分 = ""
                                .設定区分 = "端数処理その他"
                                .集計区分 = ""

                                .名称_表示用 = "基礎単価・損料単価一括"

                            End With

                        Else

                            ' Saved rows are re-classified as 端数処理その他, matching new rows.
                            meisai.設定区分 = "端数処理その他"
                        End If

                        If Row設計書T031.T031_A019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1
                        End If


                        KeisanSetteiMeisaiCollection.Add(meisai)


                        '//基礎単価端数処理一括区分別
                        meisai = New Row_KeisanSettei_Meisai
                        With meisai
                            .名称 = "単価端数処理の区分別指定"
                            .名称_ID = "単価端数処理_一括区分別"
                            .分類１ = "基礎単価、損料単価"
                            .分類２ = "基礎単価_単価_端数処理"
                            .区分 = ""
                            .設定区分 = "基礎単価端数処理一括区分別"
                            .集計区分 = ""
                            .名称_表示用 = "一括区分別"

                            If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                .設定値 = ""
                            Else
                                .設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "単価端数処理_一括区分別")
                            End If

                            KeisanSetteiMeisaiCollection.Add(meisai)
                        End With


                        'blnmod3個追加

                        For Each M In {"材料費", "労務費", "経費", "損料単価", "市場単価", "実行単価"}

                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = M
                                .名称_ID = "基礎単価端数処理_" & M
                                .分類１ = "基礎単価、損料単価"
                                .分類２ = "基礎単価_単価_端数処理"
                                .区分 = ""
                                .設定区分 = "基礎単価端数処理"
                                .集計区分 = ""

                                .名称_表示用 = "基礎単価 " & M

                                If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                    .設定値 = ""
                                Else
                                    .設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "基礎単価端数処理_" & M)
                                End If

                                KeisanSetteiMeisaiCollection.Add(meisai)
                            End With
                        Next

                        ' Rental unit-price rounding, read from "損料単価端数処理". Like the next four
                        ' rows it is always newly built, with no lookup.
                        meisai = New Row_KeisanSettei_Meisai
                        With meisai
                            .名称 = "損料単価"
                            .名称_ID = "損料単価端数処理"
                            .分類１ = "基礎単価、損料単価"
                            .分類２ = "基礎単価_単価_端数処理"
                            .区分 = ""
                            .設定区分 = "基礎単価端数処理"
                            .集計区分 = ""
                            .名称_表示用 = "損料単価"

                            If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                .設定値 = ""
                            Else
                                .設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "損料単価端数処理")
                            End If

                            KeisanSetteiMeisaiCollection.Add(meisai)
                        End With

                        ' Rounding of the corrected 賃料 unit price, read from "補正単価端数処理_賃料".
                        meisai = New Row_KeisanSettei_Meisai
                        With meisai
                            .名称 = "補正単価（賃料）"
                            .名称_ID = "補正単価端数処理_賃料"
                            .分類１ = "基礎単価、損料単価"
                            .分類２ = "基礎単価_単価_端数処理"
                            .区分 = ""
                            .設定区分 = "基礎単価端数処理"
                            .集計区分 = ""
                            .名称_表示用 = "補正単価（賃料）"

                            If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                .設定値 = ""
                            Else
                                .設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "補正単価端数処理_賃料")
                            End If

                            KeisanSetteiMeisaiCollection.Add(meisai)
                        End With

                        ' Rounding of unit prices corrected by a formula, read from "補正単価端数処理".
                        meisai = New Row_KeisanSettei_Meisai
                        With meisai
                            .名称 = "補正単価（単価計算式）"
                            .名称_ID = "補正単価端数処理"
                            .分類１ = "基礎単価、損料単価"
                            .分類２ = "基礎単価_単価_端数処理"
                            .区分 = ""
                            .設定区分 = "基礎単価端数処理"
                            .集計区分 = ""
                            .名称_表示用 = "補正単価（単価計算式）"

                            If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                .設定値 = ""
                            Else
                                .設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "補正単価端数処理")
                            End If

                            KeisanSetteiMeisaiCollection.Add(meisai)
                        End With

                        ' Rounding of civil-works standard unit prices, read from "土木工事標準単価端数処理".
                        meisai = New Row_KeisanSettei_Meisai
                        With meisai
                            .名称 = "土木工事標準単価"
                            .名称_ID = "土木工事標準単価端数処理"
                            .分類１ = "基礎単価、損料単価"
                            .分類２ = "基礎単価_単価_端数処理"
                            .区分 = ""
                            .設定区分 = "基礎単価端数処理"
                            .集計区分 = ""
                            .名称_表示用 = "土木工事標準単価"

                            If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                .設定値 = ""
                            Else
                                .設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "土木工事標準単価端数処理")
                            End If

                            KeisanSetteiMeisaiCollection.Add(meisai)
                        End With

                        ' Rounding of corrected unit-table lines, read from "単価表明細、補正有り端数処理". This
                        ' is the last of the thirteen rows this case adds.
                        meisai = New Row_KeisanSettei_Meisai
                        With meisai
                            .名称 = "単価表明細、補正有り"
                            .名称_ID = "単価表明細、補正有り端数処理"
                            .分類１ = "基礎単価、損料単価"
                            .分類２ = "基礎単価_単価_端数処理"
                            .区分 = ""
                            .設定区分 = "基礎単価端数処理"
                            .集計区分 = ""
                            .名称_表示用 = "単価表明細、補正有り"

                            If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                .設定値 = ""
                            Else
                                .設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "単価表明細、補正有り端数処理")
                            End If

                            KeisanSetteiMeisaiCollection.Add(meisai)
                        End With


                    ' Four miscellaneous-cost rows: the rounding flag, the target selector, and
                    ' two flags for the total range.
                    Case 107

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            With meisai
                                .名称 = "諸雑費端数処理"
                                .名称_ID = "諸雑費端数処理"
                                .分類１ = "単価表"
                                .分類２ = "諸雑費"
                                .区分 = ""
                                .設定区分 = "端数処理共通"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_I066_諸雑費端数処理 Is Nothing Then
                            meisai.設定値 = False
                        Else
                            ' A non-null T031_I066 is stored as "True" or "False". Nothing is
                            ' stored as False.
                            meisai.設定値 = CType(Row設計書T031.T031_I066_諸雑費端数処理, Boolean).ToString
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "諸雑費端数処理対象"
                                .名称_ID = "端数処理計算対象"
                                .分類１ = "単価表"
                                .分類２ = "諸雑費"
                                .区分 = ""
                                .設定区分 = "端数処理共通"
                                .集計区分 = ""

                            End With
                        End If

                        ' The target selector is normalized to the text "1" or "0". Only an M8
                        ' entry of exactly "1" gives "1".
                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisai.設定値 = "0"
                        Else
                            If SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "端数処理計算対象") = "1" Then
                                meisai.設定値 = "1"
                            Else
                                meisai.設定値 = "0"
                            End If

                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                        ' Third row of this case. It is True only when the M8 entry "諸雑費行までの合計額"
                        ' is "1".
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "諸雑費合計額"
                                .名称_ID = "諸雑費行までの合計額"
                                .分類１ = "単価表"
                                .分類２ = "諸雑費"
                                .区分 = ""
                                .設定区分 = "端数処理共通"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisai.設定値 = False
                        Else
                            meisai.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "諸雑費行までの合計額") = "1"
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                        ' Fourth row of this case. It is True only when the M8 entry for totals up
                        ' to the rate-or-rounding line is "1".
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "諸雑費行「率または端数処理」までの合計額"
                                .名称_ID = "諸雑費行「率または端数処理」までの合計額"
                                .分類１ = "単価表"
                                .分類２ = "諸雑費"
                                .区分 = ""
                                .設定区分 = "端数処理共通"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisai.設定値 = False
                        Else
                            meisai.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "諸雑費行「率または端数処理」までの合計額") = "1"
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Rounding of negative amounts, from T031_I056. It also sets the _マイナス金額端数処理
                    ' flag.
                    Case 108


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "マイナス金額端数処理"
                                .名称_ID = "マイナス金額端数処理"
                                .分類１ = "マイナス金額端数処理"
                                .区分 = ""
                                .設定区分 = "端数処理共通"
                                .集計区分 = ""
                            End With

                        End If

                        If Row設計書T031.T031_I056_マイナス金額端数処理 Is Nothing Then
                            meisai.設定値 = 0
                        Else

                            ' The codes 0, 1 and 2 are kept as they are. Every other code,
                            ' including -1, is stored as 1. For example, -1 gives 1, 2 stays 2,
                            ' and 5 gives 1.
                            If Row設計書T031.T031_I056_マイナス金額端数処理 = 0 OrElse Row設計書T031.T031_I056_マイナス金額端数処理 = 2 OrElse Row設計書T031.T031_I056_マイナス金額端数処理 = 1 Then
                                meisai.設定値 = Row設計書T031.T031_I056_マイナス金額端数処理
                            ElseIf Row設計書T031.T031_I056_マイナス金額端数処理 = -1 Then
                                meisai.設定値 = 1
                            Else
                                meisai.設定値 = 1
                            End If


                            ' The flag is True for the raw codes -1 and 1 and False for the
                            ' others. When T031_I056 is Nothing the flag is not assigned and keeps
                            ' its earlier value.
                            _マイナス金額端数処理 = Row設計書T031.T031_I056_マイナス金額端数処理 = -1 OrElse Row設計書T031.T031_I056_マイナス金額端数処理 = 1
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' The pipe-material cost automatic-setting flag. Any non-zero T031_I067 gives
                    ' True. Nothing gives False.
                    Case 109

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "管材費自動設定"
                                .名称_ID = "基礎単価_管材費自動設定"
                                .分類１ = "基礎単価"
                                .区分 = ""
                                .設定区分 = "単価補正"
                                .集計区分 = ""
                            End With
                        End If

                        '押された選択項目インデックス　 0:自動設定する、1:自動設定しない
                        If Row設計書T031.T031_I067_特殊製品費自動設定_0_自動設定する_1_自動設定しない Is Nothing Then
                            meisai.設定値 = False
                        Else
                            meisai.設定値 = CType(Row設計書T031.T031_I067_特殊製品費自動設定_0_自動設定する_1_自動設定しない, Boolean) <> 0
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    'blnmod1
                    Case 110
                        Dim meisai率掛 As New Row_KeisanSettei_Meisai

                        meisai率掛 = Get計算設定明細("", AlldataList)

                        If meisai率掛 Is Nothing Then
                            meisai率掛 = New Row_KeisanSettei_Meisai
                            With meisai率掛

                                .名称 = "率掛け処理-費目別指定"
                                .名称_ID = "率掛処理_材料"
                                .設定区分 = "率掛け処理"
                                .集計区分 = "材料費"
                            End With

                        End If

                        ' The rate comes from T031_S030. Nothing is stored as 0.
                        If Row設計書T031.T031_S030_率掛処理_材料 Is Nothing Then

                            meisai率掛.設定値 = 0
                        Else
                            meisai率掛.設定値 = Row設計書T031.T031_S030_率掛処理_材料
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai率掛)


                    ' Per-item rate for labor cost, from T031_S031. Nothing becomes 0.
                    Case 111
                        Dim meisai率掛 As New Row_KeisanSettei_Meisai

                        meisai率掛 = Get計算設定明細("", AlldataList)

                        If meisai率掛 Is Nothing Then
                            meisai率掛 = New Row_KeisanSettei_Meisai
                            With meisai率掛

                                .名称 = "率掛け処理-費目別指定"
                                .名称_ID = "率掛処理_労務"
                                .設定区分 = "率掛け処理"
                                .集計区分 = "労務費"
                            End With

                        End If

                        If Row設計書T031.T031_S031_率掛処理_労務費 Is Nothing Then

                            meisai率掛.設定値 = 0
                        Else
                            meisai率掛.設定値 = Row設計書T031.T031_S031_率掛処理_労務費
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai率掛)

                    ' Per-item rate for expenses, from T031_S032. Nothing becomes 0.
                    Case 112

                        Dim meisai率掛 As Row_KeisanSettei_Meisai

                        meisai率掛 = Get計算設定明細("", AlldataList)

                        If meisai率掛 Is Nothing Then
                            meisai率掛 = New Row_KeisanSettei_Meisai
                            With meisai率掛

                                .名称 = "率掛け処理-費目別指定"
                                .名称_ID = "率掛処理_経費"
                                .設定区分 = "率掛け処理"
                                .集計区分 = "経費"
                            End With

                        End If

                        If Row設計書T031.T031_S032_率掛処理_経費 Is Nothing Then

                            meisai率掛.設定値 = 0
                        Else
                            meisai率掛.設定値 = Row設計書T031.T031_S032_率掛処理_経費
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai率掛)


                    ' Per-item rate for rental cost, from T031_S033. Nothing becomes 0.
                    Case 113

                        Dim meisai率掛 As Row_KeisanSettei_Meisai

                        meisai率掛 = Get計算設定明細("", AlldataList)

                        If meisai率掛 Is Nothing Then
                            meisai率掛 = New Row_KeisanSettei_Meisai
                            With meisai率掛

                                .名称 = "率掛け処理-費目別指定"
                                .名称_ID = "率掛処理_損料"
                                .設定区分 = "率掛け処理"
                                .集計区分 = "損料"
                            End With

                        End If

                        If Row設計書T031.T031_S033_率掛処理_損料 Is Nothing Then

                            meisai率掛.設定値 = 0
                        Else
                            meisai率掛.設定値 = Row設計書T031.T031_S033_率掛処理_損料
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai率掛)
                    ' Per-item rate for market unit prices, from T031_S034. Nothing becomes 0.
                    Case 114

                        Dim meisai率掛 As New Row_KeisanSettei_Meisai

                        meisai率掛 = Get計算設定明細("", AlldataList)

                        If meisai率掛 Is Nothing Then
                            meisai率掛 = New Row_KeisanSettei_Meisai
                            With meisai率掛

                                .名称 = "率掛け処理-費目別指定"
                                .名称_ID = "率掛処理_市場単価"
                                .設定区分 = "率掛け処理"
                                .集計区分 = "市場単価"
                            End With

                        End If

                        If Row設計書T031.T031_S034_率掛処理_市場単価 Is Nothing Then

                            meisai率掛.設定値 = 0
                        Else
                            meisai率掛.設定値 = Row設計書T031.T031_S034_率掛処理_市場単価
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai率掛)
                    ' Per-item rate for executed unit prices, from T031_S035. Nothing becomes 0.
                    Case 115

                        Dim meisai率掛 As Row_KeisanSettei_Meisai

                        meisai率掛 = Get計算設定明細("", AlldataList)

                        If meisai率掛 Is Nothing Then
                            meisai率掛 = New Row_KeisanSettei_Meisai
                            With meisai率掛

                                .名称 = "率掛け処理-費目別指定"
                                .名称_ID = "率掛処理_実行単価"
                                .設定区分 = "率掛け処理"
                                .集計区分 = "実行単価"
                            End With

                        End If

                        If Row設計書T031.T031_S035_率掛処理_実行単価 Is Nothing Then

                            meisai率掛.設定値 = 0
                        Else
                            meisai率掛.設定値 = Row設計書T031.T031_S035_率掛処理_実行単価
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai率掛)


                    ' Amount rounding for 共通仮設費 lines at or below N levels. It mirrors case 20,
                    ' using T031_I012/I013 and the M8 key "共通仮設費_内訳表_含右大_N階層_明細端数処理".
                    Case 120

                        '#####局所管積算基準　内訳書

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "共通仮設費_内訳表_含右大_N階層_明細_金額_端数処理"
                                .名称_ID = "共通仮設費_内訳表_含右大_N階層_明細_金額_端数処理"
                                .設定区分 = "端数処理_明細_金額"
                                .集計区分 = ""
                                .分類１ = "内訳表"
                                .分類２ = "共通仮設費　内訳表≦N階層"
                            End With
                        End If

                        Dim strparamname As String = "共通仮設費_内訳表_含右大_N階層_明細端数処理"
                        Dim outst As String = ""
                        Dim outst条件式 = ""


                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            keytyoukoumeisaibjou丸め区分 = ""
                        Else
                            keytyoukoumeisaibjou丸め区分 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, strparamname)
                        End If


                        ' The digits, the method and the M8 key are combined into one setting and
                        ' one condition. On failure the value is "小数第１位四捨五入" with an empty
                        ' condition.
                        If Get明細金額端数処理From丸め桁And端数処理And明細端数処理(Row設計書T031.T031_I012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁,
                                                                           Row設計書T031.T031_I013_明細_共通仮設費_内訳表_含右大_N階層_端数処理,
                                                                              keytyoukoumeisaibjou丸め区分, outst, 明細金額端数処理桁,
                                                                           True, outst条件式) Then
                            meisai.設定値 = outst
                            meisai.条件式 = outst条件式

                        Else
                            meisai.設定値 = "小数第１位四捨五入"
                            meisai.条件式 = ""
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Level count for the 共通仮設費 breakdown. Unlike the 直工 level count in case 22,
                    ' which defaults to 0, a Nothing column here is stored as Short.MaxValue
                    ' (32767).
                    Case 122

                        '内訳_共通仮設費_階層数
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "共通仮設費_内訳表_階層数"
                                .名称_ID = "共通仮設費_内訳表_階層数"
                                .設定区分 = "共通仮設費_N階層"
                                .集計区分 = ""

                                .分類１ = "内訳表"
                                .分類２ = "共通仮設費　内訳表≦N階層"
                                .名称_表示用 = "共通仮設費"
                            End With
                        End If

                        If Row設計書T031.T031_L011_明細_共通仮設費_内訳表_含右大_N階層_階層数 Is Nothing Then
                            meisai.設定値 = Short.MaxValue
                        Else
                            meisai.設定値 = Row設計書T031.T031_L011_明細_共通仮設費_内訳表_含右大_N階層_階層数
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Amount rounding for 共通仮設費 lines above N levels, from T031_I017/I018 and the
                    ' M8 key for 左大.
                    Case 123

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "共通仮設費_内訳表_左大_N階層_明細_金額_端数処理"
                                .名称_ID = "共通仮設費_内訳表_左大_N階層_明細_金額_端数処理"
                                .設定区分 = "端数処理_明細_金額"
                                .分類１ = "内訳表"
                                .分類２ = "共通仮設費　内訳表＞N階層"
                                .分類３ = ""
                                .集計区分 = ""
                            End With
                        End If

                        Dim strparamname As String = "共通仮設費_内訳表_左大_N階層_明細端数処理"
                        Dim outst As String = ""
                        Dim outst条件式 = ""


                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            keytyoukoumeisaibjou丸め区分 = ""
                        Else
                            keytyoukoumeisaibjou丸め区分 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, strparamname)
                        End If

                        ' On failure the value falls back to "小数第１位四捨五入", as in the other
                        ' line-amount cases.
                        If Get明細金額端数処理From丸め桁And端数処理And明細端数処理(Row設計書T031.T031_I017_明細_共通仮設費_内訳表_左大_N階層_丸め桁,
                                                                           Row設計書T031.T031_I018_明細_共通仮設費_内訳表_左大_N階層_端数処理,
                                                                              keytyoukoumeisaibjou丸め区分, outst, 明細金額端数処理桁,
                                                                           True, outst条件式) Then
                            meisai.設定値 = outst
                            meisai.条件式 = outst条件式

                        Else
                            meisai.設定値 = "小数第１位四捨五入"
                            meisai.条件式 = ""
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Forced quantity rounding for unit-table lines. Cases 140–148 each turn one
                    ' numeric T031 column into "True" (non-zero) or "False" (zero or Nothing).
                    Case 140

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            With meisai
                                .名称 = "単価表_単価表_明細_数量_端数処理強制"
                                .名称_ID = "単価表_単価表_明細_数量_端数処理強制"
                                .分類１ = "単価表"
                                .分類２ = "単価表"
                                .設定区分 = "端数処理_明細_数量_強制"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_I070_単価表_明細数量端数処理強制_単価表 Is Nothing Then
                            meisai.設定値 = Boolean.FalseString
                        Else
                            ' A T031_I070 value of 0 gives "False". Any other value gives "True".
                            meisai.設定値 = (Row設計書T031.T031_I070_単価表_明細数量端数処理強制_単価表 <> 0).ToString
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Forced quantity rounding for machine-operation lines within unit tables,
                    ' from T031_I071.
                    Case 141

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai


                                .名称 = "単価表_機械運転_明細_数量_端数処理強制"
                                .名称_ID = "単価表_機械運転_明細_数量_端数処理強制"
                                .分類１ = "単価表"
                                .分類２ = "機械運転"
                                .設定区分 = "端数処理_明細_数量_強制"
                                .集計区分 = ""

                            End With
                        End If


                        If Row設計書T031.T031_I071_単価表_明細数量端数処理強制_機械運転 Is Nothing Then
                            meisai.設定値 = Boolean.FalseString
                        Else
                            meisai.設定値 = (Row設計書T031.T031_I071_単価表_明細数量端数処理強制_機械運転 <> 0).ToString
                        End If


                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Forced quantity rounding for the material cost of basic unit prices, from
                    ' T031_I072. New rows also set 分類３ to the cost category.
                    Case 142

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            With meisai
                                .名称 = "単価表_基礎単価_材料費_明細_数量_端数処理強制"
                                .名称_ID = "単価表_基礎単価_材料費_明細_数量_端数処理強制"
                                .分類１ = "単価表"
                                .分類２ = "基礎単価"
                                .分類３ = "材料費"
                                .設定区分 = "端数処理_明細_数量_強制"
                                .集計区分 = ""

                            End With
                        End If


                        If Row設計書T031.T031_I072_単価表_明細数量端数処理強制_基礎単価_材料費 Is Nothing Then
                            meisai.設定値 = Boolean.FalseString
                        Else
                            meisai.設定値 = (Row設計書T031.T031_I072_単価表_明細数量端数処理強制_基礎単価_材料費 <> 0).ToString
                        End If


                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Forced quantity rounding for the labor cost of basic unit prices, from
                    ' T031_I073.
                    Case 143


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            With meisai
                                .名称 = "単価表_基礎単価_労務費_明細_数量_端数処理強制"
                                .名称_ID = "単価表_基礎単価_労務費_明細_数量_端数処理強制"
                                .分類１ = "単価表"
                                .分類２ = "基礎単価"
                                .分類３ = "労務費"
                                .設定区分 = "端数処理_明細_数量_強制"
                                .集計区分 = ""

                            End With

                        End If


                        If Row設計書T031.T031_I073_単価表_明細数量端数処理強制_基礎単価_労務費 Is Nothing Then
                            meisai.設定値 = Boolean.FalseString
                        Else
                            meisai.設定値 = (Row設計書T031.T031_I073_単価表_明細数量端数処理強制_基礎単価_労務費 <> 0).ToString
                        End If


                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Forced quantity rounding for the expenses of basic unit prices, from
                    ' T031_I074.
                    Case 144


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            With meisai
                                .名称 = "単価表_基礎単価_経費_明細_数量_端数処理強制"
                                .名称_ID = "単価表_基礎単価_経費_明細_数量_端数処理強制"
                                .分類１ = "単価表"
                                .分類２ = "基礎単価"
                                .分類３ = "経費"
                                .設定区分 = "端数処理_明細_数量_強制"
                                .集計区分 = ""

                            End With

                        End If


                        If Row設計書T031.T031_I074_単価表_明細数量端数処理強制_基礎単価_経費 Is Nothing Then
                            meisai.設定値 = Boolean.FalseString
                        Else
                            meisai.設定値 = (Row設計書T031.T031_I074_単価表_明細数量端数処理強制_基礎単価_経費 <> 0).ToString
                        End If


                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Forced quantity rounding for the rental cost of basic unit prices, from
                    ' T031_I075.
                    Case 145

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            With meisai
                                .名称 = "単価表_基礎単価_損料単価_明細_数量_端数処理強制"
                                .名称_ID = "単価表_基礎単価_損料単価_明細_数量_端数処理強制"
                                .分類１ = "単価表"
                                .分類２ = "基礎単価"
                                .分類３ = "損料単価"
                                .設定区分 = "端数処理_明細_数量_強制"
                                .集計区分 = ""

                            End With

                        End If


                        If Row設計書T031.T031_I075_単価表_明細数量端数処理強制_基礎単価_損料単価 Is Nothing Then
                            meisai.設定値 = Boolean.FalseString
                        Else
                            meisai.設定値 = (Row設計書T031.T031_I075_単価表_明細数量端数処理強制_基礎単価_損料単価 <> 0).ToString
                        End If


                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Forced quantity rounding for the market unit prices of basic unit prices,
                    ' from T031_I076.
                    Case 146

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            With meisai
                                .名称 = "単価表_基礎単価_市場単価_明細_数量_端数処理強制"
                                .名称_ID = "単価表_基礎単価_市場単価_明細_数量_端数処理強制"
                                .分類１ = "単価表"
                                .分類２ = "基礎単価"
                                .分類３ = "市場単価"
                                .設定区分 = "端数処理_明細_数量_強制"
                                .集計区分 = ""

                            End With


                        End If


                        If Row設計書T031.T031_I076_単価表_明細数量端数処理強制_基礎単価_市場単価 Is Nothing Then
                            meisai.設定値 = Boolean.FalseString
                        Else
                            meisai.設定値 = (Row設計書T031.T031_I076_単価表_明細数量端数処理強制_基礎単価_市場単価 <> 0).ToString
                        End If


                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Forced quantity rounding for the executed unit prices of basic unit prices,
                    ' from T031_I077.
                    Case 147


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            With meisai
                                .名称 = "単価表_基礎単価_実行単価_明細_数量_端数処理強制"
                                .名称_ID = "単価表_基礎単価_実行単価_明細_数量_端数処理強制"
                                .分類１ = "単価表"
                                .分類２ = "基礎単価"
                                .分類３ = "実行単価"
                                .設定区分 = "端数処理_明細_数量_強制"
                                .集計区分 = ""

                            End With


                        End If


                        If Row設計書T031.T031_I077_単価表_明細数量端数処理強制_基礎単価_実行単価 Is Nothing Then
                            meisai.設定値 = Boolean.FalseString
                        Else
                            meisai.設定値 = (Row設計書T031.T031_I077_単価表_明細数量端数処理強制_基礎単価_実行単価 <> 0).ToString
                        End If


                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' Forced quantity rounding for rental unit prices in unit tables, from
                    ' T031_I078.
                    Case 148


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai

                            With meisai
                                .名称 = "単価表_損料単価_明細_数量_端数処理強制"
                                .名称_ID = "単価表_損料単価_明細_数量_端数処理強制"
                                .分類１ = "単価表"
                                .分類２ = "損料単価"
                                .設定区分 = "端数処理_明細_数量_強制"
                                .集計区分 = ""

                            End With

                        End If


                        If Row設計書T031.T031_I078_単価表_明細数量端数処理強制_損料単価 Is Nothing Then
                            meisai.設定値 = Boolean.FalseString
                        Else
                            meisai.設定値 = (Row設計書T031.T031_I078_単価表_明細数量端数処理強制_損料単価 <> 0).ToString
                        End If


                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Quantity rounding text for unit-table lines. Because the loop runs in
                    ' numeric order, cases 130–138 add their rows before cases 140–148. Each
                    ' copies one T031 text column as it stands, and Nothing becomes "".
                    Case 130
                        '"単価表_単価表_明細_数量_端数処理"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "単価表_単価表_明細_数量_端数処理"
                                .名称_ID = "単価表_単価表_明細_数量_端数処理"
                                .分類１ = "単価表"
                                .分類２ = "単価表"
                                .設定区分 = "端数処理_明細_数量"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Quantity rounding for machine operation in unit tables, from T031_A021.
                    Case 131
                        '"単価表_機械運転_明細_数量_端数処理"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "単価表_機械運転_明細_数量_端数処理"
                                .名称_ID = "単価表_機械運転_明細_数量_端数処理"
                                .分類１ = "単価表"
                                .分類２ = "機械運転"
                                .設定区分 = "端数処理_明細_数量"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A021_単価表_明細数量端数処理2_機械運転 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A021_単価表_明細数量端数処理2_機械運転
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Quantity rounding for the material cost of basic unit prices, from
                    ' T031_A022.
                    Case 132
                        '"単価表_基礎単価_材料費_明細_数量_端数処理"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "単価表_基礎単価_材料費_明細_数量_端数処理"
                                .名称_ID = "単価表_基礎単価_材料費_明細_数量_端数処理"
                                .分類１ = "単価表"
                                .分類２ = "基礎単価"
                                .分類３ = "材料費"
                                .設定区分 = "端数処理_明細_数量"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A022_単価表_明細数量端数処理3_基礎単価_材料費 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A022_単価表_明細数量端数処理3_基礎単価_材料費
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Quantity rounding for the labor cost of basic unit prices, from T031_A023.
                    Case 133
                        '"単価表_基礎単価_労務費_明細_数量_端数処理"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "単価表_基礎単価_労務費_明細_数量_端数処理"
                                .名称_ID = "単価表_基礎単価_労務費_明細_数量_端数処理"
                                .分類１ = "単価表"
                                .分類２ = "基礎単価"
                                .分類３ = "労務費"
                                .設定区分 = "端数処理_明細_数量"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A023_単価表_明細数量端数処理4_基礎単価_労務 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A023_単価表_明細数量端数処理4_基礎単価_労務
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Quantity rounding for the expenses of basic unit prices, from T031_A024.
                    Case 134
                        '"単価表_基礎単価_経費_明細_数量_端数処理"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "単価表_基礎単価_経費_明細_数量_端数処理"
                                .名称_ID = "単価表_基礎単価_経費_明細_数量_端数処理"
                                .分類１ = "単価表"
                                .分類２ = "基礎単価"
                                .分類３ = "経費"
                                .設定区分 = "端数処理_明細_数量"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A024_単価表_明細数量端数処理5_基礎単価_経費 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A024_単価表_明細数量端数処理5_基礎単価_経費
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Quantity rounding for the rental cost of basic unit prices, from T031_A025.
                    Case 135
                        '"単価表_基礎単価_損料単価_明細_数量_端数処理"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "単価表_基礎単価_損料単価_明細_数量_端数処理"
                                .名称_ID = "単価表_基礎単価_損料単価_明細_数量_端数処理"
                                .分類１ = "単価表"
                                .分類２ = "基礎単価"
                                .分類３ = "損料単価"
                                .設定区分 = "端数処理_明細_数量"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A025_単価表_明細数量端数処理6_基礎単価_損料単価 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A025_単価表_明細数量端数処理6_基礎単価_損料単価
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Quantity rounding for market unit prices, from T031_A026.
                    Case 136
                        '"単価表_基礎単価_市場単価_明細_数量_端数処理"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "単価表_基礎単価_市場単価_明細_数量_端数処理"
                                .名称_ID = "単価表_基礎単価_市場単価_明細_数量_端数処理"
                                .分類１ = "単価表"
                                .分類２ = "基礎単価"
                                .分類３ = "市場単価"
                                .設定区分 = "端数処理_明細_数量"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A026_単価表_明細数量端数処理7_基礎単価_市場単価 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A026_単価表_明細数量端数処理7_基礎単価_市場単価
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Quantity rounding for executed unit prices, from T031_A027.
                    Case 137
                        '"単価表_基礎単価_実行単価_明細_数量_端数処理"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "単価表_基礎単価_実行単価_明細_数量_端数処理"
                                .名称_ID = "単価表_基礎単価_実行単価_明細_数量_端数処理"
                                .分類１ = "単価表"
                                .分類２ = "基礎単価"
                                .分類３ = "実行単価"
                                .設定区分 = "端数処理_明細_数量"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A027_単価表_明細数量端数処理8_基礎単価_実行単価 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A027_単価表_明細数量端数処理8_基礎単価_実行単価
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Quantity rounding for rental unit prices in unit tables, from T031_A028.
                    Case 138
                        '"単価表_損料単価_明細_数量_端数処理"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "単価表_損料単価_明細_数量_端数処理"
                                .名称_ID = "単価表_損料単価_明細_数量_端数処理"
                                .分類１ = "単価表"
                                .分類２ = "損料単価"
                                .設定区分 = "端数処理_明細_数量"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A028_単価表_明細数量端数処理9_損料単価 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A028_単価表_明細数量端数処理9_損料単価
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Quantity rounding for machine-operation components. Cases 150–154 copy
                    ' T031_A030 through A034 as text, and Nothing becomes "".
                    Case 150
                        '"機械運転_損料_明細_数量_端数処理"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "機械運転_損料_明細_数量_端数処理"
                                .名称_ID = "機械運転_損料_明細_数量_端数処理"
                                .分類１ = "機械運転"
                                .分類２ = "損料"
                                .設定区分 = "端数処理_明細_数量"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A030_機械運転_明細数量端数処理1_損料 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A030_機械運転_明細数量端数処理1_損料
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Quantity rounding for machine fuel, from T031_A031.
                    Case 151
                        '"機械運転_燃料_明細_数量_端数処理"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "機械運転_燃料_明細_数量_端数処理"
                                .名称_ID = "機械運転_燃料_明細_数量_端数処理"
                                .分類１ = "機械運転"
                                .分類２ = "燃料"
                                .設定区分 = "端数処理_明細_数量"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A031_機械運転_明細数量端数処理2_燃料 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A031_機械運転_明細数量端数処理2_燃料
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Quantity rounding for machine wear cost, from T031_A032.
                    Case 152
                        '"機械運転_損耗費_明細_数量_端数処理"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "機械運転_損耗費_明細_数量_端数処理"
                                .名称_ID = "機械運転_損耗費_明細_数量_端数処理"
                                .分類１ = "機械運転"
                                .分類２ = "損耗費"
                                .設定区分 = "端数処理_明細_数量"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A032_機械運転_明細数量端数処理3_損耗費 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A032_機械運転_明細数量端数処理3_損耗費
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Quantity rounding for machine 賃料, from T031_A033.
                    Case 153
                        '"機械運転_賃料_明細_数量_端数処理"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "機械運転_賃料_明細_数量_端数処理"
                                .名称_ID = "機械運転_賃料_明細_数量_端数処理"
                                .分類１ = "機械運転"
                                .分類２ = "賃料"
                                .設定区分 = "端数処理_明細_数量"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A033_機械運転_明細数量端数処理4_賃料 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A033_機械運転_明細数量端数処理4_賃料
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Quantity rounding for machine labor cost, from T031_A034.
                    Case 154
                        '"機械運転_労務費_明細_数量_端数処理"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "機械運転_労務費_明細_数量_端数処理"
                                .名称_ID = "機械運転_労務費_明細_数量_端数処理"
                                .分類１ = "機械運転"
                                .分類２ = "労務費"
                                .設定区分 = "端数処理_明細_数量"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_A034_機械運転_明細数量端数処理5_労務費 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Row設計書T031.T031_A034_機械運転_明細数量端数処理5_労務費
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Forced quantity rounding for machine components. Cases 160–164 map T031_I080
                    ' through I084 to "True" when non-zero and "False" otherwise.
                    Case 160

                        '"機械運転_損料_明細_数量_端数処理強制"

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "機械運転_損料_明細_数量_端数処理強制"
                                .名称_ID = "機械運転_損料_明細_数量_端数処理強制"
                                .分類１ = "機械運転"
                                .分類２ = "損料"
                                .設定区分 = "端数処理_明細_数量_強制"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_I080_機械運転_明細数量端数処理強制_損料 Is Nothing Then
                            meisai.設定値 = Boolean.FalseString
                        Else
                            meisai.設定値 = (Row設計書T031.T031_I080_機械運転_明細数量端数処理強制_損料 <> 0).ToString
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Forced rounding for machine fuel quantities, from T031_I081.
                    Case 161

                        '"機械運転_燃料_明細_数量_端数処理強制"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "機械運転_燃料_明細_数量_端数処理強制"
                                .名称_ID = "機械運転_燃料_明細_数量_端数処理強制"
                                .分類１ = "機械運転"
                                .分類２ = "燃料"
                                .設定区分 = "端数処理_明細_数量_強制"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_I081_機械運転_明細数量端数処理強制_燃料 Is Nothing Then
                            meisai.設定値 = Boolean.FalseString
                        Else
                            meisai.設定値 = (Row設計書T031.T031_I081_機械運転_明細数量端数処理強制_燃料 <> 0).ToString
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Forced rounding for machine wear-cost quantities, from T031_I082.
                    Case 162
                        '"機械運転_損耗費_明細_数量_端数処理強制"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "機械運転_損耗費_明細_数量_端数処理強制"
                                .名称_ID = "機械運転_損耗費_明細_数量_端数処理強制"
                                .分類１ = "機械運転"
                                .分類２ = "損耗費"
                                .設定区分 = "端数処理_明細_数量_強制"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_I082_機械運転_明細数量端数処理強制_損耗費 Is Nothing Then
                            meisai.設定値 = Boolean.FalseString
                        Else
                            meisai.設定値 = (Row設計書T031.T031_I082_機械運転_明細数量端数処理強制_損耗費 <> 0).ToString
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Forced rounding for machine 賃料 quantities, from T031_I083.
                    Case 163
                        '"機械運転_賃料_明細_数量_端数処理強制"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai

                                .名称 = "機械運転_賃料_明細_数量_端数処理強制"
                                .名称_ID = "機械運転_賃料_明細_数量_端数処理強制"
                                .分類１ = "機械運転"
                                .分類２ = "賃料"
                                .設定区分 = "端数処理_明細_数量_強制"
                                .集計区分 = ""
                            End With
                        End If

                        If Row設計書T031.T031_I083_機械運転_明細数量端数処理強制_賃料 Is Nothing Then
                            meisai.設定値 = Boolean.FalseString
                        Else
                            meisai.設定値 = (Row設計書T031.T031_I083_機械運転_明細数量端数処理強制_賃料 <> 0).ToString
                        End If


                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Forced rounding for machine labor-cost quantities, from T031_I084.
                    Case 164
                        '"機械運転_労務費_明細_数量_端数処理強制"
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            With meisai
                                .名称 = "機械運転_労務費_明細_数量_端数処理強制"
                                .名称_ID = "機械運転_労務費_明細_数量_端数処理強制"
                                .分類１ = "機械運転"
                                .分類２ = "労務費"
                                .設定区分 = "端数処理_明細_数量_強制"
                                .集計区分 = ""

                            End With
                        End If

                        If Row設計書T031.T031_I084_機械運転_明細数量端数処理強制_労務費 Is Nothing Then
                            meisai.設定値 = Boolean.FalseString
                        Else
                            meisai.設定値 = (Row設計書T031.T031_I084_機械運転_明細数量端数処理強制_労務費 <> 0).ToString
                        End If


                        KeisanSetteiMeisaiCollection.Add(meisai)
                    ' Line unit-price and total rounding for breakdowns, unit tables and machines.
                    ' No T031 column feeds most of these rows. A saved row keeps its stored value,
                    ' and only its names and classifications are refreshed. The only values read
                    ' here are the keyword rows and the 標準単価表 flag.
                    Case 169
                        ' 内訳系
                        meisai = Get計算設定明細("", AlldataList)

                        ' When no saved base row exists, the default row is built in a separate
                        ' variable and meisai stays Nothing. The 含右大 and 左大 rows that follow then
                        ' start without a copied value.
                        If meisai Is Nothing Then
                            'M8すべて「0：円未満切り捨て」状態
                            Dim meisaiNaiyakuKakusenSetting As New Row_KeisanSettei_Meisai
                            meisaiNaiyakuKakusenSetting.名称 = "内訳_明細_単価_端数処理"
                            meisaiNaiyakuKakusenSetting.分類１ = "明細単価端数処理"
                            meisaiNaiyakuKakusenSetting.分類２ = "内訳"
                            meisaiNaiyakuKakusenSetting.名称_ID = "内訳_明細_単価_端数処理"
                            meisaiNaiyakuKakusenSetting.設定区分 = "端数処理_明細_単価"
                            KeisanSetteiMeisaiCollection.Add(meisaiNaiyakuKakusenSetting)
                        Else
                            'すべて
                            meisai.名称 = "内訳_明細_単価_端数処理"
                            meisai.分類１ = "明細単価端数処理"
                            meisai.分類２ = "内訳"
                            meisai.設定区分 = "端数処理_明細_単価"
                            KeisanSetteiMeisaiCollection.Add(meisai)
                        End If

                        '二項目へ移行　内訳_含右大_N階層_明細_単価_端数処理
                        Dim meisaiNaiyakuKakusen_L0_ANY As Row_KeisanSettei_Meisai
                        ' A 含右大 row that has to be built takes a copy of the base row's value. The
                        ' copy happens only when the base row came from the saved list and holds a
                        ' value.
                        meisaiNaiyakuKakusen_L0_ANY = Get計算設定明細("", AlldataList)

                        If meisaiNaiyakuKakusen_L0_ANY Is Nothing Then
                            meisaiNaiyakuKakusen_L0_ANY = New Row_KeisanSettei_Meisai
                            meisaiNaiyakuKakusen_L0_ANY.名称 = "内訳_含右大_N階層_明細_単価_端数処理"
                            meisaiNaiyakuKakusen_L0_ANY.分類１ = "明細単価端数処理"
                            meisaiNaiyakuKakusen_L0_ANY.分類２ = "内訳"
                            meisaiNaiyakuKakusen_L0_ANY.名称_ID = "内訳_含右大_N階層_明細_単価_端数処理"
                            meisaiNaiyakuKakusen_L0_ANY.設定区分 = "端数処理_明細_単価"
                            If meisai IsNot Nothing Then
                                If meisai.設定値 IsNot Nothing Then
                                    meisaiNaiyakuKakusen_L0_ANY.設定値 = String.Copy(meisai.設定値)
                                End If
                            End If
                        End If

                        ' In this case the change handler is attached only to the 含右大 rows, not to
                        ' the 左大 rows. As in case 101, it is removed before it is added so that a
                        ' reused row is subscribed once.
                        RemoveHandler meisaiNaiyakuKakusen_L0_ANY.PropertyChanged, AddressOf 内訳明細単価端数処理設定Changed
                        AddHandler meisaiNaiyakuKakusen_L0_ANY.PropertyChanged, AddressOf 内訳明細単価端数処理設定Changed
                        KeisanSetteiMeisaiCollection.Add(meisaiNaiyakuKakusen_L0_ANY)

                        '三項目へ移行　内訳_左大_N階層_明細_単価_端数処理
                        Dim meisaiNaiyakuSadai_Gk_L0_ANY As Row_KeisanSettei_Meisai
                        ' The 左大 row is built the same way as the 含右大 row. It copies from the same
                        ' base row when that row was found and has a value.
                        meisaiNaiyakuSadai_Gk_L0_ANY = Get計算設定明細("", AlldataList)

                        If meisaiNaiyakuSadai_Gk_L0_ANY Is Nothing Then
                            meisaiNaiyakuSadai_Gk_L0_ANY = New Row_KeisanSettei_Meisai
                            meisaiNaiyakuSadai_Gk_L0_ANY.名称 = "内訳_左大_N階層_明細_単価_端数処理"
                            meisaiNaiyakuSadai_Gk_L0_ANY.分類１ = "明細単価端数処理"
                            meisaiNaiyakuSadai_Gk_L0_ANY.分類２ = "内訳"
                            meisaiNaiyakuSadai_Gk_L0_ANY.名称_ID = "内訳_左大_N階層_明細_単価_端数処理"
                            meisaiNaiyakuSadai_Gk_L0_ANY.設定区分 = "端数処理_明細_単価"
                            If meisai IsNot Nothing Then
                                If meisai.設定値 IsNot Nothing Then
                                    meisaiNaiyakuSadai_Gk_L0_ANY.設定値 = String.Copy(meisai.設定値)
                                End If
                            End If
                        End If
                        KeisanSetteiMeisaiCollection.Add(meisaiNaiyakuSadai_Gk_L0_ANY)


                        '内訳系（賃料）
                        meisai = Get計算設定明細("", AlldataList)


                        '賃料項目
                        If meisai Is Nothing Then
                            ' Unlike the non-賃料 base row, a missing 賃料 base row is built in meisai
                            ' itself. The derived rows below then test that new row, and they copy
                            ' only if it carries a value.
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "内訳_賃料_明細_単価_端数処理"
                            meisai.分類１ = "明細単価端数処理"
                            meisai.分類２ = "内訳（賃料）"
                            meisai.名称_ID = "内訳_賃料_明細_単価_端数処理"
                            meisai.設定区分 = "端数処理_明細_単価"
                        End If
                        KeisanSetteiMeisaiCollection.Add(meisai)

                        '二項目へ移行　内訳_含右大_N階層_賃料_明細_単価_端数処理
                        Dim meisaiNaiyakuKakusen_L0_ANY2 As Row_KeisanSettei_Meisai
                        ' The 含右大 賃料 row copies from the 賃料 base row under the same conditions as
                        ' the non-賃料 rows.
                        meisaiNaiyakuKakusen_L0_ANY2 = Get計算設定明細("", AlldataList)

                        If meisaiNaiyakuKakusen_L0_ANY2 Is Nothing Then
                            meisaiNaiyakuKakusen_L0_ANY2 = New Row_KeisanSettei_Meisai
                            meisaiNaiyakuKakusen_L0_ANY2.名称 = "内訳_含右大_N階層_賃料_明細_単価_端数処理"
                            meisaiNaiyakuKakusen_L0_ANY2.分類１ = "明細単価端数処理"
                            meisaiNaiyakuKakusen_L0_ANY2.分類２ = "内訳（賃料）"
                            meisaiNaiyakuKakusen_L0_ANY2.名称_ID = "内訳_含右大_N階層_賃料_明細_単価_端数処理"
                            meisaiNaiyakuKakusen_L0_ANY2.設定区分 = "端数処理_明細_単価"
                            If meisai IsNot Nothing Then
                                If meisai.設定値 IsNot Nothing Then
                                    meisaiNaiyakuKakusen_L0_ANY2.設定値 = String.Copy(meisai.設定値)
                                End If
                            End If
                        End If
                        ' As with the non-賃料 rows, the handler is attached only to the 含右大 賃料 row.
                        RemoveHandler meisaiNaiyakuKakusen_L0_ANY2.PropertyChanged, AddressOf 内訳明細単価端数処理設定Changed
                        AddHandler meisaiNaiyakuKakusen_L0_ANY2.PropertyChanged, AddressOf 内訳明細単価端数処理設定Changed
                        KeisanSetteiMeisaiCollection.Add(meisaiNaiyakuKakusen_L0_ANY2)

                        '三項目へ移行　内訳_左大_N階層_賃料_明細_単価_端数処理
                        Dim meisaiNaiyakuSadai_Gk_L0_ANY2 As Row_KeisanSettei_Meisai
                        ' The 左大 賃料 row copies from the 賃料 base row when one is present with a
                        ' value.
                        meisaiNaiyakuSadai_Gk_L0_ANY2 = Get計算設定明細("", AlldataList)

                        If meisaiNaiyakuSadai_Gk_L0_ANY2 Is Nothing Then
                            meisaiNaiyakuSadai_Gk_L0_ANY2 = New Row_KeisanSettei_Meisai
                            meisaiNaiyakuSadai_Gk_L0_ANY2.名称 = "内訳_左大_N階層_賃料_明細_単価_端数処理"
                            meisaiNaiyakuSadai_Gk_L0_ANY2.分類１ = "明細単価端数処理"
                            meisaiNaiyakuSadai_Gk_L0_ANY2.分類２ = "内訳（賃料）"
                            meisaiNaiyakuSadai_Gk_L0_ANY2.名称_ID = "内訳_左大_N階層_賃料_明細_単価_端数処理"
                            meisaiNaiyakuSadai_Gk_L0_ANY2.設定区分 = "端数処理_明細_単価"
                            If meisai IsNot Nothing Then
                                If meisai.設定値 IsNot Nothing Then
                                    meisaiNaiyakuSadai_Gk_L0_ANY2.設定値 = String.Copy(meisai.設定値)
                                End If
                            End If
                        End If
                        KeisanSetteiMeisaiCollection.Add(meisaiNaiyakuSadai_Gk_L0_ANY2)

                        ''''''''''''''''''''''''''''''''''''''''
                        ''内訳\共通費（各種積上げ）

                        meisai = Get計算設定明細("", AlldataList)

                        ' The base row for the 共通仮設費 (各種積上げ) unit-price rounding. If it is
                        ' missing, it is built separately and meisai stays Nothing, so the split
                        ' rows below start without a copy.
                        If meisai Is Nothing Then
                            Dim meisaiKyoutsuuhi_L0_ANY As New Row_KeisanSettei_Meisai
                            meisaiKyoutsuuhi_L0_ANY.名称 = "内訳_共通仮設費_明細_単価_端数処理"
                            meisaiKyoutsuuhi_L0_ANY.分類１ = "明細単価端数処理"
                            meisaiKyoutsuuhi_L0_ANY.分類２ = "内訳　共通費（各種積上げ）"
                            meisaiKyoutsuuhi_L0_ANY.名称_ID = "内訳_共通仮設費_明細_単価_端数処理"
                            meisaiKyoutsuuhi_L0_ANY.設定区分 = "端数処理_明細_単価"
                            KeisanSetteiMeisaiCollection.Add(meisaiKyoutsuuhi_L0_ANY)
                        Else
                            'すべてのレベル共通
                            meisai.名称 = "内訳_共通仮設費_明細_単価_端数処理"
                            meisai.分類１ = "明細単価端数処理"
                            meisai.分類２ = "内訳　共通費（各種積上げ）"
                            meisai.設定区分 = "端数処理_明細_単価"
                            KeisanSetteiMeisaiCollection.Add(meisai)
                        End If

                        Dim meisaiNaiyakuKouhi_kakusen_L0_ANY As Row_KeisanSettei_Meisai
                        ' The 共通仮設費 rounding is split into a 含右大 row and a 左大 row. Each copies the
                        ' base value only when the base row came from the saved list.
                        meisaiNaiyakuKouhi_kakusen_L0_ANY = Get計算設定明細("", AlldataList)

                        '共通費(各種積上げ) ＜N階層　，≦N階層と分割する //'0307164
                        If meisaiNaiyakuKouhi_kakusen_L0_ANY Is Nothing Then
                            meisaiNaiyakuKouhi_kakusen_L0_ANY = New Row_KeisanSettei_Meisai
                            meisaiNaiyakuKouhi_kakusen_L0_ANY.名称 = "内訳_共通仮設費_含右大_N階層_明細_単価_端数処理"
                            meisaiNaiyakuKouhi_kakusen_L0_ANY.分類１ = "明細単価端数処理"
                            meisaiNaiyakuKouhi_kakusen_L0_ANY.分類２ = "内訳"
                            meisaiNaiyakuKouhi_kakusen_L0_ANY.名称_ID = "内訳_共通仮設費_含右大_N階層_明細_単価_端数処理"
                            meisaiNaiyakuKouhi_kakusen_L0_ANY.設定区分 = "端数処理_明細_単価"
                            If meisai IsNot Nothing Then
                                If meisai.設定値 IsNot Nothing Then
                                    meisaiNaiyakuKouhi_kakusen_L0_ANY.設定値 = String.Copy(meisai.設定値)
                                End If
                            End If
                        End If
                        ' The handler goes only on the 含右大 共通仮設費 row.
                        RemoveHandler meisaiNaiyakuKouhi_kakusen_L0_ANY.PropertyChanged, AddressOf 内訳明細単価端数処理設定Changed
                        AddHandler meisaiNaiyakuKouhi_kakusen_L0_ANY.PropertyChanged, AddressOf 内訳明細単価端数処理設定Changed
                        KeisanSetteiMeisaiCollection.Add(meisaiNaiyakuKouhi_kakusen_L0_ANY)


                        'blnmod ADD1
                        '''三項目追加
                        Dim meisaiNaiyakuKakusen_sadai_L0_ANY As Row_KeisanSettei_Meisai
                        ' The 左大 共通仮設費 row. It has no change handler.
                        meisaiNaiyakuKakusen_sadai_L0_ANY = Get計算設定明細("", AlldataList)

                        If meisaiNaiyakuKakusen_sadai_L0_ANY Is Nothing Then
                            meisaiNaiyakuKakusen_sadai_L0_ANY = New Row_KeisanSettei_Meisai
                            meisaiNaiyakuKakusen_sadai_L0_ANY.名称 = "内訳_共通仮設費_左大_N階層_明細_単価_端数処理"
                            meisaiNaiyakuKakusen_sadai_L0_ANY.分類１ = "明細単価端数処理"
                            meisaiNaiyakuKakusen_sadai_L0_ANY.分類２ = "内訳"
                            meisaiNaiyakuKakusen_sadai_L0_ANY.名称_ID = "内訳_共通仮設費_左大_N階層_明細_単価_端数処理"
                            meisaiNaiyakuKakusen_sadai_L0_ANY.設定区分 = "端数処理_明細_単価"
                            If meisai IsNot Nothing Then
                                If meisai.設定値 IsNot Nothing Then
                                    meisaiNaiyakuKakusen_sadai_L0_ANY.設定値 = String.Copy(meisai.設定値)
                                End If
                            End If
                        End If
                        KeisanSetteiMeisaiCollection.Add(meisaiNaiyakuKakusen_sadai_L0_ANY)

                        'ここまでblnmod ADD1


                        ''''''''''''''''''''''

                        '内訳 (賃料)\共通費（各種積上げ）（賃料）

                        '・共通費(各種積上げ)に　~賃料　追加 //'0307.092
                        meisai = Get計算設定明細("", AlldataList)

                        ' A saved 共通仮設費 賃料 row has its 分類 fields reset. Its 名称 and 設定区分 are kept.
                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "内訳_共通仮設費_賃料_明細_単価_端数処理"
                            meisai.分類１ = "明細単価端数処理"
                            meisai.分類２ = "内訳　共通費（各種積上げ）（賃料）"
                            meisai.名称_ID = "内訳_共通仮設費_賃料_明細_単価_端数処理"
                            meisai.設定区分 = "端数処理_明細_単価"
                        Else
                            meisai.分類１ = "明細単価端数処理"
                            meisai.分類２ = "内訳　共通費（各種積上げ）（賃料）"
                        End If
                        KeisanSetteiMeisaiCollection.Add(meisai)

                        '二項目へ移行　内訳_共通仮設費_含右大_N階層_賃料_明細_単価_端数処理

                        Dim meisaiKouhi_kakusen_L0_ANY2 As Row_KeisanSettei_Meisai
                        ' The 含右大 共通仮設費 賃料 row copies from the 賃料 base row when that row holds a
                        ' value.
                        meisaiKouhi_kakusen_L0_ANY2 = Get計算設定明細("", AlldataList)

                        If meisaiKouhi_kakusen_L0_ANY2 Is Nothing Then
                            meisaiKouhi_kakusen_L0_ANY2 = New Row_KeisanSettei_Meisai
                            meisaiKouhi_kakusen_L0_ANY2.名称 = "内訳_共通仮設費_含右大_N階層_賃料_明細_単価_端数処理"
                            meisaiKouhi_kakusen_L0_ANY2.分類１ = "明細単価端数処理"
                            meisaiKouhi_kakusen_L0_ANY2.分類２ = "内訳（賃料）"
                            meisaiKouhi_kakusen_L0_ANY2.名称_ID = "内訳_共通仮設費_含右大_N階層_賃料_明細_単価_端数処理"
                            meisaiKouhi_kakusen_L0_ANY2.設定区分 = "端数処理_明細_単価"
                            If meisai IsNot Nothing Then
                                If meisai.設定値 IsNot Nothing Then
                                    meisaiKouhi_kakusen_L0_ANY2.設定値 = String.Copy(meisai.設定値)
                                End If
                            End If
                        End If
                        ' The handler is attached to the 含右大 賃料 row only.
                        RemoveHandler meisaiKouhi_kakusen_L0_ANY2.PropertyChanged, AddressOf 内訳明細単価端数処理設定Changed
                        AddHandler meisaiKouhi_kakusen_L0_ANY2.PropertyChanged, AddressOf 内訳明細単価端数処理設定Changed
                        KeisanSetteiMeisaiCollection.Add(meisaiKouhi_kakusen_L0_ANY2)

                        '三項目へ移行　内訳_共通仮設費_左大_N階層_賃料_明細_単価_端数処理
                        Dim meisaiKouhi_sadai_L0_ANY2 As Row_KeisanSettei_Meisai
                        ' The 左大 共通仮設費 賃料 row, copied under the same conditions and with no
                        ' handler.
                        meisaiKouhi_sadai_L0_ANY2 = Get計算設定明細("", AlldataList)

                        If meisaiKouhi_sadai_L0_ANY2 Is Nothing Then
                            meisaiKouhi_sadai_L0_ANY2 = New Row_KeisanSettei_Meisai
                            meisaiKouhi_sadai_L0_ANY2.名称 = "内訳_共通仮設費_左大_N階層_賃料_明細_単価_端数処理"
                            meisaiKouhi_sadai_L0_ANY2.分類１ = "明細単価端数処理"
                            meisaiKouhi_sadai_L0_ANY2.分類２ = "内訳（賃料）"
                            meisaiKouhi_sadai_L0_ANY2.名称_ID = "内訳_共通仮設費_左大_N階層_賃料_明細_単価_端数処理"
                            meisaiKouhi_sadai_L0_ANY2.設定区分 = "端数処理_明細_単価"
                            If meisai IsNot Nothing Then
                                If meisai.設定値 IsNot Nothing Then
                                    meisaiKouhi_sadai_L0_ANY2.設定値 = String.Copy(meisai.設定値)
                                End If
                            End If
                        End If
                        KeisanSetteiMeisaiCollection.Add(meisaiKouhi_sadai_L0_ANY2)

                        '標準追加
                        meisai = Get計算設定明細("", AlldataList)

                        ' 標準単価表 line unit-price rounding. A saved row keeps its value, and its
                        ' names and classification are reset.
                        If meisai Is Nothing Then
                            Dim meisaiHyoujunL0_ANY As New Row_KeisanSettei_Meisai
                            meisaiHyoujunL0_ANY.名称 = "標準単価表_明細_単価_端数処理"
                            meisaiHyoujunL0_ANY.分類１ = "明細単価端数処理"
                            meisaiHyoujunL0_ANY.分類２ = "標準単価表"
                            meisaiHyoujunL0_ANY.名称_ID = "標準単価表_明細_単価_端数処理"
                            meisaiHyoujunL0_ANY.設定区分 = "端数処理_明細_単価"
                            KeisanSetteiMeisaiCollection.Add(meisaiHyoujunL0_ANY)
                        Else
                            'すべて
                            meisai.名称 = "標準単価表_明細_単価_端数処理"
                            meisai.分類１ = "明細単価端数処理"
                            meisai.分類２ = "標準単価表"
                            meisai.設定区分 = "端数処理_明細_単価"
                            KeisanSetteiMeisaiCollection.Add(meisai)
                        End If

                        ' The 賃料 counterpart for 標準単価表. A saved row is used exactly as stored.
                        meisai = Get計算設定明細("", AlldataList)
                        If meisai Is Nothing Then
                            'blnmod1
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "標準単価表_賃料_明細_単価_端数処理"
                            meisai.分類１ = "明細単価端数処理"
                            meisai.分類２ = "標準単価表（賃料）"
                            meisai.名称_ID = "標準単価表_賃料_明細_単価_端数処理"
                            meisai.設定区分 = "端数処理_明細_単価"
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                        '施工P追加
                        meisai = Get計算設定明細("", AlldataList)

                        ' 施工Ｐ line unit-price rounding, refreshed the same way as the 標準単価表 row.
                        If meisai Is Nothing Then
                            Dim meisaiSekoL0_ANY As New Row_KeisanSettei_Meisai
                            meisaiSekoL0_ANY.名称 = "施工Ｐ_明細_単価_端数処理"
                            meisaiSekoL0_ANY.分類１ = "明細単価端数処理"
                            meisaiSekoL0_ANY.分類２ = "施工ﾊﾟｯｹｰｼﾞ単価表"
                            meisaiSekoL0_ANY.名称_ID = "施工Ｐ_明細_単価_端数処理"
                            meisaiSekoL0_ANY.設定区分 = "端数処理_明細_単価"
                            KeisanSetteiMeisaiCollection.Add(meisaiSekoL0_ANY)
                        Else
                            'すべて
                            meisai.名称 = "施工Ｐ_明細_単価_端数処理"
                            meisai.分類１ = "明細単価端数処理"
                            meisai.分類２ = "施工ﾊﾟｯｹｰｼﾞ単価表"
                            meisai.設定区分 = "端数処理_明細_単価"
                            KeisanSetteiMeisaiCollection.Add(meisai)
                        End If

                        ' The 賃料 counterpart for 施工Ｐ, used exactly as stored when present.
                        meisai = Get計算設定明細("", AlldataList)
                        If meisai Is Nothing Then
                            'blnmod1
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "施工Ｐ_賃料_明細_単価_端数処理"
                            meisai.分類１ = "明細単価端数処理"
                            meisai.分類２ = "施工ﾊﾟｯｹｰｼﾞ単価表（賃料）"
                            meisai.名称_ID = "施工Ｐ_賃料_明細_単価_端数処理"
                            meisai.設定区分 = "端数処理_明細_単価"
                        End If
                        KeisanSetteiMeisaiCollection.Add(meisai)

                        '特殊追加

                        meisai = Get計算設定明細("", AlldataList)

                        ' 特別単価表 line unit-price rounding.
                        If meisai Is Nothing Then
                            Dim meisaitokushu_ANY As New Row_KeisanSettei_Meisai
                            meisaitokushu_ANY.名称 = "特別単価表_明細_単価_端数処理"
                            meisaitokushu_ANY.分類１ = "明細単価端数処理"
                            meisaitokushu_ANY.分類２ = "特別単価表"
                            meisaitokushu_ANY.名称_ID = "特別単価表_明細_単価_端数処理"
                            meisaitokushu_ANY.設定区分 = "端数処理_明細_単価"
                            KeisanSetteiMeisaiCollection.Add(meisaitokushu_ANY)
                        Else
                            'すべて
                            meisai.名称 = "特別単価表_明細_単価_端数処理"
                            meisai.分類１ = "明細単価端数処理"
                            meisai.分類２ = "特別単価表"
                            meisai.設定区分 = "端数処理_明細_単価"
                            KeisanSetteiMeisaiCollection.Add(meisai)
                        End If

                        ' The 賃料 counterpart for 特別単価表.
                        meisai = Get計算設定明細("", AlldataList)
                        If meisai Is Nothing Then
                            'blnmod1
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "特別単価表_賃料_明細_単価_端数処理"
                            meisai.分類１ = "明細単価端数処理"
                            meisai.分類２ = "特別単価表（賃料）"
                            meisai.名称_ID = "特別単価表_賃料_明細_単価_端数処理"
                            meisai.設定区分 = "端数処理_明細_単価"
                        End If
                        KeisanSetteiMeisaiCollection.Add(meisai)

                        '機械運転追加


                        meisai = Get計算設定明細("", AlldataList)

                        ' 機械運転 line unit-price rounding.
                        If meisai Is Nothing Then
                            Dim meisaiKikaiL0_ANY As New Row_KeisanSettei_Meisai
                            meisaiKikaiL0_ANY.名称 = "機械運転_明細_単価_端数処理"
                            meisaiKikaiL0_ANY.分類１ = "明細単価端数処理"
                            meisaiKikaiL0_ANY.分類２ = "機械運転"
                            meisaiKikaiL0_ANY.名称_ID = "機械運転_明細_単価_端数処理"
                            meisaiKikaiL0_ANY.設定区分 = "端数処理_明細_単価"
                            KeisanSetteiMeisaiCollection.Add(meisaiKikaiL0_ANY)
                        Else
                            'すべて（0円未満切り捨ての状態最初から0円未満切り捨て)
                            meisai.名称 = "機械運転_明細_単価_端数処理"
                            meisai.分類１ = "明細単価端数処理"
                            meisai.分類２ = "機械運転"
                            meisai.設定区分 = "端数処理_明細_単価"
                            KeisanSetteiMeisaiCollection.Add(meisai)
                        End If

                        ' The 賃料 counterpart for 機械運転.
                        meisai = Get計算設定明細("", AlldataList)
                        If meisai Is Nothing Then
                            'blnmod1
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "機械運転_賃料_明細_単価_端数処理"
                            meisai.分類１ = "明細単価端数処理"
                            meisai.分類２ = "機械運転（賃料）"
                            meisai.名称_ID = "機械運転_賃料_明細_単価_端数処理"
                            meisai.設定区分 = "端数処理_明細_単価"
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                        Dim meisaiNaiyakuGoukei_ANY As Row_KeisanSettei_Meisai
                        ' The breakdown total rounding base row. The 含右大 and 左大 total rows below
                        ' copy from this variable, not from meisai.
                        meisaiNaiyakuGoukei_ANY = Get計算設定明細("", AlldataList)

                        '内訳 合計金額端数処理	
                        If meisaiNaiyakuGoukei_ANY Is Nothing Then
                            Dim mai1 As New Row_KeisanSettei_Meisai
                            mai1.名称 = "内訳_表題_合計_端数処理"
                            mai1.分類１ = "合計金額端数処理"
                            mai1.分類２ = "内訳"
                            mai1.名称_ID = "内訳_表題_合計_端数処理"
                            mai1.設定区分 = "端数処理_表題_合計"
                            KeisanSetteiMeisaiCollection.Add(mai1)

                        Else
                            'すべて
                            meisaiNaiyakuGoukei_ANY.名称 = "内訳_表題_合計_端数処理"
                            meisaiNaiyakuGoukei_ANY.分類１ = "合計金額端数処理"
                            meisaiNaiyakuGoukei_ANY.分類２ = "内訳"
                            meisaiNaiyakuGoukei_ANY.設定区分 = "端数処理_表題_合計"
                            KeisanSetteiMeisaiCollection.Add(meisaiNaiyakuGoukei_ANY)
                        End If

                        Dim meisaiNaiyakuGoukei_kakusen_ANY As Row_KeisanSettei_Meisai
                        meisaiNaiyakuGoukei_kakusen_ANY = Get計算設定明細("", AlldataList)

                        'blnmod ADD2
                        '二項目　含右大
                        If meisaiNaiyakuGoukei_kakusen_ANY Is Nothing Then
                            ' A new 含右大 total row is classified under 端数処理_明細_単価 and 分類１
                            ' "明細単価端数処理". It copies the base total value only when the base row
                            ' was found and has a value.
                            meisaiNaiyakuGoukei_kakusen_ANY = New Row_KeisanSettei_Meisai
                            meisaiNaiyakuGoukei_kakusen_ANY.名称 = "内訳_含右大_N階層_表題_合計_端数処理"
                            meisaiNaiyakuGoukei_kakusen_ANY.分類１ = "明細単価端数処理"
                            meisaiNaiyakuGoukei_kakusen_ANY.分類２ = "内訳"
                            meisaiNaiyakuGoukei_kakusen_ANY.名称_ID = "内訳_含右大_N階層_表題_合計_端数処理"
                            meisaiNaiyakuGoukei_kakusen_ANY.設定区分 = "端数処理_明細_単価"
                            If meisaiNaiyakuGoukei_ANY IsNot Nothing Then
                                If meisaiNaiyakuGoukei_ANY.設定値 IsNot Nothing Then
                                    meisaiNaiyakuGoukei_kakusen_ANY.設定値 = String.Copy(meisaiNaiyakuGoukei_ANY.設定値)
                                End If
                            End If
                        End If

                        ' Of the two split total rows, only the 含右大 one gets the handler.
                        RemoveHandler meisaiNaiyakuGoukei_kakusen_ANY.PropertyChanged, AddressOf 内訳明細単価端数処理設定Changed
                        AddHandler meisaiNaiyakuGoukei_kakusen_ANY.PropertyChanged, AddressOf 内訳明細単価端数処理設定Changed
                        KeisanSetteiMeisaiCollection.Add(meisaiNaiyakuGoukei_kakusen_ANY)

                        '自動計上系
                        Dim meisaiNaiyakuGoukei_KakusenSadai_ANY As Row_KeisanSettei_Meisai
                        meisaiNaiyakuGoukei_KakusenSadai_ANY = Get計算設定明細("", AlldataList)

                        'blnmod ADD3
                        '三項目　左大
                        If meisaiNaiyakuGoukei_KakusenSadai_ANY Is Nothing Then
                            ' The 左大 total row, copied from the same base total row.
                            meisaiNaiyakuGoukei_KakusenSadai_ANY = New Row_KeisanSettei_Meisai
                            meisaiNaiyakuGoukei_KakusenSadai_ANY.名称 = "内訳_左大_N階層_表題_合計_端数処理"
                            meisaiNaiyakuGoukei_KakusenSadai_ANY.分類１ = "明細単価端数処理"
                            meisaiNaiyakuGoukei_KakusenSadai_ANY.分類２ = "内訳"
                            meisaiNaiyakuGoukei_KakusenSadai_ANY.名称_ID = "内訳_左大_N階層_表題_合計_端数処理"
                            meisaiNaiyakuGoukei_KakusenSadai_ANY.設定区分 = "端数処理_明細_単価"
                            If meisaiNaiyakuGoukei_ANY IsNot Nothing Then
                                If meisaiNaiyakuGoukei_ANY.設定値 IsNot Nothing Then
                                    meisaiNaiyakuGoukei_KakusenSadai_ANY.設定値 = String.Copy(meisaiNaiyakuGoukei_ANY.設定値)
                                End If
                            End If
                        End If
                        KeisanSetteiMeisaiCollection.Add(meisaiNaiyakuGoukei_KakusenSadai_ANY)

                        'blnmod ADD3
                        'ここまで

                        'blnmod2
                        meisai = Get計算設定明細("", AlldataList)

                        ' The 共通仮設費 total rounding base row. A saved row keeps its 分類２.
                        If meisai Is Nothing Then
                            Dim meisai1 As New Row_KeisanSettei_Meisai
                            meisai1.名称 = "内訳_共通仮設費_表題_合計_端数処理"
                            meisai1.分類１ = "合計金額端数処理"
                            meisai1.分類２ = "内訳　共通費（各種積上げ）"
                            meisai1.名称_ID = "内訳_共通仮設費_表題_合計_端数処理"
                            meisai1.設定区分 = "端数処理_表題_合計"
                            KeisanSetteiMeisaiCollection.Add(meisai1)

                        Else
                            'すべて
                            meisai.名称 = "内訳_共通仮設費_表題_合計_端数処理"
                            meisai.分類１ = "合計金額端数処理"
                            meisai.設定区分 = "端数処理_表題_合計"
                            KeisanSetteiMeisaiCollection.Add(meisai)
                        End If

                        'blnmod2
                        Dim meisaiNaiyakuGoukei_kakusen_ANY2 As Row_KeisanSettei_Meisai

                        ' The 含右大 共通仮設費 total row. It copies from meisai, which is Nothing when
                        ' the base row had to be built.
                        meisaiNaiyakuGoukei_kakusen_ANY2 = Get計算設定明細("", AlldataList)

                        If meisaiNaiyakuGoukei_kakusen_ANY2 Is Nothing Then
                            meisaiNaiyakuGoukei_kakusen_ANY2 = New Row_KeisanSettei_Meisai
                            meisaiNaiyakuGoukei_kakusen_ANY2.名称 = "内訳_共通仮設費_含右大_N階層_表題_合計_端数処理"
                            meisaiNaiyakuGoukei_kakusen_ANY2.分類１ = "明細単価端数処理"
                            meisaiNaiyakuGoukei_kakusen_ANY2.分類２ = "内訳"
                            meisaiNaiyakuGoukei_kakusen_ANY2.名称_ID = "内訳_共通仮設費_含右大_N階層_表題_合計_端数処理"
                            meisaiNaiyakuGoukei_kakusen_ANY2.設定区分 = "端数処理_明細_単価"
                            If meisai IsNot Nothing Then
                                If meisai.設定値 IsNot Nothing Then
                                    meisaiNaiyakuGoukei_kakusen_ANY2.設定値 = String.Copy(meisai.設定値)
                                End If
                            End If
                        End If

                        ' The handler goes on the 含右大 共通仮設費 total row only.
                        RemoveHandler meisaiNaiyakuGoukei_kakusen_ANY2.PropertyChanged, AddressOf 内訳明細単価端数処理設定Changed
                        AddHandler meisaiNaiyakuGoukei_kakusen_ANY2.PropertyChanged, AddressOf 内訳明細単価端数処理設定Changed
                        KeisanSetteiMeisaiCollection.Add(meisaiNaiyakuGoukei_kakusen_ANY2)

                        Dim meisaiNaiyakuGoukei_KakusenSadai_ANY2 As Row_KeisanSettei_Meisai
                        meisaiNaiyakuGoukei_KakusenSadai_ANY2 = Get計算設定明細("", AlldataList)

                        ' A new 左大 共通仮設費 total row is classified under 端数処理_表題_合計, while the
                        ' matching 含右大 row is classified under 端数処理_明細_単価. Any code that filters
                        ' by 設定区分 sees these two rows in different groups.
                        If meisaiNaiyakuGoukei_KakusenSadai_ANY2 Is Nothing Then
                            meisaiNaiyakuGoukei_KakusenSadai_ANY2 = New Row_KeisanSettei_Meisai
                            meisaiNaiyakuGoukei_KakusenSadai_ANY2.名称 = "内訳_共通仮設費_左大_N階層_表題_合計_端数処理"
                            meisaiNaiyakuGoukei_KakusenSadai_ANY2.分類１ = "明細単価端数処理"
                            meisaiNaiyakuGoukei_KakusenSadai_ANY2.分類２ = "内訳"
                            meisaiNaiyakuGoukei_KakusenSadai_ANY2.名称_ID = "内訳_共通仮設費_左大_N階層_表題_合計_端数処理"
                            meisaiNaiyakuGoukei_KakusenSadai_ANY2.設定区分 = "端数処理_表題_合計"
                            If meisai IsNot Nothing Then
                                If meisai.設定値 IsNot Nothing Then
                                    meisaiNaiyakuGoukei_KakusenSadai_ANY2.設定値 = String.Copy(meisai.設定値)
                                End If
                            End If
                        End If
                        KeisanSetteiMeisaiCollection.Add(meisaiNaiyakuGoukei_KakusenSadai_ANY2)


                        'blnmod3
                        Dim meisaiNaiyakuGoukei_keyword As Row_KeisanSettei_Meisai
                        ' The keyword row for keyword-based breakdown totals. Its value always
                        ' comes from M8, and a saved value is replaced.
                        meisaiNaiyakuGoukei_keyword = Get計算設定明細("", AlldataList)

                        '内訳_キーワード指定_表題_合計_キーワード	内訳	合計金額端数処理	所属する表
                        If meisaiNaiyakuGoukei_keyword Is Nothing Then
                            meisaiNaiyakuGoukei_keyword = New Row_KeisanSettei_Meisai
                            meisaiNaiyakuGoukei_keyword.名称 = "内訳_キーワード指定_表題_合計_キーワード"
                            meisaiNaiyakuGoukei_keyword.分類１ = "合計金額端数処理"
                            meisaiNaiyakuGoukei_keyword.分類２ = "内訳"
                            meisaiNaiyakuGoukei_keyword.名称_ID = "内訳_キーワード指定_表題_合計_キーワード"
                            meisaiNaiyakuGoukei_keyword.設定区分 = "端数処理_表題_合計"
                        End If

                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisaiNaiyakuGoukei_keyword.設定値 = ""
                        Else
                            meisaiNaiyakuGoukei_keyword.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "内訳_キーワード指定_表題_合計_端数処理_キーワード")
                        End If
                        KeisanSetteiMeisaiCollection.Add(meisaiNaiyakuGoukei_keyword)


                        ' The rounding row that goes with the keyword. Only the keyword itself is
                        ' read from M8, so this row keeps its saved value.
                        meisai = Get計算設定明細("", AlldataList)

                        '内訳_キーワード指定_表題_合計_端数処理	内訳	合計金額端数処理	所属する表
                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "内訳_キーワード指定_表題_合計_端数処理"
                            meisai.分類１ = "合計金額端数処理"
                            meisai.分類２ = "内訳"
                            meisai.名称_ID = "内訳_キーワード指定_表題_合計_端数処理"
                            meisai.設定区分 = "端数処理_表題_合計"
                        End If


                        KeisanSetteiMeisaiCollection.Add(meisai)

                        Dim meisaiKouhi_Keyword As Row_KeisanSettei_Meisai
                        ' The keyword for 共通仮設費 totals, always read from M8. The value is "" when
                        ' M8 is Nothing.
                        meisaiKouhi_Keyword = Get計算設定明細("", AlldataList)
                        If meisaiKouhi_Keyword Is Nothing Then
                            meisaiKouhi_Keyword = New Row_KeisanSettei_Meisai
                            meisaiKouhi_Keyword.名称 = "内訳_共通仮設費_キーワード指定_表題_合計_キーワード"
                            meisaiKouhi_Keyword.分類１ = "合計金額端数処理"
                            meisaiKouhi_Keyword.分類２ = "内訳"
                            meisaiKouhi_Keyword.名称_ID = "内訳_共通仮設費_キーワード指定_表題_合計_キーワード"
                            meisaiKouhi_Keyword.設定区分 = "端数処理_表題_合計"
                        End If

                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisaiKouhi_Keyword.設定値 = ""
                        Else
                            meisaiKouhi_Keyword.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "内訳_共通仮設費_キーワード指定_表題_合計_端数処理_キーワード")
                        End If
                        KeisanSetteiMeisaiCollection.Add(meisaiKouhi_Keyword)

                        Dim mei0 As Row_KeisanSettei_Meisai
                        ' The 共通仮設費 keyword rounding row. A saved row is used as stored. A new row
                        ' is classified under 端数処理_明細_単価.
                        mei0 = Get計算設定明細("", AlldataList)

                        '内訳_共通仮設費_キーワード指定_表題_合計_端数処理	内訳	合計金額端数処理	所属する表
                        If mei0 Is Nothing Then
                            mei0 = New Row_KeisanSettei_Meisai
                            mei0.名称 = "内訳_共通仮設費_キーワード指定_表題_合計_端数処理"
                            mei0.分類１ = "合計金額端数処理"
                            mei0.分類２ = "内訳"
                            mei0.名称_ID = "内訳_共通仮設費_キーワード指定_表題_合計_端数処理"
                            mei0.設定区分 = "端数処理_明細_単価"
                        End If

                        KeisanSetteiMeisaiCollection.Add(mei0)

                        Dim strParamName As String

                        ' One per-unit amount rounding row for each of five table kinds. For
                        ' example, "施工Ｐ" gives the row "施工Ｐ_表題_単位当たり_端数処理" with 分類２
                        ' "施工ﾊﾟｯｹｰｼﾞ単価表", and "複合単価表" gets 分類２ "標準単価表-明細の単価表".
                        For Each param As String In {"標準単価表", "施工Ｐ", "特別単価表", "機械運転", "複合単価表"}
                            strParamName = param & "_表題_単位当たり_端数処理"

                            ' This lookup passes the composed name. A saved row keeps its value,
                            ' and its names and classifications are refreshed from the same
                            ' mapping used for new rows.
                            meisai = Get計算設定明細(strParamName, AlldataList)
                            If meisai Is Nothing Then

                                Dim mei2 As New Row_KeisanSettei_Meisai
                                mei2.名称 = strParamName

                                mei2.分類１ = "単位当たり金額端数処理"

                                If param = "施工Ｐ" Then
                                    mei2.分類２ = "施工ﾊﾟｯｹｰｼﾞ単価表"
                                ElseIf param = "複合単価表" Then
                                    mei2.分類２ = "標準単価表-明細の単価表"
                                Else
                                    mei2.分類２ = param
                                End If

                                mei2.名称_ID = strParamName
                                mei2.設定区分 = "端数処理_表題_単位当たり"
                                KeisanSetteiMeisaiCollection.Add(mei2)


                            Else
                                With meisai
                                    .名称 = strParamName

                                    .分類１ = "単位当たり金額端数処理"

                                    If param = "施工Ｐ" Then
                                        .分類２ = "施工ﾊﾟｯｹｰｼﾞ単価表"
                                    ElseIf param = "複合単価表" Then
                                        .分類２ = "標準単価表-明細の単価表"
                                    Else
                                        .分類２ = param
                                    End If

                                    .設定区分 = "端数処理_表題_単位当たり"

                                End With
                                KeisanSetteiMeisaiCollection.Add(meisai)
                            End If
                        Next

                        ' Whether 標準単価表 rounding is applied after the per-unit calculation.
                        Dim meisaiHyoujunPi As Row_KeisanSettei_Meisai
                        meisaiHyoujunPi = Get計算設定明細("", AlldataList)

                        If meisaiHyoujunPi Is Nothing Then
                            meisaiHyoujunPi = New Row_KeisanSettei_Meisai

                            meisaiHyoujunPi.名称_ID = "標準単価表_表題_単位当たり_単位当たり後に端数処理"
                            meisaiHyoujunPi.名称 = "標準単価表_表題_単位当たり_単位当たり計算の後に端数処理を行う"
                            meisaiHyoujunPi.分類１ = "標準単価表"
                            meisaiHyoujunPi.分類２ = "標準単価表"
                            meisaiHyoujunPi.設定区分 = "端数処理_表題_単位当たり"

                            meisaiHyoujunPi.設定値 = Boolean.FalseString
                        End If

                        ' Stored as "True" only when the trimmed M8 entry is exactly "1".
                        ' Otherwise, and also when M8 is Nothing, it is "False".
                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisaiHyoujunPi.設定値 = Boolean.FalseString
                        Else
                            meisaiHyoujunPi.設定値 = (SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "標準単価表表題単位当たり後に端数処理").Trim = "1").ToString

                        End If
                        KeisanSetteiMeisaiCollection.Add(meisaiHyoujunPi)


                    ' Rounding of aggregated rates. A saved row keeps its value, and its names and
                    ' classification are reset.
                    Case 170
                        '被集計率計算端数処理


                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "被集計率計算端数処理"
                            meisai.分類１ = "被集計率計算端数処理"
                            meisai.分類２ = "被集計率"
                            meisai.名称_ID = "被集計率計算端数処理"
                            meisai.設定区分 = "端数処理その他"
                            KeisanSetteiMeisaiCollection.Add(meisai)
                        Else
                            'すべて
                            meisai.名称 = "被集計率計算端数処理"
                            meisai.分類１ = "被集計率計算端数処理"
                            meisai.分類２ = "被集計率"
                            meisai.設定区分 = "端数処理その他"
                            KeisanSetteiMeisaiCollection.Add(meisai)
                        End If

                    ' Rounding for part aggregation. The value is extracted from T031_M031 by
                    ' Get部材集計端数処理設定Data, and a Nothing column gives "".
                    Case 171
                        ''部材集計端数処理
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "部材集計端数処理"
                            meisai.名称_ID = "部材集計端数処理"
                            meisai.分類１ = "部材集計端数処理"
                            meisai.分類２ = ""
                            meisai.設定区分 = "部材集計端数処理"
                            meisai.集計区分 = ""
                        End If

                        If Row設計書T031.T031_M031_端数処理_集計 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Get部材集計端数処理設定Data(Row設計書T031.T031_M031_端数処理_集計)
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Rounding for user aggregation, extracted from M031. The row object is also
                    ' kept in _ユーザー集計Meisai for direct access.
                    Case 172
                        ''ユーザー集計端数処理

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "ユーザー集計端数処理"
                            meisai.名称_ID = "ユーザー集計端数処理"
                            meisai.分類１ = "ユーザー集計端数処理"
                            meisai.分類２ = ""
                            meisai.設定区分 = "ユーザー集計端数処理"
                            meisai.集計区分 = ""
                        End If

                        If Row設計書T031.T031_M031_端数処理_集計 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Getユーザー集計端数処理設定Data(Row設計書T031.T031_M031_端数処理_集計)
                        End If

                        _ユーザー集計Meisai = meisai

                        KeisanSetteiMeisaiCollection.Add(meisai)

                    ' Whether expense-excluded aggregation is on. It is "True" only when the M031
                    ' entry "経費対象外集計" is "1", and "False" otherwise, including when M031 is
                    ' Nothing.
                    Case 173
                        ''経費対象外集計
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "経費対象外集計"
                            meisai.名称_ID = "経費対象外集計"
                            meisai.分類１ = "経費対象外集計"
                            meisai.分類２ = ""
                            meisai.設定区分 = "経費対象外集計端数処理"
                            meisai.集計区分 = ""
                        End If

                        If Row設計書T031.T031_M031_端数処理_集計 Is Nothing Then
                            meisai.設定値 = "False"
                        Else
                            meisai.設定値 = (SK.PrmGet(Row設計書T031.T031_M031_端数処理_集計, "経費対象外集計") = "1").ToString
                        End If

                        ' The flag row is kept on the object as well as added to the collection.
                        _経費対象外集計Meisai = meisai
                        KeisanSetteiMeisaiCollection.Add(meisai)

                        Dim mei As Row_KeisanSettei_Meisai

                        ''経費対象外集計端数処理
                        mei = Get計算設定明細("", AlldataList)

                        If mei Is Nothing Then
                            mei = New Row_KeisanSettei_Meisai
                            mei.名称 = "経費対象外集計端数処理"
                            mei.名称_ID = "経費対象外集計端数処理"
                            mei.分類１ = "経費対象外集計端数処理"
                            mei.分類２ = ""
                            mei.設定区分 = "経費対象外集計端数処理"
                            mei.集計区分 = ""
                        End If

                        If Row設計書T031.T031_M031_端数処理_集計 Is Nothing Then
                            mei.設定値 = ""
                        Else
                            mei.設定値 = Get経費対象外集計端数処理設定Data(Row設計書T031.T031_M031_端数処理_集計)
                        End If

                        KeisanSetteiMeisaiCollection.Add(mei)

                    ' Rounding for per-line user aggregation, extracted from M031. A saved row has
                    ' its display names reset.
                    Case 174
                        '明細ユーザー集計端数処理
                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "明細ユーザー集計端数処理"
                            meisai.名称_ID = "端数処理_集計"  '' 名称IDエラーだが互換性のためこのままとする
                            meisai.分類１ = "明細ユーザー集計端数処理"
                            meisai.分類２ = ""
                            meisai.設定区分 = "明細ユーザー集計端数処理"
                            meisai.集計区分 = ""
                        Else
                            meisai.名称 = "明細ユーザー集計端数処理"
                            meisai.分類１ = "明細ユーザー集計端数処理"
                            meisai.設定区分 = "明細ユーザー集計端数処理"
                        End If

                        If Row設計書T031.T031_M031_端数処理_集計 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = Get明細ユーザー集計端数処理設定Data(Row設計書T031.T031_M031_端数処理_集計)
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)


                    ' 施工パッケージ settings. When M8 holds a non-blank パラメータセンタ設定 entry, the 施工パッケージ
                    ' sub-setting is read from inside it. Otherwise the older direct M8 entry is
                    ' used.
                    Case 175
                        '施工P設定 ‘施工パッケージ設定' 
                        Dim sekopakkeijisotei As String


                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            sekopakkeijisotei = ""
                        Else
                            If Not String.IsNullOrWhiteSpace(SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "パラメータセンタ設定")) Then
                                sekopakkeijisotei = Getパラメータセンタ設定Sub設定(SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "パラメータセンタ設定"), "施工パッケージ設定")
                            Else
                                sekopakkeijisotei = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "施工パッケージ設定")
                            End If
                        End If

                        ' The view model follows this object's read-only state. It is published
                        ' through ViewModel_施工P設定 before it is loaded.
                        Dim pakkeiVM As New ViewModel_施工パッケージ設定

                        施工P設定 = sekopakkeijisotei

                        If Me.IsReadOnly Then
                            pakkeiVM.IsReadOnly = True
                        Else
                            pakkeiVM.IsReadOnly = False
                        End If


                        ViewModel_施工P設定 = pakkeiVM

                        Dim meisaiSekopakkeiSettei As Row_KeisanSettei_Meisai
                        meisaiSekopakkeiSettei = Get計算設定明細("", AlldataList)


                        If meisaiSekopakkeiSettei Is Nothing Then
                            meisaiSekopakkeiSettei = New Row_KeisanSettei_Meisai
                            meisaiSekopakkeiSettei.名称 = "施工パッケージ設定"
                            meisaiSekopakkeiSettei.名称_ID = "施工パッケージ設定"
                            meisaiSekopakkeiSettei.分類１ = "施工パッケージ設定"
                            meisaiSekopakkeiSettei.分類２ = ""
                            meisaiSekopakkeiSettei.設定区分 = "施工パッケージ設定"
                            meisaiSekopakkeiSettei.集計区分 = ""
                        End If

                        ' The call order matters. The template collection is created first, then
                        ' the saved text is loaded into it, then the tire carry-over flag from
                        ' case 93 is applied, and only after that is the save value read.
                        pakkeiVM.Creat施工パッケージ設定テンプレートCollection()
                        pakkeiVM.Load施工パッケージ設定(sekopakkeijisotei)
                        pakkeiVM.Setタイヤ損耗費引継ぎ(_blnタイヤ損耗費引継ぎ)
                        ' The save value includes the tire carry-over. It is stored in
                        ' 施工P設定_タイヤ損耗費引継反映後 and in the row, while 施工P設定 keeps the text as read.
                        Dim paramp = pakkeiVM.Get施工パッケージ設定値SaveValue()

                        施工P設定_タイヤ損耗費引継反映後 = paramp

                        meisaiSekopakkeiSettei.設定値 = paramp

                        ' The row object is kept on the view model for direct access.
                        _KeisanSetteiMeisai施工P = meisaiSekopakkeiSettei

                        KeisanSetteiMeisaiCollection.Add(meisaiSekopakkeiSettei)

                        ' A snapshot of the setting items only, taken after loading and after the
                        ' tire flag has been applied.
                        _Original施工P設定 = pakkeiVM.Get施工パッケージ設定値Only設定項目SaveValue(False, True)



                    ' Automatic build-up conditions, read with the same precedence as case 175:
                    ' first from inside パラメータセンタ設定 when that entry is non-blank, otherwise from
                    ' the direct M8 entry.
                    Case 176
                        Dim tumiagejouken As String

                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            tumiagejouken = ""
                        Else
                            If Not String.IsNullOrWhiteSpace(SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "パラメータセンタ設定")) Then
                                tumiagejouken = Getパラメータセンタ設定Sub設定(SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "パラメータセンタ設定"), "積み上げ条件自動設定")
                            Else
                                tumiagejouken = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "積み上げ条件自動設定")
                            End If
                        End If

                        ' The view model mirrors this object's read-only state. It is published
                        ' through ViewModel_積み上げ設定.
                        Dim vmtumiage = New ViewModel_積み上げ条件自動設定

                        積み上げ設定 = tumiagejouken

                        If Me.IsReadOnly Then
                            vmtumiage.IsReadOnly = True
                        Else
                            vmtumiage.IsReadOnly = False
                        End If


                        ViewModel_積み上げ設定 = vmtumiage


                        Dim meisaiSekopakkeiSettei As Row_KeisanSettei_Meisai
                        meisaiSekopakkeiSettei = Get計算設定明細("", AlldataList)

                        If meisaiSekopakkeiSettei Is Nothing Then
                            meisaiSekopakkeiSettei = New Row_KeisanSettei_Meisai
                            meisaiSekopakkeiSettei.名称 = "積み上げ条件自動設定"
                            meisaiSekopakkeiSettei.名称_ID = "積み上げ条件自動設定"
                            meisaiSekopakkeiSettei.分類１ = "積み上げ条件自動設定"
                            meisaiSekopakkeiSettei.分類２ = ""
                            meisaiSekopakkeiSettei.設定区分 = "積み上げ条件自動設定"
                            meisaiSekopakkeiSettei.集計区分 = ""
                        End If

                        ' The same sequence as case 175: create the template collection, load the
                        ' text, then read the save value. There is no tire flag step here.
                        vmtumiage.Creat施工パッケージ設定テンプレートCollection()
                        vmtumiage.Load施工パッケージ設定(tumiagejouken)
                        Dim paramp = vmtumiage.Get施工パッケージ設定値SaveValue()

                        meisaiSekopakkeiSettei.設定値 = paramp

                        _KeisanSetteiMeisai積み上げ = meisaiSekopakkeiSettei

                        KeisanSetteiMeisaiCollection.Add(meisaiSekopakkeiSettei)

                        'パラメータセンタ設定
                        Dim meisaiParamCenter As New Row_KeisanSettei_Meisai
                        meisaiParamCenter.名称 = "パラメータセンタ設定"
                        meisaiParamCenter.名称_ID = "パラメータセンタ設定"
                        meisaiParamCenter.分類１ = "パラメータセンタ設定"
                        meisaiParamCenter.分類２ = ""
                        meisaiParamCenter.設定区分 = "パラメータセンタ設定"
                        meisaiParamCenter.集計区分 = ""

                        Dim paramcenterstr As String = ""
                        ' A Nothing M8 column or a blank entry leaves the input as "".
                        If Row設計書T031.T031_M900_M_予備8 IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "パラメータセンタ設定")) Then
                            paramcenterstr = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "パラメータセンタ設定")
                        End If

                        Dim vmParamCenter As New ViewModel_パラメータセンタ設定一覧
                        vmParamCenter.Loadパラメータセンタ設定(paramcenterstr)

                        ' Each sub view model that the loader produced is given this object's
                        ' read-only state. Sub view models that are Nothing are skipped.
                        If vmParamCenter.ViewModel_自動計上設定 IsNot Nothing Then
                            vmParamCenter.ViewModel_自動計上設定.IsReadOnly = Me.IsReadOnly
                        End If
                        If vmParamCenter.ViewModel_設計書明細自動判定設定 IsNot Nothing Then
                            vmParamCenter.ViewModel_設計書明細自動判定設定.IsReadOnly = Me.IsReadOnly
                        End If
                        If vmParamCenter.ViewModel_基礎単価検索設定 IsNot Nothing Then
                            vmParamCenter.ViewModel_基礎単価検索設定.IsReadOnly = Me.IsReadOnly
                        End If
                        If vmParamCenter.ViewModel_設計書比較設定 IsNot Nothing Then
                            vmParamCenter.ViewModel_設計書比較設定.IsReadOnly = Me.IsReadOnly
                        End If
                        If vmParamCenter.ViewModel_直工機能設定 IsNot Nothing Then
                            vmParamCenter.ViewModel_直工機能設定.IsReadOnly = Me.IsReadOnly
                        End If
                        If vmParamCenter.ViewModel_単価表機能設定 IsNot Nothing Then
                            vmParamCenter.ViewModel_単価表機能設定.IsReadOnly = Me.IsReadOnly
                        End If
                        If vmParamCenter.ViewModel_基礎単価機能設定 IsNot Nothing Then
                            vmParamCenter.ViewModel_基礎単価機能設定.IsReadOnly = Me.IsReadOnly
                        End If
                        If vmParamCenter.ViewModel_印刷等出力機能設定 IsNot Nothing Then
                            vmParamCenter.ViewModel_印刷等出力機能設定.IsReadOnly = Me.IsReadOnly
                        End If
                        If vmParamCenter.ViewModel_基本入力設定 IsNot Nothing Then
                            vmParamCenter.ViewModel_基本入力設定.IsReadOnly = Me.IsReadOnly
                        End If
                        If vmParamCenter.ViewModel_自動読込設定 IsNot Nothing Then
                            vmParamCenter.ViewModel_自動読込設定.IsReadOnly = Me.IsReadOnly
                        End If

                        ' Every sub view model is published through this object's properties, even
                        ' when it is Nothing. ViewModel_テーブルパラメータ is published without a read-only
                        ' assignment.
                        ViewModel_自動計上設定 = vmParamCenter.ViewModel_自動計上設定
                        ViewModel_設計書明細自動判定設定 = vmParamCenter.ViewModel_設計書明細自動判定設定
                        ViewModel_基礎単価検索機能設定 = vmParamCenter.ViewModel_基礎単価検索設定
                        ViewModel_設計書比較設定 = vmParamCenter.ViewModel_設計書比較設定
                        ViewModel_直工機能設定 = vmParamCenter.ViewModel_直工機能設定
                        ViewModel_単価表機能設定 = vmParamCenter.ViewModel_単価表機能設定
                        ViewModel_基礎単価機能設定 = vmParamCenter.ViewModel_基礎単価機能設定
                        ViewModel_印刷等出力機能設定 = vmParamCenter.ViewModel_印刷等出力機能設定
                        ViewModel_基本入力設定 = vmParamCenter.ViewModel_基本入力設定
                        ViewModel_自動読込設定 = vmParamCenter.ViewModel_自動読込設定
                        ViewModel_テーブルパラメータ = vmParamCenter.ViewModel_テーブルパラメータ

                        ' The row value is the combined save value produced by the
                        ' parameter-center view model.
                        meisaiParamCenter.設定値 = vmParamCenter.Get施工パッケージ設定値SaveValue()

                        ' Runs only after the sub view models above have been published to this
                        ' object's properties.
                        _Originalパラメータセンタ設定 = Getパラメータセンタ設定UpdateValue()

                        KeisanSetteiMeisaiCollection.Add(meisaiParamCenter)

                    ' Piping-worker labor unit-price correction. The existing comment lists the
                    ' two M8 keys and their meanings.
                    Case 178
                        'workmod1

                        '労務費_配管工_補正率	M8キー情報 1〜
                        '労務費_配管工_補正端数処理	M8キー情報 1〜
                        'メイン名称	サブ名称	工事情報関連（D&E）	補正タイプ	デフォルト値
                        '配管工の労務単価補正	配管工単価補正	D	労務費_配管工_補正率	0.04
                        '配管工単価補正	端数処理	D	労務費_配管工_補正端数処理	0:計算式タイプΘ１準拠 1：当初ΘΦ方式 2：計算式タイプΦ１方式	0
                        '設定区分:労務補正

                        meisai = Get計算設定明細("", AlldataList)

                        If meisai Is Nothing Then
                            meisai = New Row_KeisanSettei_Meisai
                            meisai.名称 = "配管工の単価補正"
                            meisai.名称_ID = "配管工の労務単価補正"
                            meisai.分類１ = "配管工単価補正"
                            meisai.区分 = "D"
                            meisai.設定区分 = "労務補正"
                            meisai.集計区分 = ""
                        End If

                        ' The correction rate is the raw M8 entry "労務費_配管工_補正率". A value that
                        ' parses to exactly 0.04 is shown as "4%". For example, "0.040" becomes
                        ' "4%", while "0.05" stays "0.05".
                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisai.設定値 = ""
                        Else
                            meisai.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "労務費_配管工_補正率")
                            Dim outd As Decimal
                            If Not String.IsNullOrWhiteSpace(meisai.設定値) AndAlso Decimal.TryParse(meisai.設定値, outd) Then
                                If outd = 0.04 Then
                                    meisai.設定値 = "4%"
                                End If
                            End If


                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai)

                        ' The rounding row for this correction is always newly built. Its value is
                        ' the raw M8 entry "労務費_配管工_補正端数処理".
                        Dim meisai1 As New Row_KeisanSettei_Meisai
                        meisai1.名称 = "配管工単価補正端数処理"
                        meisai1.名称_ID = "配管工補正端数処理"
                        meisai1.分類１ = "配管工単価補正"
                        meisai1.分類２ = ""
                        meisai1.区分 = ""
                        meisai1.設定区分 = "労務補正"
                        meisai1.集計区分 = ""

                        If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                            meisai1.設定値 = ""
                        Else
                            meisai1.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "労務費_配管工_補正端数処理")
                        End If

                        KeisanSetteiMeisaiCollection.Add(meisai1)

                    ' Indices 0 through 14 are explicitly matched and do nothing.
                    Case 0 To 14

                End Select
            Next


            ' The per-detail-kind rounding rows are added only when Global_Variable is set.
            ' Otherwise the collection ends after the loop's rows.
            If Global_Variable IsNot Nothing Then
                Dim ParamName As String
                Dim kiso1 As String
                Dim strparamname As String

                Dim Shitei名称 As String = ""
                Dim Shitei表題名称 As String
                Dim Shitei小数表題名称 As String

                ' Both view models are created lazily and kept on the object. _vm明細種類別小数端数処理 is
                ' used below to find alias names for unit-rate rounding formulas.
                If _vm明細種類別端数処理 Is Nothing Then
                    _vm明細種類別端数処理 = New Kihon_ViewModel_明細種類別端数処理
                End If

                If _vm明細種類別小数端数処理 Is Nothing Then
                    _vm明細種類別小数端数処理 = New Kihon_ViewModel_明細種類別小数端数処理
                End If

                Dim hederkee As Row_KeisanSettei_Meisai

                ' Seven structural levels times four setting kinds. Each combination adds zero or
                ' more rows, depending on the level and kind handled below.
                For Each param As String In {"工事", "種目", "科目", "中科目", "細目", "別紙明細", "代価表"}
                    For Each naiyou As String In {"明細_金額", "表題_単位当たり", "基礎単価・損料単価", "明細_単価"}
                        ' Unit-price rounding rows exist only for 細目 and 別紙明細, one per kind (代価表
                        ' or 未設定). The format puts the kind in the middle, so 細目 with 代価表 gives
                        ' "細目_代価表_明細_単価_端数処理".
                        If naiyou = "明細_単価" Then
                            '単価 明細／代価表単位
                            If param = "細目" OrElse param = "別紙明細" Then
                                For Each 種類 In {"代価表", "未設定"}
                                    kiso1 = String.Format("{0}_{2}_{1}_端数処理", param, naiyou, 種類)
                                    strparamname = String.Format("{0}_{2}_{1}_端数処理", param, naiyou, 種類)

                                    ' The display name comes from Get明細種類置換え名称. When that call
                                    ' fails, the raw kind text is used.
                                    If Not Get明細種類置換え名称(種類, Shitei名称) Then
                                        Shitei名称 = 種類
                                    End If


                                    ' No value is assigned to these rows in this block. A saved
                                    ' row keeps its stored value, and a new row has whatever
                                    ' default the row type gives it.
                                    hederkee = Get計算設定明細(kiso1, AlldataList)
                                    If hederkee Is Nothing Then
                                        hederkee = New Row_KeisanSettei_Meisai
                                        hederkee.名称 = strparamname
                                        hederkee.名称_ID = kiso1
                                        hederkee.分類１ = param
                                        hederkee.分類２ = naiyou
                                        hederkee.分類３ = "端数処理"
                                        hederkee.名称_表示用 = Shitei名称
                                        hederkee.区分 = ""
                                        hederkee.設定区分 = "明細種類別端数処理"
                                        hederkee.集計区分 = 種類
                                    End If
                                    KeisanSetteiMeisaiCollection.Add(hederkee)
                                Next

                            End If
                        ElseIf naiyou = "明細_金額" Then
                            ' The line-amount rounding row for each level. For example, 工事 gives
                            ' "工事_明細_金額_端数処理", and its value comes from the M8 entries "工事明細丸め桁"
                            ' and "工事明細端数処理".
                            Shitei名称 = ""
                            kiso1 = String.Format("{0}_{1}_端数処理", param, naiyou)
                            strparamname = String.Format("{0}_{1}_端数処理", param, naiyou)

                            hederkee = Get計算設定明細(kiso1, AlldataList)
                            If hederkee Is Nothing Then
                                hederkee = New Row_KeisanSettei_Meisai
                                hederkee.名称 = strparamname
                                hederkee.名称_ID = kiso1
                                hederkee.分類１ = param
                                hederkee.分類２ = naiyou
                                hederkee.分類３ = "端数処理"
                                hederkee.名称_表示用 = "端数処理"
                                hederkee.区分 = ""
                                hederkee.設定区分 = "明細種類別端数処理"
                                hederkee.集計区分 = ""

                            End If


                            ' Reset here, but the converters in this block do not read it.
                            keytyoukoumeisaibjou丸め区分 = ""
                            If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                hederkee.設定値 = ""
                            Else
                                ParamName = ""
                                Shitei名称 = ""

                                ' Since this branch only runs for 明細_金額, the second test is the
                                ' one that applies. A successful conversion stores the setting
                                ' text and its condition expression. A failure blanks both.
                                If naiyou = "明細_単価" AndAlso Get明細金額端数処理From丸め桁And端数処理(SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "明細単価丸め桁"), SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "明細単価端数処理"), ParamName, 明細金額端数処理桁, True, Shitei名称) Then
                                    hederkee.設定値 = ParamName
                                    hederkee.条件式 = Shitei名称
                                ElseIf naiyou = "明細_金額" AndAlso Get明細金額端数処理From丸め桁And端数処理(SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "明細丸め桁"), SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "明細端数処理"), ParamName, 明細金額端数処理桁, True, Shitei名称) Then
                                    hederkee.設定値 = ParamName
                                    hederkee.条件式 = Shitei名称
                                Else
                                    hederkee.設定値 = ""
                                    hederkee.条件式 = ""
                                End If
                            End If

                            KeisanSetteiMeisaiCollection.Add(hederkee)

                            ' 細目 gets two more amount rows, one for 別紙明細 and one for 代価表. For
                            ' example, "細目_明細_金額_端数処理(別紙明細)" reads "細目明細別紙明細丸め桁" and
                            ' "細目明細別紙明細端数処理".
                            If param = "細目" Then
                                For Each 種類 In {"別紙明細", "代価表"}
                                    kiso1 = String.Format("{0}_{1}_端数処理({2})", param, naiyou, 種類)
                                    strparamname = String.Format("{0}_{1}_端数処理({2})", param, naiyou, 種類)

                                    hederkee = Get計算設定明細(kiso1, AlldataList)
                                    If hederkee Is Nothing Then
                                        hederkee = New Row_KeisanSettei_Meisai

                                        ' The display name is "端数処理 - " plus the replacement name,
                                        ' or plus the kind itself when no replacement exists.
                                        If Not Get明細種類置換え名称(種類, Shitei表題名称) Then
                                            Shitei表題名称 = 種類
                                        End If

                                        hederkee.名称 = strparamname
                                        hederkee.名称_ID = kiso1
                                        hederkee.分類１ = param
                                        hederkee.分類２ = naiyou
                                        hederkee.分類３ = "端数処理"
                                        hederkee.名称_表示用 = "端数処理 - " & Shitei表題名称
                                        hederkee.区分 = ""
                                        hederkee.設定区分 = "明細種類別端数処理"
                                        hederkee.集計区分 = 種類
                                    End If

                                    ' Within this loop, naiyou is 明細_金額, so the amount digits and
                                    ' method for the kind decide the value. A failed conversion
                                    ' blanks both fields.
                                    If naiyou = "明細_単価" Then
                                        If Get明細金額端数処理From丸め桁And端数処理(SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "明細単価" & 種類 & "丸め桁"), SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "明細単価" & 種類 & "端数処理"), ParamName, 明細金額端数処理桁, True, Shitei名称) Then
                                            hederkee.設定値 = ParamName
                                            hederkee.条件式 = Shitei名称
                                        Else
                                            hederkee.設定値 = ""
                                            hederkee.条件式 = ""
                                        End If
                                    ElseIf naiyou = "明細_金額" Then
                                        If Get明細金額端数処理From丸め桁And端数処理(SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "明細" & 種類 & "丸め桁"), SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "明細" & 種類 & "端数処理"), ParamName, 明細金額端数処理桁, True, Shitei名称) Then
                                            hederkee.設定値 = ParamName
                                            hederkee.条件式 = Shitei名称
                                        Else
                                            hederkee.設定値 = ""
                                            hederkee.条件式 = ""
                                        End If
                                    End If
                                    KeisanSetteiMeisaiCollection.Add(hederkee)
                                Next
                            ElseIf param = "別紙明細" OrElse param = "代価表" Then
                                For Each 種類 In {"代価表"}
                                    kiso1 = String.Format("{0}_{1}_端数処理({2})", param, naiyou, 種類)
                                    strparamname = String.Format("{0}_{1}_端数処理({2})", param, naiyou, 種類)

                                    hederkee = Get計算設定明細(kiso1, AlldataList)
                                    If hederkee Is Nothing Then
                                        hederkee = New Row_KeisanSettei_Meisai
                                        If Not Get明細種類置換え名称(種類, Shitei表題名称) Then
                                            Shitei表題名称 = 種類
                                        End If

                                        hederkee.名称 = strparamname
                                        hederkee.名称_ID = kiso1
                                        hederkee.分類１ = param
                                        hederkee.分類２ = naiyou
                                        hederkee.分類３ = "端数処理"
                                        hederkee.名称_表示用 = "端数処理 - " & Shitei表題名称
                                        hederkee.区分 = ""
                                        hederkee.設定区分 = "明細種類別端数処理"
                                        hederkee.集計区分 = 種類
                                    End If

                                    If naiyou = "明細_単価" Then
                                        If Get明細金額端数処理From丸め桁And端数処理(SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "明細単価" & 種類 & "丸め桁"), SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "明細単価" & 種類 & "端数処理"), ParamName, 明細金額端数処理桁, True, Shitei名称) Then
                                            hederkee.設定値 = ParamName
                                            hederkee.条件式 = Shitei名称
                                        Else
                                            hederkee.設定値 = ""
                                            hederkee.条件式 = ""
                                        End If
                                    ElseIf naiyou = "明細_金額" Then
                                        If Get明細金額端数処理From丸め桁And端数処理(SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "明細" & 種類 & "丸め桁"), SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "明細" & 種類 & "端数処理"), ParamName, 明細金額端数処理桁, True, Shitei名称) Then
                                            hederkee.設定値 = ParamName
                                            hederkee.条件式 = Shitei名称
                                        Else
                                            hederkee.設定値 = ""
                                            hederkee.条件式 = ""
                                        End If
                                    End If
                                    KeisanSetteiMeisaiCollection.Add(hederkee)
                                Next
                            End If

                        ElseIf naiyou = "表題_単位当たり" Then
                            ' The per-unit heading row for each level. For example, 種目 gives
                            ' "種目_表題_単位当たり_小数端数処理", read from the M8 entry "種目表題端数処理".
                            Shitei名称 = ""
                            kiso1 = String.Format("{0}_{1}_小数端数処理", param, naiyou)

                            hederkee = Get計算設定明細(kiso1, AlldataList)
                            If hederkee Is Nothing Then
                                hederkee = New Row_KeisanSettei_Meisai
                                hederkee.名称 = kiso1
                                hederkee.名称_ID = kiso1
                                hederkee.分類１ = param
                                hederkee.分類２ = naiyou
                                hederkee.分類３ = "小数端数処理"
                                hederkee.区分 = ""
                                hederkee.設定区分 = "明細種類別端数処理"
                                hederkee.集計区分 = ""

                            End If

                            If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                hederkee.設定値 = ""
                            Else

                                Dim paramvalue As String = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "表題端数処理")

                                ' First the T400 conversion is tried. If it fails, the text is
                                ' turned into key form and matched against the alias functions.
                                ' Text with no alias that contains "数値" is labelled "計算式". With a
                                ' name, the row stores the name and keeps the formula as 条件式.
                                ' Without one, both are blank.
                                If Not HasusyoriConvertFromOldDataToString("明細種類別小数端数処理", paramvalue, hederkee.設定値, T400_端数処理コンボMeisaiList) Then
                                    hederkee.設定値 = ""

                                    paramvalue = SK.KeywordHenkanToKey(paramvalue)

                                    Shitei名称 = _vm明細種類別小数端数処理.Getエイリアス関数From計算式For明細種類別単位当たり端数処理(paramvalue, T400_端数処理コンボMeisaiList)

                                    If Shitei名称 = "" AndAlso paramvalue.Contains("数値") Then
                                        Shitei名称 = "計算式"
                                    End If

                                    If Not String.IsNullOrEmpty(Shitei名称) Then
                                        hederkee.設定値 = Shitei名称
                                        hederkee.条件式 = paramvalue
                                    Else
                                        hederkee.設定値 = ""
                                        hederkee.条件式 = ""
                                    End If

                                End If
                            End If

                            KeisanSetteiMeisaiCollection.Add(hederkee)

                            ' The significant-digit row for each level's per-unit heading. It
                            ' holds the raw text of "{level}表題有効桁数" from M8.
                            kiso1 = String.Format("{0}_{1}_諸雑費有効桁", param, naiyou)

                            hederkee = Get計算設定明細(kiso1, AlldataList)
                            If hederkee Is Nothing Then
                                hederkee = New Row_KeisanSettei_Meisai
                                hederkee.名称 = kiso1
                                hederkee.名称_ID = kiso1
                                hederkee.分類１ = param
                                hederkee.分類２ = naiyou
                                hederkee.分類３ = "諸雑費有効桁"
                                hederkee.区分 = ""
                                hederkee.設定区分 = "明細種類別端数処理"
                                hederkee.集計区分 = ""

                            End If

                            If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                hederkee.設定値 = ""
                            Else
                                hederkee.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "表題有効桁数")
                            End If

                            KeisanSetteiMeisaiCollection.Add(hederkee)

                            ' 細目 also gets per-kind heading rows for 代価表 and 未設定. For example,
                            ' "細目_表題_単位当たり_小数端数処理(代価表)" reads "細目表題代価表端数処理".
                            If param = "細目" Then
                                For Each 種類 In {"代価表", "未設定"}
                                    kiso1 = String.Format("{0}_{1}_小数端数処理({2})", param, naiyou, 種類)
                                    strparamname = String.Format("{0}_{1}_小数端数処理({2})", param, naiyou, 種類)

                                    hederkee = Get計算設定明細(kiso1, AlldataList)
                                    If hederkee Is Nothing Then
                                        hederkee = New Row_KeisanSettei_Meisai
                                        If Not Get明細種類置換え名称(種類, Shitei小数表題名称) Then
                                            Shitei小数表題名称 = 種類
                                        End If

                                        hederkee.名称 = strparamname
                                        hederkee.名称_ID = kiso1
                                        hederkee.分類１ = param
                                        hederkee.分類２ = naiyou
                                        hederkee.分類３ = "小数端数処理"
                                        hederkee.名称_表示用 = "小数端数処理 - " & Shitei小数表題名称
                                        hederkee.区分 = ""
                                        hederkee.設定区分 = "明細種類別端数処理"
                                        hederkee.集計区分 = 種類
                                    End If

                                    ' A Nothing M8 column clears both the value and the condition
                                    ' of this per-kind row.
                                    If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                        hederkee.設定値 = ""
                                        hederkee.条件式 = ""

                                    Else

                                        Dim paramvalue As String = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "表題" & 種類 & "端数処理")

                                        ' The same conversion, alias and 計算式 fallback as the
                                        ' level-wide heading row, applied to the kind-specific M8
                                        ' entry.
                                        If Not HasusyoriConvertFromOldDataToString("明細種類別小数端数処理", paramvalue, hederkee.設定値, T400_端数処理コンボMeisaiList) Then
                                            hederkee.設定値 = ""

                                            paramvalue = SK.KeywordHenkanToKey(paramvalue)

                                            Shitei名称 = _vm明細種類別小数端数処理.Getエイリアス関数From計算式For明細種類別単位当たり端数処理(paramvalue, T400_端数処理コンボMeisaiList)

                                            If Shitei名称 = "" AndAlso paramvalue.Contains("数値") Then
                                                Shitei名称 = "計算式"
                                            End If

                                            If Not String.IsNullOrEmpty(Shitei名称) Then
                                                hederkee.設定値 = Shitei名称
                                                hederkee.条件式 = paramvalue
                                            Else
                                                hederkee.設定値 = ""
                                                hederkee.条件式 = ""
                                            End If

                                        End If

                                    End If

                                    KeisanSetteiMeisaiCollection.Add(hederkee)

                                    ' The per-kind significant-digit row. For example,
                                    ' "細目_表題_単位当たり_諸雑費有効桁(未設定)" reads "細目表題未設定有効桁数".
                                    kiso1 = String.Format("{0}_{1}_諸雑費有効桁({2})", param, naiyou, 種類)
                                    strparamname = String.Format("{0}_{1}_諸雑費有効桁({2})", param, naiyou, 種類)

                                    hederkee = Get計算設定明細(kiso1, AlldataList)
                                    If hederkee Is Nothing Then
                                        hederkee = New Row_KeisanSettei_Meisai
                                        If Not Get明細種類置換え名称(種類, Shitei小数表題名称) Then
                                            Shitei小数表題名称 = 種類
                                        End If
                                        hederkee.名称 = strparamname
                                        hederkee.名称_ID = kiso1
                                        hederkee.分類１ = param
                                        hederkee.分類２ = naiyou
                                        hederkee.分類３ = "諸雑費有効桁"
                                        hederkee.名称_表示用 = "諸雑費有効桁 - " & Shitei小数表題名称
                                        hederkee.区分 = ""
                                        hederkee.設定区分 = "明細種類別端数処理"
                                        hederkee.集計区分 = 種類
                                    End If

                                    If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                        hederkee.設定値 = ""
                                    Else
                                        hederkee.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "表題" & 種類 & "有効桁数")
                                    End If
                                    KeisanSetteiMeisaiCollection.Add(hederkee)
                                Next


                            ElseIf param = "代価表" Then
                                ' 代価表 gets the same two per-kind heading rows as 細目, for 代価表 and
                                ' 未設定.
                                For Each 種類 In {"代価表", "未設定"}

                                    kiso1 = String.Format("{0}_{1}_小数端数処理({2})", param, naiyou, 種類)
                                    strparamname = String.Format("{0}_{1}_小数端数処理({2})", param, naiyou, 種類)

                                    hederkee = Get計算設定明細(kiso1, AlldataList)
                                    If hederkee Is Nothing Then
                                        hederkee = New Row_KeisanSettei_Meisai
                                        If Not Get明細種類置換え名称(種類, Shitei小数表題名称) Then
                                            Shitei小数表題名称 = 種類
                                        End If

                                        hederkee.名称 = strparamname
                                        hederkee.名称_ID = kiso1
                                        hederkee.分類１ = param
                                        hederkee.分類２ = naiyou
                                        hederkee.分類３ = "小数端数処理"
                                        hederkee.名称_表示用 = "小数端数処理 - " & Shitei小数表題名称
                                        hederkee.区分 = ""
                                        hederkee.設定区分 = "明細種類別端数処理"
                                        hederkee.集計区分 = 種類
                                    End If


                                    If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                        hederkee.設定値 = ""
                                        hederkee.条件式 = ""
                                    Else

                                        Dim paramvalue As String = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "表題" & 種類 & "端数処理")

                                        ' The same three-step resolution: T400 conversion first,
                                        ' then an alias lookup on the key-form formula, then the
                                        ' "計算式" label for formulas containing "数値".
                                        If Not HasusyoriConvertFromOldDataToString("明細種類別小数端数処理", paramvalue, hederkee.設定値, T400_端数処理コンボMeisaiList) Then
                                            hederkee.設定値 = ""

                                            paramvalue = SK.KeywordHenkanToKey(paramvalue)

                                            Shitei名称 = _vm明細種類別小数端数処理.Getエイリアス関数From計算式For明細種類別単位当たり端数処理(paramvalue, T400_端数処理コンボMeisaiList)

                                            If Shitei名称 = "" AndAlso paramvalue.Contains("数値") Then
                                                Shitei名称 = "計算式"
                                            End If

                                            If Not String.IsNullOrEmpty(Shitei名称) Then
                                                hederkee.設定値 = Shitei名称
                                                hederkee.条件式 = paramvalue
                                            Else
                                                hederkee.設定値 = ""
                                                hederkee.条件式 = ""
                                            End If

                                        End If

                                    End If

                                    KeisanSetteiMeisaiCollection.Add(hederkee)

                                    ' The per-kind significant digits for 代価表, taken from
                                    ' "代価表表題{kind}有効桁数".
                                    kiso1 = String.Format("{0}_{1}_諸雑費有効桁({2})", param, naiyou, 種類)
                                    strparamname = String.Format("{0}_{1}_諸雑費有効桁({2})", param, naiyou, 種類)

                                    hederkee = Get計算設定明細(kiso1, AlldataList)
                                    If hederkee Is Nothing Then
                                        hederkee = New Row_KeisanSettei_Meisai
                                        If Not Get明細種類置換え名称(種類, Shitei小数表題名称) Then
                                            Shitei小数表題名称 = 種類
                                        End If
                                        hederkee.名称 = strparamname
                                        hederkee.名称_ID = kiso1
                                        hederkee.分類１ = param
                                        hederkee.分類２ = naiyou
                                        hederkee.分類３ = "諸雑費有効桁"
                                        hederkee.名称_表示用 = "諸雑費有効桁 - " & Shitei小数表題名称
                                        hederkee.区分 = ""
                                        hederkee.設定区分 = "明細種類別端数処理"
                                        hederkee.集計区分 = 種類
                                    End If

                                    If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                        hederkee.設定値 = ""
                                    Else
                                        hederkee.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "表題" & 種類 & "有効桁数")
                                    End If
                                    KeisanSetteiMeisaiCollection.Add(hederkee)

                                Next


                            ElseIf param = "別紙明細" Then
                                ' 別紙明細 gets per-kind heading rows only for 未設定.
                                For Each 種類 In {"未設定"}

                                    kiso1 = String.Format("{0}_{1}_小数端数処理({2})", param, naiyou, 種類)
                                    strparamname = String.Format("{0}_{1}_小数端数処理({2})", param, naiyou, 種類)

                                    hederkee = Get計算設定明細(kiso1, AlldataList)
                                    If hederkee Is Nothing Then
                                        hederkee = New Row_KeisanSettei_Meisai
                                        If Not Get明細種類置換え名称(種類, Shitei小数表題名称) Then
                                            Shitei小数表題名称 = 種類
                                        End If

                                        hederkee.名称 = strparamname
                                        hederkee.名称_ID = kiso1
                                        hederkee.分類１ = param
                                        hederkee.分類２ = naiyou
                                        hederkee.分類３ = "小数端数処理"
                                        hederkee.名称_表示用 = "小数端数処理 - " & Shitei小数表題名称
                                        hederkee.区分 = ""
                                        hederkee.設定区分 = "明細種類別端数処理"
                                        hederkee.集計区分 = 種類
                                    End If


                                    If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                        hederkee.設定値 = ""
                                        hederkee.条件式 = ""
                                    Else

                                        Dim paramvalue As String = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "表題" & 種類 & "端数処理")

                                        ' The T400 conversion first, then the alias lookup for
                                        ' 別紙明細's 未設定 rounding text.
                                        If Not HasusyoriConvertFromOldDataToString("明細種類別小数端数処理", paramvalue, hederkee.設定値, T400_端数処理コンボMeisaiList) Then
                                            hederkee.設定値 = ""

                                            paramvalue = SK.KeywordHenkanToKey(paramvalue)

                                            Shitei名称 = _vm明細種類別小数端数処理.Getエイリアス関数From計算式For明細種類別単位当たり端数処理(paramvalue, T400_端数処理コンボMeisaiList)

                                            If Shitei名称 = "" AndAlso paramvalue.Contains("数値") Then
                                                Shitei名称 = "計算式"
                                            End If

                                            If Not String.IsNullOrEmpty(Shitei名称) Then
                                                hederkee.設定値 = Shitei名称
                                                hederkee.条件式 = paramvalue
                                            Else
                                                hederkee.設定値 = ""
                                                hederkee.条件式 = ""
                                            End If

                                        End If

                                    End If

                                    KeisanSetteiMeisaiCollection.Add(hederkee)

                                    ' The 未設定 significant digits for 別紙明細, from "別紙明細表題未設定有効桁数".
                                    kiso1 = String.Format("{0}_{1}_諸雑費有効桁({2})", param, naiyou, 種類)
                                    strparamname = String.Format("{0}_{1}_諸雑費有効桁({2})", param, naiyou, 種類)

                                    hederkee = Get計算設定明細(kiso1, AlldataList)
                                    If hederkee Is Nothing Then
                                        hederkee = New Row_KeisanSettei_Meisai
                                        If Not Get明細種類置換え名称(種類, Shitei小数表題名称) Then
                                            Shitei小数表題名称 = 種類
                                        End If
                                        hederkee.名称 = strparamname
                                        hederkee.名称_ID = kiso1
                                        hederkee.分類１ = param
                                        hederkee.分類２ = naiyou
                                        hederkee.分類３ = "諸雑費有効桁"
                                        hederkee.名称_表示用 = "諸雑費有効桁 - " & Shitei小数表題名称
                                        hederkee.区分 = ""
                                        hederkee.設定区分 = "明細種類別端数処理"
                                        hederkee.集計区分 = 種類
                                    End If

                                    If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                        hederkee.設定値 = ""
                                    Else
                                        hederkee.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "表題" & 種類 & "有効桁数")
                                    End If
                                    KeisanSetteiMeisaiCollection.Add(hederkee)

                                Next
                            End If

                        ElseIf naiyou = "明細_数量" Then

                        ElseIf naiyou = "基礎単価・損料単価" Then
                            ' Basic and rental unit-price line rounding exists only for 細目, 別紙明細
                            ' and 代価表. For example, 細目 gives "細目_基礎単価・損料単価_明細単価端数処理" and reads
                            ' "細目基礎単価損料単価端数処理".
                            If param = "細目" OrElse param = "別紙明細" OrElse param = "代価表" Then
                                kiso1 = String.Format("{0}_{1}_明細単価端数処理", param, naiyou)
                                strparamname = String.Format("{0}_{1}_明細単価端数処理", param, naiyou)
                                hederkee = Get計算設定明細(kiso1, AlldataList)
                                If hederkee Is Nothing Then
                                    hederkee = New Row_KeisanSettei_Meisai
                                    hederkee.名称 = kiso1
                                    hederkee.名称_ID = kiso1
                                    hederkee.分類１ = param
                                    hederkee.分類２ = naiyou
                                    hederkee.分類３ = "明細単価端数処理"
                                    hederkee.区分 = ""
                                    hederkee.設定区分 = "明細種類別端数処理"
                                    hederkee.集計区分 = ""
                                End If


                                If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                                    hederkee.設定値 = ""
                                    hederkee.条件式 = ""
                                Else
                                    ParamName = ""
                                    Shitei名称 = ""
                                    ' A successful conversion stores the setting name, and its
                                    ' condition is turned into key form before it is kept. A
                                    ' failure blanks both.
                                    If Get基礎単価損料単価端数処理From端数処理(SK.PrmGet(Row設計書T031.T031_M900_M_予備8, param & "基礎単価損料単価端数処理"), ParamName, Shitei名称) Then
                                        Shitei名称 = SK.KeywordHenkanToKey(Shitei名称)
                                        hederkee.設定値 = ParamName
                                        hederkee.条件式 = Shitei名称
                                    Else
                                        hederkee.設定値 = ""
                                        hederkee.条件式 = ""
                                    End If

                                End If

                                KeisanSetteiMeisaiCollection.Add(hederkee)
                            End If
                        End If

                    Next
                Next

                ' Rounding for quantity rates and unit-price rates. For example, 数量率 gives the row
                ' "数量率_端数処理", built from the M8 entries "数量率丸め桁" and "数量率端数処理".
                For Each 項目 In {"数量率", "単価率"}
                    ParamName = String.Format("{0}_端数処理", 項目)

                    hederkee = Get計算設定明細(ParamName, AlldataList)
                    If hederkee Is Nothing Then
                        hederkee = New Row_KeisanSettei_Meisai
                        hederkee.名称 = ParamName
                        hederkee.名称_ID = ParamName
                        hederkee.名称_表示用 = "端数処理"
                        hederkee.分類１ = 項目
                        hederkee.分類２ = 項目
                        hederkee.区分 = ""
                        hederkee.設定区分 = "数量率端数処理"
                        hederkee.集計区分 = ""

                    End If

                    If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                        hederkee.設定値 = ""
                    Else
                        kiso1 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, String.Format("{0}丸め桁", 項目))
                        strparamname = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, String.Format("{0}端数処理", 項目))
                        ' ParamName held the lookup key, and from here it is reused as the
                        ' converter's output. It is cleared only after the row's names were set
                        ' from it.
                        ParamName = ""
                        Shitei名称 = ""

                        ' On success the row stores the combined setting and its condition. On
                        ' failure both are blank.
                        If Get明細金額端数処理From丸め桁And端数処理(kiso1, strparamname, ParamName, 明細金額端数処理桁, True, Shitei名称) Then
                            hederkee.設定値 = ParamName
                            hederkee.条件式 = Shitei名称
                        Else
                            hederkee.設定値 = ""
                            hederkee.条件式 = ""
                        End If

                    End If

                    KeisanSetteiMeisaiCollection.Add(hederkee)

                Next


                '資材単価単位換算端数処理
                Dim meisaisizaikakusen As New Row_KeisanSettei_Meisai
                meisaisizaikakusen.名称 = "資材単価単位換算端数処理_資材単価端数処理"
                meisaisizaikakusen.名称_ID = "資材単価単位換算端数処理"
                meisaisizaikakusen.分類１ = "資材単価"
                meisaisizaikakusen.分類２ = "単位換算"
                meisaisizaikakusen.区分 = ""
                meisaisizaikakusen.設定区分 = "資材単価端数処理"
                meisaisizaikakusen.集計区分 = ""
                meisaisizaikakusen.名称_表示用 = "資材単価単位換算端数処理"

                If Row設計書T031.T031_M900_M_予備8 Is Nothing Then
                    meisaisizaikakusen.設定値 = ""
                Else
                    meisaisizaikakusen.設定値 = SK.PrmGet(Row設計書T031.T031_M900_M_予備8, "資材単価単位換算端数処理")
                End If
                KeisanSetteiMeisaiCollection.Add(meisaisizaikakusen)


                '  'workmod1
                '1.	週休2日の補正　労務費の補正端数処理	
                '2.	週休2日の補正　機械経費（賃料）の補正端数処理	
                '3.	週休2日の補正　市場単価の補正端数処理	
                '4.	週休2日の補正　土木工事標準単価表の補正端数処理	


                For Each 種類 In {"労務費", "機械経費_賃料", "市場単価", "土木工事標準単価"}

                    ParamName = String.Format("週休２日_{0}_端数処理", 種類)

                    hederkee = Get計算設定明細(ParamName, AlldataList)
                    If hederkee Is Nothing Then

                        hederkee = New Row_KeisanSettei_Meisai

                        With hederkee
                            .名称_ID = ParamName
                            If 種類 = "機械経費_賃料" Then
                                .名称 = "週休２日の補正端数処理_機械経費（賃料）"
                                .名称_表示用 = "機械経費（賃料）"
                                .分類１ = "週休２日の補正端数処理"
                                .分類２ = "機械経費（賃料）"
                                .区分 = ""
                                .設定区分 = "週休２日の補正端数処理"
                                .集計区分 = ""
                            Else
                                .名称 = "週休２日の補正端数処理_" & 種類
                                .名称_表示用 = 種類
                                .分類１ = "週休２日の補正端数処理"
                                .分類２ = 種類
                                .区分 = ""
                                .設定区分 = "週休２日の補正端数処理"
                                .集計区分 = ""
                            End If
                        End With

                    End If

                    KeisanSetteiMeisaiCollection.Add(hederkee)

                Next

            End If


            ' The rounding collection is derived from the finished detail collection. It must be
            ' built after every row has been added.
            Dim 端数処理CollectionFromMeisai = Get計算設定端数処理From計算設定明細(KeisanSetteiMeisaiCollection)
            _KeisanSettei_HasusyoriCollection = 端数処理CollectionFromMeisai

            ' Both collections are published only after all rows are built. An exception earlier
            ' leaves the previous collections in place.
            _KeisanSettei_MeisaiCollection = KeisanSetteiMeisaiCollection

            ' The change flag is cleared once the rows are in place, so the freshly built list
            ' starts as unchanged.
            _ChangedKeisanSetteiMeisai = False
            GItoGYConvert = GItoGYConvertFlag

            ' The header receives a list snapshot of the collection and is serialized next.
            _Row_KeisanSettei_Header.Row_KeisanSettei_Meisai1 = KeisanSetteiMeisaiCollection.ToList


            Dim outraw As String = ""

            Dim save As New KeisanSettei_LoadAndSave

            ' The rebuilt header is serialized again, and the result replaces the original string.
            ' If serialization fails, the method returns False, but the collections and the header
            ' list assigned above stay set.
            If save.Keisansetei_Hozon_Main(outraw, _Row_KeisanSettei_Header) Then
                _OriginalKeisanSetteiString = outraw
            Else
                Return False
            End If

            Return True
        Catch ex As Exception
            ' The message is written to the event log, and the caller only sees False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Error, 1)
            Return False
        End Try
    End Function

End Class

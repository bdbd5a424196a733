''' <summary>
''' Three search view models share the base Select_ViewModel_Kensaku and differ by which
''' master-search view model each constructor puts into ViewModel_マスター検索1.
''' Select_ViewModel_Kensaku_基礎単価 adds two overrides. 検索後処理 walks the search results and fills each
''' row's price, source, type, area, date and comparison fields from lookup data stored in
''' Application.Current.Properties. 単価適用日の切り替え rebuilds the kihon_vm_単価詳細設定 collections that 検索後処理
''' later scans to map a table order to a table serial, so the comparison price appears only after
''' that method has run at least once.
''' </summary>
Public Class Select_ViewModel_Kensaku_単価表
    Inherits Select_ViewModel_Kensaku

    Public Sub New()
        ' The base class holds ViewModel_マスター検索1; this constructor only chooses the concrete
        ' search view model placed there.
        ViewModel_マスター検索1 = New H2Classes.ViewModel.ViewModel_マスター検索_単価表
    End Sub

End Class

''' <summary>
''' Same pattern as Select_ViewModel_Kensaku_単価表, with the 単価表_機械運転 search view model and no
''' overrides.
''' </summary>
Public Class Select_ViewModel_Kensaku_単価表_機械運転
    Inherits Select_ViewModel_Kensaku

    Public Sub New()
        ViewModel_マスター検索1 = New H2Classes.ViewModel.ViewModel_マスター検索_単価表_機械運転
    End Sub

End Class

''' <summary>
''' Besides choosing its search view model, this class post-processes each result row to attach
''' price data and reacts to a change of 単価適用日.
''' </summary>
Public Class Select_ViewModel_Kensaku_基礎単価
    Inherits Select_ViewModel_Kensaku

    ''' <summary>
    ''' Read once when the instance is created. If "dataset_sonota" is absent or of another type
    ''' this is Nothing, and building the 県コード query in 検索後処理 throws, which that method's catch
    ''' turns into a False result.
    ''' </summary>
    Private _dsSonota As H2Classes.Model.DataSet_Sonota = TryCast(Application.Current.Properties("dataset_sonota"), H2Classes.Model.DataSet_Sonota)

    ''' <summary>
    ''' Shared between the two overrides: 単価適用日の切り替え fills _clt単価詳細設定_基礎 here, and 検索後処理 searches it
    ''' by Order to find a TankaKijyunTable serial.
    ''' </summary>
    Private kihon_vm_単価詳細設定 As New H2Classes.ViewModel.Kihon_ViewModel_単価詳細設定

    Public Sub New()
        ViewModel_マスター検索1 = New H2Classes.ViewModel.ViewModel_マスター検索_基礎単価
    End Sub

    ''' <summary>
    ''' Returns True when all rows were processed or nothing was to be done, and False after logging
    ''' any exception. Rows already updated before an exception keep their new values, since the
    ''' list items are changed in place.
    ''' </summary>
    Friend Overrides Function 検索後処理(lst検索結果 As List(Of H2Classes.Model.Row_Select_検索結果)) As Boolean
        Try
            Dim dtStart = Now
            ' Without both IDs no lookup is attempted, the rows are left as they are, and the
            ' method still returns True.
            If Not String.IsNullOrEmpty(ViewModel_Data.設計書ID) And Not String.IsNullOrEmpty(ViewModel_Data.積算ID) Then
                Dim vm As New H2Classes.ViewModel.ViewModel_KisoTanka
                Dim vm_kisotanka As New H2Classes.ViewModel.ViewModel_Tanka
                Dim sk_clac As New SkClasses.Common.SkStringMath.SkStringData
                Dim vm_単価詳細設定 As New H2Classes.ViewModel.ViewModel_単価詳細設定
                Dim lst_row_tankaname = New List(Of H2Classes.Model.Row_TankaName)

                ' Per-row work runs only when ViewModel_Data is a Select_ViewModel_Data_基礎単価;
                ' other data types leave every row untouched.
                Dim vm_sender As Select_ViewModel_Data_基礎単価 = TryCast(ViewModel_Data, Select_ViewModel_Data_基礎単価)

                Dim dic_yuusenjyun_dataset0 = Application.Current.Properties("dic_sekkeisyo_kisotanka_yuusenjun_dataset0")
                ' Maps a key built from 積算ID, a carriage return and the two-digit table order to
                ' an index in lst_tankaname. If this entry is missing, the first ContainsKey call
                ' throws and the method returns False.
                Dim dic_yuusenjyun_tankaname0 As Dictionary(Of String, Integer) = TryCast(Application.Current.Properties("dic_sekkeisyo_kisotanka_yuusenjun_tankaname0"), Dictionary(Of String, Integer))

                Dim lst_tankasyurui As List(Of H2Classes.Model.Row_TankaSyurui) = TryCast(Application.Current.Properties("lst_tankasyurui"), List(Of H2Classes.Model.Row_TankaSyurui))
                Dim 単価種類 As H2Classes.Model.Row_TankaSyurui = Nothing

                Dim lst_tankaname As List(Of H2Classes.Model.Row_TankaName) = TryCast(Application.Current.Properties("lst_tankaname"), List(Of H2Classes.Model.Row_TankaName))
                Dim 採用単価 As H2Classes.Model.Row_TankaName = Nothing

                ' Prefecture-code rows from T400, used further down to find the name that prefixes
                ' a ChikuName. The query is deferred and is re-enumerated for each result row.
                Dim chikus = From row In _dsSonota.T400
                             Where row.A000_名称_区分 = "県コード"

                Dim i As Integer = 1
                For Each row_基礎単価 As H2Classes.Model.Row_Select_検索結果 In lst検索結果
                    If row_基礎単価 IsNot Nothing Then
                        ' Rows that are not Row_Select_検索結果_基礎単価 are skipped silently.
                        Dim row As H2Classes.Model.Row_Select_検索結果_基礎単価 = TryCast(row_基礎単価, H2Classes.Model.Row_Select_検索結果_基礎単価)
                        If row IsNot Nothing Then

                            If vm_sender IsNot Nothing Then
                                Dim sw_table As Integer
                                Dim int_kisotanka_dataset_No As Integer
                                Dim int_kisotanka_Sentaku_Hyoujyun_User As Integer
                                Dim int_kisotanka_data_index As Integer
                                Dim bln_kisotannka_keisan_flag As Boolean
                                Dim db_tanka As Decimal

                                '行の基礎単価の単価
                                db_tanka = 0
                                ' Reset before lookup so that a row with no usable data shows a
                                ' price of 0 and the type "見積単価".
                                row.単価 = 0
                                row.単価種類 = "見積単価"
                                ' With _bln検索後単価取得 False the reset values above are all the row
                                ' gets.
                                If _bln検索後単価取得 = True Then
                                    ' After this call the code treats sw_table,
                                    ' int_kisotanka_Sentaku_Hyoujyun_User,
                                    ' int_kisotanka_dataset_No, int_kisotanka_data_index and
                                    ' bln_kisotannka_keisan_flag as describing the record chosen
                                    ' for row.ID. A False result or a False flag leaves the row at
                                    ' its reset values.
                                    If vm.Get_KisoTanka_Tanka(ViewModel_Data.設計書ID, ViewModel_Data.積算ID, -1, row.ID, sw_table,
                                                          int_kisotanka_Sentaku_Hyoujyun_User, int_kisotanka_dataset_No,
                                                          int_kisotanka_data_index, bln_kisotannka_keisan_flag) Then
                                        If bln_kisotannka_keisan_flag Then
                                            ' Each of the three keys is added or overwritten, so
                                            ' the dictionary ends up holding the values of the
                                            ' last row processed. When "dic_calc_data" is absent
                                            ' this bookkeeping is skipped.
                                            Dim dic = TryCast(Application.Current.Properties("dic_calc_data"), Dictionary(Of String, Integer))
                                            If dic IsNot Nothing Then
                                                If Not dic.ContainsKey("Kisotanka_Tanka_Senyou_Hyoujyun_User") Then
                                                    dic.Add("Kisotanka_Tanka_Senyou_Hyoujyun_User", int_kisotanka_Sentaku_Hyoujyun_User)
                                                Else
                                                    dic("Kisotanka_Tanka_Senyou_Hyoujyun_User") = int_kisotanka_Sentaku_Hyoujyun_User
                                                End If
                                                If Not dic.ContainsKey("Kisotanka_Tanka_Dataset_No") Then
                                                    dic.Add("Kisotanka_Tanka_Dataset_No", int_kisotanka_dataset_No)
                                                Else
                                                    dic("Kisotanka_Tanka_Dataset_No") = int_kisotanka_dataset_No
                                                End If
                                                If Not dic.ContainsKey("Kisotanka_Tanka_Data_Index") Then
                                                    dic.Add("Kisotanka_Tanka_Data_Index", int_kisotanka_data_index)
                                                Else
                                                    dic("Kisotanka_Tanka_Data_Index") = int_kisotanka_data_index
                                                End If
                                            End If

                                            ' A per-設計書ID dictionary is stored under the prefix
                                            ' plus 設計書ID, created empty when no Dictionary(Of
                                            ' String, Integer) is stored there before
                                            ' ViewModel_Calc is built.
                                            Dim dic_index = Application.Current.Properties("dic_sekkeisyo_index_t042_l001_l002_i000_a001" & ViewModel_Data.設計書ID)
                                            If Not TypeOf (dic_index) Is Dictionary(Of String, Integer) Then
                                                Application.Current.Properties.Add("dic_sekkeisyo_index_t042_l001_l002_i000_a001" & ViewModel_Data.設計書ID, New Dictionary(Of String, Integer))

                                            End If

                                            Dim c As New H2Classes.ViewModel.ViewModel_Calc(ViewModel_Data.設計書ID)
                                            ' 1 reads T110 of a standard DataSet and 2 reads T210
                                            ' of a user DataSet. For 0 or any other value no price
                                            ' is read, but the type and area lookup below still
                                            ' runs.
                                            Select Case int_kisotanka_Sentaku_Hyoujyun_User
                                                Case 1
                                                    ' The DataSet key is the prefix followed by the
                                                    ' dataset number, for example
                                                    ' "dataset_hyoujyun_kisotanka2" for number 2.
                                                    ' int_kisotanka_data_index is the row position
                                                    ' within T110.
                                                    Dim row_kisotanka As H2Classes.Model.DataSet_Hyoujyun_KisoTanka.T110Row = TryCast(Application.Current.Properties("dataset_hyoujyun_kisotanka" & int_kisotanka_dataset_No.ToString), H2Classes.Model.DataSet_Hyoujyun_KisoTanka).T110(int_kisotanka_data_index)
                                                    Dim str_m900 As String
                                                    If row_kisotanka.IsM900_M_予備1Null Then
                                                        str_m900 = ""
                                                    Else
                                                        str_m900 = row_kisotanka.M900_M_予備1
                                                    End If
                                                    ' When 単価の表示条件 rejects the M900 text, 単価 stays 0 and
                                                    ' 資料名 keeps its previous value.
                                                    If 単価の表示条件(str_m900) Then
                                                        Dim 単価の集計_計算 = False
                                                        Dim str_単位換算結果 As String = ""
                                                        ' A non-empty M020 expression takes priority over
                                                        ' C010. It is passed to c.Calc in str_単位換算結果, and
                                                        ' that same variable is parsed as a Decimal
                                                        ' afterwards.
                                                        If Not row_kisotanka.IsM020_単位換算式Null Then
                                                            str_単位換算結果 = row_kisotanka.M020_単位換算式
                                                            If Not String.IsNullOrEmpty(str_単位換算結果) Then
                                                                Dim str_msg_err As String = ""
                                                                If c.Calc(101, 256, ViewModel_Data.設計書ID, ViewModel_Data.積算ID, 0, 0, "", ViewModel_Data.歩掛年月日, 0, str_単位換算結果, str_msg_err) Then
                                                                    Dim tmp As Decimal = 0
                                                                    ' Only a successful parse counts as computed. A
                                                                    ' False from Calc or a non-numeric result falls
                                                                    ' through to C010.
                                                                    If Decimal.TryParse(str_単位換算結果, tmp) Then
                                                                        db_tanka = tmp
                                                                        row.単価 = tmp
                                                                        単価の集計_計算 = True
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                        ' Fallback when there is no expression, the
                                                        ' evaluation failed, or the result did not parse. A
                                                        ' null C010 leaves the price at 0.
                                                        If Not 単価の集計_計算 Then
                                                            If Not row_kisotanka.IsC010_単価Null Then
                                                                db_tanka = row_kisotanka.C010_単価
                                                                row.単価 = row_kisotanka.C010_単価
                                                            End If
                                                        End If
                                                        If Not row_kisotanka.IsM900_M_予備1Null Then
                                                            '資料名
                                                            row.資料名 = sk_clac.PrmGet(row_kisotanka.M900_M_予備1, "資料")
                                                            Dim str_物調経調単価 As String = sk_clac.PrmGet(row_kisotanka.M900_M_予備1, "作元")
                                                            ' The combined case must be tested first, because
                                                            ' each single-source branch below would also match
                                                            ' it. Here 作元 holds two numbers separated by "･".
                                                            ' For "100･120" the result is 物調単価 100 and 経調単価 120.
                                                            ' Any other piece count sets neither field, and a
                                                            ' piece that does not parse leaves only its own
                                                            ' field unset.
                                                            If row.資料名.Contains("建設物価") And row.資料名.Contains("積算資料") Then
                                                                Dim splits = str_物調経調単価.Split("･"c)
                                                                If splits.Length = 2 Then
                                                                    Dim Tm As Decimal
                                                                    If Decimal.TryParse(splits(0), Tm) Then
                                                                        row.物調単価 = Tm
                                                                    End If
                                                                    If Decimal.TryParse(splits(1), Tm) Then
                                                                        row.経調単価 = Tm
                                                                    End If
                                                                End If
                                                            ElseIf row.資料名.Contains("建設物価") Then
                                                                ' A single source puts the whole 作元 value into its
                                                                ' field; text that does not parse leaves 物調単価
                                                                ' unchanged.
                                                                Dim Tm As Decimal
                                                                If Decimal.TryParse(str_物調経調単価, Tm) Then
                                                                    row.物調単価 = Tm
                                                                End If

                                                            ElseIf row.資料名.Contains("積算資料") Then
                                                                ' Same as the branch above, but the value goes to
                                                                ' 経調単価.
                                                                Dim Tm As Decimal
                                                                If Decimal.TryParse(str_物調経調単価, Tm) Then
                                                                    row.経調単価 = Tm
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Case 2
                                                    ' User rows use C010 and 資料名 only. There is no
                                                    ' unit-conversion expression and no 物調単価 or 経調単価.
                                                    Dim row_kisotanka As H2Classes.Model.DataSet_User_KisoTanka.T210Row = TryCast(Application.Current.Properties("dataset_user_kisotanka" & int_kisotanka_dataset_No.ToString), H2Classes.Model.DataSet_User_KisoTanka).T210(int_kisotanka_data_index)
                                                    Dim str_m900 As String = ""
                                                    If Not row_kisotanka.IsM900_M_予備1Null Then
                                                        str_m900 = row_kisotanka.M900_M_予備1
                                                    End If
                                                    ' The same display rule as in the standard branch
                                                    ' applies. A rejected row keeps 単価 at 0.
                                                    If 単価の表示条件(str_m900) Then
                                                        If Not row_kisotanka.IsC010_単価Null Then
                                                            db_tanka = row_kisotanka.C010_単価
                                                            row.単価 = row_kisotanka.C010_単価
                                                        End If
                                                        If Not row_kisotanka.IsM900_M_予備1Null Then
                                                            '資料名
                                                            row.資料名 = sk_clac.PrmGet(row_kisotanka.M900_M_予備1, "資料")
                                                        End If
                                                    End If
                                                ' No record to read; the row keeps 単価 0 and 単価種類
                                                ' "見積単価" unless the lookup below changes the type.
                                                Case 0
                                            End Select

                                            ' The key joins 積算ID, a carriage return and sw_table
                                            ' padded to two digits, for example 積算ID followed by
                                            ' CR and "03" when sw_table is 3. Without a match,
                                            ' type, area, date and comparison fields are all left
                                            ' as set so far.
                                            If dic_yuusenjyun_tankaname0.ContainsKey(ViewModel_Data.積算ID & ControlChars.Cr & sw_table.ToString("00")) Then
                                                採用単価 = lst_tankaname(dic_yuusenjyun_tankaname0(ViewModel_Data.積算ID & ControlChars.Cr & sw_table.ToString("00")))
                                                ' On success, 単価種類.TankaSyuruiName becomes the
                                                ' default type, which the Select below may replace.
                                                If vm_kisotanka.GetRow_TankaSyurui_From_TankaSyuruiNo(単価種類, lst_tankasyurui, 採用単価.TankaSyuruiNo) Then
                                                    row.単価種類 = 単価種類.TankaSyuruiName
                                                    '採用単価があったら、ここで取得する
                                                    If 採用単価 IsNot Nothing Then
                                                        row.採用単価名 = 採用単価.TankaName

                                                        ' Linear search for the first 単価種類 with the same
                                                        ' TankaSyuruiNo.
                                                        Dim 採用単価種類 As H2Classes.Model.Row_TankaSyurui
                                                        For Each r As H2Classes.Model.Row_TankaSyurui In lst_tankasyurui
                                                            If r.TankaSyuruiNo = 採用単価.TankaSyuruiNo Then
                                                                採用単価種類 = r
                                                                Exit For
                                                            End If
                                                        Next

                                                        If 採用単価種類 IsNot Nothing Then
                                                            Dim 単価種類s As String = 採用単価種類.TankaSyuruiName
                                                            ' Prefecture types take the first space-separated
                                                            ' word of ChikuName. For "A B" the result is "A土木単価"
                                                            ' or "A農林単価". A ChikuName without a space keeps the
                                                            ' default type.
                                                            Select Case 単価種類s
                                                                Case "県土木部単価"
                                                                    Dim buf = 採用単価.ChikuName.Split(" "c)
                                                                    If buf.Length > 1 Then row.単価種類 = buf(0) & "土木単価"
                                                                Case "県農林部単価"
                                                                    Dim buf = 採用単価.ChikuName.Split(" "c)
                                                                    If buf.Length > 1 Then row.単価種類 = buf(0) & "農林単価"
                                                                Case "基本単価", "基本単価(建築)"
                                                                    ' The same order of string tests as for 物調単価 and
                                                                    ' 経調単価 gives "両調査会" when both sources are named.
                                                                    If row.資料名.Contains("建設物価") And row.資料名.Contains("積算資料") Then
                                                                        row.単価種類 = "両調査会"
                                                                    ElseIf row.資料名.Contains("建設物価") Then
                                                                        row.単価種類 = "建設物価"
                                                                    ElseIf row.資料名.Contains("積算資料") Then
                                                                        row.単価種類 = "積算資料"
                                                                    Else
                                                                        ' With no recognised source, a zero price is shown
                                                                        ' as "見積単価" and any other price keeps the type name.
                                                                        If row.単価 Is Nothing OrElse db_tanka = 0 Then
                                                                            row.単価種類 = "見積単価"
                                                                        Else
                                                                            row.単価種類 = 採用単価種類.TankaSyuruiName
                                                                        End If
                                                                    End If
                                                                Case Else
                                                                    row.単価種類 = 採用単価種類.TankaSyuruiName
                                                            End Select
                                                        End If
                                                    End If
                                                    Dim kukan_name = ""
                                                    For Each r In chikus
                                                        Dim cde As Integer
                                                        ' The first two characters of TableName_地区コード, read
                                                        ' as an integer, are matched against L003_行. For
                                                        ' example, a code starting with "13" matches the row
                                                        ' whose L003_行 is 13. Shorter or non-numeric codes
                                                        ' leave kukan_name empty.
                                                        If 採用単価.TableName_地区コード.Length >= 2 Then
                                                            If Integer.TryParse(採用単価.TableName_地区コード.Substring(0, 2), cde) Then
                                                                If r.L003_行 = cde Then
                                                                    kukan_name = r.A010_リストデータ
                                                                    Exit For
                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                    ' When ChikuName starts with the prefecture name,
                                                    ' that name is removed and the rest is trimmed: with
                                                    ' kukan_name "A", a ChikuName of "A B" becomes "B".
                                                    ' Equal, empty or unmatched names are copied
                                                    ' unchanged.
                                                    If kukan_name = 採用単価.ChikuName OrElse String.IsNullOrEmpty(kukan_name) OrElse String.IsNullOrEmpty(採用単価.ChikuName) Then
                                                        '頭がかぶった場合
                                                        row.単価地区 = 採用単価.ChikuName
                                                    Else
                                                        '頭が違った場合
                                                        row.単価地区 = 採用単価.ChikuName.Replace(kukan_name, "").Trim
                                                    End If
                                                    row.単価区分 = 採用単価.TableName_単価区分_文字
                                                    Dim db_tanka_nengetsu As Integer = 採用単価.TableName_年月
                                                    ' Only six-digit values are treated as yyyyMM. Any
                                                    ' other length leaves 単価年月 unchanged.
                                                    If db_tanka_nengetsu.ToString.Length = 6 Then
                                                        ' The numeric format turns a yyyyMM integer into
                                                        ' "yyyy/MM/01" for CDate. The result is then shown
                                                        ' with era and two-digit year according to
                                                        ' Global_CultureInfo.
                                                        Dim db_date_tanka_nentsuki As Date = CDate(Format(採用単価.TableName_年月, "0000/00/'01'"))
                                                        row.単価年月 = db_date_tanka_nentsuki.ToString("ggyy年MM月", Global_CultureInfo)
                                                    End If

                                                    Dim vm_tanka As New H2Classes.ViewModel.ViewModel_Tanka
                                                    Dim str_yuusenjun_table_sirial As String = Nothing
                                                    ' Finds the serial of the table whose Order equals
                                                    ' sw_table. If 単価適用日の切り替え has not filled the
                                                    ' collection, or no entry matches, 単価2 and 単価の差 stay
                                                    ' unset.
                                                    For Each row_yuusenjyu As H2Classes.Model.row_単価詳細設定 In kihon_vm_単価詳細設定._clt単価詳細設定_基礎
                                                        If row_yuusenjyu.Order = sw_table Then
                                                            str_yuusenjun_table_sirial = row_yuusenjyu.TankaKijyunTable
                                                            Exit For
                                                        End If
                                                    Next
                                                    If Not String.IsNullOrEmpty(str_yuusenjun_table_sirial) Then
                                                        Dim int_yuusenjyun_index As Integer
                                                        Dim int_dataset_index As Integer
                                                        Dim int_data_inedex As Integer
                                                        ' The serial is passed with a trailing ":". The
                                                        ' following Get_Yuusenjyun_Tanka call with "D"
                                                        ' reuses the int_kisotanka_* variables, so after it
                                                        ' they describe the comparison record, not the one
                                                        ' shown in 単価.
                                                        If vm_tanka.Add_DataSet_Yuusenjyun_Tanka(str_yuusenjun_table_sirial & ":", int_kisotanka_dataset_No, int_yuusenjyun_index, int_data_inedex) Then
                                                            Dim bln_単価入れた = False
                                                            ' Only when bln_単価入れた is True afterwards is the
                                                            ' comparison record read. db_tanka still holds the
                                                            ' first price, so the difference can be computed.
                                                            If vm_tanka.Get_Yuusenjyun_Tanka(ViewModel_Data.設計書ID, ViewModel_Data.積算ID, "D", row.ID, int_kisotanka_Sentaku_Hyoujyun_User, int_kisotanka_dataset_No, int_kisotanka_data_index, bln_単価入れた) Then
                                                                If bln_単価入れた = True Then
                                                                    Select Case int_kisotanka_Sentaku_Hyoujyun_User
                                                                        Case 1
                                                                            Dim row_tanka_data As H2Classes.Model.DataSet_Hyoujyun_KisoTanka.T110Row = TryCast(Application.Current.Properties("dataset_hyoujyun_kisotanka" & int_kisotanka_dataset_No.ToString), H2Classes.Model.DataSet_Hyoujyun_KisoTanka).T110(int_kisotanka_data_index)
                                                                            Dim dtanka_sai As Decimal = 0
                                                                            If Not row_tanka_data.IsC010_単価Null Then
                                                                                dtanka_sai = row_tanka_data.C010_単価
                                                                                row.単価2 = row_tanka_data.C010_単価
                                                                                ' The difference is shown only when the first price
                                                                                ' is non-zero. A zero first price gives 単価2 but no
                                                                                ' 単価の差.
                                                                                If db_tanka <> 0 Then
                                                                                    Dim db_sa As Decimal = db_tanka - dtanka_sai
                                                                                    If db_sa > 0 Then
                                                                                        ' Zero is handled separately because the all-"#"
                                                                                        ' format turns 0 into an empty string. For example,
                                                                                        ' 1500 against 1200 gives "+300", and 1200 against
                                                                                        ' 1500 gives "-300".
                                                                                        row.単価の差 = "+" & db_sa.ToString("#,###.###")
                                                                                    ElseIf db_sa = 0 Then
                                                                                        row.単価の差 = "0"
                                                                                    Else
                                                                                        row.単価の差 = db_sa.ToString("#,###.###")
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        Case 2
                                                                            ' User comparison records set only 単価2; no
                                                                            ' difference is computed for them.
                                                                            Dim row_user_tanka As H2Classes.Model.DataSet_User_KisoTanka.T210Row = TryCast(Application.Current.Properties("dataset_user_kisotanka" & int_kisotanka_dataset_No.ToString), H2Classes.Model.DataSet_User_KisoTanka).T210(int_kisotanka_data_index)
                                                                            If Not row_user_tanka.IsC010_単価Null Then
                                                                                row.単価2 = row_user_tanka.C010_単価
                                                                            End If
                                                                    End Select
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            i += 1
                        End If
                    End If
                Next
            End If
            ' Also reached when the IDs were empty and no row was touched.
            Return True

        Catch ex As Exception
            ' The message goes to both the event log and the file log as a warning with ID 1. The
            ' stack trace is not kept.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns False only when Global_Protect.ProDobokuTanka is 0 and the M900 text contains
    ''' ",土木工事標準単価," with both commas. Callers pass "" for a null column, and "" always yields True.
    ''' </summary>
    Private Function 単価の表示条件(ByVal M900 As String) As Boolean
        If Global_Protect.ProDobokuTanka = 0 AndAlso M900.Contains(",土木工事標準単価,") Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Must run before 検索後処理 can report comparison prices, because it fills the collections that
    ''' method searches. It returns False when ViewModel_Data is not a Select_ViewModel_Data_基礎単価,
    ''' since vm_sender is then Nothing and the first call throws into the catch.
    ''' </summary>
    Friend Overrides Function 単価適用日の切り替え(selected単価適用日 As H2Classes.Model.Kihon_Model.row_単価適用日_ComboBox) As Boolean
        Try
            Dim vm_sender As Select_ViewModel_Data_基礎単価 = TryCast(ViewModel_Data, Select_ViewModel_Data_基礎単価)
            ' Reloads the collections for the selected 発注者マスター first, so the rule update below
            ' starts from that master's settings rather than from the previous selection.
            kihon_vm_単価詳細設定.get_clt単価詳細設定_From発注者マスター(vm_sender.selected発注者マスター)
            Dim row_歩掛年月日 As New H2Classes.Model.Row_歩掛年月日
            row_歩掛年月日.歩掛年月日 = ViewModel_Data.歩掛年月日
            ' The update is given the two collections, the chosen date as both number and text,
            ' the current 歩掛年月日, the selected area ID and the master's 基準優先順.
            kihon_vm_単価詳細設定.ルールによる単価詳細設定の更新(True,
                                                             kihon_vm_単価詳細設定._clt単価詳細設定_基礎,
                                                             kihon_vm_単価詳細設定._clt単価詳細設定_損料,
                                                             selected単価適用日.int単価適用日,
                                                             selected単価適用日.str単価適用日,
                                                             row_歩掛年月日,
                                                             vm_sender.selected単価地区_ID,
                                                             vm_sender.selected発注者マスター.基準優先順)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
End Class

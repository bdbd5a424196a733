' Prices the rows of a 損料単価 master search after the search has run. 検索後処理 walks the result list
' and resets each Row_Select_検索結果_基礎単価 row to a zero price of type 見積単価. When _bln検索後単価取得 is set,
' it asks ViewModel_SonryouTanka which dataset and row hold that row's price. The price, 資料名 and
' the 物調/経調 figures are then read from a DataSet held in Application.Current.Properties, either
' the standard T120 table or the user T220 table, and the chosen indices are copied into the
' shared dic_calc_data dictionary. Finally 単価種類, 採用単価名, 単価地区, 単価区分 and 単価年月 are resolved through a
' priority dictionary and the tanka name and type lists kept in the same application properties.
Imports System.Windows
Imports H2.Kiniri
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common.SkStringMath

''' <summary>
''' A search view model whose additions are the master-search model it installs and the post-search
''' pass that prices each result.
''' </summary>
Public Class Select_ViewModel_Kensaku_損料単価
    Inherits Select_ViewModel_Kensaku

    Sub New()
        ' Installs the 損料単価 variant of the master search model into the inherited
        ' ViewModel_マスター検索1.
        ViewModel_マスター検索1 = New ViewModel_マスター検索_損料単価()
    End Sub

    ''' <summary>
    ''' Rewrites the price columns of the rows in lst検索結果 in place. Returns True when the pass
    ''' completes, including when 設計書ID or 積算ID is empty and no row is touched. Returns False after
    ''' logging any exception; rows handled before the failure keep their new values.
    ''' </summary>
    Friend Overrides Function 検索後処理(lst検索結果 As List(Of Row_Select_検索結果)) As Boolean
        Try
            Dim dtNow = Now
            ' Both IDs are needed: 設計書ID becomes the numeric row key and the suffix of the calc
            ' dictionary key, and 積算ID starts the priority-dictionary key.
            If Not String.IsNullOrEmpty(ViewModel_Data.設計書ID) Then
                If Not String.IsNullOrEmpty(ViewModel_Data.積算ID) Then

                    Dim vmSonryouTanka As New ViewModel_SonryouTanka
                    Dim vmTanka As New ViewModel_Tanka

                    Dim skstr As New SkStringData
                    Dim vm単価詳細設定 As New ViewModel_単価詳細設定
                    Dim lst単価名 As New List(Of Row_TankaName)
                    Dim vmdata As Select_ViewModel_Data_損料単価 = TryCast(ViewModel_Data, Select_ViewModel_Data_損料単価)

                    Dim dic_単価名_優先順を求める = Application.Current.Properties("dic_sekkeisyo_sonryoutanka_yuusenjun_dataset0") '建設物価、積算資料、建設物価･積算資料、標準単価、その他、損料単価標準で使用

                    ' Maps a key made of 積算ID, a carriage return and a two-digit dataset index to
                    ' a position in lst_tanka単価名, as used in the lookup further down.
                    Dim dic_基礎_単価名_優先順を求める = TryCast(Application.Current.Properties("dic_sekkeisyo_sonryoutanka_yuusenjun_tankaname0"), Dictionary(Of String, Integer)) '基礎単価等で単価名優先順で建設物価、積算資料を取得している。

                    Dim lst_tankasyurui = TryCast(Application.Current.Properties("lst_tankasyurui"), List(Of Row_TankaSyurui)) '単価名を求める際に単価種類を求めるリスト

                    Dim row_単価種類 As Row_TankaSyurui = Nothing
                    Dim lst_tanka単価名 As List(Of Row_TankaName) = TryCast(Application.Current.Properties("lst_tankaname"), List(Of Row_TankaName)) '単価名を求める際に単価データ（結合された資料名）を求めるリスト

                    Dim row_単価名 As Row_TankaName = Nothing
                    Dim cnt_index = 1

                    For Each row_検索結果 In lst検索結果
                        If row_検索結果 IsNot Nothing Then
                            ' Only rows of type Row_Select_検索結果_基礎単価 are priced; other result
                            ' types pass through unchanged.
                            Dim row_損料単価 = TryCast(row_検索結果, Row_Select_検索結果_基礎単価)
                            If row_損料単価 IsNot Nothing Then '前回検索結果の損料単価は変換されていない場合
                                ' vmdata is non-null only when ViewModel_Data is a
                                ' Select_ViewModel_Data_損料単価, so with any other data model the
                                ' rows keep their search values.
                                If vmdata IsNot Nothing Then
                                    ' Defaults applied before any lookup: a row for which no later
                                    ' step succeeds ends the pass with 単価 0 and 単価種類 見積単価.
                                    row_損料単価.単価 = 0
                                    row_損料単価.単価種類 = "見積単価"

                                    ' When _bln検索後単価取得 is False, the rows receive only these
                                    ' defaults.
                                    If _bln検索後単価取得 Then
                                        Dim dataset_index As Integer
                                        Dim user_no As Integer
                                        Dim dataset_no As Integer
                                        Dim data_index As Integer
                                        Dim bln_user As Boolean

                                        ' CInt throws on a non-numeric 設計書ID, and the exception
                                        ' ends the whole pass through the Catch below; the
                                        ' implicit Integer conversion of 積算ID behaves the same.
                                        Dim numRow = CInt(ViewModel_Data.設計書ID)
                                        Dim numSekkeishoKozokubutuKouzouBui As Integer = ViewModel_Data.積算ID
                                        Dim categoryNo As Integer = -1 '改装の場合、ここに値が入ってくるみたい

                                        Dim int_検索行ID = row_検索結果.ID
                                        ' The still-unset dataset_index, user_no, dataset_no,
                                        ' data_index and bln_user are read by every later step, so
                                        ' this call is relied on to fill them. A False return
                                        ' leaves the row at its defaults.
                                        If vmSonryouTanka.Get_SonryouTanka_Tanka(numRow, numSekkeishoKozokubutuKouzouBui, categoryNo, int_検索行ID, dataset_index, user_no, dataset_no, data_index, bln_user) Then

                                            ' Nothing further happens for the row unless bln_user
                                            ' comes back True.
                                            If bln_user Then

                                                'カレントdicへ保存
                                                Dim dic_calc_data = TryCast(Application.Current.Properties("dic_calc_data"), Dictionary(Of String, Integer))
                                                ' Each of the three keys is added on first use and
                                                ' overwritten afterwards. After the loop,
                                                ' dic_calc_data therefore holds the user_no,
                                                ' dataset_no and data_index of the last row that
                                                ' reached this point.
                                                If dic_calc_data IsNot Nothing Then
                                                    If dic_calc_data.ContainsKey("Sonryoutanka_Tanka_Senyou_Hyoujyun_User") = False Then
                                                        dic_calc_data.Add("Sonryoutanka_Tanka_Senyou_Hyoujyun_User", user_no)
                                                    Else
                                                        dic_calc_data("Sonryoutanka_Tanka_Senyou_Hyoujyun_User") = user_no
                                                    End If
                                                    If dic_calc_data.ContainsKey("Sonryoutanka_Tanka_Dataset_No") = False Then
                                                        dic_calc_data.Add("Sonryoutanka_Tanka_Dataset_No", dataset_no)
                                                    Else
                                                        dic_calc_data("Sonryoutanka_Tanka_Dataset_No") = dataset_no
                                                    End If
                                                    If dic_calc_data.ContainsKey("Sonryoutanka_Tanka_Data_Index") = False Then
                                                        dic_calc_data.Add("Sonryoutanka_Tanka_Data_Index", data_index)
                                                    Else
                                                        dic_calc_data("Sonryoutanka_Tanka_Data_Index") = data_index
                                                    End If
                                                End If

                                                Dim key = "dic_sekkeisyo_index_t042_l001_l002_i000_a001" & ViewModel_Data.設計書ID
                                                ' Makes sure a Dictionary(Of String, Integer) exists
                                                ' under the fixed prefix plus 設計書ID before
                                                ' ViewModel_Calc is created for the same 設計書ID.
                                                If Not TypeOf Application.Current.Properties(key) Is Dictionary(Of String, Integer) Then
                                                    Application.Current.Properties.Add(key, New Dictionary(Of String, Integer))
                                                End If

                                                Dim vmsekkeisyo As New ViewModel_Calc(ViewModel_Data.設計書ID)
                                                Select Case user_no
                                                    Case 1 '標準単価
                                                        Dim maindata As DataSet_Hyoujyun_SonryouTanka.T120Row
                                                        ' The dataset is found by name plus dataset_no, so
                                                        ' dataset_no 2 reads dataset_hyoujyun_sonryoutanka2,
                                                        ' and data_index then picks the T120 row within it.
                                                        maindata = TryCast(Application.Current.Properties("dataset_hyoujyun_sonryoutanka" & dataset_no.ToString), DataSet_Hyoujyun_SonryouTanka).T120(data_index)

                                                        Dim 再計算した = False
                                                        Dim stlExp = ""
                                                        ' A non-empty M020_単位換算式 is tried first. stlExp is
                                                        ' handed to Calc and parsed afterwards, so the price
                                                        ' comes from whatever text stlExp holds once Calc
                                                        ' returns True.
                                                        If Not maindata.IsM020_単位換算式Null Then
                                                            stlExp = maindata.M020_単位換算式
                                                            If Not String.IsNullOrEmpty(stlExp) Then
                                                                Dim str単価名 = ""
                                                                If vmsekkeisyo.Calc(101, 256, ViewModel_Data.設計書ID, ViewModel_Data.積算ID, 0, 0, "", ViewModel_Data.歩掛年月日, 0, stlExp, str単価名) Then
                                                                    Dim nc = CType(0, Decimal)
                                                                    ' If the text does not parse as Decimal, 再計算した stays
                                                                    ' False and the stored columns below are used
                                                                    ' instead.
                                                                    If Decimal.TryParse(stlExp, nc) Then
                                                                        row_損料単価.単価 = nc
                                                                        再計算した = True
                                                                    End If
                                                                End If
                                                            End If
                                                        End If

                                                        ' Fallback order is C014 when present, otherwise
                                                        ' C015 when present. When both are null, 単価 keeps
                                                        ' the 0 set earlier.
                                                        If Not 再計算した Then
                                                            If maindata.IsC014_運転1時間当たり換算値損料_13欄Null Then
                                                                If Not maindata.IsC015_供用1日_当たり換算値損料_15欄Null Then

                                                                    Dim fuga = maindata.C015_供用1日_当たり換算値損料_15欄
                                                                    row_損料単価.単価 = maindata.C015_供用1日_当たり換算値損料_15欄
                                                                End If
                                                            Else

                                                                Dim hoge = maindata.C014_運転1時間当たり換算値損料_13欄
                                                                row_損料単価.単価 = maindata.C014_運転1時間当たり換算値損料_13欄
                                                            End If
                                                        End If
                                                        If Not maindata.IsM900_M_予備1Null Then
                                                            ' M900_M_予備1 is read twice with PrmGet, once for the
                                                            ' 資料 value and once for the 作元 value.
                                                            row_損料単価.資料名 = skstr.PrmGet(maindata.M900_M_予備1, "資料")
                                                            Dim sakumoto = skstr.PrmGet(maindata.M900_M_予備1, "作元")
                                                            Dim tmp_dec As Decimal
                                                            ' When 資料名 names both sources, 作元 must split on the
                                                            ' halfwidth middle dot into exactly two parts. The
                                                            ' first goes to 物調単価 and the second to 経調単価, so 作元
                                                            ' 100･120 yields 100 and 120. Any other part count
                                                            ' sets neither field, and a part that fails to parse
                                                            ' leaves its field as it was.
                                                            If row_損料単価.資料名.Contains("建設物価") And row_損料単価.資料名.Contains("積算資料") Then
                                                                Dim sakulst = sakumoto.Split("･")
                                                                If sakulst.Length = 2 Then
                                                                    If Decimal.TryParse(sakulst(0), tmp_dec) Then
                                                                        row_損料単価.物調単価 = CType(tmp_dec, Decimal)
                                                                    End If
                                                                    If Decimal.TryParse(sakulst(1), tmp_dec) Then
                                                                        row_損料単価.経調単価 = CType(tmp_dec, Decimal)
                                                                    End If
                                                                End If
                                                            ElseIf row_損料単価.資料名.Contains("建設物価") Then
                                                                ' With only 建設物価 named, the whole 作元 value is parsed
                                                                ' into 物調単価; with only 積算資料 named, it goes to 経調単価
                                                                ' below.
                                                                If Decimal.TryParse(sakumoto, tmp_dec) Then
                                                                    row_損料単価.物調単価 = CType(tmp_dec, Decimal)
                                                                End If

                                                            ElseIf row_損料単価.資料名.Contains("積算資料") Then
                                                                If Decimal.TryParse(sakumoto, tmp_dec) Then
                                                                    row_損料単価.経調単価 = CType(tmp_dec, Decimal)
                                                                End If
                                                            End If
                                                        End If

                                                    Case 2 '改訂単価
                                                        Dim maindata As DataSet_User_SonryouTanka.T220Row
                                                        ' The user dataset is found the same way, under
                                                        ' dataset_user_sonryoutanka plus dataset_no. Here
                                                        ' only C014 is read: there is no 単位換算式 step, no C015
                                                        ' fallback, and no 物調 or 経調 figures are set.
                                                        maindata = TryCast(Application.Current.Properties("dataset_user_sonryoutanka" & dataset_no.ToString), DataSet_User_SonryouTanka).T220(data_index)
                                                        If Not maindata.IsC014_運転1時間当たり換算値損料_13欄Null Then
                                                            Dim hoge = maindata.C014_運転1時間当たり換算値損料_13欄
                                                            row_損料単価.単価 = maindata.C014_運転1時間当たり換算値損料_13欄
                                                        End If

                                                        If Not maindata.IsM900_M_予備1Null Then
                                                            row_損料単価.資料名 = skstr.PrmGet(maindata.M900_M_予備1, "資料")
                                                        End If
                                                    ' user_no 0 leaves 単価 and 資料名 as they were.
                                                    Case 0

                                                End Select

                                                ' The priority key is 積算ID, then vbCr, then
                                                ' dataset_index padded to two digits, so
                                                ' dataset_index 3 ends the key with 03. With no
                                                ' entry, the row keeps 単価種類 見積単価 and the remaining
                                                ' name fields are not written.
                                                If dic_基礎_単価名_優先順を求める.ContainsKey(ViewModel_Data.積算ID & vbCr & dataset_index.ToString("00")) Then
                                                    ' The dictionary value is a list index into
                                                    ' lst_tanka単価名, not a key.
                                                    row_単価名 = lst_tanka単価名(dic_基礎_単価名_優先順を求める(ViewModel_Data.積算ID & vbCr & dataset_index.ToString("00")))
                                                    ' The TankaSyuruiNo of the name row is resolved to a
                                                    ' Row_TankaSyurui, and its TankaSyuruiName becomes
                                                    ' the 単価種類 that the cases below may refine. If no
                                                    ' type is found, none of the fields below are set.
                                                    If vmTanka.GetRow_TankaSyurui_From_TankaSyuruiNo(row_単価種類, lst_tankasyurui, row_単価名.TankaSyuruiNo) Then
                                                        row_損料単価.単価種類 = row_単価種類.TankaSyuruiName

                                                        If row_単価名 IsNot Nothing Then
                                                            row_損料単価.採用単価名 = row_単価名.TankaName

                                                            Dim row_tankasyurui As Row_TankaSyurui
                                                            ' The same type is found again by a linear scan to
                                                            ' choose the naming rule.
                                                            For Each row_syurui In lst_tankasyurui
                                                                If row_syurui.TankaSyuruiNo = row_単価名.TankaSyuruiNo Then
                                                                    row_tankasyurui = row_syurui
                                                                    Exit For
                                                                End If
                                                            Next
                                                            If row_tankasyurui IsNot Nothing Then
                                                                Select Case row_tankasyurui.TankaSyuruiName
                                                                    ' For the 県 types, 単価種類 is built from the first
                                                                    ' space-separated token of ChikuName, so ChikuName A
                                                                    ' B gives A土木単価. A ChikuName without a space keeps
                                                                    ' the type name set above.
                                                                    Case "県土木部単価"
                                                                        Dim temp_str = row_単価名.ChikuName.Split(" ")
                                                                        If temp_str.Length > 1 Then
                                                                            row_損料単価.単価種類 = temp_str(0) & "土木単価"
                                                                        End If
                                                                    Case "県農林部単価"
                                                                        Dim temp_str = row_単価名.ChikuName.Split(" ")
                                                                        If temp_str.Length > 1 Then
                                                                            row_損料単価.単価種類 = temp_str(0) & "農林単価"
                                                                        End If
                                                                    ' For the basic types, the label follows 資料名: both
                                                                    ' sources give 両調査会, and one source gives that
                                                                    ' source's name. Neither gives 見積単価 when 単価 is zero
                                                                    ' or null, and the type name otherwise.
                                                                    Case "基本単価", "基本単価(建築)"
                                                                        If row_損料単価.資料名.Contains("建設物価") And row_損料単価.資料名.Contains("積算資料") Then
                                                                            row_損料単価.単価種類 = "両調査会"
                                                                        ElseIf row_損料単価.資料名.Contains("建設物価") Then
                                                                            row_損料単価.単価種類 = "建設物価"
                                                                        ElseIf row_損料単価.資料名.Contains("積算資料") Then
                                                                            row_損料単価.単価種類 = "積算資料"
                                                                        Else
                                                                            If row_損料単価.単価.GetValueOrDefault() = 0 Then
                                                                                row_損料単価.単価種類 = "見積単価"
                                                                            Else
                                                                                row_損料単価.単価種類 = row_tankasyurui.TankaSyuruiName
                                                                            End If
                                                                        End If
                                                                    Case Else
                                                                        row_損料単価.単価種類 = row_tankasyurui.TankaSyuruiName
                                                                End Select
                                                            End If
                                                        End If

                                                        Dim str単価地区 As String = ""
                                                        If str単価地区 = row_単価名.ChikuName OrElse String.IsNullOrEmpty(str単価地区) OrElse String.IsNullOrEmpty(row_単価名.ChikuName) Then
                                                            row_損料単価.単価地区 = row_単価名.ChikuName
                                                        Else
                                                            row_損料単価.単価地区 = row_単価名.ChikuName.Replace(str単価地区, "").Trim
                                                        End If
                                                        ' 単価区分 and 単価地区 come straight from the chosen name
                                                        ' row.
                                                        row_損料単価.単価区分 = row_単価名.TableName_単価区分_文字
                                                        ' Only a six-digit TableName_年月 is used. The custom
                                                        ' format 0000/00/'01' makes its last two digits the
                                                        ' month and appends a literal day 01. CDate parses
                                                        ' that text, and ggyy年MM月 renders it with the era
                                                        ' and year of Global_CultureInfo.
                                                        If row_単価名.TableName_年月.ToString.Length = 6 Then
                                                            Dim dt = CDate(Format(row_単価名.TableName_年月, "0000/00/'01'"))
                                                            row_損料単価.単価年月 = dt.ToString("ggyy年MM月", Global_CultureInfo)
                                                        End If
                                                    End If
                                                End If

                                            End If

                                        End If
                                    End If
                                End If

                                cnt_index += 1
                            End If
                        End If
                    Next

                End If
            End If
            ' Reached both after the loop and when either ID is empty.
            Return True

        Catch ex As Exception
            ' The message is logged as a warning to both the event log and the file log, and the
            ' failure is then reported by returning False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

End Class

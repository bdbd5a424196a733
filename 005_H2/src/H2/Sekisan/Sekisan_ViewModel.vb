' Drives opening a 設計書 through several steps: a modal start-up menu, a selection dialog, loading
' the chosen record into a new DataSet_Sekkeisyo, building price-priority lookup tables, and
' finally a non-modal Cyokkou_View. Sekisan_Open registers its results in
' Application.Current.Properties under keys ending in the dataset index it obtains, and
' Cyokkou_View receives that same index, so the key names written here must match what the view
' reads. The view's 開く event loops back into Sekisan to open another record, and 閉じる ends the
' process once no window named Cyokkou_View is found. VB6_Sekisan_Open fills the same base-price
' and rental-price maps for dataset index 0 from a single 積算 row instead of a database load.
Option Strict Off
Imports SkClasses.Common.SkLog

Namespace H2.Sekisan

Public Class Sekisan_ViewModel
    ''' <summary>
    ''' Like the view, these fields are read from application properties when the instance is
    ''' created, so those entries must already be set.
    ''' </summary>
    Private _myEventlog As SKEventLog = System.Windows.Application.Current.Properties("eventlog")
    Private _myFilelog As SKFileLog = System.Windows.Application.Current.Properties("filelog")
    Private _myMessagelog As SKMessageLog = System.Windows.Application.Current.Properties("messagelog")
    Private _Gloval_Protect As SkProtection.SkProtection.SkProtection_GI = System.Windows.Application.Current.Properties("protect")
    Private _Global_Variable As H2Classes.Model.Global_Variable = System.Windows.Application.Current.Properties("variable")

    Private _lstTankaSyurui As List(Of H2Classes.Model.Row_TankaSyurui) = System.Windows.Application.Current.Properties("lst_tankasyurui")
    Private _lstTankaName As List(Of H2Classes.Model.Row_TankaName) = System.Windows.Application.Current.Properties("lst_tankaname")

    Public Sub New()


    End Sub
    ''' <summary>
    ''' Shows the start-up menu modally. A True dialog result goes on to Sekisan, and any other
    ''' result ends the process at once with End, bypassing normal window shutdown.
    ''' </summary>
    Public Function Main_Next() As Boolean
        Try
            If (1 = 1) Then
                Dim view As New Sekisan_View_StartUp_Menu
                ' ShowDialog yields True only when the menu set DialogResult to True. False and no
                ' result both lead to End.
                If view.ShowDialog Then
                    If Me.Sekisan Then
                    End If
                Else
                    End
                End If
            Else
                Me.Sekisan()
            End If
            Return True

        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myMessagelog.Show(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns True both when the user cancels the selection dialog and when a record opens. It
    ''' returns False only after an exception has been logged and shown, including the one raised
    ''' when Sekisan_Open reports failure.
    ''' </summary>
    Public Function Sekisan() As Boolean
        Try
            ' select_viのインスタンスを生成
            Dim view As New H2.Select.Select_View_xaml_設計書
            Dim viewmodel As New H2.Select.Select_ViewModel_設計書
            ' The view model is attached before ShowDialog, and the chosen row is read back from
            ' the view's SelectedItem afterwards.
            view.ViewModel = viewmodel

            ' 選択画面を開く
            If view.ShowDialog Then
                ' Microsoft.VisualBasic.Timer is seconds since midnight, so this logs a timestamp
                ' such as 34215.1250 before the open starts.
                _myFilelog.Append(Microsoft.VisualBasic.Timer.ToString("#0.0000") & " Sekisan", System.Diagnostics.EventLogEntryType.Information, H2Classes.Model.Global_Const.CT_EVENTID)

                '設計書を開く
                If Sekisan_Open(view.SelectedItem) = False Then
                    ' Caught by the Catch below, which logs the message and makes this method
                    ' return False.
                    Throw New ApplicationException("設計書を開けませんでした。")
                End If
            End If
            view = Nothing
            Return True

        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myMessagelog.Show(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            Return False
        End Try
    End Function
  
    ''' <summary>
    ''' Loads one 設計書 record into a newly registered dataset and opens Cyokkou_View on it. The steps
    ''' must run in this order: dataset and index, the four table fills, the T031 index map,
    ''' dic_calc_data, the price maps, and only then the view, which is given the same index. Any
    ''' failed step throws and is reported in the Catch, which returns False. Entries already
    ''' written to Properties by earlier steps are left in place.
    ''' </summary>
    Private Function Sekisan_Open(ByVal SelectedItem As H2Classes.Model.Row_Select_Base) As Boolean
        Try
            Dim _myAccess As New SkClasses.Common.Access
            ' CType throws InvalidCastException if the dialog returned any other Row_Select_Base
            ' type.
            Dim Row_T030 As H2Classes.Model.Row_T030_設計書 = CType(SelectedItem, H2Classes.Model.Row_T030_設計書)

            Dim select_L013_設計書ID As Integer = 0
            Dim select_CS As String = ""
            ' A record with a link path is read from another database file. Its ID is replaced by
            ' T030_L013_ﾘﾝｸ設計書ID, and the connection string targets the link path joined to
            ' Sekkeisyo_FilesPath with a backslash.
            If String.IsNullOrEmpty(Row_T030.T030_M014_リンク設計書path) Then
                'リンクでない場合
                select_L013_設計書ID = CType(Row_T030.ID, Integer)
                select_CS = _Global_Variable.CS_Sekkeisyo
            Else
                'リンクである場合
                select_L013_設計書ID = Row_T030.T030_L013_ﾘﾝｸ設計書ID
                select_CS = _myAccess.Get_ConnectionString("Microsoft.ACE.OLEDB.12.0", _Global_Variable.Sekkeisyo_FilesPath & "\" & Row_T030.T030_M014_リンク設計書path, _Global_Variable.Workgroup_FilePath, H2Classes.Model.Global_Const.CT_SEKKEISYO_TBL.PASSWORD, "CTﾕｰｻﾞｰ", "<WORKGROUP_PASSWORD>")
            End If
            ' Starts the load timing. Subtracting this from Timer later gives elapsed seconds,
            ' e.g. 34215.50 - 34212.25 logs 3.2500.
            Dim sw_time As Double = Microsoft.VisualBasic.Timer
            ' データセットの用意
            Dim _dataset As New H2Classes.Model.DataSet_Sekkeisyo
            Dim viewmodel As New H2Classes.ViewModel.ViewModel_Sekkeisyo
            ' Starts at 0 and is passed to Add_DataSet_Sekkeisyo. The value it holds after that
            ' call becomes the suffix of every per-dataset Properties key below and the argument
            ' to Cyokkou_View.
            Dim select_dataset_index As Integer
            If viewmodel.Add_DataSet_Sekkeisyo(select_CS, _dataset, select_dataset_index) = False Then
                Throw New ApplicationException("新規に設計書データセットを準備できませんでした。")
            End If

            ' Uses the same connection string as the dataset registration, so a linked record is
            ' both registered and read from the linked file.
            Dim dataManager = New H2Classes.Model.DataManager_Sekkeisyo(select_CS)

            'データセットに設計書表題、積算、階層、明細の読込
            If dataManager.T030_FillBy_L000(_dataset, select_L013_設計書ID) = False Then
                Throw New ApplicationException("設計書表題をデータセットに読み込みできませんでした。")
            End If
            If dataManager.T031_FillBy_L000(_dataset, select_L013_設計書ID) = False Then
                Throw New ApplicationException("設計書積算をデータセットに読み込みできませんでした。")
            End If
            If dataManager.T000_FillBy_L000(_dataset, select_L013_設計書ID) = False Then
                Throw New ApplicationException("設計書階層をデータセットに読み込みできませんでした。")
            End If
            If dataManager.T040_FillBy_L000(_dataset, select_L013_設計書ID) = False Then
                Throw New ApplicationException("設計書明細をデータセットに読み込みできませんでした。")
            End If

            '設計書をデータセットに読み込み完了
            _myFilelog.Append((Microsoft.VisualBasic.Timer - sw_time).ToString("0.0000") & "秒 設計書をデータセットに読み込み時間", System.Diagnostics.EventLogEntryType.Information, H2Classes.Model.Global_Const.CT_EVENTID)
            Trace.WriteLine((Microsoft.VisualBasic.Timer - sw_time).ToString("0.0000") & "秒 設計書をデータセットに読み込み時間")

            sw_time = Microsoft.VisualBasic.Timer
            Dim data As H2Classes.Model.DataSet_Sekkeisyo.T030Row
            '読込された積算の表題を取得
            If _dataset.T030.Count = 1 Then
                data = _dataset.T030.Item(0)
            Else
                Throw New ApplicationException("設計書がデータセットに読み込みされていません。")
            End If

            'UIスレッドのDictionaryにつまれた積算番号とデータセットindexをセットする。
            Dim dic_EventID_積算No_Index_L001 As Dictionary(Of String, Integer) = System.Windows.Application.Current.Properties("dic_sekkeisyo_index_t031_l001" & select_dataset_index.ToString)
            Dim dataT031 As H2Classes.Model.DataSet_Sekkeisyo.T031Row = Nothing
            Dim l001 As String
            Dim l001_index As Integer
            ' l001_index starts at 0 and counts rows in T031 order, so rows with 積算No 0, 1 and 3
            ' give keys "0" to 0, "1" to 1 and "3" to 2. Dictionary.Add throws ArgumentException
            ' on a repeated 積算No, or on a key already left in this map by an earlier load under
            ' the same index.
            For Each dataT031 In _dataset.T031
                l001 = dataT031.L001_積算No.ToString
                ' The key is the 積算No as text and the value the row's position in T031, which the
                ' lookups below use (T031.Item(position)).
                dic_EventID_積算No_Index_L001.Add(l001, l001_index)
                l001_index += 1
            Next
            'UIスレッドのdic_calc_dataに(Sekkeisyo_Sekisan_Dataset_No,select_dataset_index)及び(Sekkeisyo_Sekisan_Data_Index,0)をセットして積算画面を表示
            Dim dic_calc_data As Dictionary(Of String, Integer) = System.Windows.Application.Current.Properties("dic_calc_data")
            If dic_calc_data.ContainsKey("Sekkeisyo_Sekisan_Dataset_No") Then
                dic_calc_data("Sekkeisyo_Sekisan_Dataset_No") = select_dataset_index
            Else
                dic_calc_data.Add("Sekkeisyo_Sekisan_Dataset_No", select_dataset_index)
            End If
            If dic_calc_data.ContainsKey("Sekkeisyo_Sekisan_Data_Index") Then
                dic_calc_data("Sekkeisyo_Sekisan_Data_Index") = 0
            Else
                dic_calc_data.Add("Sekkeisyo_Sekisan_Data_Index", 0)
            End If
            ' Stores the same dictionary object back under its key. The additions above are
            ' already visible through the shared reference.
            System.Windows.Application.Current.Properties("dic_sekkeisyo_index_t031_l001" & select_dataset_index.ToString) = dic_EventID_積算No_Index_L001

            Dim viewmodel_KisoTanka As New H2Classes.ViewModel.ViewModel_KisoTanka
            Dim viewmodel_SonryouTanka As New H2Classes.ViewModel.ViewModel_SonryouTanka

            '基礎単価の優先順、単価存在リストdict
            Dim dic_EventID_Tankasyurui_TankaKubun_Index_S_DataT As Dictionary(Of String, Integer) = System.Windows.Application.Current.Properties("dic_sekkeisyo_kisotanka_yuusenjun_dataset" & select_dataset_index.ToString)
            Dim dic_EventID_Tankasyurui_TankakubunName_Index_S_DataT As Dictionary(Of String, Integer) = System.Windows.Application.Current.Properties("dic_sekkeisyo_kisotanka_yuusenjun_tankaname" & select_dataset_index.ToString)
            '損料単価の優先順、単価存在リストdict
            Dim dic_EventID_Tankasyurui_TankaKubun_Index_S_DataS As Dictionary(Of String, Integer) = System.Windows.Application.Current.Properties("dic_sekkeisyo_sonryoutanka_yuusenjun_dataset" & select_dataset_index.ToString)
            Dim dic_EventID_Tankasyurui_TankakubunName_Index_S_DataS As Dictionary(Of String, Integer) = System.Windows.Application.Current.Properties("dic_sekkeisyo_sonryoutanka_yuusenjun_tankaname" & select_dataset_index.ToString)
            Dim dic_key_index As Integer = 0 '積算のindex（0から)
            ' Never reset between calls, so each price call receives whatever value the previous
            ' call left in it.
            Dim select_key_count As Integer

            '設計書積算のindexは積算１は0,積算２は1,積算３は2,積算４は3
            If Not data.IsY010_積算1Null() AndAlso data.Y010_積算1 = True Then
                dic_key_index = 0
                If dic_EventID_積算No_Index_L001.ContainsKey(dic_key_index.ToString) Then
                    ' The map gives the row's position in T031, and Item uses that position to
                    ' fetch the row.
                    dataT031 = _dataset.T031.Item(dic_EventID_積算No_Index_L001(dic_key_index.ToString))
                    ' Base prices are added first, then rental prices, both keyed by the 積算 index
                    ' and written into the shared dictionaries for this dataset.
                    If viewmodel_KisoTanka.Add_KisoTanka_DataSet_Yuusenjyun_Tanka(dic_key_index, dataT031, dic_EventID_Tankasyurui_TankaKubun_Index_S_DataT, dic_EventID_Tankasyurui_TankakubunName_Index_S_DataT, select_key_count) = False Then
                        Throw New ApplicationException("設計書積算１の基礎単価データセットを準備できません。")
                    End If

                    If viewmodel_SonryouTanka.Add_SonryouTanka_DataSet_Yuusenjyun_Tanka(dic_key_index, dataT031, dic_EventID_Tankasyurui_TankaKubun_Index_S_DataS, dic_EventID_Tankasyurui_TankakubunName_Index_S_DataS, select_key_count) = False Then
                        Throw New ApplicationException("設計書積算１の損料単価データセットを準備できません。")
                    End If
                Else
                    ' An enabled 積算 with no matching T031 row aborts the open.
                    Throw New ApplicationException("設計書積算１がデータセットに読み込みされていません。")
                End If
            End If

            ' Same steps as 積算1, using key "1". The blocks for 積算3 and 積算4 differ only in key and
            ' message.
            If Not data.IsY011_積算2Null() AndAlso data.Y011_積算2 = True Then
                dic_key_index = 1
                If dic_EventID_積算No_Index_L001.ContainsKey(dic_key_index.ToString) Then
                    dataT031 = _dataset.T031.Item(dic_EventID_積算No_Index_L001(dic_key_index.ToString))
                    If viewmodel_KisoTanka.Add_KisoTanka_DataSet_Yuusenjyun_Tanka(dic_key_index, dataT031, dic_EventID_Tankasyurui_TankaKubun_Index_S_DataT, dic_EventID_Tankasyurui_TankakubunName_Index_S_DataT, select_key_count) = False Then
                        Throw New ApplicationException("設計書積算２の基礎単価データセットを準備できません。")
                    End If

                    If viewmodel_SonryouTanka.Add_SonryouTanka_DataSet_Yuusenjyun_Tanka(dic_key_index, dataT031, dic_EventID_Tankasyurui_TankaKubun_Index_S_DataS, dic_EventID_Tankasyurui_TankakubunName_Index_S_DataS, select_key_count) = False Then
                        Throw New ApplicationException("設計書積算２の損料単価データセットを準備できません。")
                    End If
                Else
                    Throw New ApplicationException("設計書積算２がデータセットに読み込みされていません。")
                End If
            End If
            ' Key "2" for 積算3.
            If Not data.IsY012_積算3Null() AndAlso data.Y012_積算3 = True Then
                dic_key_index = 2
                If dic_EventID_積算No_Index_L001.ContainsKey(dic_key_index.ToString) Then
                    dataT031 = _dataset.T031.Item(dic_EventID_積算No_Index_L001(dic_key_index.ToString))
                    If viewmodel_KisoTanka.Add_KisoTanka_DataSet_Yuusenjyun_Tanka(dic_key_index, dataT031, dic_EventID_Tankasyurui_TankaKubun_Index_S_DataT, dic_EventID_Tankasyurui_TankakubunName_Index_S_DataT, select_key_count) = False Then
                        Throw New ApplicationException("設計書積算３の基礎単価データセットを準備できません。")
                    End If

                    If viewmodel_SonryouTanka.Add_SonryouTanka_DataSet_Yuusenjyun_Tanka(dic_key_index, dataT031, dic_EventID_Tankasyurui_TankaKubun_Index_S_DataS, dic_EventID_Tankasyurui_TankakubunName_Index_S_DataS, select_key_count) = False Then
                        Throw New ApplicationException("設計書積算３の損料単価データセットを準備できません。")
                    End If
                Else
                    Throw New ApplicationException("設計書積算３がデータセットに読み込みされていません。")
                End If
            End If
            ' Key "3" for 積算4.
            If Not data.IsY013_積算4Null() AndAlso data.Y013_積算4 = True Then
                dic_key_index = 3
                If dic_EventID_積算No_Index_L001.ContainsKey(dic_key_index.ToString) Then
                    dataT031 = _dataset.T031.Item(dic_EventID_積算No_Index_L001(dic_key_index.ToString))
                    If viewmodel_KisoTanka.Add_KisoTanka_DataSet_Yuusenjyun_Tanka(dic_key_index, dataT031, dic_EventID_Tankasyurui_TankaKubun_Index_S_DataT, dic_EventID_Tankasyurui_TankakubunName_Index_S_DataT, select_key_count) = False Then
                        Throw New ApplicationException("設計書積算４の基礎単価データセットを準備できません。")
                    End If

                    If viewmodel_SonryouTanka.Add_SonryouTanka_DataSet_Yuusenjyun_Tanka(dic_key_index, dataT031, dic_EventID_Tankasyurui_TankaKubun_Index_S_DataS, dic_EventID_Tankasyurui_TankakubunName_Index_S_DataS, select_key_count) = False Then
                        Throw New ApplicationException("設計書積算４の損料単価データセットを準備できません。")
                    End If
                Else
                    Throw New ApplicationException("設計書積算４がデータセットに読み込みされていません。")
                End If
            End If
            ' Stores the filled maps under this dataset's keys before the view that is given this
            ' index is created.
            System.Windows.Application.Current.Properties("dic_sekkeisyo_kisotanka_yuusenjun_dataset" & select_dataset_index.ToString) = dic_EventID_Tankasyurui_TankaKubun_Index_S_DataT
            System.Windows.Application.Current.Properties("dic_sekkeisyo_kisotanka_yuusenjun_tankaname" & select_dataset_index.ToString) = dic_EventID_Tankasyurui_TankakubunName_Index_S_DataT
            System.Windows.Application.Current.Properties("dic_sekkeisyo_sonryoutanka_yuusenjun_dataset" & select_dataset_index.ToString) = dic_EventID_Tankasyurui_TankaKubun_Index_S_DataS
            System.Windows.Application.Current.Properties("dic_sekkeisyo_sonryoutanka_yuusenjun_tankaname" & select_dataset_index.ToString) = dic_EventID_Tankasyurui_TankakubunName_Index_S_DataS
            ' Logged with CT_EVENTID + 1, so this timing entry carries a different event ID from
            ' the load timing.
            _myFilelog.Append((Microsoft.VisualBasic.Timer - sw_time).ToString("0.0000") & "秒 優先順、基礎単価、損料単価のデータセット取得時間", System.Diagnostics.EventLogEntryType.Information, H2Classes.Model.Global_Const.CT_EVENTID + 1)
            Trace.WriteLine((Microsoft.VisualBasic.Timer - sw_time).ToString("0.0000") & "秒 優先順、基礎単価、損料単価のデータセット取得時間")

            ' The view is non-modal and shown in the taskbar, so Sekisan returns while it stays
            ' open. The dataset index ties it to the Properties entries set above.
            Dim view As New H2.Cyokkou.Cyokkou_View(select_dataset_index) With {.ShowInTaskbar = True}
            ' 開く runs Sekisan again for another record, and 閉じる decides whether the process ends.
            AddHandler view.開く, AddressOf 開く
            AddHandler view.閉じる, AddressOf 閉じる

            view.Show()

            Return True

        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myMessagelog.Show(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            Return False
        End Try
    End Function
#Region "VB6用"
    ''' <summary>
    ''' Fills the base-price and rental-price priority maps for dataset index 0 from one 積算 row,
    ''' without loading a 設計書. It builds a detached T031Row, copies the priority settings into it,
    ''' and makes the same view-model calls as Sekisan_Open, keyed by T031_L001_積算ID. The new
    ''' dictionaries replace any index-0 maps already in Properties.
    ''' </summary>
    Friend Function VB6_Sekisan_Open(ByVal row_T031_設計書_積算 As H2Classes.Model.Row_T031_設計書_積算) As Boolean
        Try
            Dim select_dataset_index As Integer = 0

            Dim dic_EventID_Tankasyurui_TankaKubun_Index As New Dictionary(Of String, Integer)
            Dim dic_EventID_Tankasyurui_TankakubunName_Index As New Dictionary(Of String, Integer)

            Dim viewmodel_KisoTanka As New H2Classes.ViewModel.ViewModel_KisoTanka

            ' The row comes from a throwaway DataSet and is never added to its table. It only
            ' carries the priority columns to the view-model calls.
            Dim dataT031 As H2Classes.Model.DataSet_Sekkeisyo.T031Row = (New H2Classes.Model.DataSet_Sekkeisyo()).T031.NewT031Row

            ' Copies positions 1 through 20 of the base-price setting into M100 (1位) through M119
            ' (20位).
            dataT031.M100_基礎単価01位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(1)
            dataT031.M101_基礎単価02位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(2)
            dataT031.M102_基礎単価03位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(3)
            dataT031.M103_基礎単価04位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(4)
            dataT031.M104_基礎単価05位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(5)
            dataT031.M105_基礎単価06位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(6)
            dataT031.M106_基礎単価07位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(7)
            dataT031.M107_基礎単価08位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(8)
            dataT031.M108_基礎単価09位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(9)
            dataT031.M109_基礎単価10位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(10)
            dataT031.M110_基礎単価11位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(11)
            dataT031.M111_基礎単価12位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(12)
            dataT031.M112_基礎単価13位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(13)
            dataT031.M113_基礎単価14位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(14)
            dataT031.M114_基礎単価15位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(15)
            dataT031.M115_基礎単価16位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(16)
            dataT031.M116_基礎単価17位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(17)
            dataT031.M117_基礎単価18位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(18)
            dataT031.M118_基礎単価19位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(19)
            dataT031.M119_基礎単価20位 = row_T031_設計書_積算.T031_単価詳細設定_基礎01_20.Item(20)

            ' Set to 0 once and then passed to both calls, so the rental call receives whatever
            ' value the base-price call left.
            Dim select_key_count As Integer = 0
            If viewmodel_KisoTanka.Add_KisoTanka_DataSet_Yuusenjyun_Tanka(row_T031_設計書_積算.T031_L001_積算ID, dataT031, dic_EventID_Tankasyurui_TankaKubun_Index, dic_EventID_Tankasyurui_TankakubunName_Index, select_key_count) = False Then
                Throw New ApplicationException("設計書積算１の基礎単価データセットを準備できません。")
            End If
            System.Windows.Application.Current.Properties("dic_sekkeisyo_kisotanka_yuusenjun_dataset" & select_dataset_index.ToString) = dic_EventID_Tankasyurui_TankaKubun_Index
            System.Windows.Application.Current.Properties("dic_sekkeisyo_kisotanka_yuusenjun_tankaname" & select_dataset_index.ToString) = dic_EventID_Tankasyurui_TankakubunName_Index

            Dim dic_EventID_Tankasyurui_TankaKubun_Index_sonryou As New Dictionary(Of String, Integer)
            Dim dic_EventID_Tankasyurui_TankakubunName_Index_sonryou As New Dictionary(Of String, Integer)
            Dim viewmodel_SonryouTanka As New H2Classes.ViewModel.ViewModel_SonryouTanka

            ' Rental priorities come from positions 1 through 10 into M150 through M159. They are
            ' copied only after the base-price maps have been stored.
            dataT031.M150_損料単価01位 = row_T031_設計書_積算.T031_単価詳細設定_損料01_10.Item(1)
            dataT031.M151_損料単価02位 = row_T031_設計書_積算.T031_単価詳細設定_損料01_10.Item(2)
            dataT031.M152_損料単価03位 = row_T031_設計書_積算.T031_単価詳細設定_損料01_10.Item(3)
            dataT031.M153_損料単価04位 = row_T031_設計書_積算.T031_単価詳細設定_損料01_10.Item(4)
            dataT031.M154_損料単価05位 = row_T031_設計書_積算.T031_単価詳細設定_損料01_10.Item(5)
            dataT031.M155_損料単価06位 = row_T031_設計書_積算.T031_単価詳細設定_損料01_10.Item(6)
            dataT031.M156_損料単価07位 = row_T031_設計書_積算.T031_単価詳細設定_損料01_10.Item(7)
            dataT031.M157_損料単価08位 = row_T031_設計書_積算.T031_単価詳細設定_損料01_10.Item(8)
            dataT031.M158_損料単価09位 = row_T031_設計書_積算.T031_単価詳細設定_損料01_10.Item(9)
            dataT031.M159_損料単価10位 = row_T031_設計書_積算.T031_単価詳細設定_損料01_10.Item(10)


            If viewmodel_SonryouTanka.Add_SonryouTanka_DataSet_Yuusenjyun_Tanka(row_T031_設計書_積算.T031_L001_積算ID, dataT031, dic_EventID_Tankasyurui_TankaKubun_Index_sonryou, dic_EventID_Tankasyurui_TankakubunName_Index_sonryou, select_key_count) = False Then
                Throw New ApplicationException("設計書積算１の損料単価データセットを準備できません。")
            End If
            ' Rental maps go under the same index-0 keys that Sekisan_Open uses for dataset 0.
            System.Windows.Application.Current.Properties("dic_sekkeisyo_sonryoutanka_yuusenjun_dataset" & select_dataset_index.ToString) = dic_EventID_Tankasyurui_TankaKubun_Index_sonryou
            System.Windows.Application.Current.Properties("dic_sekkeisyo_sonryoutanka_yuusenjun_tankaname" & select_dataset_index.ToString) = dic_EventID_Tankasyurui_TankakubunName_Index_sonryou

            Return True

        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myMessagelog.Show(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            Return False
        End Try
    End Function
#End Region
#Region "開く"
    ''' <summary>
    ''' Raised by Cyokkou_View. It shows the selection dialog again, and a chosen record opens in a
    ''' further Cyokkou_View.
    ''' </summary>
    Public Sub 開く(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Sekisan()
    End Sub
#End Region
#Region "閉じる"
    ''' <summary>
    ''' Raised by Cyokkou_View. It ends the process with End when no window in
    ''' My.Application.Windows is named Cyokkou_View.
    ''' </summary>
    Public Sub 閉じる(ByVal sender As Object, ByVal e As System.EventArgs)
        'アプリケーション終了フラグを初期化
        Dim AppFlg As Boolean = True
        'すべてのWindowオブジェクトを列挙する
        For Each w As System.Windows.Window In My.Application.Windows
            ' Windows are matched by their Name property, not their type, so a view with a
            ' different Name is not counted.
            If w.Name = "Cyokkou_View" Then
                '「w」は開いているフォームを示す
                '目的のオブジェクトの場合は、アプリケーション終了フラグをfalseに変更し
                'ループは中止する
                AppFlg = False
                Exit For
            End If
        Next
        If AppFlg Then
            'アプリケーションを終了する
            End
        End If
    End Sub



#End Region

End Class
End Namespace

' Sets up the search view-models for one detail category and then, depending on the "モード" entry in
' gdicPrm, either shows a modal selection or replacement screen or hands off to a dedicated search
' helper. A new data controller is filled with the unit-price date, district, orderer master,
' hierarchy settings and the design and estimate IDs. Its data objects are then wired into the
' reused search controller according to "明細区分". Display modes build the matching user control,
' register it with the reused view controller, run select_View_起動時処理, show it through a dummy
' window and return select_View_戻り's result. Any exception is logged and returns False.
Imports System.ComponentModel.Design
Imports H2.MethodEngine.Service.Abstractions
Imports H2.生成エンジン.Service.Abstractions
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Enum
Imports SkClasses.Model
Imports SkClasses.Model.Collections
Imports SkClasses.Service
Imports SkClasses.ViewModel


Namespace H2.Sekisan
Partial Public Class VB6_Kihon








    ''' <summary>
    ''' 選択検索時の初期設定を行う
    ''' </summary>
    ''' <param name="gdicPrm"></param>
    ''' <returns></returns>
    Private Function 検索エンジン起動_初期化処理(ByRef gdicPrm As Dictionary(Of String, Object),
                                     ByVal 選択画面モード As String,
                                     ByVal arg単価適用日 As Integer,
                                     ByVal arg単価地区_ID As String,
                                     ByVal arg歩掛年月日 As DateTime,
                                     ByVal argSelected発注者マスター As H2Classes.Model.row_HaccyuusyaMaster,
                                     ByVal rowTankaName As H2Classes.Model.Row_TankaName,
                                     ByVal 県単価階層名_パラメータセンター As String,
                                     ByVal 県単価階層名_表示非表示 As String,
                                     ByVal 起動時基本単価階層指定 As String,
                                     ByVal 単価表階層優先順_パラメータセンター As String,
                                     ByVal T031_単価詳細設定_基礎01_20 As Dictionary(Of Int32, String)
                                     ) As Boolean

        ' Everything below is inside one Try, so a failure in setup, in the dialog or in a
        ' dispatched helper is logged by the Catch and turned into False.
        Try

            ' The timing lines below write only when bln速度チェックログ書出し is True.
            Dim filelog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)

            If bln速度チェックログ書出し Then
                ' The time is written to the second and the milliseconds are appended separately,
                ' so consecutive timing lines can be compared at millisecond resolution.
                filelog.Append($"{Now:yyyy/MM/dd HH:mm:ss:}{Now.Millisecond} 基礎単価検索画面表示 開始", EventLogEntryType.Warning)
            End If


            ' dic共通 is used here only for ValueGet lookups into gdicPrm, and each call supplies
            ' its own fallback value (0 or an empty string).
            Dim dic共通 As New SkClasses.Common.Dictionary

            If bln速度チェックログ書出し Then
                filelog.Append($"{Now:yyyy/MM/dd HH:mm:ss:}{Now.Millisecond} _Select_ViewModel_Kisotanka New開始", EventLogEntryType.Warning)
            End If

            ' A new data controller is built on every call. All four data objects receive the same
            ' orderer master, but only the 基礎単価 one gets the date, district, price name and detail
            ' settings.
            Dim _Select_ViewModel_Data_Controller As New H2.Select.Select_ViewModel_Data_Controller
            _Select_ViewModel_Data_Controller._select_ViewModel_Data_基礎単価.selected単価適用日 = arg単価適用日
            _Select_ViewModel_Data_Controller._select_ViewModel_Data_基礎単価.selected単価地区_ID = arg単価地区_ID

            _Select_ViewModel_Data_Controller._select_ViewModel_Data_基礎単価.selected発注者マスター = argSelected発注者マスター
            _Select_ViewModel_Data_Controller._select_ViewModel_Data_単価表.selected発注者マスター = argSelected発注者マスター
            _Select_ViewModel_Data_Controller._select_ViewModel_Data_単価表_機械運転.selected発注者マスター = argSelected発注者マスター
            _Select_ViewModel_Data_Controller._select_ViewModel_Data_損料単価.selected発注者マスター = argSelected発注者マスター

            ' rowTankaName is optional. When it is Nothing, the 基礎単価 data keeps whatever
            ' _TankaName it already has.
            If rowTankaName Is Nothing = False Then
                _Select_ViewModel_Data_Controller._select_ViewModel_Data_基礎単価._TankaName = rowTankaName
            End If

            _Select_ViewModel_Data_Controller._select_ViewModel_Data_基礎単価.T031_単価詳細設定_基礎01_20 = T031_単価詳細設定_基礎01_20

            _Select_ViewModel_Data_Controller._select_ViewModel_Data_基礎単価._ユーザー階層優先順_パラメータセンター = 県単価階層名_パラメータセンター
            _Select_ViewModel_Data_Controller._select_ViewModel_Data_基礎単価._ユーザー階層_表示非表示 = 県単価階層名_表示非表示
            _Select_ViewModel_Data_Controller._select_ViewModel_Data_基礎単価._起動時標準階層指定 = 起動時基本単価階層指定

            ' The 損料単価 and 機械運転 data always use hierarchy priority "全て", while the 基礎単価 and 単価表
            ' data take the caller-supplied priority strings.
            _Select_ViewModel_Data_Controller._select_ViewModel_Data_損料単価._ユーザー階層優先順_パラメータセンター = "全て"

            _Select_ViewModel_Data_Controller._select_ViewModel_Data_単価表._ユーザー階層優先順_パラメータセンター = 単価表階層優先順_パラメータセンター
            _Select_ViewModel_Data_Controller._select_ViewModel_Data_単価表_機械運転._ユーザー階層優先順_パラメータセンター = "全て"

            ' Both IDs are stored as trimmed text. If a key is missing, the fallback 0 becomes
            ' "0", so the CInt below gives 0. Non-numeric text makes CInt throw, and that ends in
            ' the Catch.
            _Select_ViewModel_Data_Controller.設計書ID = Trim(dic共通.ValueGet(gdicPrm, "sekkeisyono", 0))
            _Select_ViewModel_Data_Controller.積算ID = Trim(dic共通.ValueGet(gdicPrm, "sekisanno", 0))

            _Select_ViewModel_Data_Controller.歩掛年月日 = arg歩掛年月日


            ' The current design-document view-model is handed over to the search data controller.
            _Select_ViewModel_Data_Controller.T030_設計書インスタンス = Me._vm_T030_設計書

            If bln速度チェックログ書出し Then
                filelog.Append($"{Now:yyyy/MM/dd HH:mm:ss:}{Now.Millisecond} _Select_ViewModel_Kisotanka New完了", EventLogEntryType.Warning)
            End If


            If bln速度チェックログ書出し Then
                filelog.Append($"{Now:yyyy/MM/dd HH:mm:ss:}{Now.Millisecond} _select_View_Controller New開始", EventLogEntryType.Warning)
            End If


            If bln速度チェックログ書出し Then
                filelog.Append($"{Now:yyyy/MM/dd HH:mm:ss:}{Now.Millisecond} _select_View_Controller New完了", EventLogEntryType.Warning)
            End If


            ' The search controller survives between calls and is created only the first time. Its
            ' IDs, parameters and category flags are overwritten on every call.
            If Me._Select_ViewModel_Kensaku_Controller Is Nothing Then
                Me._Select_ViewModel_Kensaku_Controller = New H2.Select.Select_ViewModel_Kensaku_Controller
            End If


            Me._設計書ID = CInt(_Select_ViewModel_Data_Controller.設計書ID)

            Me._Select_ViewModel_Kensaku_Controller.設計書ID = _Select_ViewModel_Data_Controller.設計書ID
            Me._Select_ViewModel_Kensaku_Controller.積算ID = _Select_ViewModel_Data_Controller.積算ID
            Me._Select_ViewModel_Kensaku_Controller._dicprm = gdicPrm

            ' All four category flags are cleared first, so that a flag set by an earlier call
            ' cannot stay on. The Select below switches on only the flags for this call's
            ' category.
            Me._Select_ViewModel_Kensaku_Controller._明細区分.bln基礎単価 = False
            Me._Select_ViewModel_Kensaku_Controller._明細区分.bln単価表 = False
            Me._Select_ViewModel_Kensaku_Controller._明細区分.bln損料単価 = False
            Me._Select_ViewModel_Kensaku_Controller._明細区分.bln機械運転 = False

            Dim view_Base As H2.Select.Select_ViewModel_Base

            ' In replacement mode, categories D, E, B and C wire both the 基礎単価 and 単価表 data so
            ' that both are searched together. The 単価表 data becomes view_Base.
            If dic共通.ValueGet(gdicPrm, "モード", "") = "置換画面表示" Then

                Select Case dic共通.ValueGet(gdicPrm, "明細区分", "")
                    Case "D", "E", "B", "C"
                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_基礎単価.ViewModel_Data = _Select_ViewModel_Data_Controller._select_ViewModel_Data_基礎単価
                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_単価表.ViewModel_Data = _Select_ViewModel_Data_Controller._select_ViewModel_Data_単価表

                        Me._Select_ViewModel_Kensaku_Controller._明細区分.bln基礎単価 = True
                        Me._Select_ViewModel_Kensaku_Controller._明細区分.bln単価表 = True

                        view_Base = Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_単価表.ViewModel_Data


                        ' Both item sources must be loaded before lstKaisou is copied into
                        ' _lst起動時階層, because set階層選択初期値 then works from that captured start-up
                        ' list.
                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_基礎単価.ViewModel_Data.getItemsSource()
                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_単価表.ViewModel_Data.getItemsSource()

                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_基礎単価.ViewModel_Data._lst起動時階層 = Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_基礎単価.ViewModel_Data.lstKaisou
                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_基礎単価.ViewModel_Data.set階層選択初期値()

                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_単価表.ViewModel_Data._lst起動時階層 = Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_単価表.ViewModel_Data.lstKaisou
                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_単価表.ViewModel_Data.set階層選択初期値()

                    Case "H", "I"
                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_損料単価.ViewModel_Data = _Select_ViewModel_Data_Controller._select_ViewModel_Data_損料単価

                        Me._Select_ViewModel_Kensaku_Controller._明細区分.bln損料単価 = True


                        view_Base = Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_損料単価.ViewModel_Data

                        ' In replacement mode, H/I and J only load their item source and capture
                        ' the start-up hierarchy. set階層選択初期値 is not called for them.
                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_損料単価.ViewModel_Data.getItemsSource()
                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_損料単価.ViewModel_Data._lst起動時階層 = Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_損料単価.ViewModel_Data.lstKaisou

                    Case "J"
                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_単価表_機械運転.ViewModel_Data = _Select_ViewModel_Data_Controller._select_ViewModel_Data_単価表_機械運転

                        Me._Select_ViewModel_Kensaku_Controller._明細区分.bln機械運転 = True

                        view_Base = Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_単価表_機械運転.ViewModel_Data

                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_単価表_機械運転.ViewModel_Data.getItemsSource()
                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_単価表_機械運転.ViewModel_Data._lst起動時階層 = Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_単価表_機械運転.ViewModel_Data.lstKaisou

                    ' An unrecognised or missing category returns False here, before any screen is
                    ' built or any mode is dispatched.
                    Case Else
                        Return False
                End Select


            Else


                ' Outside replacement mode, each category wires exactly one data object into its
                ' search slot. It also replaces that category's multi-code-name cache with an
                ' empty dictionary, for example a fresh _dic複数コード名称_単価表_Cache for B or C.
                Select Case dic共通.ValueGet(gdicPrm, "明細区分", "")
                    Case "D", "E"
                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_基礎単価.ViewModel_Data = _Select_ViewModel_Data_Controller._select_ViewModel_Data_基礎単価

                        Me._Select_ViewModel_Kensaku_Controller._明細区分.bln基礎単価 = True

                        view_Base = Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_基礎単価.ViewModel_Data

                        _dic複数コード名称_基礎単価_Cache = New Dictionary(Of String, Object)

                    Case "B", "C"
                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_単価表.ViewModel_Data = _Select_ViewModel_Data_Controller._select_ViewModel_Data_単価表

                        Me._Select_ViewModel_Kensaku_Controller._明細区分.bln単価表 = True

                        view_Base = Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_単価表.ViewModel_Data
                        _dic複数コード名称_単価表_Cache = New Dictionary(Of String, Object)
                    Case "H", "I"
                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_損料単価.ViewModel_Data = _Select_ViewModel_Data_Controller._select_ViewModel_Data_損料単価
                        Me._Select_ViewModel_Kensaku_Controller._明細区分.bln損料単価 = True

                        view_Base = Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_損料単価.ViewModel_Data
                        _dic複数コード名称_損料単価_Cache = New Dictionary(Of String, Object)
                    Case "J"
                        Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_単価表_機械運転.ViewModel_Data = _Select_ViewModel_Data_Controller._select_ViewModel_Data_単価表_機械運転
                        Me._Select_ViewModel_Kensaku_Controller._明細区分.bln機械運転 = True
                        view_Base = Me._Select_ViewModel_Kensaku_Controller._Select_ViewModel_Kensaku_単価表_機械運転.ViewModel_Data
                        _dic複数コード名称_機械運転_Cache = New Dictionary(Of String, Object)
                    Case Else
                        Return False
                End Select

                ' Every category that did not return has assigned view_Base. This shared start-up
                ' loads the items, records lstKaisou as the initial hierarchy list and then
                ' applies the initial hierarchy selection, in that order.
                view_Base.getItemsSource()
                view_Base._lst起動時階層 = view_Base.lstKaisou
                view_Base.set階層選択初期値()

            End If


            If bln速度チェックログ書出し Then
                filelog.Append($"{Now:yyyy/MM/dd HH:mm:ss:}{Now.Millisecond} _select_View_Controller.ViewModel セット完了", EventLogEntryType.Warning)
            End If


            ' Here the mode is examined a second time. Even the non-display modes reach their
            ' helpers only after the view-model setup above has succeeded, so they can rely on the
            ' search controller being populated.
            Select Case dic共通.ValueGet(gdicPrm, "モード", "")

                Case "選択画面表示", "置換画面表示"

                    ' The memory working set is logged around the whole display, from before the
                    ' control is built until after the result is read.
                    filelog.AppendWithMemoryWorkingSet64("[新検索表示1回目開始]")


                    Dim スキクラシステム選択画面 As H2.Select.Select_View_UserControl

                    ' Replacement mode always uses the replacement-candidate control, whatever the
                    ' category. Otherwise the control type follows the category, and an unknown
                    ' category returns False.
                    If dic共通.ValueGet(gdicPrm, "モード", "") = "置換画面表示" Then

                        スキクラシステム選択画面 = New H2.Select.Select_View_UserControl_xaml_置換候補
                    Else


                        Select Case dic共通.ValueGet(gdicPrm, "明細区分", "")
                            Case "D", "E"
                                スキクラシステム選択画面 = New H2.Select.Select_View_UserControl_xaml_基礎単価

                            Case "H", "I"

                                スキクラシステム選択画面 = New H2.Select.Select_View_UserControl_xaml_損料単価
                            Case "B", "C"
                                スキクラシステム選択画面 = New H2.Select.Select_View_UserControl_xaml_単価表
                            Case "J"
                                スキクラシステム選択画面 = New H2.Select.Select_View_UserControl_xaml_単価表_機械運転

                            Case Else
                                Return False
                        End Select
                    End If

                    スキクラシステム選択画面.画面モード = 選択画面モード

                    ' "単独" restricts the detail grid to a single selection. Any other value, or a
                    ' missing key, allows multiple ranges.
                    Select Case dic共通.ValueGet(gdicPrm, "選択モード", "")
                        Case "単独"
                            スキクラシステム選択画面.Meisai_SelectionPolicy = GrapeCity.Windows.SpreadGrid.SelectionPolicy.Single

                        Case Else
                            スキクラシステム選択画面.Meisai_SelectionPolicy = GrapeCity.Windows.SpreadGrid.SelectionPolicy.MultiRange

                    End Select


                    スキクラシステム選択画面._画面起動回数 = 1

                    ' The view controller is reused like the search controller. The new control
                    ' goes into the slot that matches the mode or category, and view_Base is
                    ' assigned as its data.
                    If Me._select_View_Controller Is Nothing Then
                        Me._select_View_Controller = New H2.Select.Select_View_UserControl_Controller
                    End If

                    If dic共通.ValueGet(gdicPrm, "モード", "") = "置換画面表示" Then
                        Me._select_View_Controller._select_View_置換候補 = スキクラシステム選択画面
                        Me._select_View_Controller._select_View_置換候補.ViewModel_Data = view_Base
                    Else


                        Select Case dic共通.ValueGet(gdicPrm, "明細区分", "")
                            Case "B", "C"
                                Me._select_View_Controller._select_View_単価表 = スキクラシステム選択画面
                                Me._select_View_Controller._select_View_単価表.ViewModel_Data = view_Base
                            Case "J"
                                Me._select_View_Controller._select_View_単価表_機械運転 = スキクラシステム選択画面
                                Me._select_View_Controller._select_View_単価表_機械運転.ViewModel_Data = view_Base
                            Case "D", "E"
                                Me._select_View_Controller._select_View_基礎単価 = スキクラシステム選択画面
                                Me._select_View_Controller._select_View_基礎単価.ViewModel_Data = view_Base

                            Case "H", "I"
                                Me._select_View_Controller._select_View_損料単価 = スキクラシステム選択画面
                                Me._select_View_Controller._select_View_損料単価.ViewModel_Data = view_Base

                        End Select

                    End If

                    ' The search controller is attached before select_View_起動時処理 runs, so start-up
                    ' processing already sees the same controller and parameters.
                    Me._select_View_Controller.Select_ViewModel_Kensaku_Controller = Me._Select_ViewModel_Kensaku_Controller

                    ' Start-up processing receives the same gdicPrm that the dialog will carry.
                    Me.select_View_起動時処理(gdicPrm)

                    ' The control is hosted in a dummy window that holds gdicPrm. ShowDialog
                    ' blocks until that window closes.
                    Dim スキクラシステム選択ダミー As New H2.Select.Select_View_Dummy
                    スキクラシステム選択ダミー.Select_View_UserControl_property = スキクラシステム選択画面
                    スキクラシステム選択ダミー.Select_View_UserControl_property._dicPrm = gdicPrm

                    スキクラシステム選択ダミー.ShowDialog()



                    ' The result is read from the same control and gdicPrm after the dialog
                    ' closes, and this value becomes the method's return value.
                    Dim bln戻り As Boolean = Me.select_View_戻り(gdicPrm, スキクラシステム選択画面)


                    filelog.AppendWithMemoryWorkingSet64("[新検索表示1回目終了]")

                    Return bln戻り
                ' Modes that do not display a screen return the helper's Boolean result directly,
                ' and the method ends there.
                Case "置換候補取得"
                    Return 置換候補取得(gdicPrm)
                ' Both of these modes share the same multi-code-name lookup.
                Case "複数コード名称取得", "Ct標準テキスト作成_読込"

                    Return 複数コード名称取得(gdicPrm)
                Case "一覧定義Viewer"
                    ' This is the only dispatched helper that is called without gdicPrm.
                    Return 一覧定義Viewer()

                Case "一覧取得"
                    Return 一覧取得(gdicPrm)

                Case "登録単価_マスター照合"
                    Return 登録単価_マスター照合(gdicPrm)

                Case "検索対象明細文字列_絞込"
                    Return 検索対象明細文字列_絞込(gdicPrm)


            End Select


        Catch ex As Exception
            ' On an exception, an audible beep is given, and the full exception text is logged as
            ' an error only when a filelog instance is registered.
            Beep()

            Dim filelog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)

            If filelog IsNot Nothing Then
                filelog.Append(ex.ToString, EventLogEntryType.Error)
            End If


            Return False
        End Try

        ' Execution reaches this line only when the mode matches none of the cases. The view-model
        ' setup has still run, and the method returns True.
        Return True
    End Function
End Class

End Namespace

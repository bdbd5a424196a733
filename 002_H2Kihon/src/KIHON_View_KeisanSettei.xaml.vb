' A WPF dialog for editing calculation settings, with a Kihon_ViewModel_KeisanSettei bound as
' DataContext. Each constructor chains to the parameterless one to build the XAML tree, then picks
' a mode string and a matching view model; some constructors also push each settings group's saved
' string into the child setting views and subscribe to the view model's parameter-center event. On
' Loaded, modes other than the detail ones start a BackgroundWorker that loads ship/crew
' coefficient rows for the view model's 歩掛年月日. When that finishes, the rows go to the
' machine-operation correction view. Every close passes through the Closing handler, which saves
' by mode and keeps the window open when validation or saving fails. A Ctrl+F12 routed command
' exports parameter-center settings to an .xlsx file through an in-memory GcSpreadGrid, and
' Dispose disposes the child views and unhooks the view model event.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports H2.[Select]
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.WPF.Design
Imports Microsoft.Win32
Imports SkClasses.Common
Imports SkProtection.SkProtection

Public Class Kihon_View_KeisanSettei
    Implements IDisposable
    ''' <summary>
    ''' Default view model. Every constructor except the parameterless one replaces it with the
    ''' model for its mode and assigns that to DataContext; the parameterless constructor alone
    ''' leaves DataContext unset, so handlers that TryCast DataContext get Nothing.
    ''' </summary>
    Dim Kihon_ViewModel_KeisanSettei As Kihon_ViewModel_KeisanSettei = New Kihon_ViewModel_KeisanSettei
    ''' <summary>
    ''' Logging objects come from Application.Current.Properties when the window is constructed;
    ''' TryCast gives Nothing when the key is absent or holds another type.
    ''' </summary>
    Dim myEventlog As SkLog.SKEventLog = TryCast(Application.Current.Properties("eventlog"), SkLog.SKEventLog)
    Dim myFilelog As SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkLog.SKFileLog)

    ''' <summary>
    ''' Shared application-wide settings object. This window reads colors, Program_Mode and
    ''' Program_Kubu from it, and the constructors overwrite Program_Kubu when a protection object
    ''' exists.
    ''' </summary>
    Dim Global_Variable As Model.Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)


    ''' <summary>
    ''' Holds a design-document number or a master ID depending on the constructor; the
    ''' parameterless constructor leaves it 0.
    ''' </summary>
    Private _intSekkeisyoID As Integer
    ''' <summary>
    ''' Folder path under CommonApplicationData, recomputed by most constructors after their view
    ''' model is created.
    ''' </summary>
    Private _GakusyuPath As String
    ''' <summary>
    ''' Mode string that drives the Loaded layout and the Closing save path. The constructors set
    ''' 基本, 明細, マスタ or a caller-supplied value; Nothing (parameterless constructor only) falls into
    ''' the Else branches of both handlers.
    ''' </summary>
    Private _Mode As String
    Private _IsReadOnly As Boolean

    ''' <summary>
    ''' Assigning this also retitles the window: True gives the read-only title, False the plain
    ''' one. Only the master-row and dictionary constructors copy it from the view model.
    ''' </summary>
    Public Property IsReadOnly As Boolean
        Get
            Return _IsReadOnly
        End Get
        Set(value As Boolean)
            _IsReadOnly = value
            If value Then
                Me.Title = "計算設定（閲覧のみ）"
            Else
                Me.Title = "計算設定"
            End If
        End Set
    End Property
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below wire DoWork and RunWorkerCompleted. It is
    ''' created lazily on the first Loaded.
    ''' </summary>
    Private WithEvents _bgw船舶Load As BackgroundWorker

    ''' <summary>
    ''' Set by PreviewMouseDown and cleared by SelectedItemChanged, so a selection change can be
    ''' told apart from one made by code, such as Loaded selecting the single category or the
    ''' deferred reselect after an alias error.
    ''' </summary>
    Private _TreeView_Clicked_User As Boolean = False

    ''' <summary>
    ''' Shared, so one RoutedCommand serves every instance. It is created by the first window's
    ''' Initialized handler, and each window then adds its own CommandBinding for it.
    ''' </summary>
    Private Shared _cmndParaOutputCommand As System.Windows.Input.RoutedCommand

    ''' <summary>
    ''' Every other constructor chains here through Me.New(), so the named child views exist before
    ''' the overloads push values into them.
    ''' </summary>
    Public Sub New()
        Try
            ' この呼び出しはデザイナで必要です。
            InitializeComponent()
            _intSekkeisyoID = 0
            ' InitializeComponent() 呼び出しの後で初期化を追加します。
            Dim tmpViewModel As Kihon_ViewModel_KeisanSettei = New Kihon_ViewModel_KeisanSettei
            ' With a protection object, its registry name is appended to the OEM folder name. The
            ' path becomes CommonApplicationData\CalvaNor\<OEM name><registry
            ' name>\ConfigData\H2.Kihon; without one the folder is just the OEM name. Program_Kubu
            ' in the shared global is also overwritten from the protection object.
            Dim Protect = TryCast(Application.Current.Properties("protect"), SkProtection_GI)

            ' With no protection object, Program_Kubu keeps whatever value the shared global
            ' already had.
            If Not Protect Is Nothing Then
                Global_Variable.Program_Kubu = Protect.ProKubu
                _GakusyuPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                                    "CalvaNor", Global_Variable.Program_OEM_Name & Protect.Registry_Name, "ConfigData", "H2.Kihon")
            Else
                _GakusyuPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                                    "CalvaNor", Global_Variable.Program_OEM_Name, "ConfigData", "H2.Kihon")
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Basic mode for a design-document ID. This overload does not push settings strings into the
    ''' child views and does not subscribe to the parameter-center event.
    ''' </summary>
    Public Sub New(ByVal SekkeisyoID As Integer)
        Me.New()
        Try
            _intSekkeisyoID = SekkeisyoID
            _Mode = "基本"
            Kihon_ViewModel_KeisanSettei = New Kihon_ViewModel_KeisanSettei(_intSekkeisyoID, 0)
            Me.DataContext = Kihon_ViewModel_KeisanSettei
        Catch ex As Exception
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Detail mode uses the Kihon_ViewModel_KeisanSettei_Meisai subtype; Closing later copies its
    ''' 明細計算設定 into Tag.
    ''' </summary>
    Public Sub New(ByVal SekkeisyoID As Integer, SekisanNo As Integer, MeisaiID As Integer)
        Me.New()
        Try
            _intSekkeisyoID = SekkeisyoID
            _Mode = "明細"
            Kihon_ViewModel_KeisanSettei = New Kihon_ViewModel_KeisanSettei_Meisai(_intSekkeisyoID, SekisanNo, MeisaiID)
            Me.DataContext = Kihon_ViewModel_KeisanSettei
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same as the previous overload, but the view model is built from rows supplied by the caller.
    ''' </summary>
    Public Sub New(ByVal SekkeisyoID As Integer, SekisanNo As Integer, MeisaiID As Integer, EnumKeisanSetteiMeisai As IEnumerable(Of Row_KeisanSettei_Meisai))
        Me.New()
        Try
            _intSekkeisyoID = SekkeisyoID
            _Mode = "明細"
            Kihon_ViewModel_KeisanSettei = New Kihon_ViewModel_KeisanSettei_Meisai(_intSekkeisyoID, SekisanNo, MeisaiID, EnumKeisanSetteiMeisai)
            Me.DataContext = Kihon_ViewModel_KeisanSettei
            ' Set after DataContext is assigned; the other detail overload keeps the view model's
            ' default tab index.
            Kihon_ViewModel_KeisanSettei.Current計算設定TabIndex = 4
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Master mode by ID. Unlike the basic overloads, an exception here is caught and dropped, so
    ''' the window can open with the default view model and no DataContext.
    ''' </summary>
    Public Sub New(ByVal MasterID As Integer, ByVal MasterName As String)
        Me.New()
        Try
            _intSekkeisyoID = MasterID
            _Mode = "マスタ"
            Kihon_ViewModel_KeisanSettei = New Kihon_ViewModel_KeisanSettei(_intSekkeisyoID, 0)
            Me.DataContext = Kihon_ViewModel_KeisanSettei
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Basic mode from the design-document and estimate view models. The ID is taken from 設計書No,
    ''' and the child setting views are seeded from the new view model.
    ''' </summary>
    Public Sub New(vmT030_設計書 As ViewModel_T030_設計書, vmT031_設計書_積算 As ViewModel_T031_設計書_積算)
        Me.New()
        Try
            _intSekkeisyoID = vmT030_設計書._T030_設計書.設計書No
            _Mode = "基本"
            Kihon_ViewModel_KeisanSettei = New Kihon_ViewModel_KeisanSettei(vmT030_設計書, vmT031_設計書_積算)
            ' The coefficient worker started in Loaded uses this date as its lookup key, so it
            ' must be copied before Loaded runs.
            Kihon_ViewModel_KeisanSettei.歩掛年月日 = vmT031_設計書_積算.activeT031_設計書_積算.T031_D000_歩掛年月日

            ' A blank or whitespace-only inherited string (for example "" or "  ") means no
            ' tyre-wear carry-over, so both package views get the plain 施工P設定. Otherwise both get
            ' the carried-over version.
            If String.IsNullOrWhiteSpace(Kihon_ViewModel_KeisanSettei.施工P設定_タイヤ損耗費引継反映後) Then
                Kihon_View_施工P設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.施工P設定
                Kihon_View_施工P設定2.str施工P設定 = Kihon_ViewModel_KeisanSettei.施工P設定
            Else
                Kihon_View_施工P設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.施工P設定_タイヤ損耗費引継反映後
                Kihon_View_施工P設定2.str施工P設定 = Kihon_ViewModel_KeisanSettei.施工P設定_タイヤ損耗費引継反映後
            End If
            ' The two stacking views always receive the same string, just as the two package views
            ' above do.
            Kihon_View_積み上げ設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.積み上げ設定
            Kihon_View_積み上げ設定2.str施工P設定 = Kihon_ViewModel_KeisanSettei.積み上げ設定
            ' Each group's child view is seeded with the save-format string its view-model section
            ' returns from Get施工パッケージ設定値SaveValue.
            Kihon_View_自動計上設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_自動計上設定.Get施工パッケージ設定値SaveValue
            Kihon_View_設計書明細自動判定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_設計書明細自動判定設定.Get施工パッケージ設定値SaveValue
            Kihon_View_基礎単価検索機能設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_基礎単価検索機能設定.Get施工パッケージ設定値SaveValue
            Kihon_View_設計書比較設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_設計書比較設定.Get施工パッケージ設定値SaveValue
            Kihon_View_直工機能設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_直工機能設定.Get施工パッケージ設定値SaveValue

            Kihon_View_単価表機能設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_単価表機能設定.Get施工パッケージ設定値SaveValue
            Kihon_View_基礎単価機能設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_基礎単価機能設定.Get施工パッケージ設定値SaveValue
            ' Only this overload widens the direct-cost list columns, to 200 for 名称 and 510 for
            ' 設定値; the master-row overload leaves them at their defaults.
            Kihon_View_直工機能設定.Setパラメータセンタ設定一覧列幅("名称", 200)
            Kihon_View_直工機能設定.Setパラメータセンタ設定一覧列幅("設定値", 510)
            Kihon_View_印刷等出力機能設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_印刷等出力機能設定.Get施工パッケージ設定値SaveValue
            Kihon_View_基本入力設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_基本入力設定.Get施工パッケージ設定値SaveValue
            Kihon_View_自動読込設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_自動読込設定.Get施工パッケージ設定値SaveValue
            Kihon_View_テーブルパラメータ.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_テーブルパラメータ.Get施工パッケージ設定値SaveValue

            ' DataContext is assigned only after the child views are seeded.
            Me.DataContext = Kihon_ViewModel_KeisanSettei
            Dim Protect = TryCast(Application.Current.Properties("protect"), SkProtection_GI)

            If Not Protect Is Nothing Then
                Global_Variable.Program_Kubu = Protect.ProKubu
                _GakusyuPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                                    "CalvaNor", Global_Variable.Program_OEM_Name & Protect.Registry_Name, "ConfigData", "H2.Kihon")
            Else
                _GakusyuPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                                    "CalvaNor", Global_Variable.Program_OEM_Name, "ConfigData", "H2.Kihon")
            End If
            ' Dispose removes this handler by reading DataContext, so the handler is released only
            ' while DataContext still holds this view model.
            AddHandler Kihon_ViewModel_KeisanSettei.ShowKensakuパラメータセンタ設定表示, AddressOf ShowKensakuパラメータセンタ設定表示
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Master mode from a master row. This mirrors the design-document overload but also copies
    ''' IsReadOnly, which retitles the window.
    ''' </summary>
    Public Sub New(ByVal romKeisanSetteiMaster As Row_KeisanSetteiMaster)
        Me.New()
        Try
            _intSekkeisyoID = romKeisanSetteiMaster.Row_T030_設計書.設計書No
            _Mode = "マスタ"
            Kihon_ViewModel_KeisanSettei = New Kihon_ViewModel_KeisanSettei(romKeisanSetteiMaster)
            Kihon_ViewModel_KeisanSettei.歩掛年月日 = romKeisanSetteiMaster.Row_T031_設計書_積算.T031_D000_歩掛年月日

            If String.IsNullOrWhiteSpace(Kihon_ViewModel_KeisanSettei.施工P設定_タイヤ損耗費引継反映後) Then
                Kihon_View_施工P設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.施工P設定
                Kihon_View_施工P設定2.str施工P設定 = Kihon_ViewModel_KeisanSettei.施工P設定
            Else
                Kihon_View_施工P設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.施工P設定_タイヤ損耗費引継反映後
                Kihon_View_施工P設定2.str施工P設定 = Kihon_ViewModel_KeisanSettei.施工P設定_タイヤ損耗費引継反映後
            End If
            Kihon_View_積み上げ設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.積み上げ設定
            Kihon_View_積み上げ設定2.str施工P設定 = Kihon_ViewModel_KeisanSettei.積み上げ設定
            Kihon_View_自動計上設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_自動計上設定.Get施工パッケージ設定値SaveValue
            Kihon_View_設計書明細自動判定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_設計書明細自動判定設定.Get施工パッケージ設定値SaveValue
            Kihon_View_基礎単価検索機能設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_基礎単価検索機能設定.Get施工パッケージ設定値SaveValue
            Kihon_View_設計書比較設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_設計書比較設定.Get施工パッケージ設定値SaveValue
            Kihon_View_直工機能設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_直工機能設定.Get施工パッケージ設定値SaveValue

            Kihon_View_単価表機能設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_単価表機能設定.Get施工パッケージ設定値SaveValue
            Kihon_View_基礎単価機能設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_基礎単価機能設定.Get施工パッケージ設定値SaveValue

            Kihon_View_印刷等出力機能設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_印刷等出力機能設定.Get施工パッケージ設定値SaveValue
            Kihon_View_基本入力設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_基本入力設定.Get施工パッケージ設定値SaveValue
            Kihon_View_自動読込設定.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_自動読込設定.Get施工パッケージ設定値SaveValue
            Kihon_View_テーブルパラメータ.str施工P設定 = Kihon_ViewModel_KeisanSettei.ViewModel_テーブルパラメータ.Get施工パッケージ設定値SaveValue


            ' Goes through the property setter, so a read-only master gets the read-only title.
            Me.IsReadOnly = Kihon_ViewModel_KeisanSettei.IsReadOnly
            Me.DataContext = Kihon_ViewModel_KeisanSettei
            Dim Protect = TryCast(Application.Current.Properties("protect"), SkProtection_GI)

            If Not Protect Is Nothing Then
                Global_Variable.Program_Kubu = Protect.ProKubu
                _GakusyuPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                                    "CalvaNor", Global_Variable.Program_OEM_Name & Protect.Registry_Name, "ConfigData", "H2.Kihon")
            Else
                _GakusyuPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                                    "CalvaNor", Global_Variable.Program_OEM_Name, "ConfigData", "H2.Kihon")
            End If
            ' Paired with the RemoveHandler in Dispose.
            AddHandler Kihon_ViewModel_KeisanSettei.ShowKensakuパラメータセンタ設定表示, AddressOf ShowKensakuパラメータセンタ設定表示
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Caller-chosen mode with a parameter dictionary. The label is set before the view model is
    ''' built, so the mode cases below can overwrite it.
    ''' </summary>
    Public Sub New(ByVal strMode As String, dicPrm As Dictionary(Of String, Object))
        Me.New()
        Try
            _Mode = strMode
            Label計算設定名称.Content = "明細プロパティ"
            Kihon_ViewModel_KeisanSettei = New Kihon_ViewModel_KeisanSettei(_Mode, dicPrm)
            Me.IsReadOnly = Kihon_ViewModel_KeisanSettei.IsReadOnly
            Me.DataContext = Kihon_ViewModel_KeisanSettei
            Dim Protect = TryCast(Application.Current.Properties("protect"), SkProtection_GI)

            If Not Protect Is Nothing Then
                Global_Variable.Program_Kubu = Protect.ProKubu
                _GakusyuPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                                    "CalvaNor", Global_Variable.Program_OEM_Name & Protect.Registry_Name, "ConfigData", "H2.Kihon")
            Else
                _GakusyuPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                                    "CalvaNor", Global_Variable.Program_OEM_Name, "ConfigData", "H2.Kihon")
            End If

            ' Mode-specific trimming of the rounding view: the item-by-item modes hide the item
            ' hierarchy, and the two type-specific modes relabel the window and show only the type
            ' section.
            Select Case strMode
                Case "明細項目別", "明細プロパティ項目別"
                    Kihon_View_KeisanSettei_HasuuSyori_SuuryouTannkaKinngaku_2.端数処理設定項目階層非表示()


                Case "明細種類別端数処理", "明細種類別端数処理編集"
                    Label計算設定名称.Content = "明細種類別端数処理"
                    Kihon_View_KeisanSettei_HasuuSyori_SuuryouTannkaKinngaku_2.DispMeisaiSyubetuOnly()

            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Dictionary overload fixed to 明細 mode, so Closing uses the detail save path and fills Tag.
    ''' </summary>
    Public Sub New(dicPrm As Dictionary(Of String, Object))
        Me.New()
        Try
            _Mode = "明細"
            Label計算設定名称.Content = "明細プロパティ"
            Kihon_ViewModel_KeisanSettei = New Kihon_ViewModel_KeisanSettei(_Mode, dicPrm)
            Me.IsReadOnly = Kihon_ViewModel_KeisanSettei.IsReadOnly
            Me.DataContext = Kihon_ViewModel_KeisanSettei
            Dim Protect = TryCast(Application.Current.Properties("protect"), SkProtection_GI)

            If Not Protect Is Nothing Then
                Global_Variable.Program_Kubu = Protect.ProKubu
                _GakusyuPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                                    "CalvaNor", Global_Variable.Program_OEM_Name & Protect.Registry_Name, "ConfigData", "H2.Kihon")
            Else
                _GakusyuPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                                    "CalvaNor", Global_Variable.Program_OEM_Name, "ConfigData", "H2.Kihon")
            End If
            ' Handles Program_Kubu 17 and 19 here. The Initialized handler recolors the same two
            ' brushes only for other values and only when Isプログラム区分別色設定有り is set; this block does
            ' not check that flag.
            If Global_Variable IsNot Nothing Then
                If Global_Variable.Program_Kubu = 17 OrElse Global_Variable.Program_Kubu = 19 Then
                    Dim myBrush = CType(Me.TryFindResource("MainBackGroudColor"), System.Windows.Media.SolidColorBrush)
                    If myBrush IsNot Nothing Then
                        ' ColorConverter.ConvertFromString throws on a string it cannot parse; the
                        ' surrounding catch then drops the exception, and any brush not yet
                        ' recolored keeps its XAML color.
                        myBrush.Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(Global_Variable.BackgroundColor_WindowBase), System.Windows.Media.Color)
                    End If
                    myBrush = CType(Me.TryFindResource("MainTextForeGroudColor"), System.Windows.Media.SolidColorBrush)
                    If myBrush IsNot Nothing Then
                        myBrush.Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(Global_Variable.ForegroundColor_WindowBase), System.Windows.Media.Color)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub ControlConfigLoad()

    End Sub

    Private Sub ControlConfigSave()

    End Sub

    ''' <summary>
    ''' Closes without touching Cancel, so Closing runs the mode's save path as OK does, but without
    ''' OK's alias-function check.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs)
        Try
            Me.Close()
        Catch ex As Exception
            ' The wrapping ApplicationException carries only the message; the original exception
            ' is not attached as its inner exception.
            myEventlog.WriteEntry(ex.Message(), EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)      'システムログ出力
            myFilelog.Append(ex.Message(), EventLogEntryType.Warning, 1)                 'ファイルログ出力
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Read by Closing, where True skips saving and reports DialogResult False. It starts False, so
    ''' closing from the title bar also saves.
    ''' </summary>
    Private Cancel As Boolean

    ''' <summary>
    ''' Marks the close as a cancel before Close raises Closing.
    ''' </summary>
    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs)
        Try
            Cancel = True
            Me.Close()

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message(), EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)      'システムログ出力
            myFilelog.Append(ex.Message(), EventLogEntryType.Warning, 1)                 'ファイルログ出力

            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

    Private Sub StackPanel_LostFocus(sender As Object, e As RoutedEventArgs)
    End Sub
    Private Sub StackPanel_GotFocus(sender As Object, e As RoutedEventArgs)
    End Sub
    Private Sub StackPanel_KeyDown(sender As Object, e As KeyEventArgs)
    End Sub
    Private Sub StackPanel_PreviewKeyDown(sender As Object, e As KeyEventArgs)
    End Sub
    Private Sub TextBlock_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
    End Sub
    Private Sub TextBlock_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
    End Sub

    Private Sub TextBlock_MouseDown(sender As Object, e As MouseButtonEventArgs)
    End Sub
    Private Sub TextBlock_MouseUp(sender As Object, e As MouseButtonEventArgs)
    End Sub
    Private Sub TextBlock_LostFocus(sender As Object, e As RoutedEventArgs)
    End Sub
    Private Sub TextBlock_KeyDown(sender As Object, e As KeyEventArgs)

    End Sub
    Private Sub TextBlock_PreviewKeyDown(sender As Object, e As KeyEventArgs)
    End Sub
    Private Sub TextBox1_LostFocus(sender As Object, e As RoutedEventArgs)
    End Sub

    Private Sub TextBox1_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
    End Sub

    ''' <summary>
    ''' Returns the field rather than DataContext, so it still returns the view model after Dispose
    ''' has cleared DataContext.
    ''' </summary>
    Public ReadOnly Property ViewModel_KeisanSettei As Kihon_ViewModel_KeisanSettei
        Get
            Return Kihon_ViewModel_KeisanSettei
        End Get
    End Property

    ''' <summary>
    ''' Every close passes through here, whether from a button or the title bar. Setting e.Cancel
    ''' keeps the window open, and DialogResult True or False tells the ShowDialog caller whether
    ''' settings were saved.
    ''' </summary>
    Private Sub Kihon_View_KeisanSettei_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            ' A cancel close skips validation and saving.
            If Cancel Then
                DialogResult = False
                Exit Sub
            End If

            ' Detail mode first asks for confirmation when CheckInputMeisaiSettei reports a
            ' significant-digit setting without decimal rounding. OK goes on to save, and Cancel
            ' returns the user to the dialog.
            If _Mode = "明細" Then
                Dim vmKeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
                If vmKeisanSettei.CheckInputMeisaiSettei Then

                    Dim tmstring = "諸雑費有効桁が設定されていますが、小数端数処理が未設定です。" & vbCrLf &
                        "諸雑費有効桁の設定は無効になります。" & vbCrLf &
                        "よろしいですか。" & vbCrLf &
                        "OK ⇒　諸雑費有効桁の設定は未設定で保存します。" & vbCrLf &
                        "Cancel ⇒　設定画面に戻ります。小数端数処理を設定してください。"
                    Dim result = MessageBox.Show(Me, tmstring, "確認", MessageBoxButton.OKCancel)
                    Select Case result
                        ' OK falls through to the save below.
                        Case MessageBoxResult.OK

                        Case MessageBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub
                    End Select

                End If

                ' A failed save keeps the window open so the user can correct the input.
                If Not vmKeisanSettei.Save_KeisanSettei() Then
                    MessageBox.Show("保存できません。")
                    e.Cancel = True
                    Exit Sub
                End If
                ' The caller (VB6_Kihon Show_MeisaiProperty) reads the line's settings string from Tag.
                If TypeOf vmKeisanSettei Is Kihon_ViewModel_KeisanSettei_Meisai Then Me.Tag = DirectCast(vmKeisanSettei, Kihon_ViewModel_KeisanSettei_Meisai).明細計算設定
            ElseIf _Mode = "明細種類別端数処理" OrElse _Mode = "明細種類別端数処理編集" Then
                Dim vmKeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
                If Not vmKeisanSettei.Save_KeisanSettei() Then
                    MessageBox.Show("保存できません。")
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                Dim vmKeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
                ' Master mode: when Program_Mode is not 1 and the selected master's HyoujyunUser
                ' is "0", the close is refused. A read-only master closes without saving and
                ' leaves DialogResult unset.
                If _Mode = "マスタ" Then
                    If Global_Variable.Program_Mode <> 1 AndAlso vmKeisanSettei.選択された計算設定マスタ.HyoujyunUser = "0" Then
                        MessageBox.Show("標準データは変更できません。")
                        e.Cancel = True
                        Exit Sub
                    Else
                        If vmKeisanSettei.IsReadOnly Then
                            Exit Sub
                        End If
                    End If
                End If
                ' Reached in master mode after the checks above, and also for 基本, the item-by-item
                ' modes and a Nothing mode.
                If Not vmKeisanSettei.Save_KeisanSettei() Then
                    MessageBox.Show("保存できません。")
                    e.Cancel = True
                    Exit Sub

                End If

            End If

            ' Reached only after a successful save in every branch.
            DialogResult = True
        Catch ex As Exception
            ' The event log gets the full exception text, while the file log and the message box
            ' get only the message. The window stays open.
            myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, 2, Nothing, Nothing, Nothing)      'システムログ出力
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 2)
            MessageBox.Show("保存に失敗しました。" & vbCrLf & ex.Message)
            e.Cancel = True
        End Try

    End Sub

    ''' <summary>
    ''' Runs before Loaded. When the global flag is set, it recolors the selected-tab brush, applies
    ''' TabStyleCustom to every TabItem in TabControl_その他 and, except for Program_Kubu 17 and 19,
    ''' recolors the window base brushes. It then sets the icon and adds the export command binding.
    ''' </summary>
    Private Sub Kihon_View_KeisanSettei_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Try
            If Global_Variable IsNot Nothing Then
                If Global_Variable.Isプログラム区分別色設定有り Then
                    Dim myBrush = CType(Me.TryFindResource("TabItemSelectedBackground"), System.Windows.Media.SolidColorBrush)
                    If myBrush IsNot Nothing Then
                        myBrush.Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(Global_Variable.BackgroundColor_SelectedTabItem), System.Windows.Media.Color)
                    End If
                    Dim styleObject = CType(Me.TryFindResource("TabStyleCustom"), System.Windows.Style)
                    If styleObject IsNot Nothing Then
                        If TabControl_その他.Items IsNot Nothing Then
                            ' Only actual TabItem entries get the style; other item types in the
                            ' Items collection are skipped.
                            For Each thcoll As Object In TabControl_その他.Items
                                If TypeOf thcoll Is TabItem Then
                                    CType(thcoll, TabItem).Style = styleObject
                                End If
                            Next
                        End If
                    End If
                    ' Values 17 and 19 are recolored by the dictionary constructor instead.
                    If Global_Variable.Program_Kubu <> 17 AndAlso Global_Variable.Program_Kubu <> 19 Then
                        myBrush = CType(Me.TryFindResource("MainBackGroudColor"), System.Windows.Media.SolidColorBrush)
                        If myBrush IsNot Nothing Then
                            myBrush.Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(Global_Variable.BackgroundColor_WindowBase), System.Windows.Media.Color)
                        End If
                        myBrush = CType(Me.TryFindResource("MainTextForeGroudColor"), System.Windows.Media.SolidColorBrush)
                        If myBrush IsNot Nothing Then
                            myBrush.Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(Global_Variable.ForegroundColor_WindowBase), System.Windows.Media.Color)
                        End If
                    End If
                End If
                ' Failure to build the icon is only logged, so the window keeps its default icon.
                Dim resManager As ResourceManager = New ResourceManager()
                Try
                    Dim iconSource As System.Windows.Media.ImageSource = resManager.CreateBitmapSource(Global_Variable.ApplicationIconImageResourceName)
                    If iconSource IsNot Nothing Then
                        Me.Icon = iconSource
                    End If
                Catch ex As Exception
                    If myFilelog IsNot Nothing Then
                        myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                    End If
                End Try

            End If
            ' The first window creates the shared command; later windows reuse it.
            If _cmndParaOutputCommand Is Nothing Then
                _cmndParaOutputCommand = New System.Windows.Input.RoutedCommand()

            End If
            ' The binding belongs to this window. CanParaOutputCommandExecute limits when the
            ' command is enabled, and ParaOutputCommandExecute performs the export.
            Dim cbindOC As System.Windows.Input.CommandBinding = New System.Windows.Input.CommandBinding(_cmndParaOutputCommand, AddressOf ParaOutputCommandExecute, AddressOf CanParaOutputCommandExecute)
            Me.CommandBindings.Add(cbindOC)

        Catch ex As Exception
            If myFilelog IsNot Nothing Then
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the window by mode and, outside the detail modes, starts the coefficient load.
    ''' </summary>
    Private Sub Kihon_View_KeisanSettei_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            ' Created once per window instance and kept so Dispose and the tab handler can query
            ' IsBusy.
            If _bgw船舶Load Is Nothing Then _bgw船舶Load = New BackgroundWorker
            Dim vm = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)

            ' Hides the coefficient display until RunWorkerCompleted has valid rows to show.
            Me.View_計算設定機械運転補正.Kihon_View_船舶供用係数_UC1.船舶船員供用係数表示(False)

            ' 明細 starts no load and is handled after this Select. The item-wise and type-wise
            ' modes collapse the category tree column and lock the splitter, and every other mode,
            ' including Nothing, starts the background load.
            Select Case _Mode
                Case "明細"

                Case "明細項目別", "明細プロパティ項目別", "明細種類別端数処理", "明細種類別端数処理編集"
                    Me.ColumnDefinitionTreeViewSetteiKomoku.Width = New GridLength(0)
                    Me.GridSplitter1.IsEnabled = False
                    ' With exactly one category node, that node is selected so its settings appear
                    ' even though the tree column is hidden.
                    If vm.計算設定項目分類TreeViewRoot.HasChildren AndAlso vm.計算設定項目分類TreeViewRoot.Children.Count = 1 Then
                        vm.計算設定項目分類TreeViewRoot.Children(0).IsSelected = True
                        Me.ColumnDefinitionTreeViewSetteiKomoku.Width = New GridLength(0)
                        Me.GridSplitter1.IsEnabled = False
                    End If
                Case Else
                    ' The view model is passed as e.Argument, and DoWork runs on a thread-pool
                    ' thread.
                    _bgw船舶Load.RunWorkerAsync(vm)
            End Select

            ' In 明細 mode the tree is hidden only when there is a single category. With two or
            ' more, the tree stays visible and nothing is preselected.
            If _Mode = "明細" AndAlso vm.計算設定項目分類TreeViewRoot.HasChildren AndAlso vm.計算設定項目分類TreeViewRoot.Children.Count = 1 Then
                vm.計算設定項目分類TreeViewRoot.Children(0).IsSelected = True
                Me.ColumnDefinitionTreeViewSetteiKomoku.Width = New GridLength(0)
                Me.GridSplitter1.IsEnabled = False
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing) 'システムログ出力
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub


    ''' <summary>
    ''' PreviewMouseDown fires before the selection changes, so the flag is already set when
    ''' SelectedItemChanged handles a click. It stays True until the next selection change consumes
    ''' it.
    ''' </summary>
    Private Sub TreeView_KeisanSettei_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs) Handles TreeView_KeisanSettei.PreviewMouseDown
        _TreeView_Clicked_User = True
    End Sub

    ''' <summary>
    ''' Updates Current計算設定項目 for the new node. When leaving the alias-function node with errors,
    ''' the user is shown the error and sent back to that node.
    ''' </summary>
    Private Sub TreeView_KeisanSettei_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object)) Handles TreeView_KeisanSettei.SelectedItemChanged

        Dim vmKeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)

        Dim ccitem = TryCast(e.NewValue, TreeViewModel_KeisanSettei_Komoku)
        Dim previtem = TryCast(e.OldValue, TreeViewModel_KeisanSettei_Komoku)
        If vmKeisanSettei IsNot Nothing AndAlso ccitem IsNot Nothing Then
            ' Example: with alias errors, moving from エイリアス関数設定 to node X shows the message and
            ' sets Current to X. The deferred reselect then raises this handler again with old X
            ' and new エイリアス関数設定, so no second message appears and Current returns to the alias
            ' node.
            If vmKeisanSettei.HasErrorエイリアス関数 Then

                If previtem IsNot Nothing AndAlso previtem.項目名 = "エイリアス関数設定" Then
                    Dim strError = $"エイリアス関数:{vmKeisanSettei.GetErrorTitleエイリアス関数()}の設計書計算式に不正があります。確認してください。" & vbCrLf & vmKeisanSettei.GetErrorMessageエイリアス関数()
                    MessageBox.Show(strError)

                    ' Queued through the Dispatcher so the reselect runs after the current
                    ' selection change has finished, instead of inside the TreeView's own event.
                    Me.Dispatcher.BeginInvoke(Sub()

                                                  previtem.IsSelected = True
                                              End Sub)
                End If
            End If

            vmKeisanSettei.Current計算設定項目 = ccitem
            ' The search position is reset only for selections the user clicked, not for
            ' selections made by code.
            If _TreeView_Clicked_User Then
                vmKeisanSettei.計算設定項目検索リセット()
                _TreeView_Clicked_User = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Refuses to close while an alias function has errors. Otherwise it clears Cancel so that
    ''' Closing takes the save path.
    ''' </summary>
    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim vmKeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
            If vmKeisanSettei IsNot Nothing Then
                If vmKeisanSettei.HasErrorエイリアス関数 Then
                    Dim strError = $"エイリアス関数:{vmKeisanSettei.GetErrorTitleエイリアス関数()}の設計書計算式に不正があります。確認してください。" & vbCrLf & vmKeisanSettei.GetErrorMessageエイリアス関数()
                    MessageBox.Show(strError)

                    Exit Sub

                End If

            End If

            Cancel = False
            Me.Close()
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message(), EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)      'システムログ出力
            myFilelog.Append(ex.Message(), EventLogEntryType.Warning, 1)                 'ファイルログ出力

            Throw New ApplicationException(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Opens the sub window modally; nothing from it is read back here.
    ''' </summary>
    Private Sub Button_SaveAs_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim subWindow = New Kihon_View_KeisanSettei_SubWindow
            subWindow.ShowDialog()

        Catch ex As Exception


        End Try
    End Sub

    Private Sub Button_Master_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim foo = New Select_ViewModel_KeisanSettei()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' strError starts empty and is shown only when 計算設定項目検索 returns False.
    ''' </summary>
    Private Sub Button_NextSearch_Click(sender As Object, e As RoutedEventArgs)
        Dim vmKeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)

        Dim strError As String = ""

        If Not vmKeisanSettei.計算設定項目検索(strError) Then
            MessageBox.Show(strError, "確認")
        End If
    End Sub

    ''' <summary>
    ''' Runs off the UI thread. It ensures the ship/crew coefficient view model exists, then fills
    ''' it for the view model's 歩掛年月日; RunWorkerCompleted reads the result back on the UI side.
    ''' </summary>
    Private Sub _bgw船舶Load_DoWork(sender As Object, e As DoWorkEventArgs) Handles _bgw船舶Load.DoWork
        Dim vmKeisanSettei = TryCast(e.Argument, Kihon_ViewModel_KeisanSettei)

        Try
            If vmKeisanSettei Is Nothing Then
                e.Cancel = True
            End If

            If vmKeisanSettei.ViewModel_T121_船舶船員供用係数 Is Nothing Then
                vmKeisanSettei.ViewModel_T121_船舶船員供用係数 = New ViewModel_T121_船舶船員供用係数
            End If
            vmKeisanSettei.ViewModel_T121_船舶船員供用係数.GetList_Row_T121_船舶船員供用係数(vmKeisanSettei.歩掛年月日)


        Catch ex As Exception
            ' Rethrown so that RunWorkerCompleted receives it as e.Error.
            Throw

        End Try


    End Sub

    ''' <summary>
    ''' Runs after DoWork. A cancel exits and an error is logged and shown in the coefficient view;
    ''' otherwise the rows go to the user control, which shows them, or shows an error when the load
    ''' flagged LoadError.
    ''' </summary>
    Private Sub _bgw船舶Load_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles _bgw船舶Load.RunWorkerCompleted
        Try
            If e.Cancelled Then Exit Sub

            If e.Error IsNot Nothing Then
                myEventlog.WriteEntry(e.Error.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing) 'システムログ出力
                myFilelog.Append(e.Error.Message, EventLogEntryType.Warning, 1)
                Me.View_計算設定機械運転補正.Kihon_View_船舶供用係数_UC1.船舶船員供用係数取得Error表示()
                Exit Sub
            End If
            Dim vm = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
            If vm Is Nothing Then
                Exit Sub
            End If
            If vm.ViewModel_T121_船舶船員供用係数 Is Nothing Then
                Exit Sub
            End If
            ' The user control receives the same view model instance the worker filled, so no copy
            ' is made.
            Me.View_計算設定機械運転補正.Kihon_View_船舶供用係数_UC1.ViewModel船舶船員供用係数 = vm.ViewModel_T121_船舶船員供用係数
            If vm.ViewModel_T121_船舶船員供用係数.LoadError Then
                Me.View_計算設定機械運転補正.Kihon_View_船舶供用係数_UC1.船舶船員供用係数取得Error表示()
            Else
                Me.View_計算設定機械運転補正.Kihon_View_船舶供用係数_UC1.GcSpreadGrid_船舶船員供用係数列設定()
                Me.View_計算設定機械運転補正.Kihon_View_船舶供用係数_UC1.船舶船員供用係数表示(True)
            End If
        Catch ex As Exception

            Throw
        Finally
            ' The Finally block runs on every exit, including the early Exit Sub cases. It clears
            ' only the wait cursor set by the tab handler and leaves any other cursor alone.
            If Me.Cursor Is Cursors.Wait Then
                Me.Cursor = Nothing
            End If
        End Try


    End Sub

    ''' <summary>
    ''' SelectionChanged is a routed event that also bubbles up from selectors inside the tabs, so
    ''' the added item is compared with the machine-correction tab itself. A wait cursor shows only
    ''' while the worker is still busy.
    ''' </summary>
    Private Sub TabControl_KeisanSettei_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles TabControl_KeisanSettei.SelectionChanged
        If e.AddedItems.Count > 0 AndAlso e.AddedItems(0) Is TabItem_KikaiUntenHosei Then
            If Me._bgw船舶Load.IsBusy Then
                Me.Cursor = Cursors.Wait
            End If

        End If


    End Sub

    ''' <summary>
    ''' Although named KeyUp, this handles KeyDown. In WPF, Key.Enter and Key.Return are the same
    ''' value, and Modifiers = 0 means Shift+Enter or Ctrl+Enter does not start a search.
    ''' </summary>
    Private Sub TextBox_KensakuKeyWord_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox_KensakuKeyWord.KeyDown
        If e.Key = Key.Enter OrElse e.Key = Key.Return Then
            If e.KeyboardDevice.Modifiers = 0 Then
                Dim vmKeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)

                Dim strError As String = ""

                If Not vmKeisanSettei.計算設定項目検索(strError) Then
                    MessageBox.Show(strError, "確認")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Routes a parameter-center item to the child view for its 種類. Package and stacking items go
    ''' to the second views of each pair, and 経費機能設定, unknown kinds and a Nothing item change
    ''' nothing.
    ''' </summary>
    Private Sub ShowKensakuパラメータセンタ設定表示(sender As Object, e As ShowParemaeterSetteiEventArgs)
        If e.SetteiItem Is Nothing Then

        Else
            Select Case e.種類
                Case "施工パッケージ設定"
                    Me.Kihon_View_施工P設定2.Setパラメータセンタ設定(e.SetteiItem)

                Case "積み上げ条件自動設定"
                    Me.Kihon_View_積み上げ設定2.Setパラメータセンタ設定(e.SetteiItem)

                Case "自動計上設定"
                    Me.Kihon_View_自動計上設定.Setパラメータセンタ設定(e.SetteiItem)

                Case "設計書明細自動判定設定"
                    Me.Kihon_View_設計書明細自動判定.Setパラメータセンタ設定(e.SetteiItem)

                Case "単価表機能設定"
                    Me.Kihon_View_単価表機能設定.Setパラメータセンタ設定(e.SetteiItem)

                Case "基礎単価機能設定"
                    Me.Kihon_View_基礎単価機能設定.Setパラメータセンタ設定(e.SetteiItem)

                Case "検索機能設定"
                    Me.Kihon_View_基礎単価検索機能設定.Setパラメータセンタ設定(e.SetteiItem)

                Case "設計書比較設定"
                    Me.Kihon_View_設計書比較設定.Setパラメータセンタ設定(e.SetteiItem)

                Case "直工機能設定"
                    Me.Kihon_View_直工機能設定.Setパラメータセンタ設定(e.SetteiItem)

                Case "印刷等出力機能設定"
                    Me.Kihon_View_印刷等出力機能設定.Setパラメータセンタ設定(e.SetteiItem)

                Case "基本入力設定"
                    Me.Kihon_View_基本入力設定.Setパラメータセンタ設定(e.SetteiItem)

                Case "自動読込設定"
                    Me.Kihon_View_自動読込設定.Setパラメータセンタ設定(e.SetteiItem)
                Case "テーブルパラメータ"
                    Me.Kihon_View_テーブルパラメータ.Setパラメータセンタ設定(e.SetteiItem)
                Case "経費機能設定"
                Case Else

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Returns False when DataContext is not the view model, for example after Dispose has cleared
    ''' it.
    ''' </summary>
    Public ReadOnly Property IsChanged計算設定() As Boolean
        Get
            Dim vmKeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
            If vmKeisanSettei Is Nothing Then
                Return False

            End If
            Return vmKeisanSettei.IsChanged計算設定

        End Get
    End Property

    ''' <summary>
    ''' Makes repeated Dispose calls do nothing after the first one.
    ''' </summary>
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには
    ' IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Disposes every child setting view, requests cancellation of a busy worker, unhooks the
    ''' parameter-center handler and clears DataContext.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.View_計算設定機械運転補正.Dispose()
                Me.Kihon_View_部材集計端数処理.Dispose()
                Me.Kihon_View_KeisanSettei_HasuuSyori_SuuryouTannkaKinngaku_2.Dispose()
                Me.Kihon_View_ユーザー集計端数処理.Dispose()
                Me.Kihon_View_基礎単価検索機能設定.Dispose()
                Me.Kihon_View_施工P設定.Dispose()
                Me.Kihon_View_施工P設定2.Dispose()
                Me.Kihon_View_自動計上設定.Dispose()
                Me.Kihon_View_積み上げ設定.Dispose()
                Me.Kihon_View_積み上げ設定2.Dispose()
                Me.Kihon_View_設計書比較設定.Dispose()
                Me.Kihon_View_設計書明細自動判定.Dispose()
                Me.Kihon_View_直工機能設定.Dispose()
                Me.Kihon_View_単価表機能設定.Dispose()
                Me.Kihon_View_基礎単価機能設定.Dispose()
                Me.Kihon_View_印刷等出力機能設定.Dispose()
                Me.Kihon_View_基本入力設定.Dispose()
                Me.Kihon_View_自動読込設定.Dispose()
                Me.Kihon_View_テーブルパラメータ.Dispose()
                If _bgw船舶Load IsNot Nothing Then
                    If _bgw船舶Load.IsBusy Then
                        ' WorkerSupportsCancellation defaults to False and is not set in this
                        ' class, so CancelAsync runs only if something else has enabled it.
                        If _bgw船舶Load.WorkerSupportsCancellation Then
                            _bgw船舶Load.CancelAsync()
                        End If
                    End If
                End If
                ' The handler is removed through DataContext, which is why this step comes before
                ' DataContext is cleared.
                Dim vmKeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
                If vmKeisanSettei IsNot Nothing Then
                    RemoveHandler vmKeisanSettei.ShowKensakuパラメータセンタ設定表示, AddressOf ShowKensakuパラメータセンタ設定表示
                End If
                Me.DataContext = Nothing
            End If

        End If
        ' Set even when disposing is False, so a later call with True does nothing.
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' With Program_Mode 1, Ctrl+F12 with Control as the only modifier runs the export command
    ''' targeted at this window. Ctrl+Shift+F12 does not, and the binding's CanExecute still has to
    ''' allow it.
    ''' </summary>
    Private Sub Kihon_View_KeisanSettei_PreviewKeyUp(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyUp
        Try
            If Global_Variable IsNot Nothing Then
                If Global_Variable.Program_Mode = 1 Then
                    If e.Key = Key.F12 AndAlso e.KeyboardDevice.Modifiers = ModifierKeys.Control Then
                        If _cmndParaOutputCommand IsNot Nothing Then

                            _cmndParaOutputCommand.Execute(Nothing, Me)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Kept between exports, so the parameter-center list is created once per window and reloaded
    ''' on each export.
    ''' </summary>
    Dim _vm設定Base As ViewModel_パラメータセンタ設定一覧
    ''' <summary>
    ''' Builds a 17-column sheet with one header row and one row per template of each settings
    ''' group, fills the value column from this window's current settings, then saves it as .xlsx
    ''' where the user chooses.
    ''' </summary>
    Private Sub ParaOutputCommandExecute(sender As Object, e As ExecutedRoutedEventArgs)
        Dim spreadBase As GcSpreadGrid
        spreadBase = New GcSpreadGrid()
        Dim iRow As Integer = 0
        Try
            Dim myMessage As String
            Try
                Dim myFilelog = TryCast(Application.Current.Properties("filelog"), SkLog.SKFileLog)
            Catch ex As Exception
            End Try
            If _vm設定Base Is Nothing Then _vm設定Base = New ViewModel_パラメータセンタ設定一覧
            ' Reloads all templates for the 全て level before each export.
            _vm設定Base.Loadパラメータセンタ設定_設定レベル別("", "全て")

            Dim lstRowparamCenter = New List(Of Row_パラメータセンタ設定一覧)
            iRow = 0

            ' Columns 0 to 16 match the 17 header captions written below.
            spreadBase.ColumnCount = 17
            spreadBase.Cells(iRow, 0).Text = "グループ名"
            ' MergePolicy.Always merges adjacent equal cells, so each group name shows once across
            ' its rows, top-aligned by the row code below.
            spreadBase.Columns(0).MergePolicy = MergePolicy.Always
            spreadBase.Cells(iRow, 1).Text = "名称_ID"
            spreadBase.Cells(iRow, 2).Text = "名称"
            spreadBase.Cells(iRow, 3).Text = "設定Type"
            spreadBase.Cells(iRow, 4).Text = "初期値"
            spreadBase.Cells(iRow, 5).Text = "設定値Item"
            spreadBase.Cells(iRow, 6).Text = "設定レベル"
            spreadBase.Cells(iRow, 7).Text = "表示プログラム区分"
            spreadBase.Cells(iRow, 8).Text = "表示区分"
            spreadBase.Cells(iRow, 9).Text = "優先順"
            spreadBase.Cells(iRow, 10).Text = "システム(環境設定)"
            spreadBase.Cells(iRow, 11).Text = "発注者"
            spreadBase.Cells(iRow, 12).Text = "積算(計算設定)"
            spreadBase.Cells(iRow, 13).Text = "明細"
            spreadBase.Cells(iRow, 14).Text = "設定の説明"
            spreadBase.Cells(iRow, 15).Text = "初期値Ver"
            spreadBase.Cells(iRow, 16).Text = "設定値Ver"
            For i As Integer = 0 To 16
                Dim celRange As Cell = spreadBase.Cells(iRow, i)
                celRange.Background = Brushes.LightGray
                celRange.FontWeight = FontWeights.Bold
            Next

            iRow = 1
            ' Data rows start at index 1 under the header, and RowCount grows one row at a time as
            ' templates are written.
            For Each arrayItem As String In _vm設定Base.設定グループ名一覧

                Dim paramcenter As H2Classes.ViewModel.ViewModel_施工パッケージ設定 = Nothing
                Dim collPara = _vm設定Base.GetViewModel_施工パッケージ設定("", arrayItem).施工パッケージ設定テンプレートCollection


                For Each paramitem As SetteiTemplate In collPara

                    Dim row As New H2Classes.Model.Row_パラメータセンタ設定一覧
                    row.Based設定テンプレート = paramitem
                    row.ユーザー編集不可 = paramitem.ユーザー編集不可
                    row.初期値 = paramitem.初期値
                    row.設定Type = paramitem.設定Type
                    row.設定レベル = paramitem.設定レベル
                    row.設定値Item = paramitem.設定値Item
                    row.名称 = paramitem.名称
                    row.名称_ID = paramitem.名称_ID
                    row.パラメータセンタ設定グループ名 = arrayItem
                    lstRowparamCenter.Add(row)

                    If spreadBase.RowCount < iRow + 1 Then
                        spreadBase.RowCount = iRow + 1
                    End If
                    spreadBase.Cells(iRow, 0).Text = arrayItem
                    spreadBase.Cells(iRow, 0).VerticalAlignment = CellVerticalAlignment.Top
                    spreadBase.Cells(iRow, 1).Text = paramitem.名称_ID
                    spreadBase.Cells(iRow, 2).Text = paramitem.名称
                    spreadBase.Cells(iRow, 3).Text = paramitem.設定Type
                    spreadBase.Cells(iRow, 4).Text = paramitem.初期値
                    spreadBase.Cells(iRow, 5).Text = paramitem.設定値Item

                    myMessage = _vm設定Base.Get設定表示レベル_設定グループ別(paramitem.ToString設定レベル, arrayItem)
                    spreadBase.Cells(iRow, 6).Text = myMessage
                    spreadBase.Cells(iRow, 7).Text = paramitem.表示プログラム区分

                    spreadBase.Cells(iRow, 8).Text = paramitem.ToString表示区分
                    myMessage = _vm設定Base.Get設定レベル優先順ToString(arrayItem, paramitem.名称_ID)
                    spreadBase.Cells(iRow, 9).Text = myMessage

                    ' Maps the group name to the matching section of this window's view model, so
                    ' the current value can be read. 明細プロパティ and unknown groups have no section
                    ' and show "-".
                    Select Case arrayItem
                        Case "基礎単価機能設定"
                            paramcenter = Me.Kihon_ViewModel_KeisanSettei.ViewModel_基礎単価機能設定

                        Case "検索機能設定"
                            paramcenter = Me.Kihon_ViewModel_KeisanSettei.ViewModel_基礎単価検索機能設定

                        Case "経費機能設定"
                            paramcenter = Me.Kihon_ViewModel_KeisanSettei.ViewModel_経費機能設定

                        Case "施工パッケージ設定"
                            paramcenter = Me.Kihon_ViewModel_KeisanSettei.ViewModel_施工P設定

                        Case "自動計上設定"
                            paramcenter = Me.Kihon_ViewModel_KeisanSettei.ViewModel_自動計上設定

                        Case "積み上げ条件自動設定"
                            paramcenter = Me.Kihon_ViewModel_KeisanSettei.ViewModel_積み上げ設定

                        Case "設計書比較設定"
                            paramcenter = Me.Kihon_ViewModel_KeisanSettei.ViewModel_設計書比較設定

                        Case "設計書明細自動判定設定"
                            paramcenter = Me.Kihon_ViewModel_KeisanSettei.ViewModel_設計書明細自動判定設定

                        Case "単価表機能設定"
                            paramcenter = Me.Kihon_ViewModel_KeisanSettei.ViewModel_単価表機能設定

                        Case "直工機能設定"
                            paramcenter = Me.Kihon_ViewModel_KeisanSettei.ViewModel_直工機能設定

                        Case "明細プロパティ"
                            paramcenter = Nothing

                        Case "印刷等出力機能設定"
                            paramcenter = Me.Kihon_ViewModel_KeisanSettei.ViewModel_印刷等出力機能設定
                        Case "基本入力設定"
                            paramcenter = Me.Kihon_ViewModel_KeisanSettei.ViewModel_基本入力設定
                        Case "自動読込設定"
                            paramcenter = Me.Kihon_ViewModel_KeisanSettei.ViewModel_自動読込設定
                        Case "テーブルパラメータ"
                            paramcenter = Me.Kihon_ViewModel_KeisanSettei.ViewModel_テーブルパラメータ
                        Case Else
                            paramcenter = Nothing
                    End Select
                    Dim paramitem0 As Row_Settei_Base
                    ' The current value is "-" when there is no section or the ID is not found;
                    ' the value version in column 16 is written only when a setting is found.
                    If paramcenter Is Nothing Then
                        myMessage = "-"
                    Else
                        paramitem0 = paramcenter.Get設定(paramitem.名称_ID)
                        If paramitem0 Is Nothing Then
                            myMessage = "-"
                        Else
                            myMessage = paramcenter.Get設定(paramitem.名称_ID).設定値
                            spreadBase.Cells(iRow, 16).Text = paramitem0.DataVersion
                        End If
                    End If

                    ' The current value always goes to column 12, highlighted yellow, and columns
                    ' 10, 11 and 13 get "-". For example, a found setting with 設定値 "1" gives "1"
                    ' in column 12 and "-" in the other three.
                    Dim sippinsakiColumn = 12

                    If sippinsakiColumn > 0 Then
                        spreadBase.Cells(iRow, sippinsakiColumn).Text = myMessage
                        spreadBase.Cells(iRow, sippinsakiColumn).Background = Brushes.LightYellow

                        myMessage = "-"
                        sippinsakiColumn = 10
                        spreadBase.Cells(iRow, 10).Text = myMessage
                        sippinsakiColumn = 11
                        spreadBase.Cells(iRow, 11).Text = myMessage
                        sippinsakiColumn = 12
                        spreadBase.Cells(iRow, 13).Text = myMessage

                    End If

                    spreadBase.Cells(iRow, 14).Text = paramitem.説明
                    spreadBase.Cells(iRow, 15).Text = paramitem.DataVersion

                    ' A group row's column 1 shows 分類１ and spans 13 columns (1 to 13), covering
                    ' the name, type and value cells written above with one blue header band.
                    Select Case paramitem.設定Type
                        Case "group"
                            With spreadBase.Cells(iRow, 1)
                                .Text = paramitem.分類１
                                .ColumnSpan = 13
                                .Background = New BrushConverter().ConvertFromString("#FF4271B5")
                                .Foreground = Brushes.White
                                .FontWeight = FontWeights.Bold
                            End With

                        Case Else

                    End Select

                    iRow = iRow + 1
                Next
            Next

            ' ShowDialog returns a nullable Boolean, and the If treats both False and Nothing as a
            ' cancelled save, which ends the export without writing.
            Dim f As FileDialog
            Try

                f = New SaveFileDialog()
                f.Filter = "(*.xlsx)|*.xlsx"
                f.Title = "書き出しファイルの保存"
                If f.ShowDialog() Then
                    If f.FileNames.Length > 1 Then Throw New ArgumentException("設計書ファイルは1つだけ選択してください。")
                    myMessage = f.FileName

                Else
                    Exit Sub

                End If
                ' A file name with no extension gets .xlsx, so "params" is saved as "params.xlsx".
                If String.IsNullOrEmpty(System.IO.Path.GetExtension(myMessage)) Then myMessage += ".xlsx"

                ' Unlocks and unprotects the grid before SaveExcel writes the workbook.
                spreadBase.Locked = False
                spreadBase.Protected = False
                spreadBase.SaveExcel(myMessage, Nothing)
                MessageBox.Show(Me, "パラメータセンタ設定の書き出しが完了しました。")
                Dim bX As Boolean = IO.File.Exists(myMessage)

            Catch ex As Exception

                ' Rethrown to the outer catch, which shows the message over this window.
                Throw
            Finally
                f = Nothing
            End Try

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            ' The Finally block empties the temporary grid on every exit, including a cancelled
            ' save.
            If Not spreadBase Is Nothing Then
                spreadBase.RowCount = 0
                spreadBase.ColumnCount = 0
                spreadBase = Nothing
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Enables the export only when Program_Mode is 1 and the selected tab's header equals
    ''' "その他_統合"; any other tab or mode disables it.
    ''' </summary>
    Private Sub CanParaOutputCommandExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If Global_Variable IsNot Nothing AndAlso Global_Variable.Program_Mode = 1 Then
            Dim selectedTab = TryCast(TabControl_KeisanSettei.SelectedItem, TabItem)
            If selectedTab IsNot Nothing AndAlso selectedTab.Header = "その他_統合" Then
                e.CanExecute = True
            Else
                e.CanExecute = False
            End If
        Else
            e.CanExecute = False

        End If

    End Sub
End Class

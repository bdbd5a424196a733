Option Explicit On
Option Infer Off
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Designer
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Windows.Documents
Imports SkClasses.Model.Model_CLIENTINFO
Imports SkClasses.Model.Model_MAINUSER
Imports SkClasses.Model.Model_USER
Imports SkClasses.Common
Imports SkClasses.Common.CommonDefine
Imports SkClasses.Common.ShareData
Imports SkClasses.Model
Imports SkClasses.Common.CommonVariable
Imports SkClasses.Common.CommonFunction
Imports SkClasses.Common.XmlAccessor
Imports SkClasses.Protection
Imports H2.Model.ModelCommon
Imports H2.DefineCommon
Imports H2.Model.ModelSekkeisyo
Imports H2.CommonModule
Imports H2.CommonModule.CommonModuleEventArgs
Imports H2.CommonModule.CommonModuleSekkeisyo
Imports H2.Model.ModelChangeRireki
Imports System.Windows
Imports System.Windows.Controls
Imports H2.DefineCommonSekkei
Imports H2.Model.CommonDBAccess
Imports GrapeCity.Windows.SpreadGrid.ScreenShot
Imports Microsoft.Office.Interop
Imports Microsoft.Web
Imports H2.Common
Imports H2.Dialog
Imports H2.Model
Imports H2.[Select]
Imports SkClasses.Common.FileSystemManager
Imports System.Drawing
Imports GrapeCity.Windows.SpreadGrid.Viewer
Imports GrapeCity.Windows.SpreadGrid.Filter
Imports GrapeCity.Windows.SpreadGrid.Sort
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports System.Windows.Printing
Imports SkClasses.Common.SendData
Imports SkClasses.Common.RecvData
Imports Microsoft.Web.WebView2.Core
Imports H2.Model.Connected
Imports H2.Dialog.SekkeisyoInfomation
Imports SkClasses.WPF.Windows.SpreadGrid
Imports SkClasses.Model.DBAccess
Imports SkClasses.Model.CommonDBAccess
Imports SkClasses.Model.DBCommon
Imports SkClasses.WPF.Windows
Imports H2.Kihon.CommonModule
Imports Microsoft.Windows.Controls.Ribbon
Imports GrapeCity.Windows.SpreadGrid.Conditions

Imports GrapeCity.Windows.SpreadGrid.Viewer.Documents
Imports GrapeCity.Windows.SpreadGrid.Viewer.Pages
Imports System.Windows.Threading
Imports H2.Model.ModelSekkeisyoSub



Partial Public Class Kihon_View
    Inherits System.Windows.Window
    Implements System.IDisposable, System.Windows.Markup.IComponentConnector

    ''' <summary>
    ''' Called by the WPF markup loader once for each element in the window's markup that has a name
    ''' or an event attribute. It stores the element in its field and attaches its handlers. The ids
    ''' follow the order of those elements in the markup, so this method and the markup have to
    ''' change together. DebuggerNonUserCode makes the debugger step over it, and EditorBrowsable
    ''' Never hides it from IntelliSense.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode(),
     System.CodeDom.Compiler.GeneratedCode("PresentationBuildTasks", "4.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As System.Object) Implements System.Windows.Markup.IComponentConnector.Connect
        ' Each id is tested once and returns early, so an element is bound exactly once. Every
        ' CType throws InvalidCastException if the element's type in the markup no longer matches
        ' its field.
        If (connectionId = 1) Then
            ' Id 1 is the window's own root element, so target here is this instance and
            ' Me.Kihon_View ends up pointing back at Me. Every handler attached in this block
            ' therefore listens on the window itself rather than on a child element, and the block
            ' is reached once, before any child element's id.
            Me.Kihon_View = CType(target, Kihon_View)
            ' Kihon_View_Closing receives a CancelEventArgs, and setting e.Cancel keeps the window
            ' open.
            AddHandler Me.Kihon_View.Closing, New System.ComponentModel.CancelEventHandler(AddressOf Me.Kihon_View_Closing)
            ' ContentRendered is raised once, after the window's content has first been drawn. It
            ' comes after Loaded, and later repaints do not raise it again, so
            ' Kihon_View_ContentRendered runs a single time per window even though the window may
            ' redraw many times.
            AddHandler Me.Kihon_View.ContentRendered, New System.EventHandler(AddressOf Me.Kihon_View_ContentRendered)
            ' SourceInitialized fires once the window handle exists, before Loaded and
            ' ContentRendered. Code that needs the handle belongs there rather than in Loaded.
            AddHandler Me.Kihon_View.SourceInitialized, New System.EventHandler(AddressOf Me.Kihon_View_SourceInitialized)
            ' Initialized is raised when loading of the window reaches its EndInit step. That step
            ' follows the Connect calls for the elements loaded before it, so
            ' Kihon_View_Initialized runs before SourceInitialized, Loaded and ContentRendered.
            AddHandler Me.Kihon_View.Initialized, New System.EventHandler(AddressOf Me.Kihon_View_Initialized)
            ' Loaded is raised after the first layout pass but before the first render. It falls
            ' between SourceInitialized and ContentRendered, so sizes read in Kihon_View_Loaded
            ' already reflect layout while nothing has yet been drawn.
            AddHandler Me.Kihon_View.Loaded, New System.Windows.RoutedEventHandler(AddressOf Me.Kihon_View_Loaded)
            ' For a window, Unloaded follows an actual close. A close that Kihon_View_Closing
            ' cancels through e.Cancel leaves the window open and never reaches
            ' Kihon_View_Unloaded.
            AddHandler Me.Kihon_View.Unloaded, New System.Windows.RoutedEventHandler(AddressOf Me.Kihon_View_Unloaded)
            ' GotFocus is a bubbling routed event, so this handler runs whenever any child element
            ' of the window gets focus, not only the window itself.
            AddHandler Me.Kihon_View.GotFocus, New System.Windows.RoutedEventHandler(AddressOf Me.Kihon_View_GotFocus)
            ' DependencyPropertyChangedEventArgs carries the old and new Boolean in OldValue and
            ' NewValue as Object, so Kihon_View_IsVisibleChanged has to convert them before use.
            ' The event fires on Show, on Hide and when the window closes, with OldValue True and
            ' NewValue False in the last two cases.
            AddHandler Me.Kihon_View.IsVisibleChanged, New System.Windows.DependencyPropertyChangedEventHandler(AddressOf Me.Kihon_View_IsVisibleChanged)
            ' SizeChanged is also raised on the first layout, when the size goes from zero to its
            ' initial value, so Kihon_View_SizeChanged runs once during opening even if the user
            ' never resizes. For example, e.PreviousSize is 0 by 0 and e.NewSize is the opening
            ' size. After that, each resize gives the pair of sizes before and after.
            AddHandler Me.Kihon_View.SizeChanged, New System.Windows.SizeChangedEventHandler(AddressOf Me.Kihon_View_SizeChanged)
            ' LayoutUpdated is raised after layout passes anywhere on the window's dispatcher,
            ' often many times a second. Kihon_View_LayoutUpdated should stay cheap and must not
            ' trigger layout itself.
            AddHandler Me.Kihon_View.LayoutUpdated, New System.EventHandler(AddressOf Me.Kihon_View_LayoutUpdated)
            ' Activated fires every time the window regains activation, not only on first show.
            ' Work done in Kihon_View_Activated repeats on each switch back to this window.
            AddHandler Me.Kihon_View.Activated, New System.EventHandler(AddressOf Me.Kihon_View_Activated)
            ' Returning here skips all later tests. Ids are compared one by one from the top, so
            ' binding id 210 costs 209 failed comparisons first. The ids must stay unique: if two
            ' blocks tested the same id, the first block would win and the second would never run.
            Return
        End If
        If (connectionId = 2) Then
            ' CType on Nothing yields Nothing instead of throwing, so a Nothing target would
            ' silently leave a field empty. In a block that also attaches a handler, the following
            ' AddHandler would then throw NullReferenceException. Ribbon itself is stored without
            ' handlers, and ids 2 to 46 hold the ribbon types plus two ComboBoxes, one Button and
            ' one CheckBox.
            Me.Ribbon = CType(target, Microsoft.Windows.Controls.Ribbon.Ribbon)
            Return
        End If
        If (connectionId = 3) Then
            ' RibbonToggleButton raises Checked or Unchecked whenever IsChecked changes, including
            ' when code sets IsChecked. A toggle made from code therefore runs
            ' RibbonToggleButton_RibbonMini_Checked just as a click does.
            Me.RibbonToggleButton_RibbonMini = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonToggleButton)
            ' AddHandler with a New delegate adds another subscription each time it runs. If
            ' Connect were called a second time with id 3, RibbonToggleButton_RibbonMini_Checked
            ' would run twice per toggle, and the same holds for every AddHandler in this method.
            AddHandler Me.RibbonToggleButton_RibbonMini.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonToggleButton_RibbonMini_Checked)
            ' Checked and Unchecked go to the same handler, so
            ' RibbonToggleButton_RibbonMini_Checked has to read IsChecked to tell the two states
            ' apart.
            AddHandler Me.RibbonToggleButton_RibbonMini.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonToggleButton_RibbonMini_Checked)
            Return
        End If
        If (connectionId = 4) Then
            ' The seven RibbonTab fields sit at ids 4, 16, 22, 25, 31, 39 and 43, and none of them
            ' gets a handler here. Switching ribbon tabs runs no handler from this method.
            Me.Tab_設定 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonTab)
            Return
        End If
        If (connectionId = 5) Then
            ' Group2_3 is one of sixteen RibbonGroup fields: ids 5, 8, 10, 12, 14, 17, 20, 23, 26,
            ' 28, 30, 32, 35, 37, 40 and 44. Every one is stored without a handler, which leaves
            ' each group reachable by name from code.
            Me.Group2_3 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 6) Then
            Me.RibbonButton_計算設定 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            ' RibbonButton.Click comes from ButtonBase and bubbles. An ancestor that also handles
            ' Click would see this click too, unless RibbonButton_計算設定_Click sets e.Handled to
            ' True.
            AddHandler Me.RibbonButton_計算設定.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_計算設定_Click)
            Return
        End If
        If (connectionId = 7) Then
            Me.RibbonButton_施工P設定 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            ' Each RibbonButton in this method (ids 6, 7, 9, 11, 13, 15, 18, 19, 29, 33, 34, 36,
            ' 38, 41, 45 and 46) gets its own Click handler, and no two of them share one. Each
            ' handler can therefore assume which ribbon button raised it, without inspecting
            ' sender.
            AddHandler Me.RibbonButton_施工P設定.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_施工P設定_Click)
            Return
        End If
        If (connectionId = 8) Then
            Me.Group_表示設定 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 9) Then
            Me.RibbonButton_表示設定 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            AddHandler Me.RibbonButton_表示設定.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_表示設定_Click)
            Return
        End If
        If (connectionId = 10) Then
            Me.Group_機能設定 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 11) Then
            Me.RibbonButton_機能設定 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            AddHandler Me.RibbonButton_機能設定.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_機能設定_Click)
            Return
        End If
        If (connectionId = 12) Then
            Me.Group_複数設計書 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 13) Then
            Me.RibbonButton_複数設計書 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            AddHandler Me.RibbonButton_複数設計書.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_複数設計書_Click)
            Return
        End If
        If (connectionId = 14) Then
            Me.Group2_6 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 15) Then
            Me.RibbonButton_暗証番号 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            AddHandler Me.RibbonButton_暗証番号.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_暗証番号_Click)
            Return
        End If
        If (connectionId = 16) Then
            Me.Tab_変更出来高設計 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonTab)
            Return
        End If
        If (connectionId = 17) Then
            Me.Group1_5 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 18) Then
            Me.RibbonButton_積算追加 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            AddHandler Me.RibbonButton_積算追加.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_積算追加_Click)
            Return
        End If
        If (connectionId = 19) Then
            Me.RibbonButton_積算削除 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            AddHandler Me.RibbonButton_積算削除.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_積算削除_Click)
            Return
        End If
        If (connectionId = 20) Then
            Me.Group_設計書入力モード = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 21) Then
            Me.ComboBox_設計書入力モード = CType(target, System.Windows.Controls.ComboBox)
            ' A standard ComboBox raises SelectionChanged when code sets SelectedItem or
            ' SelectedIndex as well as when the user picks. The handler also runs while the list
            ' is being filled or restored.
            AddHandler Me.ComboBox_設計書入力モード.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.ComboBox_設計書入力モード_SelectionChanged)
            Return
        End If
        If (connectionId = 22) Then
            Me.Tab_履歴 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonTab)
            Return
        End If
        If (connectionId = 23) Then
            Me.Group1_6 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 24) Then
            ' ComboBox_歩掛年度_履歴 is only stored; this method attaches no selection handler to it.
            Me.ComboBox_歩掛年度_履歴 = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 25) Then
            Me.RibbonTab_開発 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonTab)
            Return
        End If
        If (connectionId = 26) Then
            Me.Group9_1 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 27) Then
            ' Despite the RibbonButton prefix, this field is a plain
            ' System.Windows.Controls.Button, and its type must stay in step with the markup.
            Me.RibbonButton_単価の種類_単価名の一覧確認 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.RibbonButton_単価の種類_単価名の一覧確認.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_単価の種類_単価名の一覧確認_Click)
            Return
        End If
        If (connectionId = 28) Then
            Me.Group9_2 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 29) Then
            Me.RibbonButton設計書読込設定 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            ' The field is RibbonButton設計書読込設定 without an underscore, while its handler is
            ' RibbonButton_設計書読込設定_Click. A search by one name will not find the other.
            AddHandler Me.RibbonButton設計書読込設定.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_設計書読込設定_Click)
            Return
        End If
        If (connectionId = 30) Then
            Me.Group9_3 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 31) Then
            Me.Tab_保守 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonTab)
            Return
        End If
        If (connectionId = 32) Then
            Me.Group2_2 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 33) Then
            Me.RibbonButton_発注者マスター保守 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            AddHandler Me.RibbonButton_発注者マスター保守.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_発注者マスター保守_Click)
            Return
        End If
        If (connectionId = 34) Then
            Me.RibbonButton_計算設定マスター保守 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            ' The handler RibbonButton_計算設定マスター_Click does not carry the 保守 suffix of its field
            ' RibbonButton_計算設定マスター保守.
            AddHandler Me.RibbonButton_計算設定マスター保守.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_計算設定マスター_Click)
            Return
        End If
        If (connectionId = 35) Then
            Me.Group2_4 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 36) Then
            Me.RibbonButton_設定保存 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            AddHandler Me.RibbonButton_設定保存.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_設定保存_Click)
            Return
        End If
        If (connectionId = 37) Then
            Me.Group2_5 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 38) Then
            Me.RibbonButton_旧単価パターン読込 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            AddHandler Me.RibbonButton_旧単価パターン読込.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_旧単価パターン読込_Click)
            Return
        End If
        If (connectionId = 39) Then
            Me.Tab_設計書読込 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonTab)
            Return
        End If
        If (connectionId = 40) Then
            Me.GroupPDF_1 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 41) Then
            Me.RibbonButton設計書読込 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            AddHandler Me.RibbonButton設計書読込.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_設計書読込_Click)
            Return
        End If
        If (connectionId = 42) Then
            ' CheckBox_自動読込次回表示しない has no Checked or Unchecked handler in this method, and the
            ' same is true of Checkbox_YomikomiVisible2 at id 208, the only other CheckBox. Their
            ' state is read through IsChecked, a Nullable(Of Boolean) that is Nothing for the
            ' indeterminate state when IsThreeState is set.
            Me.CheckBox_自動読込次回表示しない = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 43) Then
            Me.Tab10 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonTab)
            Return
        End If
        If (connectionId = 44) Then
            Me.Group10_1 = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonGroup)
            Return
        End If
        If (connectionId = 45) Then
            ' RibbonButton基本入力マニュアル and RibbonButtonマニュアル at id 46 have no underscore after
            ' RibbonButton, while their handlers RibbonButton_基本入力マニュアル_Click and
            ' RibbonButton_マニュアル_Click do. A rename has to allow for both spellings.
            Me.RibbonButton基本入力マニュアル = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            AddHandler Me.RibbonButton基本入力マニュアル.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_基本入力マニュアル_Click)
            Return
        End If
        If (connectionId = 46) Then
            Me.RibbonButtonマニュアル = CType(target, Microsoft.Windows.Controls.Ribbon.RibbonButton)
            AddHandler Me.RibbonButtonマニュアル.Click, New System.Windows.RoutedEventHandler(AddressOf Me.RibbonButton_マニュアル_Click)
            Return
        End If
        If (connectionId = 47) Then
            Me.Grid_root = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 48) Then
            ' A RowDefinition is not a visual element and raises no input events. Holding it in a
            ' field is what lets code read or set that row's Height, for example new GridLength(0)
            ' to collapse the row, or one star unit to share the remaining space. RowDefinition_切替
            ' at id 49 is kept the same way.
            Me.RowDefinition_設定内容 = CType(target, System.Windows.Controls.RowDefinition)
            Return
        End If
        If (connectionId = 49) Then
            Me.RowDefinition_切替 = CType(target, System.Windows.Controls.RowDefinition)
            Return
        End If
        If (connectionId = 50) Then
            Me.TabControl_Kihon = CType(target, System.Windows.Controls.TabControl)
            ' Selector.SelectionChanged is a bubbling routed event. Selection changes in
            ' ComboBoxes or ListBoxes inside the tab pages also reach
            ' TabControl_Kihon_SelectionChanged unless the handler checks e.OriginalSource.
            AddHandler Me.TabControl_Kihon.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.TabControl_Kihon_SelectionChanged)
            Return
        End If
        If (connectionId = 51) Then
            ' The eight TabItem fields (ids 51, 52, 54, 120, 133, 158, 163 and 165) get no
            ' handlers. Of the two TabControls, only TabControl_Kihon has a SelectionChanged
            ' handler, and TabControl_設定内容表示 at id 162 has none. TabControl_Kihon also raises
            ' SelectionChanged when its first tab is selected automatically during loading, before
            ' any user action.
            Me.TabItem_OffsetDummy = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 52) Then
            Me.TabItem_KojiInfo = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 53) Then
            Me.Grid_KojiInfo = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 54) Then
            Me.TabItem_SoukatuJyouhou = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 55) Then
            Me.Grid_総括情報 = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 56) Then
            Me.Grid_総括情報_左 = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 57) Then
            ' Labels are stored without handlers, with no exception in this method: ids 57, 59,
            ' 63, 66, 70, 92, 97, 109, 111, 113, 114, 123, 125, 126, 128, 130 and 139. They serve
            ' as fields that code can change by name.
            Me.Label_Haccyuusya = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 58) Then
            Me.Select_View_ComboBox_Haccyuusya = CType(target, H2.[Select].Select_View_ComboBox)
            ' Select_View_ComboBox declares its own SelectionChangedEventHandler delegate, so this
            ' handler's signature follows that delegate rather than the WPF Selector one.
            AddHandler Me.Select_View_ComboBox_Haccyuusya.SelectionChanged, New H2.[Select].Select_View_ComboBox.SelectionChangedEventHandler(AddressOf Me.Select_View_ComboBox_Haccyuusya_SelectionChanged)
            Return
        End If
        If (connectionId = 59) Then
            Me.Label_KeisanSettei = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 60) Then
            ' Value and _Message TextBlocks come in pairs for 計算設定 (60 and 61), 歩掛年度 (64 and 65),
            ' 単価適用日 (67 and 68) and 単価地区 (71 and 72). All eight are stored with no handlers, so
            ' their text is set from code.
            Me.TextBlock_計算設定 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 61) Then
            Me.TextBlock_計算設定_Message = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 62) Then
            Me.Select_View_ComboBox_KeisanSettei = CType(target, H2.[Select].Select_View_ComboBox)
            ' The Select_View_ComboBox fields with handlers are ids 58, 62, 74, 99 and 140, and
            ' each is bound to a different method. No two Select_View_ComboBox fields share a
            ' handler; the only sharing for 単価地区 is with the standard ComboBox at id 73.
            AddHandler Me.Select_View_ComboBox_KeisanSettei.SelectionChanged, New H2.[Select].Select_View_ComboBox.SelectionChangedEventHandler(AddressOf Me.Select_View_ComboBox_KeisanSettei_SelectionChanged)
            Return
        End If
        If (connectionId = 63) Then
            Me.Label_BugakariNengetu = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 64) Then
            Me.TextBlock_歩掛年度 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 65) Then
            Me.TextBlock_歩掛年度_Message = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 66) Then
            Me.Label_TankaTekiyoubi = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 67) Then
            Me.TextBlock_単価適用日 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 68) Then
            Me.TextBlock_単価適用日_Message = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 69) Then
            Me.ComboBox_TankaTekiyoubi = CType(target, System.Windows.Controls.ComboBox)
            ' ComboBox_TankaTekiyoubi_SelectionChanged also runs on changes made from code, not
            ' only on user picks.
            AddHandler Me.ComboBox_TankaTekiyoubi.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.ComboBox_TankaTekiyoubi_SelectionChanged)
            Return
        End If
        If (connectionId = 70) Then
            Me.Label_TankaChiku = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 71) Then
            Me.TextBlock_単価地区 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 72) Then
            Me.TextBlock_単価地区_Message = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        ' Two controls of different types, a standard ComboBox (Select_View_ComboBox_単価地区2) and a
        ' Select_View_ComboBox (Select_View_ComboBox_単価地区), are wired to the same
        ' Select_View_ComboBox_単価地区_SelectionChanged. They use different delegate types, so the
        ' handler's signature must fit both, and its sender can be either control.
        If (connectionId = 73) Then
            Me.Select_View_ComboBox_単価地区2 = CType(target, System.Windows.Controls.ComboBox)
            AddHandler Me.Select_View_ComboBox_単価地区2.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.Select_View_ComboBox_単価地区_SelectionChanged)
            Return
        End If
        If (connectionId = 74) Then
            Me.Select_View_ComboBox_単価地区 = CType(target, H2.[Select].Select_View_ComboBox)
            AddHandler Me.Select_View_ComboBox_単価地区.SelectionChanged, New H2.[Select].Select_View_ComboBox.SelectionChangedEventHandler(AddressOf Me.Select_View_ComboBox_単価地区_SelectionChanged)
            Return
        End If
        If (connectionId = 75) Then
            ' Image_Haccyuusya has no MouseUp handler. Among the Images, only ids 76, 80, 108 and
            ' 136 get one. Images 79, 82, 124, 169, 171, 173, 176, 179, 184 and 186 are stored
            ' only, so a click on them runs no handler from this method.
            Me.Image_Haccyuusya = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 76) Then
            Me.Image_計算設定 = CType(target, System.Windows.Controls.Image)
            ' An Image has no Click event, so MouseUp is used instead. MouseUp is raised for the
            ' right and middle buttons too unless Image_計算設定_MouseUp checks e.ChangedButton.
            AddHandler Me.Image_計算設定.MouseUp, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.Image_計算設定_MouseUp)
            Return
        End If
        If (connectionId = 77) Then
            ' ToolTip_計算設定 and the TextBlock stored right after it at id 78 are both kept in
            ' fields. Code can therefore change the text through ToolTip_TextBlock_計算設定 without
            ' replacing the ToolTip. Ids 137 and 138 repeat this pairing for 帳票パターン.
            Me.ToolTip_計算設定 = CType(target, System.Windows.Controls.ToolTip)
            Return
        End If
        If (connectionId = 78) Then
            Me.ToolTip_TextBlock_計算設定 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 79) Then
            Me.Image_単価地区 = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 80) Then
            Me.Image_歩掛年度 = CType(target, System.Windows.Controls.Image)
            ' Same as Image_計算設定: MouseUp fires for any mouse button released over Image_歩掛年度.
            AddHandler Me.Image_歩掛年度.MouseUp, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.Image_歩掛年度_MouseUp)
            Return
        End If
        If (connectionId = 81) Then
            ' ToolTip_歩掛年度 is a TextBlock, unlike ToolTip_計算設定 (id 77), which is a ToolTip. Code
            ' that treats the two alike must allow for the different types.
            Me.ToolTip_歩掛年度 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 82) Then
            Me.Image_TankaSyousaiSettei_Sonryou = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 83) Then
            ' Button_BukaSyosai is only stored, with no Click handler attached in this method. The
            ' same holds for Button_歩掛年月日_New, Button_発注者の説明, Button_発注者の説明閉じる, Button_工事情報へ and
            ' Button_YomikomiVisible.
            Me.Button_BukaSyosai = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 84) Then
            ' btnBukaSyosai_ToolTip, and btnPrint_ToolTip at id 87, are TextBlock fields stored
            ' without handlers, despite their btn prefix.
            Me.btnBukaSyosai_ToolTip = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 85) Then
            ' ComboBox_歩掛年度 gets no SelectionChanged handler here, while ComboBox_TankaTekiyoubi
            ' at id 69 and ComboBox_歩掛年月日 at id 96 do. A new selection in ComboBox_歩掛年度 runs
            ' nothing from this method.
            Me.ComboBox_歩掛年度 = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 86) Then
            Me.Button_歩掛年月日_New = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 87) Then
            Me.btnPrint_ToolTip = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 88) Then
            Me.Button_発注者の説明 = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 89) Then
            Me.Button_発注者の説明閉じる = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 90) Then
            Me.TextBlock_歩掛年月日 = CType(target, System.Windows.Controls.TextBlock)
            ' TextBlock_歩掛年月日 is made clickable through MouseUp, which also fires for non-left
            ' buttons.
            AddHandler Me.TextBlock_歩掛年月日.MouseUp, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.TextBlock_歩掛年月日_MouseUp)
            Return
        End If
        If (connectionId = 91) Then
            ' TextBox_施工パッケージ設定 is the only TextBox connected here, and it gets no TextChanged or
            ' LostFocus handler.
            Me.TextBox_施工パッケージ設定 = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 92) Then
            Me.Label_経費区分 = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 93) Then
            Me.TextBlock_経費区分 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 94) Then
            ' Select_View_ComboBox_経費区分 is the one Select_View_ComboBox stored without a
            ' SelectionChanged handler. Its neighbours Label_経費区分 and TextBlock_経費区分 are likewise
            ' stored only.
            Me.Select_View_ComboBox_経費区分 = CType(target, H2.[Select].Select_View_ComboBox)
            Return
        End If
        If (connectionId = 95) Then
            Me.Button_工事情報へ = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 96) Then
            Me.ComboBox_歩掛年月日 = CType(target, System.Windows.Controls.ComboBox)
            ' ComboBox_歩掛年月日_SelectionChanged also runs on changes made from code, not only on
            ' user picks.
            AddHandler Me.ComboBox_歩掛年月日.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.ComboBox_歩掛年月日_SelectionChanged)
            Return
        End If
        If (connectionId = 97) Then
            Me.Label_週休2日の補正 = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 98) Then
            Me.TextBlock_週休2日の補正 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 99) Then
            Me.Select_View_ComboBox_週休2日補正 = CType(target, H2.[Select].Select_View_ComboBox)
            AddHandler Me.Select_View_ComboBox_週休2日補正.SelectionChanged, New H2.[Select].Select_View_ComboBox.SelectionChangedEventHandler(AddressOf Me.Select_View_ComboBox_週休2日補正_SelectionChanged)
            Return
        End If
        If (connectionId = 100) Then
            Me.Button_YomikomiVisible = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 101) Then
            Me.Grid_単価詳細設定 = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 102) Then
            Me.Grid_WebBrowzer = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 103) Then
            Me.Expander_単価詳細設定 = CType(target, System.Windows.Controls.Expander)
            ' Expanded and Collapsed go to separate handlers, so each direction of the accordion
            ' is handled on its own.
            AddHandler Me.Expander_単価詳細設定.Expanded, New System.Windows.RoutedEventHandler(AddressOf Me.Expander_単価詳細設定_Expanded)
            ' Expander.Expanded and Expander.Collapsed are bubbling routed events. An Expander
            ' nested inside Expander_単価詳細設定 would also reach these two handlers unless they
            ' compare e.OriginalSource with Expander_単価詳細設定.
            AddHandler Me.Expander_単価詳細設定.Collapsed, New System.Windows.RoutedEventHandler(AddressOf Me.Expander_単価詳細設定_Collapsed)
            Return
        End If
        If (connectionId = 104) Then
            Me.Grid_Acordion = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 105) Then
            Me.ExGcSpreadGrid_TankaSyusaiSettei_Kiso = CType(target, SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid)
            ' The Kiso and Sonryou grids share ExGcSpreadGrid_TankaSyusaiSettei_CellBeginEdit,
            ' which has to use the sender to tell which grid started editing. Only the Kiso grid
            ' also hooks insertedRowItem and CellEditEnded.
            AddHandler Me.ExGcSpreadGrid_TankaSyusaiSettei_Kiso.CellBeginEdit, New System.EventHandler(Of GrapeCity.Windows.SpreadGrid.SpreadCellBeginEditEventArgs)(AddressOf Me.ExGcSpreadGrid_TankaSyusaiSettei_CellBeginEdit)
            ' Kiso and Sonryou each have their own RowCollectionChanged handler,
            ' Kiso_RowCollectionChanged and Sonryou_RowCollectionChanged. A change to one grid's
            ' rows does not run the other grid's handler.
            AddHandler Me.ExGcSpreadGrid_TankaSyusaiSettei_Kiso.RowCollectionChanged, New System.EventHandler(Of GrapeCity.Windows.SpreadGrid.SpreadCollectionChangedEventArgs)(AddressOf Me.ExGcSpreadGrid_TankaSyusaiSettei_Kiso_RowCollectionChanged)
            ' insertedRowItem is an event declared by ExGcSpreadGrid with its own delegate type,
            ' insertedRowItemEventHandler. ExGcSpreadGrid_TankaSyusaiSettei_Kiso_insertedRowItem
            ' has to be compatible with that delegate, not with EventHandler(Of T) like the grid
            ' events around it.
            AddHandler Me.ExGcSpreadGrid_TankaSyusaiSettei_Kiso.insertedRowItem, New SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid.insertedRowItemEventHandler(AddressOf Me.ExGcSpreadGrid_TankaSyusaiSettei_Kiso_insertedRowItem)
            AddHandler Me.ExGcSpreadGrid_TankaSyusaiSettei_Kiso.CellEditEnded, New System.EventHandler(Of GrapeCity.Windows.SpreadGrid.SpreadCellEditEndedEventArgs)(AddressOf Me.ExGcSpreadGrid_TankaSyusaiSettei_Kiso_CellEditEnded)
            Return
        End If
        If (connectionId = 106) Then
            Me.ExGcSpreadGrid_TankaSyusaiSettei_Sonryou = CType(target, SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid)
            ' Sonryou hooks only CellBeginEdit and its own RowCollectionChanged. Row inserts and
            ' finished edits in this grid do not reach the Kiso-only handlers.
            AddHandler Me.ExGcSpreadGrid_TankaSyusaiSettei_Sonryou.CellBeginEdit, New System.EventHandler(Of GrapeCity.Windows.SpreadGrid.SpreadCellBeginEditEventArgs)(AddressOf Me.ExGcSpreadGrid_TankaSyusaiSettei_CellBeginEdit)
            AddHandler Me.ExGcSpreadGrid_TankaSyusaiSettei_Sonryou.RowCollectionChanged, New System.EventHandler(Of GrapeCity.Windows.SpreadGrid.SpreadCollectionChangedEventArgs)(AddressOf Me.ExGcSpreadGrid_TankaSyusaiSettei_Sonryou_RowCollectionChanged)
            Return
        End If
        If (connectionId = 107) Then
            ' WebBrowser_説明 is a WebView2 stored without handlers. Its CoreWebView2 property stays
            ' Nothing until EnsureCoreWebView2Async has completed or Source has been set, so code
            ' that reaches into CoreWebView2 must wait for initialization first.
            Me.WebBrowser_説明 = CType(target, Microsoft.Web.WebView2.Wpf.WebView2)
            Return
        End If
        If (connectionId = 108) Then
            Me.Image_単価詳細設定 = CType(target, System.Windows.Controls.Image)
            ' Image_単価詳細設定 uses MouseUp as its click, with the same any-button behaviour.
            AddHandler Me.Image_単価詳細設定.MouseUp, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.Image_単価詳細設定_MouseUp)
            Return
        End If
        If (connectionId = 109) Then
            ' Ids 109 to 115 are three Labels with the lbl prefix and three TextBlocks, all stored
            ' without handlers. Only the Button at id 116 that follows them has a Click handler.
            Me.lbl未設定単価 = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 110) Then
            Me.TextBlock_未設定単価 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 111) Then
            Me.lblシステム未設定 = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 112) Then
            Me.TextBlock_未登録単価使用 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 113) Then
            Me.lbl権限無 = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 114) Then
            Me.lbl発注者と異なる = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 115) Then
            Me.TextBlock_発注者と異なる = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 116) Then
            Me.Button_発注者設定に戻す = CType(target, System.Windows.Controls.Button)
            ' Button.Click, unlike the MouseUp used for the Images, is raised only for the left
            ' mouse button, and also from the keyboard, for example Space while the button has
            ' focus. Button_発注者設定に戻す, Button_地区で絞る and Button_Grid_単価詳細設定閉じる each have their own
            ' handler.
            AddHandler Me.Button_発注者設定に戻す.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_発注者設定に戻す_Click)
            Return
        End If
        If (connectionId = 117) Then
            Me.Button_地区で絞る = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_地区で絞る.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_地区で絞る_Click)
            Return
        End If
        If (connectionId = 118) Then
            Me.TextBlock_単価リスト絞る = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 119) Then
            Me.Button_Grid_単価詳細設定閉じる = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_Grid_単価詳細設定閉じる.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_Grid_単価詳細設定閉じる_Click)
            Return
        End If
        If (connectionId = 120) Then
            Me.TabItem_経費 = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 121) Then
            Me.Grid_SyokeihiJyouhou = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 122) Then
            ' The four ComboBoxes at ids 122, 127, 129 and 131 (ComboBox_Kousyu,
            ' ComboBox_MaebaraiRitu, ComboBox_SekouChiikiHosei and ComboBox_KeiyakuHosyouHosei)
            ' are stored with no SelectionChanged handler, unlike the ComboBoxes at ids 21, 69 and
            ' 96.
            Me.ComboBox_Kousyu = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 123) Then
            Me.Label_Keihikubun = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 124) Then
            Me.Image_Keihikubun = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 125) Then
            Me.Label_Kousyu = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 126) Then
            Me.Label_MaebaraiRitu = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 127) Then
            Me.ComboBox_MaebaraiRitu = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 128) Then
            Me.Label_SekouChiikiHosei = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 129) Then
            Me.ComboBox_SekouChiikiHosei = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 130) Then
            Me.Label_KeiyakuHosyouHosei = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 131) Then
            Me.ComboBox_KeiyakuHosyouHosei = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 132) Then
            ' GcSpreadGrid_経費条件 gets no handlers, and neither do GcSpreadGrid_xlViewer at id 154
            ' or GCSpreadGrid_自動読込値表示 at id 166. Among the plain GcSpreadGrid fields, only
            ' GcSpreadGrid_工事情報 and the two 設定内容表示 grids get handlers.
            Me.GcSpreadGrid_経費条件 = CType(target, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
            Return
        End If
        If (connectionId = 133) Then
            Me.TabItem_KoujiJyouhou = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 134) Then
            Me.Grid_KoujiJyouhou = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 135) Then
            Me.Grid_工事情報 = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 136) Then
            Me.Image_CyouhyouPattern = CType(target, System.Windows.Controls.Image)
            ' Image_CyouhyouPattern uses MouseUp as its click, with the same any-button behaviour.
            AddHandler Me.Image_CyouhyouPattern.MouseUp, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.Image_CyouhyouPattern_MouseUp)
            Return
        End If
        If (connectionId = 137) Then
            Me.ToolTip_帳票パターン = CType(target, System.Windows.Controls.ToolTip)
            Return
        End If
        If (connectionId = 138) Then
            Me.ToolTip_TextBlock_帳票パターン = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 139) Then
            Me.Label_CyouhyouPattern = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 140) Then
            Me.Select_View_ComboBox_CyouhyouPattern = CType(target, H2.[Select].Select_View_ComboBox)
            AddHandler Me.Select_View_ComboBox_CyouhyouPattern.SelectionChanged, New H2.[Select].Select_View_ComboBox.SelectionChangedEventHandler(AddressOf Me.Select_View_ComboBox_CyouhyouPattern_SelectionChanged)
            Return
        End If
        If (connectionId = 141) Then
            ' The field is named ComboBox_CyohyoTeigi but holds a ListBox, and its
            ' SelectionChanged comes from the Selector base. Code that uses it must treat it as a
            ' ListBox.
            Me.ComboBox_CyohyoTeigi = CType(target, System.Windows.Controls.ListBox)
            ' For a ListBox, e.AddedItems and e.RemovedItems can hold several items when
            ' SelectionMode is Multiple or Extended. Clearing the selection from code also raises
            ' SelectionChanged, with an empty AddedItems, so ComboBox_CyohyoTeigi_SelectionChanged
            ' can run with nothing selected.
            AddHandler Me.ComboBox_CyohyoTeigi.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.ComboBox_CyohyoTeigi_SelectionChanged)
            Return
        End If
        If (connectionId = 142) Then
            Me.Button_印刷プレビュー入力 = CType(target, System.Windows.Controls.Button)
            ' Button_印刷プレビュー入力 and Button_項目一覧入力 at id 143 have separate handlers. The Grids
            ' stored at ids 144 and 155 carry no handlers of their own.
            AddHandler Me.Button_印刷プレビュー入力.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_印刷プレビュー入力_Click)
            Return
        End If
        If (connectionId = 143) Then
            Me.Button_項目一覧入力 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_項目一覧入力.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_項目一覧入力_Click)
            Return
        End If
        If (connectionId = 144) Then
            Me.Grid_工事情報_印刷プレビュー = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 145) Then
            ' ToolBar_xlView holds a DockPanel, not a ToolBar.
            Me.ToolBar_xlView = CType(target, System.Windows.Controls.DockPanel)
            Return
        End If
        If (connectionId = 146) Then
            ' This button is not kept in a field, and the button with id 148 uses the same
            ' Button_Scale_Click. The handler can only tell the two apart through sender or the
            ' button's own properties.
            AddHandler CType(target, System.Windows.Controls.Button).Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_Scale_Click)
            Return
        End If
        If (connectionId = 147) Then
            ' ScaleSlider1 is stored without a ValueChanged handler, so moving it runs nothing
            ' from this method. Slider.Value is coerced into the Minimum to Maximum range, so a
            ' value set from code outside that range is clamped, for example 5 becomes 4 when
            ' Maximum is 4.
            Me.ScaleSlider1 = CType(target, System.Windows.Controls.Slider)
            Return
        End If
        If (connectionId = 148) Then
            ' Neither scale button is kept in a field. Detaching Button_Scale_Click later needs
            ' RemoveHandler on that same button object, and the sender passed to the handler is
            ' the only reference this method leaves to it.
            AddHandler CType(target, System.Windows.Controls.Button).Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_Scale_Click)
            Return
        End If
        If (connectionId = 149) Then
            ' Ids 149, 150 and 151 are three unnamed buttons that all share
            ' Button_FitToViewer_Click. Any difference in behaviour has to come from the sender.
            AddHandler CType(target, System.Windows.Controls.Button).Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_FitToViewer_Click)
            Return
        End If
        If (connectionId = 150) Then
            AddHandler CType(target, System.Windows.Controls.Button).Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_FitToViewer_Click)
            Return
        End If
        If (connectionId = 151) Then
            AddHandler CType(target, System.Windows.Controls.Button).Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_FitToViewer_Click)
            Return
        End If
        If (connectionId = 152) Then
            Me.ScrollViewer1 = CType(target, System.Windows.Controls.ScrollViewer)
            Return
        End If
        If (connectionId = 153) Then
            Me.Grid_xlViewerParent = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 154) Then
            Me.GcSpreadGrid_xlViewer = CType(target, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
            Return
        End If
        If (connectionId = 155) Then
            Me.Grid_工事情報_項目リスト = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 156) Then
            Me.Button_表示編集 = CType(target, System.Windows.Controls.Button)
            ' Button_表示編集 runs Button_ShowAllRows_Click. The handler name, not the field name,
            ' tells what a click does.
            AddHandler Me.Button_表示編集.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_ShowAllRows_Click)
            Return
        End If
        If (connectionId = 157) Then
            Me.GcSpreadGrid_工事情報 = CType(target, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
            ' EditElementShowing is raised before the editor of a 工事情報 cell is shown, which lets
            ' the handler adjust the editing control.
            AddHandler Me.GcSpreadGrid_工事情報.EditElementShowing, New System.EventHandler(Of GrapeCity.Windows.SpreadGrid.EditElementShowingEventArgs)(AddressOf Me.GcSpreadGrid_工事情報_EditElementShowing)
            Return
        End If
        If (connectionId = 158) Then
            Me.TabItem_複数設計書 = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 159) Then
            Me.Grid_工事費 = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 160) Then
            ' Kihon_View_工事費1 is a Kihon_View_複数設計書 element placed inside this window.
            Me.Kihon_View_工事費1 = CType(target, Kihon_View_複数設計書)
            Return
        End If
        If (connectionId = 161) Then
            Me.GCSpreadGrid_設定内容表示 = CType(target, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
            ' GCSpreadGrid_設定内容表示 and GCSpreadGrid_設定内容表示2 share the same MouseUp, MouseMove and
            ' MouseLeave handlers, so those handlers must act on the sender rather than on either
            ' field directly.
            AddHandler Me.GCSpreadGrid_設定内容表示.MouseUp, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.GCSpreadGrid_設定内容表示_MouseUp)
            ' MouseMove fires for every pointer movement over either 設定内容表示 grid, often many times
            ' a second. GCSpreadGrid_設定内容表示_MouseMove runs that often, so work placed there
            ' repeats on each small move.
            AddHandler Me.GCSpreadGrid_設定内容表示.MouseMove, New System.Windows.Input.MouseEventHandler(AddressOf Me.GCSpreadGrid_設定内容表示_MouseMove)
            AddHandler Me.GCSpreadGrid_設定内容表示.MouseLeave, New System.Windows.Input.MouseEventHandler(AddressOf Me.GCSpreadGrid_設定内容表示_MouseLeave)
            Return
        End If
        If (connectionId = 162) Then
            Me.TabControl_設定内容表示 = CType(target, System.Windows.Controls.TabControl)
            Return
        End If
        If (connectionId = 163) Then
            Me.tabitem_setteinaiyou = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 164) Then
            Me.GCSpreadGrid_設定内容表示2 = CType(target, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
            AddHandler Me.GCSpreadGrid_設定内容表示2.MouseUp, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.GCSpreadGrid_設定内容表示_MouseUp)
            AddHandler Me.GCSpreadGrid_設定内容表示2.MouseMove, New System.Windows.Input.MouseEventHandler(AddressOf Me.GCSpreadGrid_設定内容表示_MouseMove)
            AddHandler Me.GCSpreadGrid_設定内容表示2.MouseLeave, New System.Windows.Input.MouseEventHandler(AddressOf Me.GCSpreadGrid_設定内容表示_MouseLeave)
            Return
        End If
        If (connectionId = 165) Then
            Me.tabitem_yomikomi = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 166) Then
            Me.GCSpreadGrid_自動読込値表示 = CType(target, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
            Return
        End If
        If (connectionId = 167) Then
            Me.Grid_ChangeTabButton = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 168) Then
            Me.Button_BackStep = CType(target, System.Windows.Controls.Button)
            ' Button_BackStep and Button_NextStep at id 170 each have their own Click handler. The
            ' Images stored at ids 169 and 171 next to them have none.
            AddHandler Me.Button_BackStep.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_BackStep_Click)
            Return
        End If
        If (connectionId = 169) Then
            Me.Image_BackStep = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 170) Then
            Me.Button_NextStep = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_NextStep.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_NextStep_Click)
            Return
        End If
        If (connectionId = 171) Then
            Me.Image_NextStep = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 172) Then
            ' Button_Gasan is stored with no Click handler. The same holds for
            ' Button_GotoKeihi_IH, Button_Preview, Button_PreviewBack, Button_PreviewBack_Sokatu,
            ' Button_設定内容表示_閉じる and Button_YomikomiVisible2, in addition to the buttons named at
            ' id 83.
            Me.Button_Gasan = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 173) Then
            Me.Image_Gasan = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 174) Then
            Me.Button_GotoKeihi_IH = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 175) Then
            Me.TextBlock_GotoKeihi_IH = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 176) Then
            Me.Image_GotoKeihi_IH = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 177) Then
            Me.Button_GotoCyoko_IH = CType(target, System.Windows.Controls.Button)
            ' Button_GotoCyoko_IH and ButtonCyokko (id 206) both run ButtonCyokko_Click. A change
            ' to that handler affects both buttons.
            AddHandler Me.Button_GotoCyoko_IH.Click, New System.Windows.RoutedEventHandler(AddressOf Me.ButtonCyokko_Click)
            Return
        End If
        If (connectionId = 178) Then
            Me.TextBlock_GotoCyoko_IH = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 179) Then
            Me.Image_GotoCyoko_IH = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 180) Then
            Me.Button_Preview = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 181) Then
            Me.TextBlock_Preview = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 182) Then
            Me.TextBlock_Button_Preview = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 183) Then
            Me.Button_PreviewBack = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 184) Then
            Me.Image_PreviewBack = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 185) Then
            Me.Button_PreviewBack_Sokatu = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 186) Then
            Me.Image_PreviewBack_Sokatu = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 187) Then
            Me.Button_設定内容表示_閉じる = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 188) Then
            Me.StackPanel_積算切替 = CType(target, System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 189) Then
            ' Each of the four estimate-switch buttons, 積算0 to 積算3, has its own Click handler. Its
            ' ToolTip and label TextBlocks are stored under the ids that follow it.
            Me.Button_積算0 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_積算0.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_積算0_Click)
            Return
        End If
        If (connectionId = 190) Then
            Me.TextBlock_積算0_ToolTip = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 191) Then
            Me.TextBlock_積算0 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 192) Then
            Me.Button_積算1 = CType(target, System.Windows.Controls.Button)
            ' The four 積算 buttons do not share a handler. Behaviour common to them has to be kept
            ' in step across Button_積算0_Click, Button_積算1_Click, Button_積算2_Click and
            ' Button_積算3_Click.
            AddHandler Me.Button_積算1.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_積算1_Click)
            Return
        End If
        If (connectionId = 193) Then
            Me.TextBlock_積算1_ToolTip = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 194) Then
            Me.TextBlock_積算1 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 195) Then
            Me.Button_積算2 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_積算2.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_積算2_Click)
            Return
        End If
        If (connectionId = 196) Then
            Me.TextBlock_積算2_ToolTip = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 197) Then
            Me.TextBlock_積算2 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 198) Then
            Me.Button_積算3 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_積算3.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_積算3_Click)
            Return
        End If
        If (connectionId = 199) Then
            Me.TextBlock_積算3_ToolTip = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 200) Then
            Me.TextBlock_積算3 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 201) Then
            Me.DockPanel1 = CType(target, System.Windows.Controls.DockPanel)
            Return
        End If
        If (connectionId = 202) Then
            ' StatusBar1 and its three StatusBarItems, Item1, Item2 and Item3 at ids 203 to 205,
            ' are stored without handlers. A StatusBarItem is a ContentControl, so the text it
            ' shows is whatever code places in its Content.
            Me.StatusBar1 = CType(target, System.Windows.Controls.Primitives.StatusBar)
            Return
        End If
        If (connectionId = 203) Then
            Me.Item1 = CType(target, System.Windows.Controls.Primitives.StatusBarItem)
            Return
        End If
        If (connectionId = 204) Then
            Me.Item2 = CType(target, System.Windows.Controls.Primitives.StatusBarItem)
            Return
        End If
        If (connectionId = 205) Then
            Me.Item3 = CType(target, System.Windows.Controls.Primitives.StatusBarItem)
            Return
        End If
        If (connectionId = 206) Then
            Me.ButtonCyokko = CType(target, System.Windows.Controls.Button)
            ' In ButtonCyokko_Click, sender is either ButtonCyokko or Button_GotoCyoko_IH.
            ' Comparing sender with those two fields is how the handler can tell which button was
            ' pressed.
            AddHandler Me.ButtonCyokko.Click, New System.Windows.RoutedEventHandler(AddressOf Me.ButtonCyokko_Click)
            Return
        End If
        If (connectionId = 207) Then
            Me.Button_YomikomiVisible2 = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 208) Then
            Me.Checkbox_YomikomiVisible2 = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 209) Then
            ' The ids run from 1 to 210 with no gaps, and Border_PopupMessage and
            ' TextBlock_PopupMessage hold the last two. Both are stored without handlers.
            Me.Border_PopupMessage = CType(target, System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 210) Then
            Me.TextBlock_PopupMessage = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        ' Any connectionId outside 1 to 210 reaches this line. It binds no field or handler and
        ' only sets _contentLoaded.
        Me._contentLoaded = True
    End Sub
End Class

' Code-behind for a WPF user control that shows AliasFunction rows in a GrapeCity SpreadGrid. On
' Loaded it sets which controls are visible from the program mode in Global_Variable, locks the
' whole grid when the view model is read-only, and subscribes to the view model's PropertyChanged.
' When rows are added, and again when エイリアス関数Collection is replaced, each row's 設計書計算式 cell is
' locked and shaded or unlocked from the item's Locked flag. The lock button flips Locked on the
' selected item. CellLeave stops the user leaving 設計書計算式 while the view model reports an error,
' and Dispose undoes the subscription.
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Kihon.Kihon_Model
Imports H2Classes.Model
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports FenleTra

Public Class Kihon_View_KeisanSettei_Alias
    Implements IDisposable
    ''' <summary>
    ''' Read once when the control is created; Nothing when the "variable" entry is missing or is
    ''' not a Global_Variable, which Loaded handles as the restricted case.
    ''' </summary>
    Protected Global_Variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)

    Private disposedValue As Boolean

    Private Sub Kihon_View_KeisanSettei_Alias_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        'Global Variableがない場合→設計書作成中と判断→機能を制限する。
        '                         →運用時に別のユーザーが作成した設計書を閲覧する場合も含む。
        ' Program_Mode指定がない場合は「設計」モードで動作を正常に行う。

        If Global_Variable Is Nothing Then
            'アプリケーションまたはユーザーの設定の読み込みに失敗しない限りは発生しない条件
            Me.CheckBox_エイリアス関数全表示.Visibility = Visibility.Hidden
        ElseIf Global_Variable.Program_Mode = mdl_Enum.ProgramMode.Kihon Then
            ' Only this mode shows the Locked column; the other branches leave that column as the
            ' XAML defines it.
            Me.CheckBox_エイリアス関数全表示.Visibility = Visibility.Visible
            Me.GcSpreadGrid_Alias.Columns("Locked").IsVisible = True
            Me.Button2_Lock.Visibility = Visibility.Collapsed

        Else
            '設計書作成時
            Me.CheckBox_エイリアス関数全表示.Visibility = Visibility.Hidden
            Me.Button2_Lock.Visibility = Visibility.Collapsed
        End If

        ' If DataContext is not this view model type, the grid stays unlocked and no handler is
        ' attached.
        Dim vmKihon As Kihon_ViewModel_KeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)

        If vmKihon IsNot Nothing Then
            If vmKihon.IsReadOnly Then
                GcSpreadGrid_Alias.Locked = True
            End If
            ' Removing before adding keeps repeated Loaded events from attaching the handler more
            ' than once; removing a handler that was never attached does nothing.
            RemoveHandler vmKihon.PropertyChanged, AddressOf エイリアス関数CollectionChanged
            AddHandler vmKihon.PropertyChanged, AddressOf エイリアス関数CollectionChanged
        End If

    End Sub

    ''' <summary>
    ''' Each Add rewrites the tooltips and lock state of every row, not just the new one, so the
    ''' work grows with the row count.
    ''' </summary>
    Private Sub GcSpreadGrid_Alias_RowCollectionChanged(sender As Object, e As SpreadCollectionChangedEventArgs) Handles GcSpreadGrid_Alias.RowCollectionChanged
        '新しい行が作成された時に行う処理、その行の数を取得する
        If e.Action = CollectionChangedAction.Add _
            AndAlso GcSpreadGrid_Alias.ItemsSource IsNot Nothing _
            Then
            Dim rtn設計書項目二覧 As IEnumerable(Of AliasFunction) = _
                GcSpreadGrid_Alias.ItemsSource _
                .Cast(Of AliasFunction)
            ' For an empty source this is -1, so the loop body never runs. Grid row i is treated
            ' as item i of ItemsSource.
            Dim RowCount_End As Integer = rtn設計書項目二覧.Count - 1
            'ReadOnlyの場合でもツールチップで中身を確認できるようにする
            For i = 0 To RowCount_End
                ' Blank or whitespace text sets an empty tooltip, so a tooltip left from earlier
                ' content does not remain.
                If Not String.IsNullOrWhiteSpace(rtn設計書項目二覧(i).計算式) Then
                    GcSpreadGrid_Alias.ToolTip_Update対応表(i, NameOf(AliasFunction.計算式),
                                                   rtn設計書項目二覧(i).計算式)
                Else
                    GcSpreadGrid_Alias.ToolTip_Update対応表(i, NameOf(AliasFunction.計算式), "")
                End If
                If Not String.IsNullOrWhiteSpace(rtn設計書項目二覧(i).ユーザー計算式) Then
                    GcSpreadGrid_Alias.ToolTip_Update対応表(i, NameOf(AliasFunction.ユーザー計算式),
                                                   rtn設計書項目二覧(i).ユーザー計算式)
                Else
                    GcSpreadGrid_Alias.ToolTip_Update対応表(i, NameOf(AliasFunction.ユーザー計算式), "")
                End If
                If Not String.IsNullOrWhiteSpace(rtn設計書項目二覧(i).説明) Then
                    GcSpreadGrid_Alias.ToolTip_Update対応表(i, NameOf(AliasFunction.説明),
                                                 rtn設計書項目二覧(i).説明)
                Else
                    GcSpreadGrid_Alias.ToolTip_Update対応表(i, NameOf(AliasFunction.説明), "")
                End If
                ' Per-cell locking applies only when the view model is editable; in read-only mode
                ' Loaded has already locked the whole grid.
                Dim vmKihon As Kihon_ViewModel_KeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)

                If vmKihon IsNot Nothing AndAlso vmKihon.IsReadOnly = False Then
                    If rtn設計書項目二覧(i).Locked Then
                        'ロックされている場合
                        Dim ReadOnlyCellBackGroudColor As Brush = TryCast(Me.Resources("ReadOnlyCellBackGroudColor"), Brush)
                        Dim ReadOnlyText As Brush = TryCast(Me.TryFindResource("ReadOnlyText"), Brush)

                        ' Only the 設計書計算式 cell of each row is locked; the other cells keep the
                        ' grid's settings.
                        GcSpreadGrid_Alias.Cells(i, NameOf(AliasFunction.設計書計算式)).Locked = True
                        GcSpreadGrid_Alias.Cells(i, NameOf(AliasFunction.設計書計算式)).Background = ReadOnlyCellBackGroudColor

                    Else
                        GcSpreadGrid_Alias.Cells(i, NameOf(AliasFunction.設計書計算式)).Locked = False
                        GcSpreadGrid_Alias.Cells(i, NameOf(AliasFunction.設計書計算式)).Background = Nothing
                        ' The unlocked branch also clears StyleName, which returns the cell to its
                        ' default look.
                        GcSpreadGrid_Alias.Cells(i, NameOf(AliasFunction.設計書計算式)).StyleName = Nothing
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub エイリアス関数CollectionChanged(sender As Object, e As PropertyChangedEventArgs)
        ' Runs only when the whole collection property is reported as changed, not on edits to
        ' single items. It reapplies the lock shading without touching tooltips or StyleName.
        If GcSpreadGrid_Alias.ItemsSource IsNot Nothing AndAlso e.PropertyName = NameOf(Kihon_ViewModel_KeisanSettei.エイリアス関数Collection) Then
            Dim rtn設計書項目二覧 As IEnumerable(Of AliasFunction) = GcSpreadGrid_Alias.ItemsSource.Cast(Of AliasFunction)
            Dim vmKihon As Kihon_ViewModel_KeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)

            If vmKihon IsNot Nothing AndAlso vmKihon.IsReadOnly = False Then
                For i = 0 To rtn設計書項目二覧.Count - 1

                    If rtn設計書項目二覧(i).Locked Then
                        'ロックされている場合
                        Dim ReadOnlyCellBackGroudColor As Brush = TryCast(Me.Resources("ReadOnlyCellBackGroudColor"), Brush)
                        GcSpreadGrid_Alias.Cells(i, NameOf(AliasFunction.設計書計算式)).Locked = True
                        GcSpreadGrid_Alias.Cells(i, NameOf(AliasFunction.設計書計算式)).Background = ReadOnlyCellBackGroudColor
                    Else
                        GcSpreadGrid_Alias.Cells(i, NameOf(AliasFunction.設計書計算式)).Locked = False
                        GcSpreadGrid_Alias.Cells(i, NameOf(AliasFunction.設計書計算式)).Background = Nothing
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub Button2_Lock_Click(sender As Object, e As RoutedEventArgs) Handles Button2_Lock.Click
        'ロック解除
        If GcSpreadGrid_Alias.SelectedItem IsNot Nothing Then
            Dim Model As AliasFunction = TryCast(GcSpreadGrid_Alias.SelectedItem, AliasFunction)
            If Model IsNot Nothing Then
                Try
                    ' Any exception from the Locked setter is shown in a message box instead of
                    ' leaving the click handler.
                    Model.Locked = Not Model.Locked
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If
        End If

    End Sub
    ' DrawerControlのコンテナーはUnloadされないので、
    ' 子ウインドウで自作したリソースを解放する。
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue makes a second Dispose call do nothing.
        If Not disposedValue Then
            If disposing Then
                Dim vmKihon As Kihon_ViewModel_KeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
                If vmKihon IsNot Nothing Then
                    ' The view model's PropertyChanged delegate holds a reference to this control,
                    ' so unhooking lets the control be released even while the view model lives
                    ' on.
                    RemoveHandler vmKihon.PropertyChanged, AddressOf エイリアス関数CollectionChanged
                End If
                Me.DataContext = Nothing
            End If

            disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを 'Dispose(disposing As Boolean)' メソッドに記述します
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub

    Private Sub GcSpreadGrid_Alias_CellLeave(sender As Object, e As SpreadCellLeaveEventArgs) Handles GcSpreadGrid_Alias.CellLeave
        Dim vm As Kihon_ViewModel_KeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)

        ' The column is matched by its header text, so renaming the header in XAML silently turns
        ' this check off.
        If vm IsNot Nothing AndAlso GcSpreadGrid_Alias.Columns(e.Column).Header = "設計書計算式" Then
            Dim Message As String = String.Empty
            If vm.HasErrorエイリアス関数 Then
                Message = vm.GetErrorMessageエイリアス関数
                MessageBox.Show(String.Format("エイリアス関数:{0}の設計書計算式に不正があります。確認してください。", vm.GetErrorTitleエイリアス関数) + vbCrLf + Message)
                ' Cancelling keeps focus in the cell until the error is fixed; the message
                ' combines the title and detail text supplied by the view model.
                e.Cancel = True

            End If

        End If

    End Sub

End Class

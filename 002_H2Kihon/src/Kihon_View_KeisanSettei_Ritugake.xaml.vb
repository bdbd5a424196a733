' Keeps three radio buttons and the rate grid in step with the rate-multiplication mode of a
' Kihon_ViewModel_KeisanSettei taken from DataContext. On Loaded the view copies the model's mode
' into the buttons and applies read-only locking. Only after that does it attach the Checked
' handlers that write a chosen mode back to the model. Dispose detaches those handlers and drops
' the DataContext.
Imports System.Windows

Public Class Kihon_View_KeisanSettei_Ritugake
    Implements IDisposable


    ''' <summary>
    ''' Each Checked handler writes one mode into the view model; when DataContext is not that view
    ''' model type, the click changes nothing.
    ''' </summary>
    Private Sub RadioButton_All_Checked(sender As Object, e As RoutedEventArgs)
        Dim aViemodel = TryCast(DataContext, Kihon_ViewModel_KeisanSettei)
        If aViemodel IsNot Nothing Then
            aViemodel.率掛け設定モード = Kihon_ViewModel_KeisanSettei.率掛けモード.一律指定
        End If
    End Sub


    Private Sub RadioButton_HimokuBetu_Checked(sender As Object, e As RoutedEventArgs)
        Dim aViemodel = TryCast(DataContext, Kihon_ViewModel_KeisanSettei)
        If aViemodel IsNot Nothing Then
            aViemodel.率掛け設定モード = Kihon_ViewModel_KeisanSettei.率掛けモード.費目別指定
        End If
    End Sub


    Private Sub RadioButton_Non_Checked(sender As Object, e As RoutedEventArgs)
        Dim aViemodel = TryCast(DataContext, Kihon_ViewModel_KeisanSettei)
        If aViemodel IsNot Nothing Then
            aViemodel.率掛け設定モード = Kihon_ViewModel_KeisanSettei.率掛けモード.指定しない
        End If
    End Sub

    Private Sub Kihon_View_KeisanSettei_Ritugake_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Handlers are detached first so that setting IsChecked below does not write the mode back
        ' into the model, and so that a repeated Loaded does not subscribe them twice.
        RemoveHandler RadioButton_All.Checked, AddressOf RadioButton_All_Checked
        RemoveHandler RadioButton_HimokuBetu.Checked, AddressOf RadioButton_HimokuBetu_Checked
        RemoveHandler RadioButton_Non.Checked, AddressOf RadioButton_Non_Checked

        Dim aViemodel = TryCast(DataContext, Kihon_ViewModel_KeisanSettei)
        If aViemodel IsNot Nothing Then
            Select Case aViemodel.率掛け設定モード
                Case Kihon_ViewModel_KeisanSettei.率掛けモード.一律指定
                    RadioButton_All.IsChecked = True
                Case Kihon_ViewModel_KeisanSettei.率掛けモード.費目別指定
                    RadioButton_HimokuBetu.IsChecked = True
                ' Any mode other than the two named ones, including 指定しない, is shown by checking
                ' the third button.
                Case Else
                    RadioButton_Non.IsChecked = True
            End Select
            ' In read-only mode the grid is locked and the two buttons that do not match the
            ' current mode are disabled, so the selected choice stays visible but cannot change;
            ' for example, 費目別指定 leaves only RadioButton_HimokuBetu enabled.
            If aViemodel.IsReadOnly Then
                GcSpreadGrid_Ritugake.Locked = True

                Select Case aViemodel.率掛け設定モード
                    Case Kihon_ViewModel_KeisanSettei.率掛けモード.一律指定
                        RadioButton_HimokuBetu.IsEnabled = False
                        RadioButton_Non.IsEnabled = False
                    Case Kihon_ViewModel_KeisanSettei.率掛けモード.費目別指定
                        RadioButton_All.IsEnabled = False
                        RadioButton_Non.IsEnabled = False
                    Case Else
                        RadioButton_All.IsEnabled = False
                        RadioButton_HimokuBetu.IsEnabled = False
                End Select

            Else
                ' Editable mode re-enables every button and unlocks the grid, which undoes an
                ' earlier read-only state if Loaded runs again.
                GcSpreadGrid_Ritugake.Locked = False
                RadioButton_All.IsEnabled = True
                RadioButton_HimokuBetu.IsEnabled = True
                RadioButton_Non.IsEnabled = True
            End If
        End If
        AddHandler RadioButton_All.Checked, AddressOf RadioButton_All_Checked
        AddHandler RadioButton_HimokuBetu.Checked, AddressOf RadioButton_HimokuBetu_Checked
        AddHandler RadioButton_Non.Checked, AddressOf RadioButton_Non_Checked
    End Sub

#Region "IDisposabe"
    Private disposedValue As Boolean

    ''' <summary>
    ''' The disposedValue flag turns repeat calls into no-ops. Handler removal and DataContext
    ''' clearing run only when disposing is True.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                RemoveHandler RadioButton_All.Checked, AddressOf RadioButton_All_Checked
                RemoveHandler RadioButton_HimokuBetu.Checked, AddressOf RadioButton_HimokuBetu_Checked
                RemoveHandler RadioButton_Non.Checked, AddressOf RadioButton_Non_Checked
                DataContext = Nothing
            End If
            disposedValue = True
        End If
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        'このコードを変更しないでください。クリーンメソッドの中に Dispose(disposing As Boolean) を記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

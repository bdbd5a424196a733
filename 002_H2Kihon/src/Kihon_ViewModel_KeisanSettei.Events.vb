Imports H2.Kihon
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports SkClasses.Common
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.WPF.Collections
Imports GrapeCity.Windows.SpreadGrid

    Partial Public Class Kihon_ViewModel_KeisanSettei
        Implements INotifyPropertyChanged, IDisposable

        ''' <summary>
        ''' VB's RaiseEvent does nothing when no handler is attached, so no null check is needed
        ''' before raising.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' The name is passed through unchanged. It must match a public property name exactly, or
        ''' WPF bindings quietly keep showing the old value.
        ''' </summary>
        Protected Sub OnPropertyChanged(ByVal ChangedPropertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(ChangedPropertyName))
        End Sub
        ''' <summary>
        ''' These events use delegate types declared elsewhere. Each raise reaches only handlers
        ''' attached at that moment.
        ''' </summary>
        Public Event Current端数処理詳細設定CollectionChanged As Current端数処理詳細設定CollectionChangedEventHandler


        Public Event 端数処理設定OptionCollectionChanged As 端数処理設定OptionCollectionChangedEventHandler
        Public Event 端数処理設定検索表示 As 端数処理設定検索表示EventHandler



        ''' <summary>
        ''' Declared without New, so this is Nothing until some code assigns it. A lookup or Add
        ''' before then throws NullReferenceException.
        ''' </summary>


        ''' <summary>
        ''' Like the other dictionaries and lists here, this is Nothing until assigned, so readers
        ''' must not assume it is an empty map.
        ''' </summary>
        ''' <summary>
        ''' An unassigned Date holds Date.MinValue rather than Nothing, so "not set" cannot be told
        ''' apart from a real minimum date.
        ''' </summary>





        ''' <summary>
        ''' Being nullable, Nothing means "no value" and stays distinct from 0. Comparing it with a
        ''' plain Integer gives Nothing, not False, while it is unset.
        ''' </summary>
        ''' <summary>
        ''' Unlike the neighbouring collections, this one is not WithEvents, so no Handles clause
        ''' can target it. Any handler has to be attached with AddHandler and removed by hand when
        ''' the field is replaced.
        ''' </summary>
        ''' <summary>
        ''' Starts at 0D until assigned. Decimal keeps decimal digits exactly, so 1.005 stays 1.005
        ''' with no binary rounding before any rounding rule is applied.
        ''' </summary>
        ''' <summary>
        ''' WithEvents on a single row rather than a collection. Handlers track whichever row is
        ''' currently assigned, and swapping rows moves them automatically.
        ''' </summary>

        ''' <summary>
        ''' The aggregate collections below are WithEvents for the same reason: reassigning one
        ''' rewires its Handles clauses to the new instance.
        ''' </summary>

        Private _ユーザー集計Meisai As Row_KeisanSettei_Meisai











        ''' <summary>
        ''' Integer fields default to 0, which is also a valid first index. A search position of 0
        ''' therefore cannot signal "not started" on its own.
        ''' </summary>


        Protected _keisanKomokuKensakuSource As List(Of TreeViewModel_KeisanSettei_Komoku)
        Private _Current計算設定端数処理詳細設定項目名 As String
        Protected _計算設定単独設定明細種類 As String
        Protected _端数処理詳細設定内訳_区分階層レベル As String

        Private _Current端数処理階層TreeViewModel As TreeViewModel_計算設定_端数処理











        Protected _明細種類リスト As String
    End Class

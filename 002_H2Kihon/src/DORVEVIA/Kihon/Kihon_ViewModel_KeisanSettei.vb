Imports H2.Kihon
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports SkClasses.Common
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.WPF.Collections
Imports GrapeCity.Windows.SpreadGrid

Namespace Global.DORVEVIA.Kihon
    Partial Public Class Kihon_ViewModel_KeisanSettei
        Implements INotifyPropertyChanged, IDisposable

        ''' <summary>
        ''' VB's RaiseEvent does nothing when no handler is attached, so no null check is needed
        ''' before raising.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected myFilelog As SkLog.SKFileLog
        Protected _dataset_Sonota As DataSet_Sonota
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
        Public Event CurrentHasuSyoriMeisaiChanged As CurrentHasuSyoriMeisaiChangedEventHandler
        Public Event Current端数処理詳細設定CollectionChanged As Current端数処理詳細設定CollectionChangedEventHandler

        Public Event Current端数処理明細サンプルCollectionChanged As Current端数処理明細サンプルCollectionChangedEventHandler

        Public Event 端数処理設定OptionCollectionChanged As 端数処理設定OptionCollectionChangedEventHandler
        Public Event 端数処理設定検索表示 As 端数処理設定検索表示EventHandler

        Public Event 基礎単価端数処理設定CollectionChanged As 基礎単価端数処理設定CollectionChangedEventHandler

        Protected _current端数処理中計算設定明細 As Row_KeisanSettei_Meisai
        Private _Mode As String

        ''' <summary>
        ''' Declared without New, so this is Nothing until some code assigns it. A lookup or Add
        ''' before then throws NullReferenceException.
        ''' </summary>
        Private _dicPrm明細 As Dictionary(Of String, Object)
        Protected _vm_T030_設計書 As ViewModel_T030_設計書
        Protected _vm_T031_設計書_積算 As ViewModel_T031_設計書_積算

        Private _dic特殊端数処理 As Dictionary(Of String, String)

        Protected _L000_SekkeisyoNo As Integer
        Protected _L001_SekisanNo As Integer
        ''' <summary>
        ''' Like the other dictionaries and lists here, this is Nothing until assigned, so readers
        ''' must not assume it is an empty map.
        ''' </summary>
        Protected dicHasuKeta As Dictionary(Of String, Integer)
        Protected _明細サンプル As CyokoMeisais
        Protected _計算設定名称 As String
        ''' <summary>
        ''' An unassigned Date holds Date.MinValue rather than Nothing, so "not set" cannot be told
        ''' apart from a real minimum date.
        ''' </summary>
        Protected _歩掛年月日 As Date
        Protected _blnタイヤ損耗費引継ぎ As Boolean
        Protected _IsReadOnly As Boolean
        Protected _Current内訳階層レベル明細 As Row_KeisanSettei_Meisai
        Protected _Current明細サンプル As Row_CyokoMeisai
        Protected _Current計算設定TabIndex As Integer
        Protected _Current計算設定項目 As TreeViewModel_KeisanSettei_Komoku
        Protected _Current計算設定SubTabIndex As Integer
        Protected _Current端数処理明細種類 As String

        Private _明細種類ColumnVisible As Boolean

        Private _Current計算設定_端数処理設定_明細Type As String

        Private _TreeViewModel_KeisanSetteiKomoku As TreeViewModel_KeisanSettei_Komoku
        Protected _CurrentTreeViewModel_KeisanSetteiKomoku As TreeViewModel_KeisanSettei_Komoku

        Protected _Current計算設定端数処理Index As Integer
        Protected _検索キー As String
        Protected _内訳レベル明細サンプルCollection As ObservableCollection(Of Row_CyokoMeisai_KaisoLevel)
        Private _計算設定マスタ As Row_Select_Base

        Protected _TreeViewModel計算設定端数処理 As List(Of TreeViewModel_計算設定_端数処理)
        Private _TreeViewModel計算設定端数処理Root As TreeViewModel_計算設定_端数処理
        Private _tvm_計算設定_端数処理_直工内訳Nまで As TreeViewModel_計算設定_端数処理
        Private _tvm_計算設定_端数処理_直工内訳N以降 As TreeViewModel_計算設定_端数処理
        Private _tvm_計算設定_端数処理_共通仮設費内訳Nまで As TreeViewModel_計算設定_端数処理
        Private _tvm_計算設定_端数処理_共通仮設費内訳N以降 As TreeViewModel_計算設定_端数処理
        Private _tvm_計算設定_端数処理_直工内訳N As TreeViewModel_計算設定_端数処理
        Private _tvm_計算設定_端数処理_共通仮設費内訳N As TreeViewModel_計算設定_端数処理
        Protected _Current端数処理詳細設定明細区分 As String
        Protected _Current端数処理詳細設定明細集計区分 As String
        Protected _Current端数処理詳細設定明細 As Row_CyokoMeisai
        ''' <summary>
        ''' Being nullable, Nothing means "no value" and stays distinct from 0. Comparing it with a
        ''' plain Integer gives Nothing, not False, while it is unset.
        ''' </summary>
        Protected _マイナス金額端数処理 As Integer?
        Protected _計算設定ID As String
        Protected _Current端数処理設定Option明細 As Row_KeisanSettei_Meisai
        ''' <summary>
        ''' Unlike the neighbouring collections, this one is not WithEvents, so no Handles clause
        ''' can target it. Any handler has to be attached with AddHandler and removed by hand when
        ''' the field is replaced.
        ''' </summary>
        Private _Current端数処理個別設定Collection As ItemPropertyChangedObservableCollection(Of row_KeisanSettei_HasuSyori)
        Friend WithEvents _Current端数処理個別詳細設定Collection As ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)
        Protected _Current端数処理個別詳細設定明細 As Row_KeisanSettei_Meisai
        Protected _dic計算設定説明 As Dictionary(Of String, String)
        Private _Current明細数量端数処理 As row_KeisanSettei_HasuSyori
        Private _Current明細金額端数処理 As row_KeisanSettei_HasuSyori
        Private _Current単位当り金額端数処理 As row_KeisanSettei_HasuSyori
        ''' <summary>
        ''' Starts at 0D until assigned. Decimal keeps decimal digits exactly, so 1.005 stays 1.005
        ''' with no binary rounding before any rounding rule is applied.
        ''' </summary>
        Private _端数処理前数値 As Decimal
        Private _基礎単価端数処理設定Collection As ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)
        ''' <summary>
        ''' WithEvents on a single row rather than a collection. Handlers track whichever row is
        ''' currently assigned, and swapping rows moves them automatically.
        ''' </summary>
        Friend WithEvents _Current基礎単価端数処理設定明細 As Row_KeisanSettei_Meisai
        Private _Row_KeisanSettei_Meisai_Alias関数 As Row_KeisanSettei_Meisai
        Private _エイリアス関数Data As String
        Private _エイリアス関数Collection As ItemPropertyChangedObservableCollection(Of Kihon_Model.AliasFunction)
        Private _lstエイリアス関数 As List(Of Kihon_Model.AliasFunction)
        Private _エイリアス関数全表示 As Boolean

        Protected _ViewModel_部材集計端数処理 As Kihon_ViewModel_部材集計端数処理
        Private _部材集計端数処理設定Index As Integer
        ''' <summary>
        ''' The aggregate collections below are WithEvents for the same reason: reassigning one
        ''' rewires its Handles clauses to the new instance.
        ''' </summary>
        Friend WithEvents _部材集計端数処理設定Collection As ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)

        Protected _ViewModel_ユーザー集計端数処理 As Kihon_ViewModel_ユーザー集計端数処理
        Private _ユーザー集計端数処理設定Index As Integer
        Friend WithEvents _ユーザー集計端数処理設定Collection As ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
        Private _ユーザー集計Meisai As Row_KeisanSettei_Meisai


        Private _経費対象外集計端数処理設定Index As Integer
        Friend WithEvents _経費対象外集計端数処理設定Collection As ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
        Private _経費対象外集計Meisai As Row_KeisanSettei_Meisai

        Friend WithEvents _集計端数処理設定Collection As ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)

        Protected _率掛け設定モード As 率掛けモード
        Protected _Current率掛け設定明細 As Row_KeisanSettei_Meisai
        Protected _Current基礎単価補正明細 As Row_KeisanSettei_Meisai
        Protected _Current損料単価補正明細 As Row_KeisanSettei_Meisai
        Protected _Current機械運転補正明細 As Row_KeisanSettei_Meisai
        Protected _Currentその他補正明細 As Row_KeisanSettei_Meisai

        Protected _県別仕様区分 As String
        Protected _Current労務補正明細 As Row_KeisanSettei_Meisai

        Private _ViewModel_積み上げ設定 As ViewModel_施工パッケージ設定
        Private _積み上げ設定 As String
        Protected _KeisanSetteiMeisai積み上げ As Row_KeisanSettei_Meisai

        Private _Originalパラメータセンタ設定 As String
        Private _Original施工P設定 As String
        Private _ViewModel_自動計上設定 As ViewModel_施工パッケージ設定
        Private _ViewModel_設計書明細自動判定設定 As ViewModel_施工パッケージ設定
        Private _ViewModel_基礎単価検索機能設定 As ViewModel_施工パッケージ設定
        Private _ViewModel_設計書比較設定 As ViewModel_施工パッケージ設定
        Protected _ViewModel_直工機能設定 As ViewModel_施工パッケージ設定
        Private _ViewModel_単価表機能設定 As ViewModel_施工パッケージ設定
        Private _ViewModel_印刷等出力機能設定 As ViewModel_施工パッケージ設定
        Private _ViewModel_基礎単価機能設定 As ViewModel_施工パッケージ設定
        Private _ViewModel_経費機能設定 As ViewModel_施工パッケージ設定
        Private _ViewModel_基本入力設定 As ViewModel_施工パッケージ設定
        Private _ViewModel_自動読込設定 As ViewModel_施工パッケージ設定
        Private _ViewModel_テーブルパラメータ As ViewModel_施工パッケージ設定
        Private _ViewModel_システム As ViewModel_施工パッケージ設定
        Private _ViewModel_T121_船舶船員供用係数 As ViewModel_T121_船舶船員供用係数


        Private _ViewModel_施工P設定 As ViewModel_施工パッケージ設定
        Private _施工P設定 As String
        Protected _KeisanSetteiMeisai施工P As Row_KeisanSettei_Meisai

        Private _施工P設定_タイヤ損耗費引継反映後 As String

        ''' <summary>
        ''' Integer fields default to 0, which is also a valid first index. A search position of 0
        ''' therefore cannot signal "not started" on its own.
        ''' </summary>
        Protected _検索Index As Integer
        Protected _検索完了Index As Integer

        Protected _検索Index_端数処理 As Integer
        Protected _検索完了Index_端数処理 As Integer

        Protected _keisanKomokuKensakuSource As List(Of TreeViewModel_KeisanSettei_Komoku)
        Protected _計算設定単独設定項目名 As String
        Private _Current計算設定端数処理詳細設定項目名 As String
        Protected _計算設定単独設定明細種類 As String
        Protected _端数処理詳細設定内訳_区分階層レベル As String

        Private _Current端数処理階層TreeViewModel As TreeViewModel_計算設定_端数処理
        Protected _計算設定項目分類TreeViewRoot As TreeViewModel_KeisanSettei_Komoku

        Private _lstT400端数処理有効桁 As List(Of Row_T400)

        Protected _明細金額端数処理桁Items As 明細金額端数処理桁数Items

        Protected _明細プロパティ設定明細区分 As String
        Protected _明細プロパティ設定親明細区分 As String

        Protected _vm明細種類別端数処理 As Kihon_ViewModel_明細種類別端数処理
        Protected _vm明細種類別小数端数処理 As Kihon_ViewModel_明細種類別小数端数処理
        Protected _OriginalKeisanSetteiString As String


        Private _明細ユーザー集計端数処理設定Index As Integer


        Protected _ChangedKeisanSetteiMeisai As Boolean

        Private _計算設定DataUpdate As Boolean

        Friend WithEvents _Settei明細種別名称 As Row_Settei_Base

        Protected _明細種類リスト As String
        Private _dic明細種類名称置換 As Dictionary(Of String, String)
        Private _KensakuRow As Integer
        Private _dicKensakuCount As Dictionary(Of String, Integer)
        Private _lstItemAll As List(Of Row_Settei_Base)
        Private disposedValue As Boolean
        Private _HasErrorエイリアス関数 As Boolean
        Private _ErrorMessageエイリアス関数 As String
        Private _ErrorTitleエイリアス関数 As String
    End Class
End Namespace

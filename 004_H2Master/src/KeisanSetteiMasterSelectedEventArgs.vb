''' <summary>
''' 計算設定選択イベントハンドラー使用時のイベント引数
''' </summary>
Public Class KeisanSetteiMasterSelectedEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' The chosen master record; set by both parameterized constructors, otherwise left Nothing.
    ''' </summary>
    Public Property Selected_KeisanSetteiMaster As H2Classes.Model.Row_KeisanSetteiMaster
    ''' <summary>
    ''' Set only by the two-argument constructor, so handlers must allow for Nothing when the other
    ''' constructors were used.
    ''' </summary>
    Public Property ViewModel_KeisanSetteiMaster As H2Classes.ViewModel.ViewModel_KeisanSettei

    ''' <summary>
    ''' Leaves all properties at their defaults for the caller to assign.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' イベント引数の初期化
    ''' </summary>
    ''' <param name="計算設定マスタ">計算設定マスタテーブルの１レコード</param>
    Public Sub New(ByVal 計算設定マスタ As H2Classes.Model.Row_KeisanSetteiMaster)
        Selected_KeisanSetteiMaster = 計算設定マスタ
    End Sub

    ''' <summary>
    ''' イベント引数初期化
    ''' </summary>
    ''' <param name="計算設定マスタ">計算設定マスタテーブルの１レコード</param>
    ''' <param name="vm">計算設定画面制御用のビューモデル</param>
    Public Sub New(ByVal 計算設定マスタ As H2Classes.Model.Row_KeisanSetteiMaster, ByVal vm As H2Classes.ViewModel.ViewModel_KeisanSettei)
        Selected_KeisanSetteiMaster = 計算設定マスタ
        ' Both values are stored as passed; neither is checked for Nothing.
        ViewModel_KeisanSetteiMaster = vm
    End Sub

    ''' <summary>
    ''' 計算設定を更新する場合に設定（非参照処理）
    ''' </summary>
    Public Property 計算設定更新 As Boolean

    ''' <summary>
    ''' モーダル表示の場合、計算設定選択を行うと自動的にクローズするが、再計算などで、
    ''' 選択後クローズしたくない場合に設定
    ''' </summary>
    Public Property OwnerWindow As Windows.Window


End Class

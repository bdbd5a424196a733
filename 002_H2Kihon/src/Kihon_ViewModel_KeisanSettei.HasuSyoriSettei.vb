' Exposes the rounding-related calculation settings to data binding by reading and writing rows of
' _KeisanSettei_MeisaiCollection, looking each row up by 名称_ID. The scalar properties cache their
' value in a nullable backing field on the first successful read. Their setters write the new
' value back into the matching row's 設定値. Collection properties build a fresh filtered list on
' every read. The current-selection properties store the row a view picked and raise change
' notifications for the 説明, 名称 and 端数処理後数値 properties that are computed from it.
Option Strict Off
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports SkClasses
Imports SkClasses.WPF.Collections
Imports H2Classes
Imports H2Classes.Model


Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements INotifyPropertyChanged, IDisposable

#Region "端数処理"
    ''' <summary>
    ''' Nothing means the value has not been loaded yet, and the getter fills it from the matching
    ''' detail row. Once set, later reads return it without going back to the collection.
    ''' </summary>
    Protected _マイナス金額端数処理 As Integer?
    Public Property マイナス金額端数処理 As Integer
        Get
            If _マイナス金額端数処理 Is Nothing Then
                If _KeisanSettei_MeisaiCollection IsNot Nothing Then
                    Dim hoge = _KeisanSettei_MeisaiCollection.Where(Function(a) a.名称_ID = "マイナス金額端数処理")
                    Dim aaaa = hoge.FirstOrDefault
                    If aaaa IsNot Nothing Then
                        ' Only stored values 0, 1 and 2 are kept. -1 and any other number become
                        ' 1, so a stored 5 reads as 1 and a stored 2 reads as 2.
                        Select Case aaaa.Get設定値ToInteger
                            Case -1
                                _マイナス金額端数処理 = 1
                            Case 0
                                _マイナス金額端数処理 = aaaa.Get設定値ToInteger
                            Case 1
                                _マイナス金額端数処理 = aaaa.Get設定値ToInteger
                            Case 2
                                _マイナス金額端数処理 = aaaa.Get設定値ToInteger
                            Case Else
                                _マイナス金額端数処理 = 1
                        End Select
                        Return _マイナス金額端数処理
                    End If
                End If
                ' When the collection or the row is missing, 0 is returned but not cached, so the
                ' next read tries the lookup again.
                Return 0
            Else
                Return _マイナス金額端数処理
            End If
        End Get
        Set(ByVal value As Integer)
            _マイナス金額端数処理 = value

            Dim hoge = _KeisanSettei_MeisaiCollection.Where(Function(a) a.名称_ID = "マイナス金額端数処理")
            Dim aaaa = hoge.FirstOrDefault
            ' If no row named マイナス金額端数処理 exists, the new value is kept only in the backing field
            ' and no row is added.
            If aaaa IsNot Nothing Then
                aaaa.設定値 = value.ToString
            End If
            OnPropertyChanged("マイナス金額端数処理")
            ' 端数処理後数値 is notified as well because the bound view treats it as dependent on this
            ' setting.
            OnPropertyChanged("端数処理後数値")
        End Set
    End Property

    Protected _計算設定ID As String
    Public Property 計算設定ID As String
        Get
            If _計算設定ID Is Nothing Then
                If _KeisanSettei_MeisaiCollection IsNot Nothing Then
                    Dim hoge = _KeisanSettei_MeisaiCollection.Where(Function(a) a.名称_ID = "計算設定ID")
                    Dim aaaa = hoge.FirstOrDefault
                    If aaaa IsNot Nothing Then
                        _計算設定ID = aaaa.設定値
                    End If
                End If
                ' A missing row gives "" without caching, so a row that is added later is found on
                ' the next read.
                Return If(_計算設定ID, "")
            Else
                Return _計算設定ID
            End If
        End Get
        Set(ByVal value As String)
            _計算設定ID = value

            Dim hoge = _KeisanSettei_MeisaiCollection.Where(Function(a) a.名称_ID = "計算設定ID")
            Dim aaaa = hoge.FirstOrDefault
            If aaaa IsNot Nothing Then
                aaaa.設定値 = value
            Else
                ' A missing ID row is created as a String-typed row and appended, so the value is
                ' stored in the detail collection.
                aaaa = New Row_KeisanSettei_Meisai
                aaaa.名称_ID = "計算設定ID"
                aaaa.名称 = "計算設定ID"
                aaaa.設定値 = value
                aaaa.データ型 = "String"
                Me._KeisanSettei_MeisaiCollection.Add(aaaa)
            End If
        End Set
    End Property

    Public ReadOnly Property 端数処理設定Collection As ItemPropertyChangedObservableCollection(Of row_KeisanSettei_HasuSyori)
        Get
            If _KeisanSettei_HasusyoriCollection Is Nothing Then
                Return Nothing
            Else
                ' Each read returns a new collection that leaves out rows named 明細集計. Adding or
                ' removing items in it leaves the backing collection unchanged.
                Return New ItemPropertyChangedObservableCollection(Of row_KeisanSettei_HasuSyori)(_KeisanSettei_HasusyoriCollection.Where(Function(a) a.名称 <> "明細集計").ToList)
            End If
        End Get
    End Property

    Public ReadOnly Property 端数処理設定OptionCollection As ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)
        Get
            If _KeisanSettei_MeisaiCollection Is Nothing Then
                Return Nothing
            Else
                ' Only rows whose 設定区分 is 端数処理共通 are offered as common rounding options.
                Dim aaaaa = _KeisanSettei_MeisaiCollection.Where(Function(a) a.設定区分 = "端数処理共通")
                Select Case Global_Variable.Program_Mode
                    Case Global_Variable.Program_Mode_enum.Local


                End Select


                Return New ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)(aaaaa.ToList)
            End If
        End Get
    End Property

    Public Property Current端数処理設定Option明細 As Row_KeisanSettei_Meisai
        Get
            Return _Current端数処理設定Option明細
        End Get
        Set(ByVal Value As Row_KeisanSettei_Meisai)
            ' Setting the selection re-raises the dependent 説明 and 名称 properties so the views
            ' bound to them update.
            _Current端数処理設定Option明細 = Value
            OnPropertyChanged("Current端数処理設定Option明細_説明")
            OnPropertyChanged("Current端数処理設定Option明細_名称")
        End Set
    End Property
    Protected _Current端数処理設定Option明細 As Row_KeisanSettei_Meisai
    Public ReadOnly Property Current端数処理設定Option明細_説明 As String
        Get
            ' The description comes from Get計算設定説明, called with the selected row, which may be
            ' Nothing.
            Return Get計算設定説明(_Current端数処理設定Option明細)
        End Get
    End Property
    Public ReadOnly Property Current端数処理設定Option明細_名称 As String
        Get
            ' With no selection the name reads as "".
            If _Current端数処理設定Option明細 Is Nothing Then
                Return ""
            Else
                Return _Current端数処理設定Option明細.名称
            End If
        End Get
    End Property

    Private _Current端数処理個別設定Collection As ItemPropertyChangedObservableCollection(Of row_KeisanSettei_HasuSyori)
    Public ReadOnly Property Current端数処理個別設定Collection As ItemPropertyChangedObservableCollection(Of row_KeisanSettei_HasuSyori)
        Get
            Return _Current端数処理個別設定Collection
        End Get
    End Property
    ''' <summary>
    ''' WithEvents lets handlers declared with Handles in this class react to events from this
    ''' collection.
    ''' </summary>
    Private WithEvents _Current端数処理個別詳細設定Collection As ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)
    Public ReadOnly Property Current端数処理個別詳細設定Collection As ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)
        Get
            Return _Current端数処理個別詳細設定Collection
        End Get
    End Property

    Protected _Current端数処理個別詳細設定明細 As Row_KeisanSettei_Meisai
    Public Property Current端数処理個別詳細設定明細 As Row_KeisanSettei_Meisai
        Get
            Return _Current端数処理個別詳細設定明細
        End Get
        Set(ByVal Value As Row_KeisanSettei_Meisai)
            ' Besides 説明 and 名称, 端数処理後数値 is re-raised so bound displays recompute after another
            ' detail row is chosen.
            _Current端数処理個別詳細設定明細 = Value
            OnPropertyChanged("Current端数処理個別詳細設定明細_説明")
            OnPropertyChanged("Current端数処理個別詳細設定明細_名称")
            OnPropertyChanged("端数処理後数値")
        End Set
    End Property
#End Region
End Class

' Exposes filtered views of the shared calculation-settings rows in _KeisanSettei_MeisaiCollection
' for rate multiplication, unit-price, machine, other and labour corrections, and tracks the
' selected row for each list. Setting a Current… row raises change notices for its derived name
' and description texts. Some rows act as storage keyed by 名称_ID, such as 率掛け_種類, 港湾_船舶供用係数,
' 積み上げ条件自動設定 and パラメータセンタ設定, and their 設定値 strings are read and written by the properties and
' update methods. Set率掛け設定モード loads the stored mode into 率掛け設定モード, which refreshes the filtered
' list and writes the mode back to its row. The Update methods pull serialized values from sub
' view models into their storage rows.
Option Explicit On
Option Strict On

Imports H2.Kihon.Kihon_ViewModel_KeisanSettei

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements System.ComponentModel.INotifyPropertyChanged, IDisposable

#Region "画面表示用　現在オブジェクト"
    ''' <summary>
    ''' Backing field for the mode. Assigning it directly skips the change notices and the
    ''' write-back to the 率掛け_種類 row that the property setter performs.
    ''' </summary>
    Protected _率掛け設定モード As 率掛けモード
    Protected _Current率掛け設定明細 As H2Classes.Model.Row_KeisanSettei_Meisai
    Protected _Current基礎単価補正明細 As H2Classes.Model.Row_KeisanSettei_Meisai
    Protected _Current損料単価補正明細 As H2Classes.Model.Row_KeisanSettei_Meisai
    Protected _Current機械運転補正明細 As H2Classes.Model.Row_KeisanSettei_Meisai
    Protected _Currentその他補正明細 As H2Classes.Model.Row_KeisanSettei_Meisai
    ''' <summary>
    ''' May hold Nothing, because the property setter accepts it. The property getter turns Nothing
    ''' into an empty string when it is read.
    ''' </summary>
    Protected _県別仕様区分 As String

#End Region
    Protected _Current労務補正明細 As H2Classes.Model.Row_KeisanSettei_Meisai
    Private _ViewModel_積み上げ設定 As H2Classes.ViewModel.ViewModel_施工パッケージ設定
    Private _積み上げ設定 As String
    ''' <summary>
    ''' When this is set, Update積み上げ設定 writes to this row instead of searching the collection by
    ''' 名称_ID.
    ''' </summary>
    Protected _KeisanSetteiMeisai積み上げ As H2Classes.Model.Row_KeisanSettei_Meisai
    ''' <summary>
    ''' Baseline string passed to Checkパラメータセンタ設定比較 when deciding whether the パラメータセンタ設定 row is
    ''' overwritten.
    ''' </summary>
    Private _Originalパラメータセンタ設定 As String

#Region "Property"

#End Region

#Region "施工パッケージ設定"




#End Region


#Region "率掛け設定"

    ''' <summary>
    ''' Each read builds a new collection from a list snapshot of the matching rows. Bindings
    ''' therefore get a fresh object, while the rows inside are the same instances held in the
    ''' shared collection.
    ''' </summary>
    Public ReadOnly Property 率掛け設定Collection As SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)
        Get
            If Me._KeisanSettei_MeisaiCollection Is Nothing Then
                Return Nothing
            End If

            ' Only rows whose 設定区分 is "率掛け処理" take part. The mode then narrows them further, or
            ' yields no list at all.
            Dim rows As IEnumerable(Of H2Classes.Model.Row_KeisanSettei_Meisai) = Me._KeisanSettei_MeisaiCollection.Where(Function(row) row.設定区分 = "率掛け処理")
            Select Case _率掛け設定モード
                Case 率掛けモード.指定しない
                    ' Reading the list in this mode has a side effect: it clears the current
                    ' selection, which raises the notices for its name and description texts.
                    Me.Current率掛け設定明細 = Nothing
                    Return Nothing
                Case 率掛けモード.一律指定
                    rows = rows.Where(Function(row) row.集計区分 = "一律")
                Case Else
                    ' Excludes both the uniform row and the "指定方法" row. For example, rows with
                    ' 集計区分 "一律", "指定方法" and "X" give only "X" here, and only "一律" in uniform mode.
                    rows = rows.Where(Function(row) row.集計区分 <> "一律" AndAlso row.集計区分 <> "指定方法")
            End Select
            Return New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)(rows.ToList)
        End Get
    End Property
    Public Property 率掛け設定モード As 率掛けモード
        Get
            Return Me._率掛け設定モード
        End Get
        Set(value As 率掛けモード)
            Me._率掛け設定モード = value

            ' The list is raised before the stored row is updated. A binding that re-reads the
            ' list sees the new mode immediately, because the filter uses the field set just
            ' above.
            Me.OnPropertyChanged("率掛け設定Collection")
            Me.OnPropertyChanged("率掛け設定一覧Visibility")

            If Me._KeisanSettei_MeisaiCollection IsNot Nothing Then
                Dim meisai As H2Classes.Model.Row_KeisanSettei_Meisai = Me._KeisanSettei_MeisaiCollection.Where(Function(row) row.名称_ID = "率掛け_種類").FirstOrDefault
                If meisai IsNot Nothing Then
                    ' Stores the numeric form of the enum value, which Set率掛け設定モード reads back on a
                    ' later load.
                    meisai.設定値 = Me._率掛け設定モード.ToString("D")
                End If
            End If

        End Set
    End Property
    ''' <summary>
    ''' Returns Visible for every mode. The notice raised by the mode setter makes bindings re-read
    ''' this constant.
    ''' </summary>
    Public ReadOnly Property 率掛け設定一覧Visibility As System.Windows.Visibility
        Get
            Return System.Windows.Visibility.Visible
        End Get
    End Property

    ''' <summary>
    ''' Loads the mode from the 率掛け_種類 row. A missing collection, a missing row, or any value other
    ''' than "1" or "2" falls to 指定しない. Going through the property also re-raises the list notices
    ''' and writes the value back to the row.
    ''' </summary>
    Protected Overridable Sub Set率掛け設定モード()
        Dim s個別処理データ区分 As String
        If Me._KeisanSettei_MeisaiCollection Is Nothing Then
            s個別処理データ区分 = ""
        Else
            Dim meisai As H2Classes.Model.Row_KeisanSettei_Meisai = Me._KeisanSettei_MeisaiCollection.Where(Function(row) row.名称_ID = "率掛け_種類").FirstOrDefault
            If meisai Is Nothing Then
                s個別処理データ区分 = ""
            Else
                s個別処理データ区分 = meisai.設定値
            End If
        End If
        Select Case s個別処理データ区分
            Case "1"
                Me.率掛け設定モード = 率掛けモード.一律指定
            Case "2"
                Me.率掛け設定モード = 率掛けモード.費目別指定
            Case Else
                Me.率掛け設定モード = 率掛けモード.指定しない
        End Select
    End Sub

    ''' <summary>
    ''' The setter raises notices only for the two derived texts. It raises none for this property
    ''' itself.
    ''' </summary>
    Public Property Current率掛け設定明細 As H2Classes.Model.Row_KeisanSettei_Meisai
        Get
            Return Me._Current率掛け設定明細
        End Get
        Set(value As H2Classes.Model.Row_KeisanSettei_Meisai)
            Me._Current率掛け設定明細 = value
            Me.OnPropertyChanged("Current率掛け設定明細_説明")
            Me.OnPropertyChanged("Current率掛け設定明細_名称")
        End Set
    End Property
    Public ReadOnly Property Current率掛け設定明細_説明 As String
        Get
            ' Unlike the other description properties, an empty selection gets a fixed message
            ' here instead of being passed to Get計算設定説明.
            If Me._Current率掛け設定明細 Is Nothing Then
                Return "率掛けしません。"
            Else
                Return Get計算設定説明(Me._Current率掛け設定明細)
            End If
        End Get
    End Property
    Public ReadOnly Property Current率掛け設定明細_名称 As String
        Get
            If Me._Current率掛け設定明細 Is Nothing Then
                Return ""
            Else
                Return Me._Current率掛け設定明細.名称
            End If
        End Get
    End Property
#End Region


#Region "単価補正"
    ''' <summary>
    ''' Returns the shared collection instance itself, unfiltered. Changes to it are therefore seen
    ''' by every list built from it.
    ''' </summary>
    Public ReadOnly Property 補正Collection As SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)
        Get
            If Me._KeisanSettei_MeisaiCollection Is Nothing Then
                Return Nothing
            End If
            Return Me._KeisanSettei_MeisaiCollection
        End Get
    End Property

    ''' <summary>
    ''' Uses the 分類 value "基礎単価" as the filter key. See Get分類別補正Collection.
    ''' </summary>
    Public ReadOnly Property 基礎単価補正Collection As SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)
        Get
            Return Me.Get分類別補正Collection("基礎単価")
        End Get
    End Property
    Public Property Current基礎単価補正明細 As H2Classes.Model.Row_KeisanSettei_Meisai
        Get
            Return Me._Current基礎単価補正明細
        End Get
        Set(value As H2Classes.Model.Row_KeisanSettei_Meisai)
            _Current基礎単価補正明細 = value
            Me.OnPropertyChanged("Current基礎単価補正明細_説明")
            Me.OnPropertyChanged("Current基礎単価補正明細_名称")
        End Set
    End Property
    Public ReadOnly Property Current基礎単価補正明細_説明 As String
        Get
            ' Passes the field to Get計算設定説明 even when it is Nothing. The 率掛け description checks
            ' for Nothing first.
            Return Get計算設定説明(Me._Current基礎単価補正明細)
        End Get
    End Property
    Public ReadOnly Property Current基礎単価補正明細_名称 As String
        Get
            If Me._Current基礎単価補正明細 Is Nothing Then
                Return ""
            Else
                Return Me._Current基礎単価補正明細.名称
            End If
        End Get
    End Property


    ''' <summary>
    ''' Uses the 分類 value "損料単価" as the filter key, as the base unit-price list does.
    ''' </summary>
    Public ReadOnly Property 損料単価補正Collection As SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)
        Get
            Return Me.Get分類別補正Collection("損料単価")
        End Get
    End Property
    Public Property Current損料単価補正明細 As H2Classes.Model.Row_KeisanSettei_Meisai
        Get
            Return Me._Current損料単価補正明細
        End Get
        Set(value As H2Classes.Model.Row_KeisanSettei_Meisai)
            _Current損料単価補正明細 = value
            Me.OnPropertyChanged("Current損料単価補正明細_説明")
            Me.OnPropertyChanged("Current損料単価補正明細_名称")
        End Set
    End Property
    Public ReadOnly Property Current損料単価補正明細_説明 As String
        Get
            Return Get計算設定説明(Me._Current損料単価補正明細)
        End Get
    End Property
    Public ReadOnly Property Current損料単価補正明細_名称 As String
        Get
            If Me._Current損料単価補正明細 Is Nothing Then
                Return ""
            Else
                Return Me._Current損料単価補正明細.名称
            End If
        End Get
    End Property


    Public ReadOnly Property 機械運転補正Collection As SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)
        Get
            ' Every read of the machine-operation list also raises the notice for the harbour
            ' rank. Whenever this list is rebound, the rank display refreshes too.
            Me.OnPropertyChanged("計算設定明細_港湾供用係数ランク")
            Return Me.Get分類別補正Collection("機械運転")
        End Get
    End Property

    ''' <summary>
    ''' 港湾供用係数ランク
    ''' </summary>
    ''' <returns></returns>
    Public Property 計算設定明細_港湾供用係数ランク As String
        Get
            ' The value lives in the 設定値 of the row with 名称_ID "港湾_船舶供用係数". With no collection or
            ' no such row, this returns Nothing.
            If Me._KeisanSettei_MeisaiCollection Is Nothing Then Return Nothing
            Dim meisai As H2Classes.Model.Row_KeisanSettei_Meisai = Me._KeisanSettei_MeisaiCollection.Where(Function(row) row.名称_ID = "港湾_船舶供用係数").FirstOrDefault
            If meisai Is Nothing Then
                Return Nothing
            Else
                Return meisai.設定値
            End If
        End Get
        Set(value As String)
            ' With no collection or no matching row, the assignment is dropped without any error.
            ' No change notice is raised by this setter.
            If Me._KeisanSettei_MeisaiCollection Is Nothing Then Return
            Dim meisai As H2Classes.Model.Row_KeisanSettei_Meisai = Me._KeisanSettei_MeisaiCollection.Where(Function(row) row.名称_ID = "港湾_船舶供用係数").FirstOrDefault
            If meisai IsNot Nothing Then
                meisai.設定値 = value
            End If
        End Set
    End Property

    Public Property Current機械運転補正明細 As H2Classes.Model.Row_KeisanSettei_Meisai
        Get
            Return Me._Current機械運転補正明細
        End Get
        Set(value As H2Classes.Model.Row_KeisanSettei_Meisai)
            _Current機械運転補正明細 = value
            Me.OnPropertyChanged("Current機械運転補正明細_説明")
            Me.OnPropertyChanged("Current機械運転補正明細_名称")
        End Set
    End Property
    Public ReadOnly Property Current機械運転補正明細_説明 As String
        Get
            ' Same pattern as the other correction descriptions: a Nothing selection is passed
            ' through to Get計算設定説明 unchanged.
            Return Get計算設定説明(Me._Current機械運転補正明細)
        End Get
    End Property
    Public ReadOnly Property Current機械運転補正明細_名称 As String
        Get
            If Me._Current機械運転補正明細 Is Nothing Then
                Return ""
            Else
                Return Me._Current機械運転補正明細.名称
            End If
        End Get
    End Property


    Public ReadOnly Property その他補正Collection As SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)
        Get
            ' "その他" is not matched on 分類. It selects a fixed list of 名称_ID values instead.
            Return Me.Get分類別補正Collection("その他")
        End Get
    End Property

    Public Property Currentその他補正明細 As H2Classes.Model.Row_KeisanSettei_Meisai
        Get
            Return Me._Currentその他補正明細
        End Get
        Set(value As H2Classes.Model.Row_KeisanSettei_Meisai)
            _Currentその他補正明細 = value
            Me.OnPropertyChanged("Currentその他補正明細_説明")
            Me.OnPropertyChanged("Currentその他補正明細_名称")
        End Set
    End Property
    Public ReadOnly Property Currentその他補正明細_説明 As String
        Get
            ' The other-corrections selection uses the same description lookup as the remaining
            ' lists.
            Return Get計算設定説明(Me._Currentその他補正明細)
        End Get
    End Property
    Public ReadOnly Property Currentその他補正明細_名称 As String
        Get
            If Me._Currentその他補正明細 Is Nothing Then
                Return ""
            Else
                Return Me._Currentその他補正明細.名称
            End If
        End Get
    End Property

    ''' <summary>
    ''' Handler for a row's PropertyChanged event. Only a change to 設定値 is copied into 県別仕様区分, and a
    ''' sender that is not a settings row is ignored.
    ''' </summary>
    Private Sub 県別仕様区分Changed(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        If e.PropertyName = "設定値" Then
            Dim meisai As H2Classes.Model.Row_KeisanSettei_Meisai = TryCast(sender, H2Classes.Model.Row_KeisanSettei_Meisai)
            If meisai IsNot Nothing Then
                Me.県別仕様区分 = meisai.設定値
            End If
        End If
    End Sub
    Public Property 県別仕様区分 As String
        Get
            ' Normalises Nothing to an empty string on read, so callers can compare the value
            ' without a null check.
            If Me._県別仕様区分 Is Nothing Then
                Me._県別仕様区分 = ""
            End If
            Return Me._県別仕様区分
        End Get
        Set(value As String)
            ' No change notice is raised here, so bindings to this property are not refreshed by
            ' this setter.
            Me._県別仕様区分 = value
        End Set
    End Property

    ''' <summary>
    ''' Three cases. A blank key returns the shared collection itself. "その他" matches rows by a fixed
    ''' 名称_ID list. Any other key matches rows on 分類 exactly. Each filtered result is a new
    ''' collection in the source collection's order.
    ''' </summary>
    Protected Function Get分類別補正Collection(strKubun As String) As SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)
        If Me._KeisanSettei_MeisaiCollection Is Nothing Then
            Return Nothing
        End If
        If String.IsNullOrWhiteSpace(strKubun) Then
            Return Me._KeisanSettei_MeisaiCollection
        Else
            If strKubun = "その他" Then
                Dim rows As IEnumerable(Of H2Classes.Model.Row_KeisanSettei_Meisai)
                Dim idList As String() = {"県別仕様区分", "単価表_歩掛指定", "施工Ｐ区分", "供用日数割増率", "タイヤ損耗費引継"}
                ' When Global_Variable is Nothing, the full five-ID list is kept.
                If Me.Global_Variable IsNot Nothing Then
                    If Me.Global_Variable.Program_Mode = 2 Then
                        '内業モードの時は 「タイヤ損耗費引継」を削除する
                        idList = {"県別仕様区分", "単価表_歩掛指定", "施工Ｐ区分", "供用日数割増率"}
                    End If
                End If
                ' The rows come out in the collection's order, not in idList's order. An ID that
                ' has no row is simply absent from the result.
                rows = Me._KeisanSettei_MeisaiCollection.Where(Function(row) idList.Contains(row.名称_ID))
                Return New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)(rows)
            Else
                Dim rows As IEnumerable(Of H2Classes.Model.Row_KeisanSettei_Meisai) = Me._KeisanSettei_MeisaiCollection.Where(Function(row) row.分類 = strKubun)
                Return New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)(rows)
            End If
        End If
    End Function

    Public ReadOnly Property 労務補正Collection As SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)
        Get
            If Me._KeisanSettei_MeisaiCollection Is Nothing Then
                Return Nothing
            End If

            ' Labour corrections are selected by 設定区分 "労務補正", not by 分類 as the unit-price lists
            ' are.
            Dim rows As IEnumerable(Of H2Classes.Model.Row_KeisanSettei_Meisai) = Me._KeisanSettei_MeisaiCollection.Where(Function(row) row.設定区分 = "労務補正")
            Return New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)(rows.ToList)
        End Get
    End Property

    Public Property Current労務補正明細 As H2Classes.Model.Row_KeisanSettei_Meisai
        Get
            Return Me._Current労務補正明細
        End Get
        Set(value As H2Classes.Model.Row_KeisanSettei_Meisai)
            ' Raises the notices for the derived name and description, as the other Current…
            ' setters do.
            _Current労務補正明細 = value
            Me.OnPropertyChanged("Current労務補正明細_説明")
            Me.OnPropertyChanged("Current労務補正明細_名称")
        End Set
    End Property
    Public ReadOnly Property Current労務補正明細_説明 As String
        Get
            ' A Nothing selection is passed to Get計算設定説明 unchanged.
            Return Get計算設定説明(Me._Current労務補正明細)
        End Get
    End Property
    Public ReadOnly Property Current労務補正明細_名称 As String
        Get
            ' An empty selection shows an empty name.
            If Me._Current労務補正明細 Is Nothing Then
                Return ""
            Else
                Return Me._Current労務補正明細.名称
            End If
        End Get
    End Property
#End Region


#Region "積み上げ条件設定"

    ''' <summary>
    ''' A plain store with no change notice. Update積み上げ設定 and Getパラメータセンタ設定UpdateValue skip their
    ''' work for this model while it is Nothing.
    ''' </summary>
    Public Property ViewModel_積み上げ設定 As H2Classes.ViewModel.ViewModel_施工パッケージ設定
        Get
            Return Me._ViewModel_積み上げ設定
        End Get
        Set(value As H2Classes.ViewModel.ViewModel_施工パッケージ設定)
            Me._ViewModel_積み上げ設定 = value

        End Set
    End Property
    ''' <summary>
    ''' A plain string store. It is not read by the update methods below.
    ''' </summary>
    Public Property 積み上げ設定 As String
        Get
            Return _積み上げ設定
        End Get
        Set(value As String)
            _積み上げ設定 = value

        End Set
    End Property

    Protected Sub Update積み上げ設定()


        ' Without a sub view model there is nothing to serialise, so the stored row is left as it
        ' is.
        If Me.ViewModel_積み上げ設定 Is Nothing Then
            Return

        End If

        If Me._KeisanSetteiMeisai積み上げ Is Nothing Then
            ' Falls back to finding the row by 名称_ID when no row is cached. If no row matches
            ' either, the value is discarded.
            Dim meisai As H2Classes.Model.Row_KeisanSettei_Meisai = Me._KeisanSettei_MeisaiCollection.Where(Function(row) row.名称_ID = "積み上げ条件自動設定").FirstOrDefault
            If meisai IsNot Nothing Then
                meisai.設定値 = Me.ViewModel_積み上げ設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True)
            End If


        Else


            ' The same arguments (False, True) are passed here as in every other serialisation
            ' call in this file.
            Me._KeisanSetteiMeisai積み上げ.設定値 = Me.ViewModel_積み上げ設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True)
        End If

    End Sub


    ''' <summary>
    ''' Starts from an empty string and folds in each sub view model's serialised value under its
    ''' own key, through Setパラメータセンタ設定Sub設定, in the fixed order below. Models that are Nothing are
    ''' skipped. For example, if only ViewModel_施工P設定 and ViewModel_システム exist, two folds run:
    ''' "施工パッケージ設定" first, then "システム".
    ''' </summary>
    Protected Function Getパラメータセンタ設定UpdateValue() As String
        Dim Ret As String = ""
        If Me.ViewModel_施工P設定 IsNot Nothing Then
            Ret = Me.Setパラメータセンタ設定Sub設定(Ret, "施工パッケージ設定", Me.ViewModel_施工P設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
        End If


        If Me.ViewModel_積み上げ設定 IsNot Nothing Then
            Ret = Me.Setパラメータセンタ設定Sub設定(Ret, "積み上げ条件自動設定", Me.ViewModel_積み上げ設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
        End If

        If Me.ViewModel_自動計上設定 IsNot Nothing Then
            Ret = Me.Setパラメータセンタ設定Sub設定(Ret, "自動計上設定", Me.ViewModel_自動計上設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
        End If

        If Me.ViewModel_設計書明細自動判定設定 IsNot Nothing Then
            Ret = Me.Setパラメータセンタ設定Sub設定(Ret, "設計書明細自動判定設定", Me.ViewModel_設計書明細自動判定設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
        End If

        If Me.ViewModel_設計書比較設定 IsNot Nothing Then
            Ret = Me.Setパラメータセンタ設定Sub設定(Ret, "設計書比較設定", Me.ViewModel_設計書比較設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
        End If

        If Me.ViewModel_直工機能設定 IsNot Nothing Then
            Ret = Me.Setパラメータセンタ設定Sub設定(Ret, "直工機能設定", Me.ViewModel_直工機能設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
        End If


        ' The base-price search model is stored under the key "検索機能設定", not under its own property
        ' name.
        If Me.ViewModel_基礎単価検索機能設定 IsNot Nothing Then
            Ret = Me.Setパラメータセンタ設定Sub設定(Ret, "検索機能設定", Me.ViewModel_基礎単価検索機能設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
        End If

        If Me.ViewModel_単価表機能設定 IsNot Nothing Then
            Ret = Me.Setパラメータセンタ設定Sub設定(Ret, "単価表機能設定", Me.ViewModel_単価表機能設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
        End If

        If Me.ViewModel_基礎単価機能設定 IsNot Nothing Then
            Ret = Me.Setパラメータセンタ設定Sub設定(Ret, "基礎単価機能設定", Me.ViewModel_基礎単価機能設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
        End If

        If Me.ViewModel_経費機能設定 IsNot Nothing Then
            Ret = Me.Setパラメータセンタ設定Sub設定(Ret, "経費機能設定", Me.ViewModel_経費機能設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
        End If

        If Me.ViewModel_印刷等出力機能設定 IsNot Nothing Then
            Ret = Me.Setパラメータセンタ設定Sub設定(Ret, "印刷等出力機能設定", Me.ViewModel_印刷等出力機能設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
        End If

        If Me.ViewModel_基本入力設定 IsNot Nothing Then
            Ret = Me.Setパラメータセンタ設定Sub設定(Ret, "基本入力設定", Me.ViewModel_基本入力設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
        End If
        If Me.ViewModel_自動読込設定 IsNot Nothing Then
            Ret = Me.Setパラメータセンタ設定Sub設定(Ret, "自動読込設定", Me.ViewModel_自動読込設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
        End If
        If Me.ViewModel_テーブルパラメータ IsNot Nothing Then
            Ret = Me.Setパラメータセンタ設定Sub設定(Ret, "テーブルパラメータ", Me.ViewModel_テーブルパラメータ.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
        End If
        If Me.ViewModel_システム IsNot Nothing Then
            Ret = Me.Setパラメータセンタ設定Sub設定(Ret, "システム", Me.ViewModel_システム.Get施工パッケージ設定値Only設定項目SaveValue(False, True))
        End If

        ' Returns an empty string when every sub view model is Nothing.
        Return Ret
    End Function

    ''' <summary>
    ''' Builds the combined string first, then locates the storage row. The new value is computed
    ''' even when no row exists and nothing is written.
    ''' </summary>
    Protected Sub Updateパラメータセンタ設定()

        Dim sNewValue As String = ""
        sNewValue = Me.Getパラメータセンタ設定UpdateValue

        Dim meisai As H2Classes.Model.Row_KeisanSettei_Meisai = Me._KeisanSettei_MeisaiCollection.Where(Function(row) row.名称_ID = "パラメータセンタ設定").FirstOrDefault
        If meisai Is Nothing Then Return
        ' The row is overwritten only when Checkパラメータセンタ設定比較 returns True for the original and new
        ' strings. Otherwise 設定値 keeps its current value.
        If Checkパラメータセンタ設定比較(Me._Originalパラメータセンタ設定, sNewValue) Then
            meisai.設定値 = sNewValue
        End If

    End Sub
#End Region

End Class

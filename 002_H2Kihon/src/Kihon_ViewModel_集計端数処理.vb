' Exposes, for one rounding settings screen, the summary-rounding rows, description, title and
' choice lists held by the Kihon_ViewModel_KeisanSettei passed to the constructor. The base class
' reads the general summary collection and description. The ユーザー and 部材 subclasses redirect these
' members to the user and material collections and descriptions, give fixed titles, and rename one
' item name before a choice-list lookup. Without a parent view model, the data members fall back
' to an empty collection, empty string or empty list instead of failing.
Imports SkClasses.WPF.Collections

Public Class Kihon_ViewModel_集計端数処理

    ''' <summary>
    ''' Parent view model that supplies all data; it is Nothing when the parameterless constructor
    ''' is used.
    ''' </summary>
    Protected _vm_Kihon_KeisanSettei As Kihon_ViewModel_KeisanSettei

    Public Sub New()

    End Sub

    Public Sub New(vmKihon_KeisanSettei As Kihon_ViewModel_KeisanSettei)
        Me.New()
        _vm_Kihon_KeisanSettei = vmKihon_KeisanSettei
    End Sub

    Public ReadOnly Property ViewModel_KeisanSettei As Kihon_ViewModel_KeisanSettei
        Get
            Return _vm_Kihon_KeisanSettei
        End Get
    End Property

    ''' <summary>
    ''' With no parent, a new empty collection is made on each read, so rows added to it are not
    ''' kept.
    ''' </summary>
    Public Overridable ReadOnly Property 集計端数処理設定Collection As SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
        Get
            If _vm_Kihon_KeisanSettei Is Nothing Then
                Return New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
            End If
            Return _vm_Kihon_KeisanSettei.集計端数処理設定Collection
        End Get
    End Property

    Public Overridable ReadOnly Property 集計端数処理_説明 As String
        Get
            If _vm_Kihon_KeisanSettei Is Nothing Then
                Return ""
            End If
            Return _vm_Kihon_KeisanSettei.集計端数処理_説明
        End Get
    End Property
    ''' <summary>
    ''' The base title comes from the parent; both subclasses override it with fixed text that needs
    ''' no parent.
    ''' </summary>
    Public Overridable ReadOnly Property 集計端数処理Title As String
        Get
            If _vm_Kihon_KeisanSettei Is Nothing Then
                Return ""
            End If
            Return _vm_Kihon_KeisanSettei.集計端数処理Title
        End Get
    End Property

    ''' <summary>
    ''' Looks up the choices for the named item in the parent, or returns an empty list when there
    ''' is none.
    ''' </summary>
    Friend Overridable Function Get_選択リスト(KomokuName As String) As List(Of combo)
        If _vm_Kihon_KeisanSettei Is Nothing Then
            Return New List(Of combo)
        End If
        Return _vm_Kihon_KeisanSettei.Get_選択リスト(KomokuName)
    End Function

End Class

Public Class Kihon_ViewModel_ユーザー集計端数処理
    Inherits Kihon_ViewModel_集計端数処理

    Public Sub New()
    End Sub

    Public Sub New(vmKihon_KeisanSettei As Kihon_ViewModel_KeisanSettei)
        MyBase.New(vmKihon_KeisanSettei)
    End Sub

    ''' <summary>
    ''' Reads the parent's user summary collection instead of the general one.
    ''' </summary>
    Public Overrides ReadOnly Property 集計端数処理設定Collection As SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
        Get
            If _vm_Kihon_KeisanSettei Is Nothing Then
                Return New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
            End If
            Return _vm_Kihon_KeisanSettei.ユーザー集計端数処理設定Collection

        End Get
    End Property

    Public Overrides ReadOnly Property 集計端数処理Title As String
        Get
            Return "ユーザー集計端数処理"
        End Get
    End Property

    Friend Overrides Function Get_選択リスト(KomokuName As String) As List(Of combo)
        If _vm_Kihon_KeisanSettei Is Nothing Then
            Return New List(Of combo)
        End If
        ' The item 明細ﾕｰｻﾞｰ集計区分 is looked up under ﾕｰｻﾞｰ集計区分 here; all other names pass through
        ' unchanged.
        If KomokuName = "明細ﾕｰｻﾞｰ集計区分" Then
            KomokuName = "ﾕｰｻﾞｰ集計区分"
        End If

        Return _vm_Kihon_KeisanSettei.Get_選択リスト(KomokuName)
    End Function

    Public Overrides ReadOnly Property 集計端数処理_説明 As String
        Get
            If _vm_Kihon_KeisanSettei Is Nothing Then
                Return ""
            End If
            ' Uses the parent's user summary description in place of the general one.
            Return _vm_Kihon_KeisanSettei.ユーザー集計端数処理_説明
        End Get
    End Property
End Class

Public Class Kihon_ViewModel_部材集計端数処理
    Inherits Kihon_ViewModel_集計端数処理

    Public Sub New()
    End Sub

    Public Sub New(vmKihon_KeisanSettei As Kihon_ViewModel_KeisanSettei)
        MyBase.New(vmKihon_KeisanSettei)
    End Sub

    Public Overrides ReadOnly Property 集計端数処理設定Collection As SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
        Get
            If _vm_Kihon_KeisanSettei Is Nothing Then
                Return New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
            End If
            ' Reads the parent's material summary collection instead of the general one.
            Return _vm_Kihon_KeisanSettei.部材集計端数処理設定Collection

        End Get
    End Property

    Public Overrides ReadOnly Property 集計端数処理Title As String
        Get
            Return "部材集計端数処理"
        End Get
    End Property

    Friend Overrides Function Get_選択リスト(KomokuName As String) As List(Of combo)
        If _vm_Kihon_KeisanSettei Is Nothing Then
            Return New List(Of combo)
        End If
        ' For material summaries the same item is looked up under 集計区分 instead.
        If KomokuName = "明細ﾕｰｻﾞｰ集計区分" Then
            KomokuName = "集計区分"
        End If

        Return _vm_Kihon_KeisanSettei.Get_選択リスト(KomokuName)
    End Function
    Public Overrides ReadOnly Property 集計端数処理_説明 As String
        Get
            If _vm_Kihon_KeisanSettei Is Nothing Then
                Return ""
            End If
            ' Uses the parent's material summary description in place of the general one.
            Return _vm_Kihon_KeisanSettei.部材集計端数処理_説明
        End Get
    End Property

End Class

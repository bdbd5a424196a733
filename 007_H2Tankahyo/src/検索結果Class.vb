' Defines a two-level result record: a 検索結果Class row holds text fields, a チェック flag and a 明細 list
' of 検索結果Class_明細 items, each holding six strings. Rows implement INotifyPropertyChanged, and the
' event is raised through OnPropertyChanged with the given property name.
Imports System.ComponentModel

Public Class 検索結果Class
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Leaves every property at its default: strings and 明細 are Nothing, and チェック is False.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Index and エンジン arrive as Integer but are stored in String properties, so 3 becomes "3". 明細
    ''' keeps the caller's list reference rather than a copy.
    ''' </summary>
    Public Sub New(Index As Integer, Version As String, エンジン As Integer, 更新 As String, 更新日 As String, 一覧定義名 As String, 発注者階層 As String, 明細 As List(Of 検索結果Class_明細), チェック As Boolean)
        Me._Index = Index
        Me._Version = Version
        Me._エンジン = エンジン
        Me._更新 = 更新
        Me._更新日 = 更新日
        Me._一覧定義名 = 一覧定義名
        Me._発注者階層 = 発注者階層
        Me._明細 = 明細
        Me._チェック = チェック
    End Sub

    Public Property Index As String
    Public Property Version As String

    Public Property エンジン As String
    Public Property 更新 As String
    Public Property 更新日 As String
    Public Property 一覧定義名 As String
    Public Property 発注者階層 As String

    Public Property 明細 As List(Of 検索結果Class_明細)
    Public Property チェック As Boolean

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
Public Class 検索結果Class_明細

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Stores all six strings unchanged; the parameterless constructor leaves each one Nothing.
    ''' </summary>
    Public Sub New(orgコード As String, 発注者コード As String, 名称 As String, 規格 As String, 単位 As String, 検索対象文字列 As String)
        Me._orgコード = orgコード
        Me._発注者コード = 発注者コード
        Me._名称 = 名称
        Me._規格 = 規格
        Me._単位 = 単位
        Me._検索対象文字列 = 検索対象文字列
    End Sub

    Public Property orgコード As String
    Public Property 発注者コード As String
    Public Property 名称 As String
    Public Property 規格 As String
    Public Property 単位 As String
    Public Property 検索対象文字列 As String

End Class

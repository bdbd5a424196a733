''' <summary>
''' Holds one revision-history record as seven string properties, each a plain get and set over its
''' own private field. Nothing is validated and no change notification is raised, so any value,
''' Nothing or an empty string included, is stored and returned unchanged. The internal and external
''' revision text sit in separate properties, alongside the year, category, person, document name
''' and page fields.
''' </summary>
Public Class rec改訂履歴施工Ｐ

    Private _改訂年度 As String
    Private _改訂区分 As String
    Private _改訂内容_社内 As String
    Private _改訂内容_社外 As String
    Private _担当者 As String
    Private _資料名 As String
    Private _資料頁 As String

    Public Property 改訂年度 As String
        Get
            Return _改訂年度
        End Get
        Set(value As String)
            _改訂年度 = value
        End Set
    End Property

    Public Property 改訂区分 As String
        Get
            Return _改訂区分
        End Get
        Set(value As String)
            _改訂区分 = value
        End Set
    End Property

    Public Property 改訂内容_社内 As String
        Get
            Return _改訂内容_社内
        End Get
        Set(value As String)
            _改訂内容_社内 = value
        End Set
    End Property

    Public Property 改訂内容_社外 As String
        Get
            Return _改訂内容_社外
        End Get
        Set(value As String)
            _改訂内容_社外 = value
        End Set
    End Property

    Public Property 担当者 As String
        Get
            Return _担当者
        End Get
        Set(value As String)
            _担当者 = value
        End Set
    End Property

    Public Property 資料名 As String
        Get
            Return _資料名
        End Get
        Set(value As String)
            _資料名 = value
        End Set
    End Property

    Public Property 資料頁 As String
        Get
            Return _資料頁
        End Get
        Set(value As String)
            _資料頁 = value
        End Set
    End Property

End Class

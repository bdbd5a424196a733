' Dialog that asks the user to pick one of two buttons and records the pick in PDFConvVersion:
' Button_V1 stores False, Button_V2 stores True, and both then close the window. The caller reads
' PDFConvVersion once the window has closed. A Boolean field starts as False, so closing the
' window any other way gives the same result as Button_V1.
Option Explicit On
Option Strict On

Imports System.Windows

''' <summary>
''' Kihon_View_YomikomoPDFConvVersionSelect.xaml の相互作用ロジック
''' </summary>
Public Class Kihon_View_YomikomoPDFConvVersionSelect
    Inherits Window
    Implements IDisposable

    Public Sub New()
        ' この呼び出しは、WPF Designer に必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub


    Private Sub Button_V1_Click(sender As Object, e As RoutedEventArgs) Handles Button_V1.Click
        ' The value is set before Close, so it is already in place when the caller reads it.
        PDFConvVersion = False
        Close()

    End Sub

    Private Sub Button_V2_Click(sender As Object, e As RoutedEventArgs) Handles Button_V2.Click
        PDFConvVersion = True
        Close()

    End Sub

#Region "プロパティー"

    Public Property PDFConvVersion As Boolean
        Get
            Return _PDFConvVersion
        End Get
        Set(value As Boolean)
            _PDFConvVersion = value
        End Set
    End Property

    ''' <summary>
    ''' プロパティーのソース
    ''' </summary>
    Private _PDFConvVersion As Boolean
#End Region

#Region "デストラクター"

    ''' <summary>
    ''' 重複する呼び出しを検出するには
    ''' </summary>
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能パターンを正しく実装できるように追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

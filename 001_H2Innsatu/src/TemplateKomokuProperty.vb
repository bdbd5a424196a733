''' <summary>
''' Holds one template item's layout and output settings and derives a detail start row from its
''' coordinate text. The full constructor copies every setting in one call. 明細開始座標Y reads 座標, and
''' for 表末 sections it also uses セクション and 明細当行数. So those three properties must be set before the
''' row is read.
''' </summary>
Public Class TemplateKomokuProperty
    ''' <summary>
    ''' Leaves strings as Nothing and numbers as zero, so 明細開始座標Y returns -1 until 座標 is assigned.
    ''' </summary>
    Sub New()

    End Sub
    ''' <summary>
    ''' Copies each argument to its same-named property. Visual Basic conversion applies where types
    ''' differ: 項目ID and エクセルシート番号 become strings, 方向 and 出力方法 become integers, and 出力指定 becomes
    ''' Boolean. 型 is not set here.
    ''' </summary>
    Public Sub New(テンプレートID As String, 項目ID As Integer, 座標 As String, テーブルID As Integer, レコードID As Integer, フィールドID As Integer, 枠 As Integer, 項目名 As String, 項目値 As String, コントロール As String, エクセルシート番号 As Integer, 積算番号 As Integer, セクション As String, ページ As Integer, 出力条件 As String, 項目計算式 As String, フィールド名 As String, 出力指定 As String, 経費項目名 As String, 置換情報 As String, 方向 As String, 開始 As Integer, 終了 As Integer, 明細当行数 As Integer, 次ページへのステップ As Integer, 出力方法 As String, エクセル計算式 As String)
        Me.テンプレートID = テンプレートID
        Me.項目ID = 項目ID
        Me.座標 = 座標
        Me.テーブルID = テーブルID
        Me.レコードID = レコードID
        Me.フィールドID = フィールドID
        Me.枠 = 枠
        Me.項目名 = 項目名
        Me.項目値 = 項目値
        Me.コントロール = コントロール
        Me.エクセルシート番号 = エクセルシート番号
        Me.積算番号 = 積算番号
        Me.セクション = セクション
        Me.ページ = ページ
        Me.出力条件 = 出力条件
        Me.項目計算式 = 項目計算式
        Me.フィールド名 = フィールド名
        Me.出力指定 = 出力指定
        Me.経費項目名 = 経費項目名
        Me.置換情報 = 置換情報
        Me.方向 = 方向
        Me.開始 = 開始
        Me.終了 = 終了
        Me.明細当行数 = 明細当行数
        Me.次ページへのステップ = 次ページへのステップ
        Me.出力方法 = 出力方法
        Me.エクセル計算式 = エクセル計算式
    End Sub
    Property テンプレートID As String
    Public Property 項目ID As String
    Public Property 座標 As String
    Public Property テーブルID As Integer
    Public Property レコードID As Integer
    Public Property フィールドID As Integer
    Public Property 枠 As Integer
    Public Property 項目名 As String
    Public Property 項目値 As String
    Public Property コントロール As String
    Public Property 型 As String
    Public Property エクセルシート番号 As String
    Public Property 積算番号 As Integer
    Public Property セクション As String
    Public Property ページ As Integer
    Public Property 出力条件 As String
    Public Property 項目計算式 As String
    Public Property フィールド名 As String
    Public Property 出力指定 As Boolean
    Public Property 経費項目名 As String
    Public Property 置換情報 As String
    Public Property 方向 As Integer
    Public Property 開始 As Integer
    Public Property 終了 As Integer
    Public Property 明細当行数 As Integer
    Public Property 次ページへのステップ As Integer
    Public Property 出力方法 As Integer
    Public Property エクセル計算式 As String
    Public ReadOnly Property 明細開始座標Y As Integer
        Get
            Dim 値 As Integer
            Dim target As String
            Try
                ' Every exception raised inside this Try, including these format errors, is caught
                ' below and becomes -1.
                If String.IsNullOrWhiteSpace(座標) Then Throw New ArgumentNullException("座標データがありません。")
                ' Only the first comma-separated coordinate is used, so "3:12,5:20" gives target
                ' "3:12".
                If 座標.Contains(",") Then
                    target = Split(座標, ",")(0)
                Else
                    target = 座標
                End If
                If target.Contains(":") Then
                    ' The text after the first colon must parse as an integer, so "3:12" yields
                    ' 12.
                    If Integer.TryParse(Split(target, ":")(1), 値) Then
                        '何もしない
                    Else
                        Throw New ArgumentNullException("座標データの書式が不正です。座標=" & 座標)
                    End If
                Else
                    Throw New ArgumentNullException("座標データの書式が不正です。座標=" & 座標)
                End If
                ' For 表末 sections, the third character of セクション is read as a count, and the row
                ' moves up by that many detail blocks. For example, "表末2" with 明細当行数 3 gives 12 -
                ' 6 = 6. When 明細当行数 is 0 or less, the row moves up by one row per count.
                If セクション IsNot Nothing AndAlso セクション.Contains("表末") Then
                    If 明細当行数 <= 0 Then
                        値 -= CInt(セクション.Substring(2, 1))
                    Else
                        値 -= 明細当行数 * CInt(セクション.Substring(2, 1))
                    End If
                End If
            Catch ex As Exception
                ' Callers receive -1 for a blank or malformed 座標, or for a セクション whose third
                ' character is missing or not a digit.
                Return -1
            End Try
            Return 値
        End Get
    End Property
End Class

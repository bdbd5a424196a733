Namespace H2Classes.ViewModel.パラメータセンタ

    ''' <summary>
    ''' The settings group 直工機能設定 (direct-work functions). Its item 明細種類リスト lists the detail kinds as
    ''' entries "code[:]name" separated by "[明細種類]"; printing keeps that list in its constants under
    ''' "明細種類リスト".
    ''' </summary>
    Public Class ViewModel_直工機能設定
        Inherits ViewModel_施工パッケージ設定

        Public Const 区切_明細種類 As String = "[明細種類]"
        Public Const 区切_コード As String = "[:]"

        Public Sub New()
            MyBase.New("直工機能設定")
        End Sub

        ''' <summary>
        ''' The detail kinds of str明細種類 (codes separated by "[明細種類]") as "code[:]name" entries from the list in
        ''' dic定数("明細種類リスト"), separated by "[明細種類]"; a code the list does not hold stays as it is.
        ''' </summary>
        Public Function get明細種類(ByVal str明細種類 As String, ByVal dic定数 As Dictionary(Of String, Object)) As String
            Dim names As New Dictionary(Of String, String)
            Dim list As String = ""
            If dic定数 IsNot Nothing AndAlso dic定数.ContainsKey("明細種類リスト") AndAlso dic定数("明細種類リスト") IsNot Nothing Then list = dic定数("明細種類リスト").ToString()
            For Each e In Split(list, 区切_明細種類)
                Dim a = Split(e, 区切_コード)
                If a.Length > 1 AndAlso Not names.ContainsKey(a(0).Trim) Then names(a(0).Trim) = e
            Next
            If String.IsNullOrEmpty(str明細種類) Then Return ""
            Return String.Join(区切_明細種類, Split(str明細種類, 区切_明細種類).Select(Function(c) If(names.ContainsKey(c.Trim), names(c.Trim), c)))
        End Function

    End Class

End Namespace

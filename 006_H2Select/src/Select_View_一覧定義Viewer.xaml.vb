''' <summary>
''' Lists the distinct 一覧定義名 values found in the 基礎単価 details and, on selection, shows the matching
''' definition contents. On load, getItemsSource_Meisai_テキスト対応版 runs first, and its details are then
''' read back from the application property T116_基礎単価_明細. Each item's M900 parameter 一覧定義名 is split
''' on commas, and tokens are added untrimmed, in first-seen order, with exact-match duplicates
''' dropped, so "A,B" and "B,C" give A, B, C. Selecting a non-empty cell queries 一覧取得 with マスター区分
''' "D" and that name. The public controller field is never assigned here and must be set by whoever
''' opens the window.
''' </summary>
Public Class Select_View_一覧定義Viewer
    Inherits Windows.Window


    Public _Select_ViewModel_Kensaku_Controller As Select_ViewModel_Kensaku_Controller
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)

        ' The 基礎単価 details are kept by a search (getItemsSource_Meisai_テキスト対応版); the viewer builds them as a search does.
        Dim ViewModel_Data_基礎単価1 As New Select_ViewModel_Data_基礎単価
        ViewModel_Data_基礎単価1.getItemsSource_Meisai_テキスト対応版()
        Dim M900_meisai As List(Of H2Classes.Model.検索対象) = TryCast(Windows.Application.Current.Properties("T116_基礎単価_明細"), List(Of H2Classes.Model.検索対象))

        Dim 一覧定義名_list As New List(Of String)
        Dim sk1 As New SkClasses.Common.SkStringMath.SkStringData
        For Each meisai_1 In M900_meisai
            Dim prm1 As String = sk1.PrmGet(meisai_1.M900, "一覧定義名")
            If Not String.IsNullOrWhiteSpace(prm1) Then
                Dim tokens As String() = prm1.Split(",")
                For Each token In tokens
                    If 一覧定義名_list.Contains(token) = False Then
                        一覧定義名_list.Add(token)
                    End If
                Next
            End If
        Next

        GcSpreadGrid_一覧定義名.ItemsSource = 一覧定義名_list

    End Sub

    Private Sub GcSpreadGrid_一覧定義名_SelectionChanged(sender As Object, e As EventArgs)
        If GcSpreadGrid_一覧定義名.ActiveCell Is Nothing Then Exit Sub
        If GcSpreadGrid_一覧定義名.ActiveCell.Value Is Nothing Then Exit Sub
        Dim kensaku_conditions As New H2Classes.Model.Row_Select_検索キーワード
        kensaku_conditions.マスター区分 = "D"
        kensaku_conditions.一覧定義名 = CStr(GcSpreadGrid_一覧定義名.ActiveCell.Value)
        Dim result = _Select_ViewModel_Kensaku_Controller.一覧取得(kensaku_conditions)

        Me.GcSpreadGrid_設定内容.ItemsSource = result
    End Sub
End Class

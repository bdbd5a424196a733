' Compares current and previous search results and flags the groups whose detail codes are
' identical in both. It also supplies a value converter that turns a True/False value into a row
' background brush. The comparison only ever sets チェック to True and never resets it, so flags set
' before a call remain.
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media
Public Class ViewModel_Hosyu_kisoItiran_check

    ''' <summary>
    ''' Groups pair up on equal 一覧定義名 and 発注者階層. Their 明細 are sorted by orgコード and compared position
    ''' by position, so order does not matter but duplicates do: {B,A} matches {A,B}, while {A,A}
    ''' does not match {A}. Returns True even when a list is missing, after showing a message; False
    ''' only when an exception is caught.
    ''' </summary>
    Public Function 検索結果比較チェック(ByRef lst今回検索結果Class As List(Of 検索結果Class), ByRef lst前回検索結果Class As List(Of 検索結果Class)) As Boolean
        Try
            If lst前回検索結果Class Is Nothing Then
                MessageBox.Show("前回検索結果が読み込まれていません。")
                Return True
            End If
            If lst今回検索結果Class Is Nothing Then
                MessageBox.Show("今回検索結果が読み込まれていません。")
                Return True
            End If

            For Each i今回検索 As 検索結果Class In lst今回検索結果Class
                For Each i前回検索 As 検索結果Class In lst前回検索結果Class
                    If i今回検索.一覧定義名 = i前回検索.一覧定義名 AndAlso i今回検索.発注者階層 = i前回検索.発注者階層 Then
                        Dim sorted今回 = i今回検索.明細.OrderBy(Function(A) A.orgコード)
                        Dim sorted前回 = i前回検索.明細.OrderBy(Function(A) A.orgコード)
                        Dim ok As Boolean = True
                        If sorted今回.Count = sorted前回.Count Then
                            For i = 0 To sorted今回.Count - 1
                                ' The first differing code ends the loop, and the pair stays
                                ' unflagged.
                                If sorted今回(i).orgコード <> sorted前回(i).orgコード Then
                                    ok = False
                                    Exit For
                                End If
                            Next
                        Else
                            ok = False
                        End If
                        If ok = True Then
                            i今回検索.チェック = True
                            i前回検索.チェック = True
                        End If
                    End If
                Next
            Next

            Return True
        Catch ex As Exception
            Return False

        End Try
    End Function

End Class

Public Class 検索結果行Brush
    Implements IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        Dim aaa As Object
        ' Any value whose text is True gives light grey; every other value, including False, gives
        ' light green.
        If value.ToString = "True" Then
            aaa = New SolidColorBrush(Colors.LightGray)
        Else
            aaa = New SolidColorBrush(Colors.LightGreen)
        End If
        Return aaa
    End Function

    ''' <summary>
    ''' No conversion back is done; Nothing is returned.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class

Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' Opens a page of the maker's user site (マイページ, e.g. the manuals) in the browser. The address is the
    ''' environment setting MyPageアドレス (Row_環境設定), a format with {0} = page number and {1} = sub page.
    ''' </summary>
    Public Class ViewModel_MyPage

        ''' <summary>The address format; read from the environment settings when not set.</summary>
        Public Property MyPageアドレス As String

        ''' <summary>Opens page intPage (sub page strSub); False when no address is set or the browser cannot be started.</summary>
        Public Function ShowMypage(ByVal intPage As Integer, ByVal strSub As String) As Boolean
            If String.IsNullOrWhiteSpace(MyPageアドレス) Then
                Dim env As New ViewModel_環境設定
                env.Fill_And_SetInstance()
                MyPageアドレス = env._環境設定.MyPageアドレス
            End If
            If String.IsNullOrWhiteSpace(MyPageアドレス) Then Return False
            Try
                Process.Start(String.Format(MyPageアドレス, intPage, strSub))
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

    End Class

End Namespace

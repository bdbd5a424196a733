Namespace Global.Ct

    ''' <summary>
    ''' Stand-in for the package-data component Ct.E25AB of the larger program, which no file of this
    ''' repository holds (its one caller is H2_ViewModelClass.KisoCode KisoKensaku_get). It has no package data to
    ''' read, so it finds nothing: it returns False with the reason in strErrMes, and the caller goes on
    ''' as it does for any code the component can't supply.
    ''' </summary>
    Public Class E25AB

        Public Shared Function E250PacGetData(ByVal myPartKey1 As Integer, ByVal myPartKey2 As Integer, ByVal myPartKey3 As Integer,
                                              ByVal strSubCode1 As String, ByVal strSubCode2 As String, ByVal strSubCode3 As String,
                                              ByVal strGroupCode As String, ByVal B900 As String, ByVal dateNendo As Date,
                                              ByVal iTypeCnt As Integer, ByRef BmeisaiInf As Dictionary(Of String, Object),
                                              ByRef bmeisaiCnt As Integer, ByRef ChkKey As Integer, ByRef strErrMes As String,
                                              ByVal strパラ検索モード As String) As Boolean
            BmeisaiInf.Clear()
            bmeisaiCnt = 0
            strErrMes = "施工パッケージデータ(" & strGroupCode & ")を取得できません。"
            Return False
        End Function

    End Class

End Namespace

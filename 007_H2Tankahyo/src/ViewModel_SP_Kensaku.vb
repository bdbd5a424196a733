Option Strict Off
Option Explicit On

Imports H2Classes.Model

''' <summary>
''' The table master look-up of the additional-parameter export/import window (View_SP_ParametaOut), which no file held:
''' the unit-price table headers of the standard database (T154) and of the user database (T254). The databases are the
''' Access files the window names (H2_SP_Yobidashi.gstr標準mdb / gstrﾕｰｻﾞｰmdb, opened with the ACE provider); without a
''' file name the connection the program set up (Global_Variable.CS_Hyoujyun / CS_User) is used.
''' </summary>
Public Class ViewModel_SP_Kensaku

    Private Shared Function 接続文字列(ByVal strMdb As String, ByVal strDefault As String) As String
        If String.IsNullOrWhiteSpace(strMdb) Then Return strDefault
        Return New SkClasses.Common.Access().Get_ConnectionString(Global_Const.CT_MDB_PROVIDER, strMdb, "", "", "", "")
    End Function

    ''' <summary>The standard database's table headers (T154); an empty table when it cannot be read.</summary>
    Public Function get標準mdb_T154() As DataSet_Hyoujyun
        Dim ds As New DataSet_Hyoujyun
        Dim dm As New DataManager_Hyoujyun(接続文字列(H2_SP_Yobidashi.gstr標準mdb, Global_Variable.CS_Hyoujyun))
        dm.T154_Fill(ds)
        Return ds
    End Function

    ''' <summary>The user database's table headers (T254); an empty table when it cannot be read.</summary>
    Public Function getﾕｰｻﾞｰmdb_T254() As DataSet_User
        Dim ds As New DataSet_User
        Dim dm As New DataManager_User(接続文字列(H2_SP_Yobidashi.gstrﾕｰｻﾞｰmdb, Global_Variable.CS_User))
        dm.T254_Fill(ds)
        Return ds
    End Function

End Class

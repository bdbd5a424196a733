Imports H2Classes.Model

Namespace H2Classes.ViewModel

    Partial Public Class ViewModel_KeisanSettei

        ''' <summary>Key of a master in the detail list: 標準ユーザー and 設計書No, e.g. "Z00012".</summary>
        Private Shared Function 一覧Key(ByVal m As Row_KeisanSetteiMaster) As String
            Return m.HyoujyunUser & m.L000_設計書No.ToString("00000")
        End Function

        ''' <summary>The estimate row (積算No 0) of a master in the DataSets of this view model.</summary>
        Private Function 一覧Row(ByVal m As Row_KeisanSetteiMaster) As DataRow
            If m.HyoujyunUser = HyoujyunUser_標準 Then
                Dim r As DataSet_Hyoujyun.T131Row = Nothing
                If _dmHyoujyun.GetRow_T131_L000_L001(_dsHyoujyun, r, m.L000_設計書No, 0) Then Return r
            Else
                Dim r As DataSet_User.T231Row = Nothing
                If _dmUser.GetRow_T231_L000_L001(_dsUser, r, m.L000_設計書No, 0) Then Return r
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The detail list of every master (part 004, 詳細一覧): one entry per column of its
        ''' estimate row, keyed "&lt;一覧Key&gt; &lt;name&gt;|&lt;column&gt;", with the row's value; sgt計装 gets
        ''' the master's T031 view model under 一覧Key. False when a master has no estimate row.
        ''' </summary>
        Public Function Get全計算設定マスタ一覧データ(ByRef mylist As Dictionary(Of String, Object), ByRef sgt計装 As Dictionary(Of String, ViewModel_T031_設計書_積算_Master_標準)) As Boolean
            Try
                For Each m In _Collection計算設定マスタ
                    Dim dr As DataRow = 一覧Row(m)
                    If dr Is Nothing Then Return False
                    sgt計装(一覧Key(m)) = New ViewModel_T031_設計書_積算_Master_標準(m.L000_設計書No) With {._dsHyoujyun = _dsHyoujyun, ._dsUser = _dsUser}
                    For Each c As DataColumn In dr.Table.Columns
                        mylist(一覧Key(m) & " " & m.Name & "|" & c.ColumnName) = If(dr.IsNull(c), Nothing, dr(c))
                    Next
                Next
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes the changed values of the detail list back to the masters' estimate rows and the
        ''' databases. Only masters the user may edit are written (agency masters too in force-edit
        ''' mode); the key columns (L000/L001) are not written.
        ''' </summary>
        Public Function Update計算設定マスタ一覧(ByVal mylist As Dictionary(Of String, Object), ByVal sgt計装 As Dictionary(Of String, ViewModel_T031_設計書_積算_Master_標準), ByVal 強制編集 As Boolean) As Boolean
            Try
                For Each m In _Collection計算設定マスタ
                    If Not sgt計装.ContainsKey(一覧Key(m)) Then Continue For
                    If Not (m.CanUserEditable OrElse (強制編集 AndAlso m.Is代理店data)) Then Continue For
                    Dim dr As DataRow = 一覧Row(m)
                    If dr Is Nothing Then Return False
                    For Each c As DataColumn In dr.Table.Columns
                        If c.ColumnName.StartsWith("L000") OrElse c.ColumnName.StartsWith("L001") Then Continue For
                        Dim key = 一覧Key(m) & " " & m.Name & "|" & c.ColumnName
                        If Not mylist.ContainsKey(key) Then Continue For
                        Dim newText As String = If(mylist(key) Is Nothing, "", mylist(key).ToString)
                        Dim oldText As String = If(dr.IsNull(c), "", dr(c).ToString)
                        If newText <> oldText Then
                            dr(c) = If(newText = "", CObj(DBNull.Value), Convert.ChangeType(newText, c.DataType))
                        End If
                    Next
                Next
                Return _dmHyoujyun.T131_Update(_dsHyoujyun) AndAlso _dmUser.T231_Update(_dsUser)
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

    End Class

End Namespace

Imports System.Data
Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' 船舶・船員供用係数 (standard table T121) valid on a 歩掛年月日, as 002's 計算設定 (機械運転補正) shows it:
    ''' for each 係数ランク 1-9 one coefficient per column key. A key is one 船員種類 at one 就業時間; the
    ''' 船員種類 0 is the ship coefficient α (就業時間 -1, first column), the others are the crew coefficients
    ''' β, ordered by 就業時間 and 船員種類. Written from 002's callers (Kihon_View_船舶供用係数(_UC),
    ''' KIHON_View_KeisanSettei); T121's columns are taken by code like the other T1xx tables: D000/D001 period,
    ''' L001 係数ランク, L002 船員種類, A000 船員種類名, S000 就業時間, S001 供用係数.
    ''' </summary>
    Partial Public Class ViewModel_T121_船舶船員供用係数

        ''' <summary>True when the last GetList_Row_T121_船舶船員供用係数 could not read the table.</summary>
        Public Property LoadError As Boolean

        Private ReadOnly _列Keys As New List(Of String)
        Private ReadOnly _船員種類 As New Dictionary(Of String, Integer)
        Private ReadOnly _就業時間 As New Dictionary(Of String, Single)
        Private ReadOnly _船員種類名 As New Dictionary(Of Integer, String)
        Private ReadOnly _供用係数 As New Dictionary(Of String, Single)

        Public ReadOnly Property 列Keys As List(Of String)
            Get
                Return _列Keys
            End Get
        End Property

        Public ReadOnly Property 列Count As Integer
            Get
                Return _列Keys.Count
            End Get
        End Property

        Public Function GetList_Row_T121_船舶船員供用係数(ByVal dat歩掛年月日 As Date) As Boolean
            _列Keys.Clear() : _船員種類.Clear() : _就業時間.Clear() : _船員種類名.Clear() : _供用係数.Clear()
            LoadError = False
            Try
                Dim dt As New DataTable("T121")
                Dim dm As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
                If Not dm.T121_Fill_UNDER_D000_AND_ORVER_D001(dt, dat歩掛年月日) Then
                    LoadError = True
                    Return False
                End If
                Dim cRank = ColumnOf(dt, "L001"), c船員 = ColumnOf(dt, "L002"), c名 = ColumnOf(dt, "A000")
                Dim c時間 = ColumnOf(dt, "S000"), c係数 = ColumnOf(dt, "S001")
                Dim keys As New List(Of Tuple(Of Single, Integer, String))
                For Each r As DataRow In dt.Rows
                    If r.IsNull(cRank) OrElse r.IsNull(c船員) Then Continue For
                    Dim 船員 As Integer = CInt(r(c船員))
                    Dim 時間 As Single = If(船員 = 0 OrElse r.IsNull(c時間), -1.0F, CSng(r(c時間)))
                    Dim key As String = 船員.ToString & "_" & 時間.ToString("0.0")
                    If Not _船員種類.ContainsKey(key) Then
                        _船員種類(key) = 船員
                        _就業時間(key) = 時間
                        keys.Add(Tuple.Create(時間, 船員, key))
                    End If
                    If Not r.IsNull(c名) Then _船員種類名(船員) = CStr(r(c名))
                    If Not r.IsNull(c係数) Then _供用係数(CInt(r(cRank)).ToString & "|" & key) = CSng(r(c係数))
                Next
                _列Keys.AddRange(keys.OrderBy(Function(k) k.Item1).ThenBy(Function(k) k.Item2).Select(Function(k) k.Item3))
                Return True
            Catch ex As Exception
                LoadError = True
                Return False
            End Try
        End Function

        ''' <summary>The 船員種類 of a key; -1 for an unknown key.</summary>
        Public Function Get船員種類(ByVal key As String) As Integer
            Dim v As Integer
            Return If(key IsNot Nothing AndAlso _船員種類.TryGetValue(key, v), v, -1)
        End Function

        ''' <summary>The 就業時間 of a key (-1 for the ship coefficient α); -2 for an unknown key.</summary>
        Public Function Get就業時間(ByVal key As String) As Single
            Dim v As Single
            Return If(key IsNot Nothing AndAlso _就業時間.TryGetValue(key, v), v, -2.0F)
        End Function

        Public Function Get船員種類名(ByVal 船員種類 As Integer) As String
            Dim v As String = Nothing
            Return If(_船員種類名.TryGetValue(船員種類, v), v, "")
        End Function

        ''' <summary>The coefficient of a 係数ランク and key; Nothing when the table has none.</summary>
        Public Function Get供用係数(ByVal ランク As Integer, ByVal key As String) As Nullable(Of Single)
            Dim v As Single
            If _供用係数.TryGetValue(ランク.ToString & "|" & key, v) Then Return v
            Return Nothing
        End Function

        ''' <summary>The column whose name is the code or starts with "code_" / "T121_code_".</summary>
        Private Shared Function ColumnOf(ByVal dt As DataTable, ByVal code As String) As String
            For Each c As DataColumn In dt.Columns
                If c.ColumnName = code OrElse c.ColumnName.StartsWith(code & "_") OrElse c.ColumnName.StartsWith(dt.TableName & "_" & code & "_") Then Return c.ColumnName
            Next
            Throw New ArgumentException("T121: " & code)
        End Function

    End Class

End Namespace

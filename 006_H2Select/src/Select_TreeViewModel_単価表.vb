' Builds a selectable tree of T156Row rows in which each row's L002_親No points at the L001_カウントNo
' of its parent and siblings are ordered by L003_行. The root constructor picks or builds the row
' numbered 7 as the root. The overridden lookups let the base GenericTreeViewModel walk down to
' children, up to parents, and key each node by its count number. Every child model gets the same
' flat list, and the lookups return Nothing instead of throwing.
Imports H2.Kiniri
Imports H2Classes.Model
Imports H2Classes.Model.DataSet_Hyoujyun
Imports RibbonControlsLibrary
Imports SkClasses.Model.Collections
Imports SkClasses.View

Public Class Select_TreeViewModel_単価表
    Inherits GenericTreeViewModel(Of T156Row)

    Public Sub New()
        ' The dictionary is created only when it is not already set, so an existing one is kept
        ' rather than replaced.
        If _dicSourceTreeViewModel Is Nothing Then
            _dicSourceTreeViewModel = New Dictionary(Of String, TreeView_Model)
        End If
    End Sub


    ''' <summary>
    ''' リストデータソースから新しい子データソースのリストを取得する
    ''' </summary>
    ''' <param name="Table116"></param>
    ''' <remarks></remarks>
    Public Sub New(Table116 As IEnumerable(Of T156Row), blnRoot As Boolean)
        Me.New()
        If Table116 IsNot Nothing Then

            _lstSource = Table116
            ' Count number 7 marks the root; if several rows have it, the first in list order is
            ' used.
            Dim Table116Row = (From a As T156Row In Table116 Where a.L001_カウントNo = 7).FirstOrDefault
            If Table116Row Is Nothing Then
                If blnRoot = True Then
                    'ルートの新しい行を作成
                    Dim newRootRow = Table116.FirstOrDefault
                    If newRootRow IsNot Nothing Then
                        ' NewRow gives a row with the table's schema but does not add it to the
                        ' table, so this root exists only in the model. If the list is empty, no
                        ' root is made and _RowData_Source stays Nothing.
                        Table116Row = CType(newRootRow.Table.NewRow, T156Row)
                        Table116Row.L001_カウントNo = 7
                        Table116Row.L003_行 = 0 'ソートのため値を設定。ルート行だけ 最上位に並べるため
                        Table116Row.L000_設計書No = newRootRow.L000_設計書No
                    End If
                End If

            End If
            _RowData_Source = Table116Row
        Else
            _lstSource = Nothing
        End If
        Me._IsCheckBoxSelected = True

    End Sub

    Public Sub New(newrow As T156Row, Table116 As IEnumerable(Of T156Row))
        Me.New()

        _RowData_Source = newrow

        If Table116 IsNot Nothing Then
            _lstSource = Table116
        Else
            _lstSource = Nothing
        End If

    End Sub

    ''' <summary>
    ''' リストデータソースから新しい子データソースのリストを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetChildrenRowDatasFromListRowData(ByVal row As T156Row) As IEnumerable(Of T156Row)
        Try
            If row Is Nothing OrElse _lstSource Is Nothing Then Return Nothing

            ' For example, with the root numbered 7, rows whose parent number is 7 and whose lines
            ' are 2, 0, 1 come back ordered 0, 1, 2.
            Return (From a As T156Row In _lstSource
                    Where a.L002_親No = row.L001_カウントNo).OrderBy(Function(a) a.L003_行).ToList

        Catch ex As Exception

            Return Nothing

        End Try
    End Function

    Protected Overrides Function GetKeyRowData(ByVal row As T156Row) As String
        Try
            If row Is Nothing Then Return Nothing

            Return row.L001_カウントNo.ToString

        Catch ex As Exception

            Return Nothing

        End Try
    End Function

    Protected Overrides Function GetNewTreeViewModel(rowdata As T156Row) As GenericTreeViewModel(Of T156Row)
        Try

            ' The child receives the whole source list, so its own children are found by searching
            ' the full list again.
            Dim tmp As New Select_TreeViewModel_単価表(rowdata, _lstSource)

            With tmp
                '表示文字・画像名
                ._Text = rowdata.M010_階層名

                If rowdata.IsA007_標準ユーザーNull = True Then
                    ._HyoujyunUser = ""
                Else
                    ._HyoujyunUser = rowdata.A007_標準ユーザー
                End If

                If rowdata.IsA007_標準ユーザーNull = True Then
                    ._HyoujyunUser = ""
                Else
                    ._HyoujyunUser = rowdata.A007_標準ユーザー
                End If

                ._Line = rowdata.L003_行

                ._ParentID = rowdata.L002_親No

                ._Item = rowdata
                ._IsCheckBoxSelected = True
                ._Expand = False

            End With
            Return tmp

        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' リストデータソースから親のDataRowを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetParentRowDataFromListRowData(ByVal row As T156Row) As T156Row
        Try
            If row Is Nothing OrElse _lstSource Is Nothing Then Return Nothing

            ' Matches the row whose count number equals this row's parent number; if several
            ' match, the one with the lowest line is taken.
            Return (From a As T156Row In _lstSource
                    Where a.L001_カウントNo = row.L002_親No).OrderBy(Function(a) a.L003_行).FirstOrDefault

        Catch ex As Exception

            Return Nothing

        End Try
    End Function


End Class

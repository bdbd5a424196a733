' Specializes the Select screen's data, search and tree view models. The data view model sets only
' a detail model name, and the search view model swaps in its own master-search view model.
' Select_TreeViewModel_基礎単価 builds a tree over a shared list of T116Row records. In that tree,
' L001_カウントNo is a row's key, L002_親No is its parent's key, L003_行 orders siblings, and the row
' with key 7 is the root.
Imports SkClasses
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports H2Classes.Model.DataSet_Hyoujyun
Imports System.Collections.Generic
Imports H2.[Select]
Imports System.Linq
Imports SkClasses.Model.Collections

Public Class Select_ViewModel_Data_基礎単価_User
    Inherits Select_ViewModel_Base


#Region "コンストラクタ"

    Public Sub New()

        ' Sets the detail model name inherited from Select_ViewModel_Base; this is the only state
        ' the class sets.
        _検索対象_明細_ModelName = "T214_基礎単価User_明細"

    End Sub

    Public Overrides Function addlstMeisai(parentID As String) As Boolean


    End Function

    Protected Overrides Function createMeisai() As Row_Select_Base


    End Function

    Public Overrides Function getItemRow(ID As String) As Row_Select_Base

        Return Nothing

    End Function

    Public Overrides Function getItemsSource() As Boolean


    End Function

    Public Overrides Function getKaisou_ParentID(KaisouID As String, Kaisou_HyoujyunUser As String) As String


    End Function

    Public Overrides Function 表示状態の保存(lstTvModel As List(Of TreeView_Model)) As Boolean


    End Function


#End Region


End Class

Public Class Select_ViewModel_Kensaku_基礎単価_User
    Inherits Select_ViewModel_Kensaku

    Private kihon_vm_単価詳細設定 As New H2Classes.ViewModel.Kihon_ViewModel_単価詳細設定

    Public Sub New()
        MyBase.New()

        ' This runs after MyBase.New, so it replaces whatever the base constructor left in this
        ' field.
        ViewModel_マスター検索1 = New H2Classes.ViewModel.ViewModel_マスター検索_基礎単価_User

    End Sub

    Friend Overrides Function 検索後処理(lst検索結果 As List(Of H2Classes.Model.Row_Select_検索結果)) As Boolean
        Try

            Return True

        Catch ex As Exception
            ' Failures are written as warnings with event ID 1 to both the event log and the file
            ' log, and then reported as False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False

        End Try

    End Function

End Class

Public Class Select_TreeViewModel_基礎単価
    Inherits GenericTreeViewModel(Of T116Row)


    Protected Overrides Function GetChildrenRowDatasFromListRowData(row As T116Row) As IEnumerable(Of T116Row)
        Try
            ' With no row or no source list there is nothing to search; here and on any exception,
            ' the result is Nothing.
            If row Is Nothing OrElse _lstSource Is Nothing Then
                Return Nothing
            End If

            Dim q = From a As T116Row In _lstSource
                    Where a.L002_親No = row.L001_カウントNo

            Return q.OrderBy(Function(a) a.L003_行).ToList

        Catch ex As Exception

            Return Nothing

        End Try
    End Function

    Protected Overrides Function GetKeyRowData(row As T116Row) As String
        Try
            If row Is Nothing Then
                Return Nothing
            Else
                ' The key is the count number as text, so 7 becomes "7".
                Return row.L001_カウントNo.ToString
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Protected Overrides Function GetNewTreeViewModel(rowdata As T116Row) As GenericTreeViewModel(Of T116Row)

        Try

            ' The child shares this list, so its own children are found the same way.
            Dim tvm As New Select_TreeViewModel_基礎単価(rowdata, _lstSource)

            With tvm
                ._Text = rowdata.M010_階層名_機械運転明細50Byte以内

                ' A typed-row column throws when it is read while null, so the null check comes
                ' first, and a missing standard user becomes an empty string.
                If rowdata.IsA007_標準ユーザーNull Then
                    ._HyoujyunUser = ""
                Else
                    ._HyoujyunUser = rowdata.A007_標準ユーザー
                End If

                If rowdata.IsA007_標準ユーザーNull Then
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

            Return tvm

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Protected Overrides Function GetParentRowDataFromListRowData(row As T116Row) As T116Row

        Try
            If row Is Nothing OrElse _lstSource Is Nothing Then
                Return Nothing
            End If

            ' If several rows carry the parent key, the one with the smallest line wins.
            Dim q = From a As T116Row In _lstSource
                    Where a.L001_カウントNo = row.L002_親No

            Return q.OrderBy(Function(a) a.L003_行).FirstOrDefault

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Public Sub New()

        ' Both other constructors chain here, so every node has a dictionary, and an existing one
        ' is kept.
        If _dicSourceTreeViewModel Is Nothing Then _dicSourceTreeViewModel = New Dictionary(Of String, TreeView_Model)


    End Sub

    Public Sub New(table116 As IEnumerable(Of T116Row), blnRoot As Boolean)

        Me.New()

        If Not table116 Is Nothing Then

            _lstSource = table116

            Dim q = From a In table116
                    Where a.L001_カウントNo = 7

            Dim r = q.FirstOrDefault

            If r Is Nothing Then
                If blnRoot Then
                    Dim aRow = table116.FirstOrDefault
                    If Not aRow Is Nothing Then
                        r = aRow.Table.NewRow
                        r.L001_カウントNo = 7
                        r.L003_行 = 0
                        r.L000_設計書No = aRow.L000_設計書No
                    End If

                End If
            End If

            _RowData_Source = r

        Else
            _lstSource = Nothing

        End If

        _IsCheckBoxSelected = True
    End Sub

    Public Sub New(newrow As T116Row, table116 As IEnumerable(Of T116Row))
        Me.New()

        ' GetNewTreeViewModel uses this constructor for child nodes.
        _RowData_Source = newrow

        If Not table116 Is Nothing Then
            _lstSource = table116
        Else
            _lstSource = Nothing
        End If

    End Sub
End Class

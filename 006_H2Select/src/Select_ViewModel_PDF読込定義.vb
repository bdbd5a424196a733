' Builds the tree of PDF import definitions shown in a selection window titled PDF読み込み定義選択. The
' constructor reads T400 rows from the shared DataSet_Sonota, maps 県コード rows to display names and
' collects the 12-character 自動読込 definitions. It then turns each definition into a TreeTable_Model
' whose Level1 is the matching 県 name or the raw code. The list is kept in _listTreeTable so
' getKaisou_ParentID can resolve parents later.
Imports System.Windows
Imports H2Classes.Model

Public Class Select_ViewModel_PDF読込定義
    Inherits Select_ViewModel_Base
    Private _listTreeTable As List(Of SkClasses.Model.Collections.TreeTable_Model)
    ''' <summary>
    ''' Read from the shared application properties when the instance is created. If nothing is
    ''' stored there, the first T400 access in the constructor throws and is logged, leaving the
    ''' tree empty.
    ''' </summary>
    Private _ds_Sonota As H2Classes.Model.DataSet_Sonota = CType(Application.Current.Properties("dataset_sonota"), H2Classes.Model.DataSet_Sonota)
    Private _dm_Sonota As New H2Classes.Model.DataManager_Sonota(Global_Variable.CS_Sonota)

    Sub New()

        WindowTitle = "PDF読み込み定義選択"
        GcSpreadGrid_DocumentUri = "/H2.Select;component/Views/Select_PDF読込定義View.sgxml"

        Dim listTreeTable1 As New List(Of SkClasses.Model.Collections.TreeTable_Model)
        Dim dic_l003_県 As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
        Dim ds As H2Classes.Model.DataSet_Sonota = Nothing
        Try
            If _ds_Sonota.T400.Count > 0 Then
                ' 県コード rows map L003_行 to the display text for the code embedded in each
                ' definition name.
                For Each row In From a In _ds_Sonota.T400 Where a.A000_名称_区分 = "県コード"
                    dic_l003_県.Add(row.L003_行, row.A010_リストデータ)
                Next
                ' Definitions are rows whose A000_名称_区分 starts with 自動読込 and is exactly 12
                ' characters long. When none are loaded, a T400_YomikomiTeigi table in the same
                ' DataSet is used if present; otherwise a temporary DataSet is filled through
                ' _dm_Sonota and filtered by the same rule.
                Dim q = (From ax In _ds_Sonota.T400 Where ax.A000_名称_区分.StartsWith("自動読込") And ax.A000_名称_区分.Length = 12).ToArray
                If q.Length = 0 Then
                    If _ds_Sonota.Tables.Contains("T400_YomikomiTeigi") Then
                        For Each dataTable As DataTable In _ds_Sonota.Tables
                            If dataTable.TableName = "T400_YomikomiTeigi" Then
                                q = dataTable.Rows.Cast(Of H2Classes.Model.DataSet_Sonota.T400Row).ToArray
                                Exit For
                            End If
                        Next
                    Else
                        ds = New H2Classes.Model.DataSet_Sonota
                        If _dm_Sonota.T400_FillBy_LIKE_A000(ds, "自動読込________") Then
                            q = (From ax In ds.T400 Where ax.A000_名称_区分.StartsWith("自動読込") And ax.A000_名称_区分.Length = 12).ToArray
                        End If
                    End If
                End If
                For Each row In q
                    Dim item As New SkClasses.Model.Collections.TreeTable_Model With {
                        .[ID] = row.A000_名称_区分
                    }
                    ' The code sits at positions 5 and 6, so 自動読込A01BCDEF gives 01.
                    ' Double.TryParse accepts it, and it matches dictionary key 1 after implicit
                    ' conversion. A non-numeric code leaves Level1 unset.
                    Dim int2str = row.A000_名称_区分.Substring(5, 2)
                    Dim key_県コード As Double
                    If Double.TryParse(int2str, key_県コード) Then
                        If dic_l003_県.ContainsKey(int2str) Then
                            item.Level1 = dic_l003_県(int2str)
                        Else
                            item.Level1 = int2str
                        End If
                    End If
                    item.Level2 = ""
                    item.Name = row.A010_リストデータ
                    listTreeTable1.Add(item)
                Next
            End If

        Catch ex As Exception
            If myFilelog IsNot Nothing Then
                myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
            End If
        Finally
            ' Only the temporary DataSet is released; the needed text has already been copied into
            ' the tree items.
            If ds IsNot Nothing Then
                ds.Clear()
                ds.Dispose()
                ds = Nothing
            End If
        End Try

        ' Kept so getKaisou_ParentID searches the same items that TreeTableConverter turns into
        ' the displayed tree.
        _listTreeTable = listTreeTable1

        Me.TreeTableConverter(listTreeTable1)
    End Sub
    Public Overrides Function getItemRow(ID As String) As Row_Select_Base
        Return Nothing
    End Function
    Public Overrides Function getItemsSource() As Boolean
        Try
            If lstKaisou Is Nothing And lstMeisai.Count < 1 Then
            Else

                Return True
            End If

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' No detail rows are added for this selection; the call simply reports success.
    ''' </summary>
    Public Overrides Function addlstMeisai(parentID As String) As Boolean

        Return True
    End Function
    Public Overrides Function getKaisou_ParentID(KaisouID As String, Kaisou_HyoujyunUser As String) As String
        Return TreeTable_getKaisou_ParentID(_listTreeTable, KaisouID)
    End Function
    Protected Overrides Function createMeisai() As Row_Select_Base
        Return New Row_Select_Base
    End Function
    Public Overrides Function 表示状態の保存(lstTvModel As List(Of SkClasses.Model.Collections.TreeView_Model)) As Boolean

    End Function

End Class

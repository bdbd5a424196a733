''' <summary>
''' Builds a selection list of harbours grouped by jurisdiction for one date, reading standard rows
''' from T122 and then user rows from T222. Set歩掛年月日 should be called before getItemsSource, because
''' that date is the only filter passed to both fills. Each source row becomes a detail row with the
''' harbour name as ID, its jurisdiction as parent and its coefficient rank in Memo. The first time
''' a jurisdiction appears, a group row and a tree node are created for it. The group dictionary is
''' shared by both passes, so the two data sources can merge under one group.
''' </summary>
Public Class Select_ViewModel_港湾供用係数ランク
    Inherits H2.Select.Select_ViewModel_Base

    ''' <summary>
    ''' Passed as both date arguments to the T122 and T222 fills; if it is never set, it keeps
    ''' Date's default value.
    ''' </summary>
    Protected _歩掛年月日 As Date
    Protected Overrides Function createMeisai() As H2Classes.Model.Row_Select_Base
        Dim wMeisai As H2Classes.Model.Row_Select_Base
        Return wMeisai
    End Function

    Public Sub Set歩掛年月日(dt歩掛年月日 As Date)
        _歩掛年月日 = dt歩掛年月日
    End Sub

    Public Overrides Function getItemRow(ID As String) As H2Classes.Model.Row_Select_Base
        Return Nothing
    End Function


    Public Overrides Function getItemsSource() As Boolean
        Try
            If Me.lstKaisou Is Nothing And lstMeisai.Count < 1 Then
            Else
                ' Existing detail rows are cleared unless there is no hierarchy and no detail rows
                ' yet.
                lstMeisai.Clear()
            End If

            Dim dm = New H2Classes.Model.DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
            Dim dmユーザ = New H2Classes.Model.DataManager_User(Global_Variable.CS_User)
            Dim da As New H2Classes.Model.DataSet_HyoujyunTableAdapters.T122TableAdapter '任意
            Dim wlst歩掛 As New List(Of H2Classes.Model.Row_Select_Base)
            Dim wlst管轄out As New Dictionary(Of String, H2Classes.Model.Row_Select_Base)
            Dim wlstKaisou As New List(Of SkClasses.Model.Collections.TreeView_Model)
            Dim ds_T2xx As New H2Classes.Model.DataSet_Hyoujyun
            Dim 管轄名 As String = ""
            dm.T122_Fill_L000_AND_UNDER_DOOO_AND_OVER_D001(ds_T2xx, 0, _歩掛年月日, _歩掛年月日)
            ' Rows without a display order are dropped. Because of the sort, a group takes the
            ' display order of its first, lowest-ordered row.
            For Each row In (From a In ds_T2xx.T122 Where Not a.IsL010_表示順Null Order By a.L010_表示順)
                Dim wrow As New H2Classes.Model.Row_Select_Base
                With wrow
                    '県単位の標準データなのでユーザーIDは固定
                    .HyoujyunUser = "0"
                    .ID = row.A000_港湾名
                    ' A blank jurisdiction falls back on the harbour name: for example, ID "12"
                    ' parses as an integer and goes under "係数ランク", while "ABC" goes under "管轄なし".
                    If row.IsA010_管轄名Null OrElse String.IsNullOrWhiteSpace(row.A010_管轄名) Then
                        Dim test As Integer
                        If Integer.TryParse(.ID, test) Then
                            管轄名 = "係数ランク"
                        Else
                            管轄名 = "管轄なし"
                        End If
                    Else
                        管轄名 = row.A010_管轄名
                    End If
                    .ID2 = 管轄名
                    .Kaisou_ParentID = 管轄名
                    .Name = row.A000_港湾名
                    If Not row.IsL001_係数ランクNull Then
                        ' Memo carries the rank, and 0 when the rank is null.
                        .Memo = row.L001_係数ランク
                    Else
                        .Memo = 0
                    End If
                    If Not row.IsL010_表示順Null Then
                        .Kaisou_Order = row.L010_表示順
                    Else
                        .Kaisou_Order = 0
                    End If
                    ' The dictionary keeps one group row per jurisdiction. That group row is added
                    ' to wlst歩掛 before the first detail row of its group.
                    If wlst管轄out.ContainsKey(管轄名) Then
                    Else
                        'Kaiyouは必要なし
                        Dim r_管轄 As New H2Classes.Model.Row_Select_Base
                        r_管轄.ID = 管轄名
                        r_管轄.Name = 管轄名
                        If Not row.IsL010_表示順Null Then
                            r_管轄.Kaisou_Order = row.L010_表示順
                        Else
                            r_管轄.Kaisou_Order = 0
                        End If
                        wlst歩掛.Add(r_管轄)
                        ' The tree node wraps the group row and is marked "0", the same marker as
                        ' the standard detail rows.
                        Dim node = New SkClasses.Model.Collections.TreeView_Model("0", 管轄名, "", 1, 1, True, 管轄名, r_管轄)
                        wlstKaisou.Add(node)
                        wlst管轄out.Add(管轄名, r_管轄)
                    End If
                End With
                wlst歩掛.Add(wrow)
            Next
            Dim ds_T2xx_user = New H2Classes.Model.DataSet_User
            dmユーザ.T222_Fill_L000_AND_UNDER_D000_AND_ORVER_D001(ds_T2xx_user, 0, _歩掛年月日, _歩掛年月日)
            ' User rows are appended after all standard rows, in their own display order.
            For Each row In (From a In ds_T2xx_user.T222 Where Not a.IsL010_表示順Null Order By a.L010_表示順)
                Dim wrow As New H2Classes.Model.Row_Select_Base
                With wrow
                    '後からユーザー標準
                    .HyoujyunUser = "Z"
                    .ID = row.A000_港湾名
                    If row.IsA010_管轄名Null OrElse String.IsNullOrWhiteSpace(row.A010_管轄名) Then
                        Dim test As Integer
                        If Integer.TryParse(.ID, test) Then
                            管轄名 = "係数ランク"
                        Else
                            管轄名 = "管轄なし"
                        End If
                    Else
                        管轄名 = row.A010_管轄名
                    End If
                    .ID2 = 管轄名
                    .Kaisou_ParentID = 管轄名
                    .Name = row.A000_港湾名
                    If Not row.IsL001_係数ランクNull Then
                        .Memo = row.L001_係数ランク
                    Else
                        .Memo = 0
                    End If
                    If Not row.IsL010_表示順Null Then
                        .Kaisou_Order = row.L010_表示順
                    Else
                        .Kaisou_Order = 0
                    End If
                    ' If a jurisdiction already came from standard data, the user row joins that
                    ' existing group, and no "Z" node is created for it.
                    If wlst管轄out.ContainsKey(管轄名) Then
                    Else
                        'Kaiyouは必要なし
                        Dim r_管轄 As New H2Classes.Model.Row_Select_Base
                        r_管轄.ID = 管轄名
                        r_管轄.Name = 管轄名
                        If Not row.IsL010_表示順Null Then
                            r_管轄.Kaisou_Order = row.L010_表示順
                        Else
                            r_管轄.Kaisou_Order = 0
                        End If
                        wlst歩掛.Add(r_管轄)
                        ' Only jurisdictions that appear solely in user data get a node, marked
                        ' "Z" with 2 where the standard nodes use "0" and 1.
                        Dim node = New SkClasses.Model.Collections.TreeView_Model("Z", 管轄名, "", 2, 1, True, 管轄名, r_管轄)
                        wlstKaisou.Add(node)
                        wlst管轄out.Add(管轄名, r_管轄)
                    End If

                End With
                wlst歩掛.Add(wrow)
            Next
            ' Both lists are replaced only after both passes finish. If an exception occurs, the
            ' lists keep their earlier or cleared contents.
            Me.lstKaisou = wlstKaisou
            Me.lstMeisai = wlst歩掛
            Return True
        Catch ex As Exception
            ' The exception message is logged to the event log and the file log as a warning, and
            ' the caller gets False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    Public Overrides Function addlstMeisai(parentID As String) As Boolean
        Return True
    End Function

    Public Overrides Function getKaisou_ParentID(KaisouID As String, Kaisou_HyoujyunUser As String) As String
        Return Nothing
    End Function

    Sub New()
        ' The constructor fixes the window title and the spread-grid layout resource used by the
        ' view.
        Me.WindowTitle = "計算設定選択"
        Me.GcSpreadGrid_DocumentUri = "/H2.Select;component/Views/Select_KeisansetteiView.sgxml"
    End Sub

    Public Overrides Function 表示状態の保存(lstTvModel As List(Of SkClasses.Model.Collections.TreeView_Model)) As Boolean

    End Function


End Class

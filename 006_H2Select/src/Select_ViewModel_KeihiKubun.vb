' Builds the data for an expense-category selection screen: a tree of category nodes and a flat
' list of selectable detail rows, each taken from both the user dataset (tagged "Z") and the
' standard dataset (tagged "0"). getItemsSource fills both lists for the date in 歩掛年月日, which the
' constructor sets to the current time. It also keeps the loaded name-record rows in two fields.
' getKaisou_ParentID searches only those fields, so it finds parents only after getItemsSource has
' run. getItemRow looks names up in the user dataset alone.
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Model.Collections

Public Class Select_ViewModel_KeihiKubun
    Inherits Select_ViewModel_Base
#Region "プロパティー"
    ''' <summary>
    ''' Standard-side name records loaded by getItemsSource (query flag 1) and later searched by
    ''' getKaisou_ParentID; the user-side list below plays the same role for "Z" rows.
    ''' </summary>
    Private _Hyoujyun_T166_名称レコードのみ As New List(Of DataSet_Hyoujyun.T166Row)
    Private _User_T266_名称レコードのみ As New List(Of DataSet_User.T266Row)
#End Region

#Region "コンストラクタ"
    Public Sub New()
        WindowTitle = "経費区分選択"
        Me.GcSpreadGrid_DocumentUri = "/H2.Select;component/Views/Select_KeihikubunView.sgxml"

        ' Every query in getItemsSource passes this date as both range bounds, so by default rows
        ' are filtered against the moment the screen is created.
        MyBase.歩掛年月日 = Now

        Kaisou_ColmnsCount = 2
    End Sub
#End Region

#Region "関数"
    Public Overrides Function getItemRow(ID As String) As Row_Select_Base
        Return Nothing
    End Function

    ''' <summary>
    ''' Only Name is filled, and it always comes from the user dataset's T264 lookup, even when the
    ''' ID belongs to a standard row.
    ''' </summary>
    Public Overrides Function getItemRow(ID As String, 歩掛年月日 As Date) As Row_Select_Base
        Dim r As New Row_Select_Base
        Dim lst_T264_経費名 As New List(Of DataSet_User.T264Row)

        r.Name = _dm_User.GetT264_経費名(_ds_User, ID, 歩掛年月日)

        Return r
    End Function

    ''' <summary>
    ''' Runs four passes in a fixed order: user tree, user details, standard tree, standard details.
    ''' User items therefore come before standard items in both lists. Returns True when all passes
    ''' finish and False after a logged exception.
    ''' </summary>
    Public Overrides Function getItemsSource() As Boolean
        Dim lstTVM As New List(Of TreeView_Model)
        Dim lst_M As New List(Of Row_Select_Base)

        Dim lst_T266_L000_AND_L004 As List(Of DataSet_User.T266Row)
        Dim lst_T166_L000_AND_L004 As List(Of DataSet_Hyoujyun.T166Row)
        Dim resultT As IEnumerable(Of TreeView_Model)

        Dim lst_Tougokeihi_L000 As List(Of DataSet_User.T264Row)

        Try
            ' Binding both lists first means rows added to lst_M later show through lstMeisai.
            ' lstTVM may be replaced by a new list below, which is why lstKaisou is assigned again
            ' at the end.
            lstKaisou = lstTVM
            lstMeisai = lst_M

            Dim M_経費区分 As New ViewModel_Keihikubun(歩掛年月日)

            lst_T266_L000_AND_L004 = New List(Of DataSet_User.T266Row)
            ' Loads user T266 rows with flags 0,0, using the same date as both bounds. If this
            ' returns False, no user nodes are added and the standard pass still runs.
            If (_dm_User.GetList_T266_L000_AND_L004_AND_UNDER_D000_AND_ORVER_D001(_ds_User, lst_T266_L000_AND_L004, 0, 0, 歩掛年月日, 歩掛年月日)) Then
                '条件に該当する場合
                Dim resultZ = (From a As DataSet_User.T266Row
                      In lst_T266_L000_AND_L004
                               Select New TreeView_Model("Z", a.L001_カウントNo, a.L002_親No, a.L003_行, 0, False, a.M010_階層名, a))

                ' Only nodes whose parent number is 7 become roots, sorted by line. Each root is
                ' rebuilt with the whole converted list passed in, not just its own children.
                resultT = (From a As TreeView_Model
                     In resultZ
                         Where a._ParentID = 7
                             Select a
                                    Order By a._Line).Select(Function(a) New TreeView_Model("Z", a._ID, a._ParentID, a._Line, a._Level, a._Expand, a._Text, a._Item, resultZ.ToList(), a._Visible, ""))

                ' lstTVM is replaced only when at least one root exists; otherwise it stays the
                ' empty list bound above.
                If (resultT.Count > 0) Then
                    lstTVM = resultT.ToList
                End If
            End If

            ' This call (flag 1) fills the field kept for getKaisou_ParentID, and the rows are
            ' also used as the source of user detail rows.
            If (_dm_User.GetList_T266_L000_AND_L004_AND_UNDER_D000_AND_ORVER_D001(_ds_User, _User_T266_名称レコードのみ, 0, 1, 歩掛年月日, 歩掛年月日)) Then
                lst_Tougokeihi_L000 = New List(Of DataSet_User.T264Row)
                If (_dm_User.GetList_T264_L000_AND_UNDER_D000_AND_ORVER_D001(_ds_User, lst_Tougokeihi_L000, 0, 歩掛年月日, 歩掛年月日)) Then
                    For Each row As DataSet_User.T266Row In _User_T266_名称レコードのみ
                        Dim mv As New Row_KeihikubunMaster
                        ' A name record is joined to the first T264 row whose non-null A004 equals
                        ' the record's A010; later duplicates are ignored.
                        Dim tougo As DataSet_User.T264Row = (From c As DataSet_User.T264Row In lst_Tougokeihi_L000
                                                             Where c.IsA004_経費区分標準IDNull = False AndAlso c.A004_経費区分標準ID = row.A010_経費区分ID).FirstOrDefault
                        ' Name records with no matching T264 row produce no detail row at all.
                        If (tougo IsNot Nothing) Then
                            mv.Kaisou_HyoujyunUser = "Z"
                            mv.Kaisou_ID = row.L001_カウントNo
                            mv.Kaisou_ParentID = row.L002_親No
                            mv.Kaisou_Order = row.L003_行

                            ' A null 区分, 標準ユーザー or Type becomes a single space, not an empty
                            ' string or Nothing.
                            If (row.IsA006_区分Null) Then
                                mv.Kubun = " "
                            Else
                                mv.Kubun = row.A006_区分
                            End If
                            If (row.IsA007_標準ユーザーNull) Then
                                mv.HyoujyunUser = " "
                            Else
                                mv.HyoujyunUser = row.A007_標準ユーザー
                            End If
                            If (row.IsA008_TypeNull) Then
                                mv.Type = " "
                            Else
                                mv.Type = row.A008_Type
                            End If
                            If (tougo.IsA004_経費区分標準IDNull = False) Then mv.ID = tougo.A004_経費区分標準ID
                            ' Name is the name plus a CRLF and the spec. For example, "A" and "B"
                            ' give "A" & vbCrLf & "B", and a row with only the spec gives a
                            ' leading line break.
                            Dim str As String = ""
                            If (tougo.IsA011_名称Null = False) Then str = tougo.A011_名称
                            If (tougo.IsA012_規格Null = False) Then str &= vbCrLf & tougo.A012_規格
                            mv.Name = str
                            ' Date, revision, keyword and range fields are set only when present,
                            ' so they keep Row_KeihikubunMaster's defaults otherwise.
                            If (tougo.IsD010_更新日Null = False) Then
                                mv.更新日 = tougo.D010_更新日
                            End If
                            If (tougo.IsI010_修正Null = False) Then
                                mv.更新番号 = tougo.I010_修正
                            End If
                            If (tougo.IsA015_キーワードNull = False) Then
                                mv.KeyWord = tougo.A015_キーワード
                            End If
                            If (tougo.IsD000_運用開始年月Null = False) Then
                                mv.StartDate = tougo.D000_運用開始年月
                            End If
                            If (tougo.IsD001_有効終了年月Null = False) Then
                                mv.EndDate = tougo.D001_有効終了年月
                            End If
                            lst_M.Add(mv)
                        End If
                    Next
                End If
            End If

            lst_T166_L000_AND_L004 = New List(Of DataSet_Hyoujyun.T166Row)
            ' The standard tree differs from the user pass in one way: rows with a null 階層名 are
            ' dropped before conversion.
            If (_dm_Hyoujyun.GetList_T166_L000_AND_L004_AND_UNDER_D000_AND_ORVER_D001(_ds_Hyoujyun, lst_T166_L000_AND_L004, 0, 0, 歩掛年月日, 歩掛年月日)) Then
                '条件に該当する場合

                Dim resultH = (From a As DataSet_Hyoujyun.T166Row
                      In lst_T166_L000_AND_L004
                     Where Not a.IsM010_階層名Null
                     Select New TreeView_Model("0", a.L001_カウントNo, a.L002_親No, a.L003_行, 0, False, a.M010_階層名, a))

                resultT = (From a As TreeView_Model
                     In resultH
                         Where a._ParentID = 7
                             Select a
                                    Order By a._Line).Select(Function(a) New TreeView_Model("0", a._ID, a._ParentID, a._Line, a._Level, a._Expand, a._Text, a._Item, resultH.ToList(), a._Visible, ""))


                ' Standard roots are appended after any user roots. Standard roots alone replace
                ' the list.
                If (resultT.Count > 0) Then
                    If (lstTVM.Count < 1) Then
                        lstTVM = resultT.ToList
                    Else
                        lstTVM.AddRange(resultT.ToList)
                    End If
                End If
            End If

            '2023.4.7 背景色変更
            For Each row As TreeView_Model In lstTVM

                ' Standard-tagged nodes get a tinted background and all others get white, so the
                ' two sources can be told apart in the tree.
                If (row._HyoujyunUser = "0") Then
                    row._Background_ColorCode = "#FFFFFFDE"
                Else
                    row._Background_ColorCode = "#FFFFFFFF"
                End If
            Next

            Dim lst_Hyoujyunkeihi_L000 As New List(Of DataSet_Hyoujyun.T164Row)

            ' Mirrors the user detail pass against T166/T164 and tags each resulting row "0". The
            ' name records are kept in the standard field.
            If (_dm_Hyoujyun.GetList_T166_L000_AND_L004_AND_UNDER_D000_AND_ORVER_D001(_ds_Hyoujyun, _Hyoujyun_T166_名称レコードのみ, 0, 1, 歩掛年月日, 歩掛年月日)) Then
                If (_dm_Hyoujyun.GetList_T164_L000_AND_UNDER_D000_AND_ORVER_D001(_ds_Hyoujyun, lst_Hyoujyunkeihi_L000, 0, 歩掛年月日, 歩掛年月日)) Then
                    For Each row As DataSet_Hyoujyun.T166Row In _Hyoujyun_T166_名称レコードのみ
                        Dim mv As New Row_KeihikubunMaster
                        Dim tougo As DataSet_Hyoujyun.T164Row = (From c As DataSet_Hyoujyun.T164Row In lst_Hyoujyunkeihi_L000
                                                                 Where c.IsA004_経費区分標準IDNull = False AndAlso c.A004_経費区分標準ID = row.A010_経費区分ID).FirstOrDefault
                        If (tougo IsNot Nothing) Then
                            mv.Kaisou_HyoujyunUser = "0"
                            mv.Kaisou_ID = row.L001_カウントNo
                            mv.Kaisou_ParentID = row.L002_親No
                            mv.Kaisou_Order = row.L003_行

                            If (row.IsA006_区分Null) Then
                                mv.Kubun = " "
                            Else
                                mv.Kubun = row.A006_区分
                            End If
                            If (row.IsA007_標準ユーザーNull) Then
                                mv.HyoujyunUser = " "
                            Else
                                mv.HyoujyunUser = row.A007_標準ユーザー
                            End If
                            If (row.IsA008_TypeNull) Then
                                mv.Type = " "
                            Else
                                mv.Type = row.A008_Type
                            End If
                            If (tougo.IsA004_経費区分標準IDNull = False) Then mv.ID = tougo.A004_経費区分標準ID
                            Dim str As String = ""
                            If (tougo.IsA011_名称Null = False) Then str = tougo.A011_名称
                            If (tougo.IsA012_規格Null = False) Then str &= vbCrLf & tougo.A012_規格
                            mv.Name = str
                            If (tougo.IsD010_更新日Null = False) Then
                                mv.更新日 = tougo.D010_更新日
                            End If
                            If (tougo.IsI010_修正Null = False) Then
                                mv.更新番号 = tougo.I010_修正
                            End If
                            If (tougo.IsA015_キーワードNull = False) Then
                                mv.KeyWord = tougo.A015_キーワード
                            End If
                            If (tougo.IsD000_運用開始年月Null = False) Then
                                mv.StartDate = tougo.D000_運用開始年月
                            End If
                            If (tougo.IsD001_有効終了年月Null = False) Then
                                mv.EndDate = tougo.D001_有効終了年月
                            End If
                            lst_M.Add(mv)
                        End If
                    Next
                End If
            End If

            ' Reassigns the bound tree list in case lstTVM was replaced by ToList above.
            lstKaisou = lstTVM

        Catch ex As Exception
            ' Errors are logged, and the method returns False. Whatever was added
            ' before the failure stays in the bound lists.
            myEventlog.WriteEntry(ex.Message,
                                 Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message,
                                 Diagnostics.EventLogEntryType.Warning, 1)
            Return False

        End Try

        Return True
    End Function

    Public Overrides Function addlstMeisai(parentID As String) As Boolean

        Return True
    End Function

    ''' <summary>
    ''' Returns the parent number of the name record with this ID, searched in the list chosen by
    ''' the code: "0" for standard, "Z" for user. The record's own 標準ユーザー value must also equal that
    ''' code. Any other code, an unparsable ID, no match, a null parent or an exception all return
    ''' -1, which comes back as the string "-1".
    ''' </summary>
    Public Overrides Function getKaisou_ParentID(KaisouID As String, Kaisou_HyoujyunUser As String) As String
        Try
            Dim myID As Integer
            ' The parsed Double is copied back into an Integer, so text such as "3.0" is accepted
            ' as 3. A value too large for Integer throws on the copy-back and ends up in the
            ' Catch, returning -1.
            If (Double.TryParse(KaisouID, myID)) Then
                Select Case Kaisou_HyoujyunUser
                    Case "0"
                        Dim row As DataSet_Hyoujyun.T166Row =
                             (From c As DataSet_Hyoujyun.T166Row
                     In _Hyoujyun_T166_名称レコードのみ
                              Where c.L001_カウントNo = myID And
                         Not c.IsA007_標準ユーザーNull AndAlso
                         c.A007_標準ユーザー = Kaisou_HyoujyunUser).FirstOrDefault
                        ' The first record that matches is used. Its parent number is converted to
                        ' String on return.
                        If (row IsNot Nothing AndAlso row.IsL002_親NoNull() = False) Then
                            Return row.L002_親No
                        End If
                    Case "Z"
                        Dim row As DataSet_User.T266Row =
                             (From c As DataSet_User.T266Row
                     In _User_T266_名称レコードのみ
                              Where c.L001_カウントNo = myID And
                         Not c.IsA007_標準ユーザーNull AndAlso
                         c.A007_標準ユーザー = Kaisou_HyoujyunUser).FirstOrDefault
                        If (row IsNot Nothing AndAlso row.IsL002_親NoNull() = False) Then
                            Return row.L002_親No
                        End If
                End Select
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message,
                                 Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message,
                                 Diagnostics.EventLogEntryType.Warning, 1)
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Supplies Row_KeihikubunMaster as the detail row type, the same type getItemsSource puts into
    ''' lstMeisai.
    ''' </summary>
    Protected Overrides Function createMeisai() As Row_Select_Base
        Return New Row_KeihikubunMaster
    End Function

    Public Overrides Function 表示状態の保存(lstTvModel As List(Of TreeView_Model)) As Boolean

    End Function

#End Region

End Class

' Builds the two lists behind the orderer selection screen: a tree of hierarchy nodes in lstKaisou
' and a flat list of orderer master rows in lstMeisai. getItemsSource reads standard T146 rows and
' user T246 rows and keeps those that the current ProKubu and Program_OEM_Name allow. For products
' other than H and M2, it also keeps only orderers with a detail row under a prefecture returned
' by get単価権限内の県. The kept rows become TreeView_Model roots whose parent ID is 7. Hidden nodes
' round-trip through T304 in the Gakusyu data set: 表示状態の保存 writes them, and getItemsSource reads
' them back into B000_制御. The user tree needs ユーザー設定階層追加 to create its root row 7 and its ユーザー設定
' node before the T246 list is read.
Option Explicit On
Option Strict On

Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Model.Collections


''' <summary>
''' 内訳選択
''' </summary>
Public Class Select_ViewModel_Haccyuusya
    Inherits Select_ViewModel_Base

    ''' <summary>
    ''' Comes from the application-wide Properties bag under "dataset_gakusyu"; TryCast leaves it
    ''' Nothing if the entry is missing or of another type. Both getItemsSource and 表示状態の保存 fill and
    ''' update it through _dmGakusyu.
    ''' </summary>
    Dim _dsGakusyu As DataSet_Gakusyu = TryCast(System.Windows.Application.Current.Properties("dataset_gakusyu"), DataSet_Gakusyu)
    Dim _dmGakusyu As New DataManager_Gakusyu(CS_Gakusyu)

    ''' <summary>
    ''' The grid layout document and a column count of 3 are handed to the base class, which
    ''' presumably uses them to draw the selection grid.
    ''' </summary>
    Public Sub New()
        WindowTitle = "発注者選択"
        GcSpreadGrid_DocumentUri = "/H2.Select;component/Views/Select_HaccyuusyaView.sgxml"
        Kaisou_ColmnsCount = 3
    End Sub

    ''' <summary>
    ''' Single rows are never looked up here, so the caller always receives Nothing.
    ''' </summary>
    Public Overrides Function getItemRow(ID As String) As Row_Select_Base

        Return Nothing

    End Function

    ''' <summary>
    ''' Fills lstKaisou and lstMeisai once and reuses them afterwards. Any exception is logged as a
    ''' warning and still ends in True, so a caller can't tell a failed load from a good one.
    ''' </summary>
    Public Overrides Function getItemsSource() As Boolean

        Try


            ' The log is written in Shift_JIS, whatever the variable is called.
            Dim utf8 As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
            ' Each blnログ書出し block appends a timestamped stage marker to CT<n>.log, where n is
            ' Weekday with Sunday = 1. Each weekday therefore has its own file, and it keeps
            ' growing from week to week.
            If blnログ書出し Then
                System.IO.File.AppendAllText("CT" & Weekday(Today, vbSunday).ToString() & ".log",
                                                                   vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " 発注者getItemsSource 開始 ," & Environment.NewLine,
                                                                    utf8)
            End If
            ' Rebuilds when either cache is empty, and clears both so they stay in step. When both
            ' are already filled, the method returns at once without touching the data sets.
            If lstKaisou Is Nothing Or lstMeisai.Count < 1 Then
                lstKaisou = Nothing
                lstMeisai.Clear()
            Else
                Return True
            End If

            Dim lst階層 As IEnumerable(Of TreeView_Model) = Nothing

            Dim _vm As New ViewModel_Haccyuusya

            ' Standard (T146) section: it runs only if Fill_Kaisou succeeds, and nodes from this
            ' section carry the kind "0".
            If _vm.Fill_Kaisou Then

                Dim lst入力行 As New List(Of DataSet_Hyoujyun.T146Row)
                If _dm_Hyoujyun.GetList_T146_L000_L004_AND_UNDER_D000_AND_ORVER_D001(_ds_Hyoujyun, lst入力行, 2, 0, #4/1/2008#, #4/1/2008#) Then

                    With Me
                        Dim tvcol As New List(Of DataSet_Hyoujyun.T146Row)
                        Dim skData As New SkClasses.Common.SkStringMath.SkStringData

                        ' Filtering rules: the row whose ID is 7 is always kept. A row with no
                        ' M900 value, or with an empty "階層表示する" parameter, is kept only for
                        ' products S, R, P and T. A parameter containing Program_OEM_Name or "全て"
                        ' keeps the row for every product. Any other parameter keeps it for S, R,
                        ' P and T unless the parameter contains "建築マスター".
                        For Each nrow As DataSet_Hyoujyun.T146Row In lst入力行
                            If nrow.L001_カウントNo = 7 Then
                                tvcol.Add(nrow)
                            Else
                                If Not nrow.IsM900_M_予備1Null Then
                                    '予備1に指定があれば指定に該当するレベルだけ残す

                                    Dim prm As String = skData.PrmGet(nrow.M900_M_予備1, "階層表示する")

                                    If String.IsNullOrWhiteSpace(prm) Then
                                        Select Case ProKubu
                                            Case clsMain.emProduct.S, clsMain.emProduct.R, clsMain.emProduct.P, clsMain.emProduct.T
                                                tvcol.Add(nrow)
                                        End Select
                                        Continue For
                                    End If
                                    If prm.Contains(Program_OEM_Name) Or prm.Contains("全て") Then
                                        tvcol.Add(nrow)
                                    Else
                                        Select Case ProKubu
                                            Case clsMain.emProduct.S, clsMain.emProduct.R, clsMain.emProduct.P, clsMain.emProduct.T
                                                If Not prm.Contains("建築マスター") Then
                                                    tvcol.Add(nrow)
                                                End If
                                        End Select
                                    End If

                                Else
                                    Select Case ProKubu
                                        Case clsMain.emProduct.S, clsMain.emProduct.R, clsMain.emProduct.P, clsMain.emProduct.T
                                            tvcol.Add(nrow)
                                    End Select
                                End If
                            End If

                        Next nrow

                        Dim u_rows As New List(Of DataSet_Hyoujyun.T146Row)

                        If blnログ書出し Then
                            System.IO.File.AppendAllText("CT" & Weekday(Today, vbSunday).ToString() & ".log",
                                                   vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " 発注者getItemsSource 2 ," & Environment.NewLine,
                                                    utf8)
                        End If


                        '単価権限を持つ県を取得

                        Dim 単価 As New ViewModel_Tanka
                        Dim 権限内の県あり As Boolean = False
                        Dim list_Ken As New List(Of String) '権限内の県名

                        ' For H and M2 every filtered row is accepted. Other products ask
                        ' get単価権限内の県, which sets the flag and fills list_Ken with the prefectures
                        ' to test.
                        Select Case ProKubu
                            Case clsMain.emProduct.H, clsMain.emProduct.M2
                                権限内の県あり = True
                            Case Else
                                単価.get単価権限内の県(権限内の県あり, list_Ken)
                        End Select

                        '入力行にある県を取得
                        Dim qy As IEnumerable(Of DataSet_Hyoujyun.T146Row) =
                                   From Line As DataSet_Hyoujyun.T146Row In _ds_Hyoujyun.T146
                                   Where Line.L004_0階層1明細 = 1 _
                                   AndAlso Not Line.IsA010_内訳表IDNull

                        If 権限内の県あり Then
                            u_rows = tvcol.ToList
                        Else
                            ' An orderer is kept if, for any permitted prefecture name, a detail
                            ' row has an A010 starting with "1" followed by that name. That detail
                            ' row must sit directly under the orderer, or under one of the
                            ' orderer's children in tvcol. For example, if list_Ken holds "K", a
                            ' detail row with A010 "1K…" under a child of orderer 12 keeps orderer
                            ' 12. Only these two levels are searched.
                            For Each nrow_haccyuusya As DataSet_Hyoujyun.T146Row In tvcol


                                For Each Kenmei As String In list_Ken

                                    Dim flg県あり As Boolean = False

                                    '当該発注者配下にある県の数
                                    If (From nrow As DataSet_Hyoujyun.T146Row
                                        In qy
                                        Where nrow.L002_親No = nrow_haccyuusya.L001_カウントNo AndAlso nrow.A010_内訳表ID.StartsWith("1" & Kenmei)).Count > 0 Then

                                        flg県あり = True
                                    Else

                                        Dim aaa As IEnumerable(Of DataSet_Hyoujyun.T146Row) =
                                            From nrow As DataSet_Hyoujyun.T146Row
                                            In tvcol
                                            Where nrow.L002_親No = nrow_haccyuusya.L001_カウントNo

                                        For Each nrow_Ken As DataSet_Hyoujyun.T146Row In aaa
                                            '当該発注者配下の工種にある県の数
                                            With nrow_Ken
                                                If (From nrow As DataSet_Hyoujyun.T146Row
                                                    In qy
                                                    Where nrow.L002_親No = .L001_カウントNo AndAlso nrow.A010_内訳表ID.StartsWith("1" & Kenmei)).Count > 0 Then

                                                    flg県あり = True
                                                    ' Leaves only the child loop; the current
                                                    ' prefecture's result is then checked below.
                                                    Exit For

                                                End If
                                            End With
                                        Next nrow_Ken
                                    End If


                                    '当該発注者が当該県の権限を持っているか

                                    If flg県あり Then
                                        u_rows.Add(nrow_haccyuusya)
                                        ' Stops at the first matching prefecture, so each orderer
                                        ' is added to u_rows at most once.
                                        Exit For
                                    End If

                                Next Kenmei

                            Next '発注者3
                        End If

                        If blnログ書出し Then
                            System.IO.File.AppendAllText("CT" & Weekday(Today, vbSunday).ToString() & ".log",
                                                    vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " 発注者getItemsSource 3 ," & Environment.NewLine,
                                                     utf8)
                        End If


                        '学習対象フラグ
                        If _dmGakusyu.T304_FillBy_L000_L001(_dsGakusyu, 1, 2) Then
                            For Each it As DataSet_Hyoujyun.T146Row In u_rows
                                With it
                                    If (From xrow As DataSet_Gakusyu.T304Row
                                        In _dsGakusyu.T304
                                        Where xrow.L002_階層ID = .L001_カウントNo).Count > 0 Then

                                        .B000_制御 = 0

                                    Else

                                        .B000_制御 = 255

                                    End If

                                End With

                            Next


                        End If


                        ' Wraps every kept row in a flat model. The CBool of B000_制御 sits in the
                        ' argument position where the projection below passes _Visible.
                        Dim tv As IEnumerable(Of TreeView_Model) =
                                            From Line As DataSet_Hyoujyun.T146Row In u_rows
                                            Select New TreeView_Model("0",
                                                CStr(Line.L001_カウントNo), CStr(Line.L002_親No),
                                                Line.L003_行, 0, False, Line.M010_階層名, Line, CBool(Line.B000_制御), "")

                        ' Only nodes whose parent is 7 become top-level entries, ordered by
                        ' L003_行. Each entry also gets the full flat list, from which its
                        ' descendants can be found. CDbl works because the IDs were produced by
                        ' CStr of integers.
                        Dim tvSorted As IEnumerable(Of TreeView_Model) =
                                            From Line As TreeView_Model In tv
                                            Where CDbl(Line._ParentID) = 7
                                            Order By Line._Line
                                            Select New TreeView_Model("0",
                                                Line._ID, Line._ParentID, Line._Line, Line._Level, Line._Expand, Line._Text, Line._Item,
                                                tv.ToList, Line._Visible, "")

                        ' Materialises the roots now, so the colour codes set below stay on these
                        ' same objects instead of being lost when the query is re-run.
                        tvSorted = tvSorted.ToList()

                        ' lst階層 is still Nothing here, so the standard roots become the start of
                        ' the list; the same pattern in the user section appends to whatever this
                        ' produced.
                        If tvSorted.Count > 0 Then
                            If lst階層 Is Nothing Then
                                lst階層 = tvSorted
                            ElseIf lst階層.Count < 1 Then
                                lst階層 = tvSorted

                            Else
                                lst階層 = lst階層.Concat(tvSorted)

                            End If

                        End If


                        ' Colours only top-level standard nodes by the suffix of their text. Names
                        ' ending in 県, 北海道, 東京都, 大阪府 or 京都府 get one colour, names ending in 市 or 町
                        ' get a second, and all others a third. User nodes are appended later and
                        ' so are not coloured here.
                        If lst階層 IsNot Nothing Then
                            For Each tvSub As TreeView_Model In lst階層
                                If tvSub._Text.EndsWith("県") _
                                    Or tvSub._Text.EndsWith("北海道") _
                                    Or tvSub._Text.EndsWith("東京都") _
                                    Or tvSub._Text.EndsWith("大阪府") _
                                    Or tvSub._Text.EndsWith("京都府") Then
                                    tvSub._Background_ColorCode = "#FFCFF1FD"
                                ElseIf tvSub._Text.EndsWith("市") _
                                    Or tvSub._Text.EndsWith("町") Then
                                    tvSub._Background_ColorCode = "#FFEDFFDA"
                                Else
                                    tvSub._Background_ColorCode = "#FFFFFFDE"
                                End If
                            Next tvSub
                        End If


                        If blnログ書出し Then
                            System.IO.File.AppendAllText("CT" & Weekday(Today, vbSunday).ToString() & ".log",
                                                   vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " 発注者getItemsSource 4 ," & Environment.NewLine,
                                                    utf8)
                        End If
                    End With

                End If
            End If

            Dim lstユーザー設定 As New List(Of DataSet_User.T246Row)
            ' User (T246) section: the same steps as the standard section, but without product,
            ' OEM or prefecture filtering, and its nodes carry the kind "Z".
            If _vm.Fill_UserKaisou Then
                '発注者に直接つける階層
                ユーザー設定階層追加()
                ' The T246 rows are read only after ユーザー設定階層追加 has saved root row 7 and the ユーザー設定
                ' node, so that node is included. The helper's return value is not used.
                If _dm_User.GetList_T246_L000_L004_AND_UNDER_D000_AND_ORVER_D001(_ds_User, lstユーザー設定, 2, 0, #4/1/2008#, #4/1/2008#) Then

                    With Me

                        '学習対象フラグ
                        If _dmGakusyu.T304_FillBy_L000_L001(_dsGakusyu, 1, 2) Then
                            For Each it As DataSet_User.T246Row In lstユーザー設定
                                With it
                                    If (From xrow As DataSet_Gakusyu.T304Row
                                        In _dsGakusyu.T304
                                        Where xrow.L002_階層ID = .L001_カウントNo).Count > 0 Then

                                        .B000_制御 = 0

                                    Else

                                        .B000_制御 = 255

                                    End If

                                End With

                            Next


                        End If

                        If blnログ書出し Then
                            System.IO.File.AppendAllText("CT" & Weekday(Today, vbSunday).ToString() & ".log",
                                                   vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " 発注者getItemsSource 5 ," & Environment.NewLine,
                                                    utf8)
                        End If


                        Dim tv As IEnumerable(Of TreeView_Model) =
                                           From Line As DataSet_User.T246Row In lstユーザー設定
                                           Select New TreeView_Model("Z",
                                               CStr(Line.L001_カウントNo), CStr(Line.L002_親No),
                                               Line.L003_行, 0, False, Line.M010_階層名, Line, CBool(Line.B000_制御), "")

                        ' Unlike the standard roots, these stay a deferred query, so each
                        ' enumeration of lstKaisou builds new model objects for the user nodes.
                        Dim tvSorted As IEnumerable(Of TreeView_Model) =
                                           From Line As TreeView_Model In tv
                                           Where CDbl(Line._ParentID) = 7
                                           Order By Line._Line
                                           Select New TreeView_Model("Z",
                                               Line._ID, Line._ParentID, Line._Line, Line._Level, Line._Expand, Line._Text, Line._Item,
                                               tv.ToList, Line._Visible, "")

                        If tvSorted.Count > 0 Then
                            If lst階層 Is Nothing Then
                                lst階層 = tvSorted
                            ElseIf lst階層.Count < 1 Then
                                lst階層 = tvSorted

                            Else
                                lst階層 = lst階層.Concat(tvSorted)

                            End If

                        End If


                        If blnログ書出し Then
                            System.IO.File.AppendAllText("CT" & Weekday(Today, vbSunday).ToString() & ".log",
                                                   vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " 発注者getItemsSource 6 ," & Environment.NewLine,
                                                    utf8)
                        End If


                    End With

                End If
            End If

            ' Publishes the combined tree; it stays Nothing if neither section produced any roots.
            lstKaisou = lst階層

            ' Master rows are loaded only while lstMeisai is empty. A row with a blank 明細表示する, or
            ' one containing Program_OEM_Name, is always added. Otherwise it is added only for S,
            ' R, P and T, and only when the value lacks "建築マスター"; this list has no "全て" rule.
            If lstMeisai.Count <= 0 Then
                If _vm.Get_clt発注者マスター Then
                    If _vm._clt発注者マスター.Count > 0 Then
                        For Each rowMaster As row_HaccyuusyaMaster In _vm._clt発注者マスター
                            If String.IsNullOrWhiteSpace(rowMaster.明細表示する) Then
                                lstMeisai.Add(rowMaster)
                            ElseIf rowMaster.明細表示する.Contains(Program_OEM_Name) Then
                                lstMeisai.Add(rowMaster)
                            Else
                                Select Case ProKubu
                                    Case clsMain.emProduct.S, clsMain.emProduct.R, clsMain.emProduct.P, clsMain.emProduct.T
                                        If Not rowMaster.明細表示する.Contains("建築マスター") Then
                                            lstMeisai.Add(rowMaster)
                                        End If
                                End Select
                            End If
                        Next rowMaster

                        If blnログ書出し Then
                            System.IO.File.AppendAllText("CT" & Weekday(Today, vbSunday).ToString() & ".log",
                                                   vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " 発注者getItemsSource 7 ," & Environment.NewLine,
                                                    utf8)
                        End If
                    End If
                Else
                    ' Only a failure of Get_clt発注者マスター shows a message; an empty master collection
                    ' silently leaves lstMeisai empty.
                    System.Windows.MessageBox.Show("発注者マスターの読み込みに失敗しました。")
                End If
            End If

        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Details are loaded all at once in getItemsSource, so nothing is added per parent and the
    ''' call always reports success.
    ''' </summary>
    Public Overrides Function addlstMeisai(parentID As String) As Boolean

        Return True

    End Function

    ''' <summary>
    ''' ユーザー設定階層を追加する処理
    ''' </summary>
    Private Function ユーザー設定階層追加() As String


        ' Ensures that design number 2 in the shared user data set has root row 7 and a ユーザー設定
        ' node under it, saving each new row at once. Returns that node's ID as a string, or ""
        ' after a logged exception.
        Try

            Dim dsUser As DataSet_User = CType(Windows.Application.Current.Properties("dataset_user"), DataSet_User)
            Dim ユーザー設定階層存在チェック As IEnumerable(Of DataSet_User.T246Row) =
                    From Line As DataSet_User.T246Row In dsUser.T246
                    Where Line.L000_設計書No = 2 AndAlso Line.L001_カウントNo = 7

            ' Root row 7 is created only when missing. It is named 標準, has parent 2 and row 1, and
            ' is valid from 1997/01/01 to 2099/12/31; user roots are later chosen by having parent
            ' 7.
            If ユーザー設定階層存在チェック.FirstOrDefault Is Nothing Then

                Dim dmUser As New DataManager_User(CS_User)

                Dim newT246Row As DataSet_User.T246Row = Nothing
                newT246Row = dsUser.T246.NewT246Row
                newT246Row.L000_設計書No = 2
                newT246Row.L001_カウントNo = 7
                newT246Row.D000_運用開始年月 = CDate("1997/01/01")
                newT246Row.D001_有効終了年月 = CDate("2099/12/31")
                newT246Row.L002_親No = 2
                newT246Row.L003_行 = 1
                newT246Row.L004_0階層1明細 = 0
                newT246Row.M010_階層名 = "標準"
                dmUser.AddRow_T246(dsUser, newT246Row)

                dmUser.T246_Update(dsUser)
            End If

            Dim ユーザー設定Tree存在チェック As IEnumerable(Of DataSet_User.T246Row) =
                From Line As DataSet_User.T246Row In dsUser.T246
                Where Line.L000_設計書No = 2 AndAlso Line.L001_カウントNo >= 10000 AndAlso Not Line.IsM010_階層名Null AndAlso Line.M010_階層名 = "ユーザー設定"

            ' FirstOrDefault on the integer IDs gives 0 when no such node exists, and 0 is never a
            ' valid ID here because the query requires at least 10000.
            Dim ユーザー設定の行番号 As Integer = ユーザー設定Tree存在チェック.Select(Function(c) c.L001_カウントNo).FirstOrDefault

            ' A missing node is created with the fixed ID and row 10000. This assumes 10000 is
            ' still free, which differs from the max + 1 rule in 旧単価パターン階層追加.
            If ユーザー設定の行番号 = 0 Then

                Dim dmUser As New DataManager_User(CS_User)

                Dim newT246Row As DataSet_User.T246Row = Nothing
                newT246Row = dsUser.T246.NewT246Row
                newT246Row.L000_設計書No = 2
                newT246Row.L001_カウントNo = 10000
                newT246Row.D000_運用開始年月 = CDate("1997/01/01")
                newT246Row.D001_有効終了年月 = CDate("2099/12/31")
                newT246Row.L002_親No = 7
                newT246Row.L003_行 = 10000
                ユーザー設定の行番号 = 10000
                newT246Row.L004_0階層1明細 = 0
                newT246Row.M010_階層名 = "ユーザー設定"
                dmUser.AddRow_T246(dsUser, newT246Row)

                dmUser.T246_Update(dsUser)

            End If


            Return ユーザー設定の行番号.ToString

        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""

        End Try

    End Function
    ''' <summary>
    ''' 旧単価パターン階層を追加する処理
    ''' </summary>
    Public Function 旧単価パターン階層追加() As String


        ' Finds or creates the 旧単価パターン node under root 7 and returns its ID as a string. Any
        ' exception is logged and the method falls through to return "".
        Try

            Dim dsUser As DataSet_User = CType(Windows.Application.Current.Properties("dataset_user"), DataSet_User)
            Dim ユーザー設定階層存在チェック As IEnumerable(Of DataSet_User.T246Row) =
                    From Line As DataSet_User.T246Row In dsUser.T246
                    Where Line.L000_設計書No = 2 AndAlso Line.L001_カウントNo >= 10000

            ' When the shared data set has no user-range rows, _dm_User fills _ds_User for design
            ' number 2 before the name is searched.
            If ユーザー設定階層存在チェック.Count < 1 Then
                Call _dm_User.T246_Fill_L000(_ds_User, 2)
            End If

            Dim ユーザー設定Tree存在チェック As IEnumerable(Of DataSet_User.T246Row) =
                From Line As DataSet_User.T246Row In dsUser.T246
                Where Line.L000_設計書No = 2 AndAlso Line.L001_カウントNo >= 10000 AndAlso Not Line.IsM010_階層名Null AndAlso Line.M010_階層名 = "旧単価パターン"

            ' As in ユーザー設定階層追加, 0 here means no node named 旧単価パターン was found.
            Dim 旧単価パターンの行番号 As Integer = ユーザー設定Tree存在チェック.Select(Function(c) c.L001_カウントNo).FirstOrDefault

            If 旧単価パターンの行番号 = 0 Then

                Dim dmUser As New DataManager_User(CS_User)

                Dim newT246Row As DataSet_User.T246Row = Nothing
                Dim R As Integer = 0

                newT246Row = dsUser.T246.NewT246Row
                newT246Row.L000_設計書No = 2

                ' The new ID is one past the highest user ID, e.g. 10000 and 10003 present gives
                ' 10004. With no such row, 10000 is taken as the highest, so the new ID is 10001.
                R = (From Line As DataSet_User.T246Row In dsUser.T246
                     Where Line.L000_設計書No = 2 AndAlso Line.L001_カウントNo >= 10000
                     Select Line.L001_カウントNo).DefaultIfEmpty(10000).Max + 1

                newT246Row.L001_カウントNo = R

                newT246Row.D000_運用開始年月 = CDate("1997/01/01")
                newT246Row.D001_有効終了年月 = CDate("2099/12/31")
                newT246Row.L002_親No = 7
                ' The row number reuses the new ID, so user nodes sort under root 7 in creation
                ' order.
                newT246Row.L003_行 = R
                旧単価パターンの行番号 = R
                newT246Row.L004_0階層1明細 = 0
                newT246Row.M010_階層名 = "旧単価パターン"
                dmUser.AddRow_T246(dsUser, newT246Row)

                dmUser.T246_Update(dsUser)

            End If


            Return 旧単価パターンの行番号.ToString


        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Returns a node's parent ID as a string. KaisouID must be numeric and Kaisou_HyoujyunUser
    ''' chooses the table: "0" for standard T146 and "Z" for user T246. Any other kind, an unknown
    ''' ID, a null parent or a parse error gives "-1".
    ''' </summary>
    Public Overrides Function getKaisou_ParentID(KaisouID As String, Kaisou_HyoujyunUser As String) As String
        Dim Kaisou_標準ユーザー As String = Kaisou_HyoujyunUser


        Try

            Dim 階層ID As Integer = CInt(KaisouID)

            Select Case Kaisou_標準ユーザー
                Case "0"   '標準

                    ' A007_標準ユーザー must equal the requested kind, so an ID that exists only with
                    ' the other kind is not matched.
                    Dim row表単 As DataSet_Hyoujyun.T146Row =
                            (From nrow In _ds_Hyoujyun.T146
                             Where nrow.L001_カウントNo = 階層ID And
                              Not nrow.IsA007_標準ユーザーNull AndAlso nrow.A007_標準ユーザー = Kaisou_標準ユーザー).FirstOrDefault

                    If Not row表単 Is Nothing Then
                        If Not row表単.IsL002_親NoNull Then

                            Return CStr(row表単.L002_親No)

                        End If
                    End If

                Case "Z"   'ユーザー設定

                    ' The shared user data set is filled on demand when its T246 table is empty,
                    ' so a lookup can work before any tree has been built.
                    Dim dsUser As DataSet_User = CType(Windows.Application.Current.Properties("dataset_user"), DataSet_User)
                    If dsUser.T246.Count < 1 Then
                        Dim dmUser As New DataManager_User(CS_User)
                        dmUser.T246_Fill(dsUser)
                    End If
                    Dim row_User As DataSet_User.T246Row =
                            (From nrow In dsUser.T246
                             Where nrow.L001_カウントNo = 階層ID And
                              Not nrow.IsA007_標準ユーザーNull AndAlso nrow.A007_標準ユーザー = Kaisou_標準ユーザー).FirstOrDefault
                    If Not row_User Is Nothing Then
                        If Not row_User.IsL002_親NoNull Then

                            Return CStr(row_User.L002_親No)

                        End If

                    End If
            End Select
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try


        Return CStr(-1)

    End Function
    ''' <summary>
    ''' Gives the base class a blank master row of the same type that getItemsSource puts into
    ''' lstMeisai.
    ''' </summary>
    Protected Overrides Function createMeisai() As Row_Select_Base

        Return New row_HaccyuusyaMaster

    End Function

    ''' <summary>
    ''' Replaces the saved hidden-node list for keys 1 and 2: existing rows are deleted, the table
    ''' is refilled, and one row is added per model whose _Visible is False. Returns False after a
    ''' logged exception.
    ''' </summary>
    Public Overrides Function 表示状態の保存(lstTvModel As List(Of TreeView_Model)) As Boolean


        Try


            ' The delete runs before the refill, so the table should come back without the old
            ' rows and each save fully replaces the previous one.
            _dmGakusyu.ADO_Delete_T304_L000_L001(1, 2)
            _dmGakusyu.T304_FillBy_L000_L001(_dsGakusyu, 1, 2)

            For Each it As TreeView_Model In lstTvModel
                With it

                    If Not ._Visible Then

                        Dim row As DataSet_Gakusyu.T304Row = _dsGakusyu.T304.NewT304Row
                        row.B000_制御 = 0
                        row.L000_年度 = 1
                        row.L001_No = 2
                        ' I000_区分 records the kind: 0 for "0" and 1 for "Z". Any other kind leaves
                        ' the column at its default, and getItemsSource matches on ID alone.
                        Select Case ._HyoujyunUser
                            Case "0"
                                row.I000_区分 = 0
                            Case "Z"
                                row.I000_区分 = 1
                        End Select
                        ' CInt throws on a non-numeric ID, and the catch then returns False
                        ' without writing anything.
                        row.L002_階層ID = CInt(._ID)
                        row.I010_Key = 0
                        row.L010_Col = 0
                        row.L011_Row = 0

                        _dsGakusyu.T304.AddT304Row(row)
                    End If

                End With
            Next
            ' The update runs only when the table holds at least one row, so saving with every
            ' node visible sends nothing to the database.
            If _dsGakusyu.T304.Count > 0 Then _dmGakusyu.T304_Update(_dsGakusyu)
            Return True


        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try

    End Function


End Class

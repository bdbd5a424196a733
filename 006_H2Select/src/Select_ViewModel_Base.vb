' Abstract base view-model for a selection screen: derived classes supply detail rows and
' hierarchy data through MustOverride and Overridable hooks, and the base class turns them into a
' two-level tree (lstKaisou) and a flat row list (lstMeisai). A hierarchy priority dictionary is
' built from a parameter string and T116/T156 rows, or from display settings. Search targets are
' cached in a tab-separated Shift_JIS text file plus a hierarchy file under the OEM folder's
' "Ct標準" directory, and also in Application.Current.Properties under _検索対象_明細_ModelName. After
' that, an AI unit-price file is registered. Shared objects (datasets, logs, protection info) are
' read from Application.Current.Properties when an instance is constructed.
Option Strict On

Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2.Kiniri
Imports SkClasses.Model.Collections
Imports System.IO
Imports System.Windows
Imports H2Classes.Python


Public MustInherit Class Select_ViewModel_Base

    ''' <summary>
    ''' 大項目に使う値を取得します
    ''' </summary>
    Public Property lstKaisou As IEnumerable(Of TreeView_Model)
    ''' <summary>
    ''' SpreadSheets単価情報の、大項目を記録する列の数
    ''' </summary>
    Public Property Kaisou_ColmnsCount As Integer = 2

    ''' <summary>
    ''' 表示する明細を記録するリスト
    ''' </summary>
    Public Property lstMeisai As New List(Of Row_Select_Base)

    ''' <summary>
    ''' Raised only when the setter below accepts the new date; setting the same valid date again
    ''' still raises it.
    ''' </summary>
    Public Event 歩掛年月日の変更()

    Public Property 歩掛年月日 As DateTime

        Get
            Return _歩掛年月日
        End Get

        Set(value As DateTime)
            ' Both bounds are exclusive, so exactly 1900-01-01 00:00 and 2999-12-31 00:00 are
            ' rejected, while 2999-12-30 is accepted; a rejected value is silently ignored,
            ' leaving the old date and raising no event.
            If DateTime.Compare(New DateTime(1900, 1, 1), value) < 0 And DateTime.Compare(value, New DateTime(2999, 12, 31)) < 0 Then
                _歩掛年月日 = value
                RaiseEvent 歩掛年月日の変更()

            End If
        End Set

    End Property
    ''' <summary>
    ''' Holds DateTime.MinValue until a date passes the range check in the setter.
    ''' </summary>
    Private _歩掛年月日 As DateTime

    Public Property 設計書ID As String
    Public Property 積算ID As String


    Public MustOverride Function getItemRow(ByVal ID As String) As Row_Select_Base

    Public MustOverride Function getItemsSource() As Boolean

    Public MustOverride Function addlstMeisai(ByVal parentID As String) As Boolean

    Public MustOverride Function getKaisou_ParentID(ByVal KaisouID As String, ByVal Kaisou_HyoujyunUser As String) As String

    ''' <summary>
    ''' Base overload returns Nothing; only derived classes that need the date-specific lookup
    ''' override it.
    ''' </summary>
    Public Overridable Function getItemRow(ByVal ID As String, ByVal 歩掛年月日 As DateTime) As Row_Select_Base
        Return Nothing
    End Function


    ''' <summary>
    ''' Return Nothing in a Boolean function yields False, so this default reports failure unless
    ''' overridden; the same holds for UpdateDB_階層.
    ''' </summary>
    Friend Overridable Function getItemsSource_Meisai() As Boolean
        Return Nothing
    End Function

    Friend Overridable Function UpdateDB_階層() As Boolean
        Return Nothing
    End Function

    Public Property GcSpreadGrid_DocumentUri As String

    Public Property WindowTitle As String = ""

    Public Property Autofit0Colmn As Boolean = True

    ''' <summary>
    ''' Either the literal "設計書の表示非表示設定" or a "|"-separated list of level names; set_dicユーザー階層優先度
    ''' chooses its mode from this value.
    ''' </summary>
    Public _ユーザー階層優先順_パラメータセンター As String
    ''' <summary>
    ''' Space-separated level names, passed to get表示設定を見て階層名を置換 when the display-setting mode is
    ''' active.
    ''' </summary>
    Public _ユーザー階層_表示非表示 As String
    Public _起動時標準階層指定 As String
    Public T030_設計書インスタンス As H2Classes.ViewModel.ViewModel_T030_設計書

    ''' <summary>
    ''' set標準階層を含める reads Count on this result, so a derived class that uses that method is expected
    ''' to return a list rather than this default Nothing.
    ''' </summary>
    Friend Overridable Function get標準階層() As List(Of 階層区分)
        Return Nothing
    End Function


    ''' <summary>
    ''' Field initializers run in declaration order at construction; TryCast leaves a field Nothing
    ''' when the key is missing, while the CType lines throw on a wrong type, and lines below
    ''' dereference Global_Variable, so "variable" must already be stored.
    ''' </summary>
    Protected Global_Variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
    Protected Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Protected _ds_Hyoujyun As DataSet_Hyoujyun = CType(Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
    Protected _dm_Hyoujyun As DataManager_Hyoujyun = New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
    Protected _ds_User As DataSet_User = CType(Application.Current.Properties("dataset_user"), DataSet_User)
    Protected _dm_User As DataManager_User = New DataManager_User(Global_Variable.CS_User)
    Protected myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Protected myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
    ''' <summary>
    ''' When True, the text and Structure loaders append start/finish timestamps to
    ''' CT&lt;weekday&gt;.log in the current directory, where the weekday is 1 for Sunday through 7
    ''' for Saturday (a Wednesday gives CT4.log).
    ''' </summary>
    Protected blnログ書出し As Boolean = False
    Protected _RootTreeViewModel As TreeView_Model
    ''' <summary>
    ''' Its _Text values decide which top-level nodes set階層選択初期値 checks.
    ''' </summary>
    Public _lst起動時階層 As List(Of TreeView_Model)
    ''' <summary>
    ''' Maps a level name (or a whole comma entry) to its priority number; cleared and rebuilt by
    ''' each set_dicユーザー階層優先度 call.
    ''' </summary>
    Friend _dic表示県単価階層 As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' Key into Application.Current.Properties and base name of the cached text files; both loaders
    ''' refuse to run when it is blank.
    ''' </summary>
    Protected _検索対象_明細_ModelName As String

    ''' <summary>
    ''' Factory called once per TreeTable row by TreeTableConverter, so each derived class decides
    ''' the concrete row type.
    ''' </summary>
    Protected MustOverride Function createMeisai() As Row_Select_Base

    ''' <summary>
    ''' Resolves a parent ID from rows whose KaisouID was filled by TreeTableConverter (the level-2
    ''' node ID); when no row's ID matches, it falls back to string rules on KaisouID itself.
    ''' </summary>
    Protected Function TreeTable_getKaisou_ParentID(ByVal listTreeTable As List(Of TreeTable_Model), ByVal KaisouID As String) As String

        Dim ret As String
        '作成した木構造のTreeTable_Modelリストから親IDを逆引して最終階層を作成します
        Dim ttmodel = (From m In listTreeTable
                       Where m.ID = KaisouID).FirstOrDefault

        If ttmodel IsNot Nothing Then
            ret = ttmodel.KaisouID
        Else
            '一致する項目がない場合
            If KaisouID Is Nothing Then
                ret = ""
            Else
                Dim myStr() As String = KaisouID.Split("-"c)
                ' Only the first two "-" parts are used: "15-2" becomes "15-1", "15-2-3" also
                ' becomes "15-1", while "abc" or "15-x" are returned unchanged.
                If myStr.Length > 1 AndAlso IsNumeric(myStr(1)) Then
                    ret = myStr(0) & "-" & CStr(CDbl(myStr(1)) - 1)
                Else
                    ret = KaisouID
                End If
            End If

        End If

        Return ret

    End Function


    ''' <summary>
    ''' Groups rows by (Level1, Level2) and, per group, obtains a level-1 node and a level-2 child
    ''' whose IDs are the group's first row ID plus "-1" and "-2"; every row then becomes a detail
    ''' row hanging under that level-2 node.
    ''' </summary>
    Protected Function TreeTableConverter(ByVal listTreeTable As List(Of TreeTable_Model)) As Boolean
        Try
            Dim qGroup = From m In listTreeTable
                         Group m By m.Level1, m.Level2 Into Group
            Dim ocKaisou As New ObjectModel.ObservableCollection(Of TreeView_Model)
            Dim cTreeModel As New TreeView_Model_List


            For Each storeGroup In qGroup
                Dim tvmodel As TreeView_Model = cTreeModel.Search_Add(ocKaisou, storeGroup.Group.First.ID & "-1",
                                                                                     storeGroup.Level1, storeGroup.Group.First.ID, 0, "0")

                Dim itemTreeModel = tvmodel.Children
                Dim tvmodelChild As TreeView_Model = cTreeModel.Search_Add(itemTreeModel, storeGroup.Group.First.ID & "-2",
                                                                                     storeGroup.Level2, tvmodel._ID, 1, "0")
                ' The child collection handed to Search_Add is assigned back to Children before
                ' rows are attached.
                tvmodel.Children = itemTreeModel
                For Each ttmodel In storeGroup.Group
                    Dim itemMeisai = createMeisai()
                    itemMeisai.ID = ttmodel.ID
                    itemMeisai.Name = ttmodel.Name
                    ' Every row produced here is marked "0" for both HyoujyunUser and
                    ' Kaisou_HyoujyunUser.
                    itemMeisai.HyoujyunUser = "0"
                    itemMeisai.Kaisou_HyoujyunUser = "0"
                    itemMeisai.Kaisou_ID = ttmodel.ID
                    itemMeisai.Kaisou_ParentID = tvmodelChild._ID
                    itemMeisai.KeyWord = ttmodel.KeyWord
                    ' The caller's TreeTable_Model objects are modified too: Kaisou_ParentID gets
                    ' the level-1 ID and KaisouID the level-2 ID, which
                    ' TreeTable_getKaisou_ParentID later reads back.
                    ttmodel.Kaisou_ParentID = tvmodel._ID
                    ttmodel.KaisouID = tvmodelChild._ID
                    ' lstMeisai is appended to and never cleared here, so calling this twice
                    ' doubles the rows.
                    lstMeisai.Add(itemMeisai)
                Next
            Next

            ' Only the root collection is kept; level-2 nodes are reachable only through each
            ' node's Children.
            lstKaisou = ocKaisou.ToList
            Return True
        Catch ex As Exception
            ' Any exception is swallowed; rows added to lstMeisai before the failure stay there
            ' while lstKaisou keeps its old value.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Empty hook returning False; getItemsSource_Meisai_テキスト対応版 calls it with the open save-file
    ''' writer and expects dic階層 filled with keys of the form "&lt;prefix&gt;_&lt;name&gt;".
    ''' </summary>
    Protected Overridable Function 明細_Fillとテキスト保存(ByRef sw As StreamWriter,
                             ByRef lst_検索対象明細_Model As List(Of KensakuTaisyoMeisai_Model),
                             ByRef dic階層All As Dictionary(Of String, Integer)) As Boolean
    End Function

    Protected Overridable Function 明細_FillとStructureセット(ByRef lst_検索対象明細_Model As List(Of KensakuTaisyoMeisai_Model_Structure)) As Boolean
    End Function

    ''' <summary>
    ''' Clears the check on every top-level node, then checks those whose _Text equals any startup
    ''' level's _Text; child nodes are not compared, and errors are only logged.
    ''' </summary>
    Public Overridable Sub set階層選択初期値()

        Try

            For Each item In lstKaisou
                item.IsCheckBoxSelected = False
            Next
            Dim qItemCheck = From m In lstKaisou
                             Where _lst起動時階層.Select(Function(a) a._Text).Contains(m._Text)

            Dim tvModlelList As New TreeView_Model_List
            tvModlelList.set_IsCheckBoxSelected_ALL(qItemCheck.ToList)

        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)

        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds _dic表示県単価階層 from either display settings or the "|" list, returning False after
    ''' logging on any exception, which can leave the dictionary partly filled.
    ''' </summary>
    Protected Function set_dicユーザー階層優先度(ByVal マスター区分 As String, ByVal qT116_チェック As IEnumerable(Of DataSet_Hyoujyun.T116Row), ByVal qT156_チェック As IEnumerable(Of DataSet_Hyoujyun.T156Row)) As Boolean
        '表示非表示設定の内容に応じて以下を設定
        Try
            'まずは表示非表示設定を確認し 階層名を置換

            Dim lst階層名置換後 = New List(Of String)
            If _ユーザー階層優先順_パラメータセンター = "設計書の表示非表示設定" Then
                get表示設定を見て階層名を置換(_ユーザー階層_表示非表示, lst階層名置換後)
            End If

            '既存データは登録をクリア
            _dic表示県単価階層.Clear()

            Dim level As Integer = 1
            ' Outside the display-setting mode the replacement list is never filled, so this test
            ' reduces to the mode check.
            If lst階層名置換後.Count < 1 And _ユーザー階層優先順_パラメータセンター <> "設計書の表示非表示設定" Then
                ' Each entry advances level once at the end of the loop (comma entries advance it
                ' one extra time): for "A|B,C|全て", matches of A get 1, "B,C" itself gets 2,
                ' matches of B get 3, and "追加=data" rows get 4.
                Dim arr階層 As String() = _ユーザー階層優先順_パラメータセンター.Split("|"c)
                For Each myLevel As String In arr階層

                    ' Master kinds D/E read T116 and B/C read T156; any other kind adds nothing
                    ' but still consumes a level number.
                    Select Case マスター区分
                        Case "D", "E"
                            Dim qT116_Filter = From item In qT116_チェック
                                               Where item.L002_親No = 7

                            Dim qT116_Filter2 As IEnumerable(Of DataSet_Hyoujyun.T116Row)
                            ' Adjacent pipes such as "A||B" produce empty entries, which select
                            ' the same "追加=data" rows as "全て".
                            If String.IsNullOrEmpty(myLevel) Or myLevel = "全て" Then
                                qT116_Filter2 = From item In qT116_Filter
                                                Where Not item.IsM900_M_予備1Null AndAlso item.M900_M_予備1.Contains("追加=data")
                            ElseIf myLevel.IndexOf(",") > 0 Then
                                ' Dictionary.Add throws if the same comma entry appears twice,
                                ' ending the whole method with False; only the part before the
                                ' first comma is matched against level names.
                                _dic表示県単価階層.Add(myLevel, level)
                                level += 1
                                qT116_Filter2 = From item In qT116_Filter
                                                Where item.M010_階層名_機械運転明細50Byte以内 Like "*" & Split(myLevel, ",")(0) & "*"
                            Else
                                ' Like treats *, ?, # and [ ] in the entry as pattern characters,
                                ' and a name already in the dictionary keeps its first, lower
                                ' level.
                                qT116_Filter2 = From item In qT116_Filter
                                                Where item.M010_階層名_機械運転明細50Byte以内 Like "*" & myLevel & "*"
                            End If

                            For Each item As DataSet_Hyoujyun.T116Row In qT116_Filter2
                                If Not _dic表示県単価階層.ContainsKey(item.M010_階層名_機械運転明細50Byte以内) Then
                                    _dic表示県単価階層.Add(item.M010_階層名_機械運転明細50Byte以内, level)
                                End If
                            Next
                        Case "B", "C"
                            Dim qT156_Filter = From item In qT156_チェック
                                               Where item.L002_親No = 7

                            Dim qT156_Filter2 As IEnumerable(Of DataSet_Hyoujyun.T156Row)
                            If String.IsNullOrEmpty(myLevel) Or myLevel = "全て" Then
                                qT156_Filter2 = From item In qT156_Filter
                                                Where Not item.IsM900_M_予備1Null AndAlso item.M900_M_予備1.Contains("追加=data")
                            ElseIf myLevel.IndexOf(",") > 0 Then
                                _dic表示県単価階層.Add(myLevel, level)
                                level += 1
                                qT156_Filter2 = From item In qT156_Filter
                                                Where item.M010_階層名 Like "*" & Split(myLevel, ",")(0) & "*"
                            Else
                                qT156_Filter2 = From item In qT156_Filter
                                                Where item.M010_階層名 Like "*" & myLevel & "*"
                            End If

                            For Each item As DataSet_Hyoujyun.T156Row In qT156_Filter2
                                If Not _dic表示県単価階層.ContainsKey(item.M010_階層名) Then
                                    _dic表示県単価階層.Add(item.M010_階層名, level)
                                End If
                            Next
                    End Select

                    level += 1
                Next
            ElseIf _ユーザー階層優先順_パラメータセンター = "設計書の表示非表示設定" Then
                ' Levels follow list order starting at 1; a repeated name makes Add throw and the
                ' method return False.
                For Each myLevel As String In lst階層名置換後
                    _dic表示県単価階層.Add(myLevel, level)
                    level += 1
                Next
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Builds the display-ordered level name list from space-separated names: a T116 row under 親No
    ''' 7 whose M900_M_予備1 starts with "表示する=&lt;name&gt;;" supplies its M010 name (or the name
    ''' itself when that is null); otherwise the name is kept only if a display-setting row stores
    ''' it as DB保存文字.
    ''' </summary>
    Public Function get表示設定を見て階層名を置換(ByVal arg階層名 As String, ByRef lst階層名置換後 As List(Of String)) As Boolean

        Dim myViewModel表示設定 As New ViewModel_表示設定
        Dim lstT090_表示設定 As New List(Of Row_表示設定)
        Dim lstArg As New List(Of String)

        lstArg.Add("基礎単価表示")
        ' This load sits outside the Try, so a failure here propagates to the caller instead of
        ' returning False.
        myViewModel表示設定.get表示設定(lstT090_表示設定, lstArg, "", New List(Of Integer))

        Try
            'まずは表示設定値から表示する階層を作成　表示設定にない階層や

            Dim arr階層 As String() = arg階層名.Split(New String() {" "}, StringSplitOptions.None)
            Dim newlevel As Integer = 1
            For Each item In arr階層
                Dim myItem = item
                Dim q = (From m In _ds_Hyoujyun.T116
                         Where m.L002_親No = 7 AndAlso Not m.IsM900_M_予備1Null AndAlso
                         m.M900_M_予備1.StartsWith("表示する=" & myItem & ";")).FirstOrDefault

                ' Example: for "X Y", if X matches a T116 row named "Z" and Y is only a display
                ' setting, the list becomes "Z", "Y".
                If q Is Nothing Then
                    Dim myItem2 = From m In lstT090_表示設定
                                  Where m.DB保存文字 = myItem

                    If myItem2.FirstOrDefault IsNot Nothing Then
                        lst階層名置換後.Add(myItem)
                        newlevel += 1
                    End If
                Else
                    If q.IsM010_階層名_機械運転明細50Byte以内Null Then
                        lst階層名置換後.Add(myItem)
                    Else
                        lst階層名置換後.Add(q.M010_階層名_機械運転明細50Byte以内)
                    End If
                    newlevel += 1
                End If
            Next
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            Return False
        End Try

        Return True

    End Function


    ''' <summary>
    ''' The flag is inverted before use, so passing True unchecks the standard-level nodes and
    ''' passing False checks them; nothing happens when there are no standard levels.
    ''' </summary>
    Public Sub set標準階層を含める(ByVal value As Boolean)

        Dim lst標準階層 = get標準階層()
        If value = True Then
            value = False
        Else
            value = True
        End If

        If lst標準階層.Count > 0 Then
            Dim ocTvModelList = New TreeView_Model_List
            ocTvModelList.set_IsCheckBoxSelected階層名_階層指定(lstKaisou, (From a In lst標準階層 Select a.階層名).ToList, value)
        End If

    End Sub


    ''' <summary>
    ''' Returns a boxed Boolean that is True only when both the data file and its "_dic階層" file
    ''' exist in the "Ct標準" folder; errors are logged and give False.
    ''' </summary>
    Public Function checkテキストファイル存在() As Object
        Try
            Dim mySkStringData As New SkClasses.Common.SkStringMath.SkStringData

            Dim myInitDir As String = System.IO.Path.Combine(New ViewModel_Path().getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "Ct標準")
            Dim 保存ファイル名 As String = System.IO.Path.Combine(myInitDir, _検索対象_明細_ModelName & ".txt")
            Dim 階層保存ファイル名 As String = mySkStringData.skReplace(保存ファイル名, ".txt", "") & "_dic階層.txt"
            If System.IO.File.Exists(保存ファイル名) AndAlso System.IO.File.Exists(階層保存ファイル名) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Produces the search-target list from the in-memory cache, the text file, or a fresh build
    ''' through 明細_Fillとテキスト保存, then registers the AI price file; returns True only if the list is
    ''' non-empty.
    ''' </summary>
    Public Function getItemsSource_Meisai_テキスト対応版() As Boolean

        Try



            Dim myViewModelKensaku As New ViewModel_Kensaku
            Dim mySkStringData As New SkClasses.Common.SkStringMath.SkStringData

            Dim Encoding As Text.Encoding = Text.Encoding.GetEncoding("shift_jis")
            If blnログ書出し Then
                System.IO.File.AppendAllText("CT" & Weekday(Today, FirstDayOfWeek.Sunday).ToString & ".log", vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " getItemsSource_Meisai_テキスト対応版 開始 ," & Environment.NewLine, Encoding)
            End If

            'コードを作成する場合　そのモデル名や列数チェック
            If String.IsNullOrWhiteSpace(_検索対象_明細_ModelName) Then
                MessageBox.Show("システムエラー　_検索対象_明細_ModelName　が指定されていません。")
                Return False
            End If

            'Oem_Registry_Folder / CT標準　にテキストファイルが存在するかどうかを確認　存在しなければ
            'まずはチェックする対象のファイルがあるかどうかを確認
            Dim myInitDir As String = System.IO.Path.Combine(New ViewModel_Path().getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "Ct標準")
            Dim 保存ファイル名 As String = System.IO.Path.Combine(myInitDir, _検索対象_明細_ModelName & ".txt")
            Dim 階層保存ファイル名 As String = mySkStringData.skReplace(保存ファイル名, ".txt", "") & "_dic階層.txt"
            Dim blnテキストファイル作成 As Boolean
            ' The cache is reused only when both files exist and the property holds a non-empty
            ' List(Of KensakuTaisyoMeisai_Model); a missing or non-castable value forces a
            ' rebuild.
            If System.IO.File.Exists(保存ファイル名) AndAlso System.IO.File.Exists(階層保存ファイル名) Then
                If Application.Current.Properties.Contains(_検索対象_明細_ModelName) Then
                    Dim lstDBのModel = TryCast(Application.Current.Properties(_検索対象_明細_ModelName), List(Of KensakuTaisyoMeisai_Model))
                    If lstDBのModel Is Nothing Then
                        blnテキストファイル作成 = True
                    ElseIf lstDBのModel.Count < 1 Then
                        blnテキストファイル作成 = True
                    Else
                        blnテキストファイル作成 = False
                    End If
                Else
                    blnテキストファイル作成 = True
                End If
            Else
                ' With only one of the two files present, both are deleted so they are always
                ' rebuilt as a pair.
                If File.Exists(保存ファイル名) Then
                    My.Computer.FileSystem.DeleteFile(保存ファイル名)
                End If
                If File.Exists(階層保存ファイル名) Then
                    My.Computer.FileSystem.DeleteFile(階層保存ファイル名)
                End If
                blnテキストファイル作成 = True
            End If

            Dim lst検索対象 As New List(Of 検索対象)

            If blnテキストファイル作成 = True Then
                'テキストファイルを作成する　もし既存のテキストファイル（不完全作成？）がある場合は消す
                If File.Exists(保存ファイル名) Then
                    Dim sr As New StreamReader(保存ファイル名, System.Text.Encoding.GetEncoding("shift_jis"))
                    Dim blnカラム数チェック As Boolean = False
                    Dim bln1行は読み込み済 As Boolean = False
                    ' The loop runs at most once; it only inspects the first line.
                    Do While sr.Peek() > -1
                        bln1行は読み込み済 = True
                        Dim myStringSplit() As String = Split(sr.ReadLine, vbTab)
                        If myStringSplit.Length = 11 Then
                            Exit Do
                        End If
                        blnカラム数チェック = True
                        Exit Do
                    Loop
                    sr.Close()
                    ' The file is discarded when it is empty or its first line does not split into
                    ' exactly 11 tab-separated fields.
                    If blnカラム数チェック = True Or bln1行は読み込み済 = False Then
                        My.Computer.FileSystem.DeleteFile(保存ファイル名)
                    End If
                End If
                ' A file that passed the check is reloaded from text; this branch does not write
                ' the hierarchy file or update Application.Current.Properties.
                If File.Exists(保存ファイル名) Then
                    '既存のテキストファイルを読み込み
                    myViewModelKensaku.テキストファイル_To_KensakuTaisyoMeisai_Model(保存ファイル名, lst検索対象, _検索対象_明細_ModelName)
                Else
                    'ない場合はテキストファイルを作成する
                    '  Oem_Registry_Folder / CT標準　なければ作成
                    If Not Directory.Exists(myInitDir) Then
                        Directory.CreateDirectory(myInitDir)
                    End If
                    'CT標準 の検索対象を作成するには
                    Dim dic階層 As New Dictionary(Of String, Integer)
                    ' lst検索対象 is still empty here, so the hook starts from an empty model list and
                    ' fills it while writing.
                    Dim lst検索対象明細Model = myViewModelKensaku.lst検索対象_to_lstKensakuTaisyoMeisai(lst検索対象)
                    ' Append is False, so any earlier content is overwritten; the file is written
                    ' in Shift_JIS like the reader above expects.
                    Using sw As New StreamWriter(保存ファイル名, False, System.Text.Encoding.GetEncoding("shift_jis"))
                        Me.明細_Fillとテキスト保存(sw, lst検索対象明細Model, dic階層)
                        sw.Close()
                    End Using
                    lst検索対象 = myViewModelKensaku.lstKensakuTaisyoMeisai_to_lst検索対象(lst検索対象明細Model)
                    ' The models are cleared only after lst検索対象 has been rebuilt from them.
                    lst検索対象明細Model.Clear()

                    ' When the build yields nothing, neither the property nor the hierarchy file
                    ' is written, so checkテキストファイル存在 keeps reporting False and the next call
                    ' rebuilds.
                    If lst検索対象.Count > 0 Then
                        'ステータスバーに表示　検索対象を記録　保存ファイルに書き込み
                        If System.Windows.Application.Current.Properties.Contains(_検索対象_明細_ModelName) Then
                            System.Windows.Application.Current.Properties(_検索対象_明細_ModelName) = lst検索対象
                        Else
                            System.Windows.Application.Current.Properties.Add(_検索対象_明細_ModelName, lst検索対象)
                        End If

                        Dim dic階層Key値 As New Dictionary(Of Integer, String)
                        Using sw As New StreamWriter(階層保存ファイル名, False, System.Text.Encoding.GetEncoding("shift_jis"))
                            For Each kvp In dic階層
                                ' The part after the first "_" is kept: a key "3_Foo" with value 2
                                ' writes the line "2<TAB>Foo"; a key without "_" is written whole
                                ' because IndexOf returns -1.
                                Dim kvpKey As String = kvp.Key.Substring(kvp.Key.IndexOf("_") + 1)
                                ' Level values become keys here, so two entries sharing a level
                                ' make Add throw and the whole method fails with a message box.
                                dic階層Key値.Add(kvp.Value, kvp.Key.Substring(kvp.Key.IndexOf("_") + 1))
                                sw.Write(kvp.Value & vbTab & kvp.Key.Substring(kvp.Key.IndexOf("_") + 1) & Environment.NewLine)
                            Next
                            sw.Close()
                        End Using
                        If System.Windows.Application.Current.Properties.Contains(_検索対象_明細_ModelName & "_dic階層") Then
                            System.Windows.Application.Current.Properties(_検索対象_明細_ModelName & "_dic階層") = dic階層Key値
                        Else
                            System.Windows.Application.Current.Properties.Add(_検索対象_明細_ModelName & "_dic階層", dic階層Key値)
                        End If

                    End If
                End If
            Else
                lst検索対象 = myViewModelKensaku.lstKensakuTaisyoMeisai_to_lst検索対象(TryCast(Application.Current.Properties(_検索対象_明細_ModelName), List(Of KensakuTaisyoMeisai_Model)))
            End If

            'AI単価設定
            Dim strAI単価情報保存ファイル = CheckAndCreateAI用単価情報ファイル(myInitDir)
            If Not String.IsNullOrEmpty(strAI単価情報保存ファイル) Then
                If AiIf.Instance.SetMasterFilePath(strAI単価情報保存ファイル) Then
                    myFilelog.Append(String.Format("AIに単価情報ファイル={0}を設定しました。", strAI単価情報保存ファイル), EventLogEntryType.Information, 0)
                Else
                    myFilelog.Append(String.Format("AIへの単価情報ファイル={0}設定に失敗しました。", strAI単価情報保存ファイル), EventLogEntryType.Information, 0)
                End If
            End If

            If lst検索対象.Count > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            MessageBox.Show("getItemsSource_Meisai_テキスト対応版 の処理に失敗しました" & vbCrLf & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' AI用単価情報ファイルが存在しない場合は新たに作成します
    ''' </summary>
    Public Overridable Function CheckAndCreateAI用単価情報ファイル(savePath As String) As String

        Dim ret As String = ""
        If IsNothing(_AI用単価情報ファイル名) Then
            Return ret
        End If

        Try

            ret = System.IO.Path.Combine(savePath, _AI用単価情報ファイル名 & ".txt")
            If Not System.IO.File.Exists(ret) Then
                CreateAI用単価情報(ret)
                myFilelog.Append(String.Format("AI用単価情報ファイル={0}を作成しました。", ret), EventLogEntryType.Information, 0)
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            ' On failure the user is shown a message and "" is returned, so the caller skips
            ' registration.
            MessageBox.Show("CheckAndCreateAI用単価情報ファイル の処理に失敗しました" & vbCrLf & ex.Message)
            ret = ""
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Base name without extension; ".txt" is appended and the file lives in the same "Ct標準" folder
    ''' as the cached data.
    ''' </summary>
    Protected _AI用単価情報ファイル名 As String = Nothing
    ''' <summary>
    ''' Empty hook; a derived class that sets _AI用単価情報ファイル名 overrides it to write the file at the
    ''' given path.
    ''' </summary>
    Protected Overridable Sub CreateAI用単価情報(aiFilePath As String)

    End Sub

    ''' <summary>
    ''' Fills a KensakuTaisyoMeisai_Model_Structure list through the overridable hook; the hook's
    ''' result is not checked, so this returns True whenever no exception occurs and the model name
    ''' is set.
    ''' </summary>
    Public Function getItemsSource_Meisai_Structure() As Boolean

        Try

            Dim Encoding As Text.Encoding = Text.Encoding.GetEncoding("shift_jis")
            If blnログ書出し Then
                System.IO.File.AppendAllText("CT" & Weekday(Today, FirstDayOfWeek.Sunday).ToString & ".log", vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " getItemsSource_Meisai_Structure 開始 ," & Environment.NewLine, Encoding)
            End If

            'コードを作成する場合　そのモデル名や列数チェック
            If String.IsNullOrWhiteSpace(_検索対象_明細_ModelName) Then
                MessageBox.Show("システムエラー　_検索対象_明細_ModelName　が指定されていません。")
                Return False
            End If

            If System.Windows.Application.Current.Properties.Contains(_検索対象_明細_ModelName) Then
                Dim lstDBのModel = TryCast(System.Windows.Application.Current.Properties(_検索対象_明細_ModelName), List(Of KensakuTaisyoMeisai_Model))
                Dim lstDBのModelCount As Integer
                If lstDBのModel IsNot Nothing Then
                    lstDBのModelCount = lstDBのModel.Count
                End If
            End If

            Dim lst_検索対象明細_Model_Structure = New List(Of KensakuTaisyoMeisai_Model_Structure)
            明細_FillとStructureセット(lst_検索対象明細_Model_Structure)

            If blnログ書出し Then
                System.IO.File.AppendAllText("CT" & Weekday(Today, FirstDayOfWeek.Sunday).ToString & ".log", vbCrLf & vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " getItemsSource_Meisai_Structure 完了 ," & Environment.NewLine, Encoding)
            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Derived classes persist the display state of the given tree nodes.
    ''' </summary>
    Public MustOverride Function 表示状態の保存(ByVal lstTvModel As List(Of TreeView_Model)) As Boolean

End Class

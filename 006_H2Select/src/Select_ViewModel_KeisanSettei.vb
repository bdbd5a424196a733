' Builds the list of calculation-setting rows for a selection grid from two sources: the standard
' dataset's T130/T131 tables and the user dataset's T230/T231 tables. getItemsSource refills
' lstMeisai, marking standard rows with HyoujyunUser "0" and user rows with "Z", and records the
' highest 設計書No seen in each source. GetMaster calls it and returns the list. When rows are added
' to the observed collection, they take the next ID from those running maxima, and removed rows
' are deleted from the matching table pair. getKeisanSetteiSyosai builds a row's T031 detail on
' demand from its T030 header.
Imports SkClasses
Imports SkClasses.Common.SkStringMath
Imports H2Classes.Model
Imports SkClasses.Model.Collections
Imports SkClasses.WPF.Collections
Imports H2Classes.ViewModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports H2Classes.Common


Public Class Select_ViewModel_KeisanSettei
    Inherits Select_ViewModel_Base
    ''' <summary>
    ''' Read from the application-wide Properties store. TryCast gives Nothing for a missing entry
    ''' or one of another type, whereas the user dataset below uses CType, which throws if the
    ''' stored entry is of another type.
    ''' </summary>
    Dim _dsHyoujyun As DataSet_Hyoujyun = TryCast(System.Windows.Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
    Dim _dsUser As DataSet_User = CType(System.Windows.Application.Current.Properties("dataset_user"), DataSet_User)
    ''' <summary>
    ''' Sets the window title, the spread-grid layout resource and 歩掛年月日, which takes the current
    ''' date and time.
    ''' </summary>
    Sub New()
        Me.WindowTitle = "計算設定選択"
        Me.GcSpreadGrid_DocumentUri = "/H2.Select;component/Views/Select_KeisansetteiView.sgxml"
        Me.歩掛年月日 = Now
    End Sub
    ''' <summary>
    ''' Refreshes the rows and then returns the same lstMeisai instance. A failed refresh is not
    ''' reported here, so the caller can receive an empty or partly filled list, because
    ''' getItemsSource clears the list before loading.
    ''' </summary>
    Function GetMaster() As List(Of Row_Select_Base)
        getItemsSource()
        Return lstMeisai
    End Function
    ''' <summary>
    ''' Returns True when the row already has T031 detail or one could be built, and False only when
    ''' there is no T030 header. A built T031 is stored on the row, so later calls return at the
    ''' first check.
    ''' </summary>
    Function getKeisanSetteiSyosai(rowKeisanSetteiMaster As Row_KeisanSetteiMaster)
        If rowKeisanSetteiMaster.Row_T031_設計書_積算 IsNot Nothing Then
            Return True
        End If
        If rowKeisanSetteiMaster.Row_T030_設計書 Is Nothing Then
            Return False
        End If
        Dim myrowT031 As New Row_T031_設計書_積算
        ' The view model is keyed by the row's L000_設計書No and is used here only to copy settings
        ' from the master row into myrowT031.
        Dim newT031 As New ViewModel_T031_設計書_積算_Master_標準(rowKeisanSetteiMaster.L000_設計書No)
        newT031.SetT031_設計書_積算From計算設定マスタ(rowKeisanSetteiMaster, myrowT031)
        rowKeisanSetteiMaster.Row_T031_設計書_積算 = myrowT031
        Return True
    End Function
    '2020/09/11 特定の計算設定のためのビューモデル
    Public Overrides Function getItemRow(ID As String) As Row_Select_Base
        ' Returns Nothing for every ID, so this view model is never asked to look up single rows.
        Return Nothing
    End Function
    ''' <summary>
    ''' Clears lstMeisai, then appends standard rows followed by user rows, each source sorted by
    ''' 設計書No over the range 0 to 99999. On an exception it logs the message and returns False,
    ''' keeping any rows already added.
    ''' </summary>
    Public Overrides Function getItemsSource() As Boolean
        Try
            lstMeisai.Clear()
            Dim myStringdata As SkClasses.Common.SkStringMath.SkStringData = New SkClasses.Common.SkStringMath.SkStringData()

            Dim lstT130 As New List(Of DataSet_Hyoujyun.T130Row)
            If _dm_Hyoujyun.GetList_T130_AND_OVER_L000_UNDER_L000(_ds_Hyoujyun, lstT130, 0, 99999) Then
                For Each myT130Row In lstT130.OrderBy(Function(a) a.L000_設計書No)
                    Dim rowKeisanSettei = New Row_KeisanSetteiMaster
                    Dim rowT030 = New Row_T030_設計書
                    rowT030.設計書No = myT130Row.L000_設計書No
                    ' The running maximum and the dataset maximum move together, and only when a
                    ' row exceeds the dataset maximum. Example: starting from 0 and loading
                    ' numbers 100 to 120 leaves both at 120, so the next added standard row gets
                    ' ID "121".
                    If myT130Row.L000_設計書No > _ID_Max_Hyojyun_DataSet Then
                        _ID_Max_Hyojyun = myT130Row.L000_設計書No
                        _ID_Max_Hyojyun_DataSet = myT130Row.L000_設計書No
                    End If
                    ' A null source design number is stored as 0 in the header.
                    If myT130Row.IsL001_初期値設定_元設計書NoNull = False Then
                        rowT030.T030_L001_初期値設定_元設計書No = myT130Row.L001_初期値設定_元設計書No
                    Else
                        rowT030.T030_L001_初期値設定_元設計書No = 0
                    End If


                    rowKeisanSettei.Kubun = " "
                    rowKeisanSettei.HyoujyunUser = "0"
                    rowKeisanSettei.Type = " "
                    If myT130Row.IsA008_初期値名称Null = False Then
                        rowKeisanSettei.Name = myT130Row.A008_初期値名称
                        rowT030.T030_A008_初期値名称 = myT130Row.A008_初期値名称
                    Else
                        ' Fallback name built from the number, e.g. 15 gives "標準 : 15". ID copies
                        ' Name before any display name replaces it, so ID keeps the stored or
                        ' fallback name.
                        rowKeisanSettei.Name = "標準 : " & myT130Row.L000_設計書No
                        rowT030.T030_A008_初期値名称 = "標準 : " & myT130Row.L000_設計書No
                    End If
                    rowKeisanSettei.ID = rowKeisanSettei.Name


                    ' The display name is read only when M900_M_予備2 contains the key "計算設定表示名称=".
                    ' Otherwise it is empty, and Has表示名称 then leaves Name unchanged.
                    If myT130Row.IsM900_M_予備2Null OrElse myT130Row.M900_M_予備2.Contains("計算設定表示名称=") = False Then
                        rowKeisanSettei.表示名称 = ""
                    Else
                        rowKeisanSettei.表示名称 = myStringdata.PrmGet(myT130Row.M900_M_予備2, "計算設定表示名称")
                    End If
                    If rowKeisanSettei.Has表示名称 = True Then
                        rowKeisanSettei.Name = rowKeisanSettei.表示名称
                    End If
                    If myT130Row.IsD016_更新日Null = False Then
                        rowKeisanSettei.更新日 = myT130Row.D016_更新日
                    End If
                    If myT130Row.IsA020_事業名Null = False Then
                        rowT030.T030_A020_事業名 = myT130Row.A020_事業名
                    End If
                    rowKeisanSettei.Row_T030_設計書 = rowT030


                    Dim lstT131 As DataSet_Hyoujyun.T131Row = Nothing
                    ' Looks up the T131 detail row with L001 = 0 for the same design number. Its
                    ' A043_A_予備10, when not null, becomes the row's KeyWord.
                    If _dm_Hyoujyun.GetRow_T131_L000_L001(_dsHyoujyun, lstT131, myT130Row.L000_設計書No, 0) Then
                        If lstT131.IsA043_A_予備10Null = False Then
                            rowKeisanSettei.KeyWord = lstT131.A043_A_予備10
                        End If
                    End If

                    '絞込キーワードを取得
                    If Not myT130Row.IsM900_M_予備2Null AndAlso lstT131 IsNot Nothing AndAlso Not lstT131.IsM900_M_予備9Null Then
                        '２０２４／１０／　順調変換
                        Dim keywordStringData = New SkClasses.Common.SkStringMath.SkStringData()
                        ' The keyword is nested three deep: the "パラメータセンタ設定" block of M900_M_予備9,
                        ' then the "基本入力設定"/"経費区分_絞込キーワード" entry within it, then conversion by
                        ' KeywordHenkanToKey. The enclosing condition also requires the T130 row's
                        ' M900_M_予備2 to be non-null.
                        Dim tmpM900 = keywordStringData.PrmGet(lstT131.M900_M_予備9, "パラメータセンタ設定")
                        rowKeisanSettei.経費区分_絞込キーワード = keywordStringData.Get_dicserializeValue(tmpM900, "基本入力設定", "経費区分_絞込キーワード")
                        rowKeisanSettei.経費区分_絞込キーワード = keywordStringData.KeywordHenkanToKey(rowKeisanSettei.経費区分_絞込キーワード)
                    End If


                    Me.lstMeisai.Add(rowKeisanSettei)
                Next
            End If


            Dim lstT230 As New List(Of DataSet_User.T230Row)
            ' Mirrors the standard loop for user rows, with three differences: the marker is "Z",
            ' the fallback name "ユーザー : n" is not copied into the T030 header, and A020_事業名 also
            ' sets KeyWord.
            If _dm_User.GetList_T230_AND_OVER_L000_UNDER_L000(_ds_User, lstT230, 0, 99999) Then
                For Each myT230Row In lstT230.OrderBy(Function(a) a.L000_設計書No)
                    Dim rowKeisanSettei = New Row_KeisanSetteiMaster
                    Dim rowT030 = New Row_T030_設計書
                    rowKeisanSettei.Kubun = " "
                    rowKeisanSettei.HyoujyunUser = "Z"
                    rowKeisanSettei.Type = " "
                    If myT230Row.L000_設計書No > _ID_Max_User_DataSet Then
                        _ID_Max_User = myT230Row.L000_設計書No
                        _ID_Max_User_DataSet = myT230Row.L000_設計書No
                    End If
                    rowT030.設計書No = myT230Row.L000_設計書No




                    If myT230Row.IsA008_初期値名称Null = False Then
                        rowKeisanSettei.Name = myT230Row.A008_初期値名称
                        rowT030.T030_A008_初期値名称 = myT230Row.A008_初期値名称
                    Else
                        rowKeisanSettei.Name = "ユーザー : " & myT230Row.L000_設計書No
                    End If
                    rowKeisanSettei.ID = rowKeisanSettei.Name


                    If myT230Row.IsM900_M_予備2Null OrElse myT230Row.M900_M_予備2.Contains("計算設定表示名称=") = False Then
                        rowKeisanSettei.表示名称 = ""
                    Else
                        rowKeisanSettei.表示名称 = myStringdata.PrmGet(myT230Row.M900_M_予備2, "計算設定表示名称")
                    End If
                    If rowKeisanSettei.Has表示名称 = True Then
                        rowKeisanSettei.Name = rowKeisanSettei.表示名称
                    End If
                    If myT230Row.IsD016_更新日Null = False Then
                        rowKeisanSettei.更新日 = myT230Row.D016_更新日
                    End If
                    If myT230Row.IsA020_事業名Null = False Then
                        ' KeyWord starts as the business name and is replaced by T231's
                        ' A043_A_予備10 when that value is present.
                        rowKeisanSettei.KeyWord = myT230Row.A020_事業名
                        rowT030.T030_A020_事業名 = myT230Row.A020_事業名
                    End If
                    rowKeisanSettei.Row_T030_設計書 = rowT030

                    Dim T231Row As DataSet_User.T231Row = Nothing
                    If _dm_User.GetRow_T231_L000_L001(_ds_User, T231Row, myT230Row.L000_設計書No, 0) Then
                        If T231Row.IsA043_A_予備10Null = False Then
                            rowKeisanSettei.KeyWord = T231Row.A043_A_予備10
                        End If
                    End If

                    '２０２４／０３／２３
                    '絞込キーワードを取得
                    If Not myT230Row.IsM900_M_予備2Null AndAlso T231Row IsNot Nothing AndAlso Not T231Row.IsM900_M_予備9Null Then
                        '２０２４／１０／　順調変換
                        Dim keywordStringData = New SkClasses.Common.SkStringMath.SkStringData()
                        Dim tmpM900 = keywordStringData.PrmGet(T231Row.M900_M_予備9, "パラメータセンタ設定")
                        rowKeisanSettei.経費区分_絞込キーワード = keywordStringData.Get_dicserializeValue(tmpM900, "基本入力設定", "経費区分_絞込キーワード")
                        rowKeisanSettei.経費区分_絞込キーワード = keywordStringData.KeywordHenkanToKey(rowKeisanSettei.経費区分_絞込キーワード)
                    End If

                    Me.lstMeisai.Add(rowKeisanSettei)
                Next
            End If

        Catch ex As Exception
            ' Each failure is written to both the event log and the file log.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try
        Return True
    End Function
    Public Overrides Function addlstMeisai(parentID As String) As Boolean
        Return True
    End Function
    Public Overrides Function getKaisou_ParentID(KaisouID As String, Kaisou_HyoujyunUser As String) As String

    End Function

    ''' <summary>
    ''' Factory used by the base class to make an empty row of this view model's row type.
    ''' </summary>
    Protected Overrides Function createMeisai() As Row_Select_Base
        Return New Row_KeisanSetteiMaster

    End Function
    ''' <summary>
    ''' Collection whose change events are taken by the two handlers below: add/remove handling and
    ''' per-item property changes.
    ''' </summary>
    Protected WithEvents _Collection計算設定マスタ As ItemPropertyChangedObservableCollection(Of Row_KeisanSetteiMaster)

    Private Sub _Collection計算設定マスタ_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
        Select Case e.Action
            ' New rows are marked as new and have their HyoujyunUser normalised. In Program_Mode
            ' 1, "Z" rows stay "Z" and all others become "0"; in any other mode every row becomes
            ' "Z". The ID is then the next number for that source. Example: with _ID_Max_User at
            ' 250, two user adds get "251" and "252".
            Case NotifyCollectionChangedAction.Add
                '追加が行われると呼ばれる
                For Each row_keisanSetteiMaster In e.NewItems
                    Dim newrow = TryCast(row_keisanSetteiMaster, Row_KeisanSetteiMaster)
                    If newrow IsNot Nothing Then
                        newrow.IsNewKeisanSetteiMaster = True
                        If Global_Variable.Program_Mode = 1 Then
                            If newrow.HyoujyunUser <> "Z" Then
                                newrow.HyoujyunUser = "0"
                            End If
                        Else
                            If newrow.HyoujyunUser <> "Z" Then
                                newrow.HyoujyunUser = "Z"
                            End If
                        End If
                        If newrow.HyoujyunUser = "0" Then
                            newrow.ID = CStr(_ID_Max_Hyojyun + 1)
                            _ID_Max_Hyojyun += 1
                        Else
                            newrow.ID = CStr(_ID_Max_User + 1)
                            _ID_Max_User += 1
                        End If
                    End If

                Next
            ' Each removed row is deleted from its dataset by Row_T030_設計書.設計書No; the success
            ' result is not checked here.
            Case NotifyCollectionChangedAction.Remove
                '削除が行われると呼ばれる
                For Each row_keisanSetteiMaster In e.OldItems
                    Dim delRow = TryCast(row_keisanSetteiMaster, Row_KeisanSetteiMaster)
                    DataSet_RemoveRow(delRow)
                Next
        End Select
    End Sub

    Private Function AddNewViewModel_計算設定(newRow_keisanSetteiMaster As Row_KeisanSetteiMaster, BaseRow_keisanSetteiMaster As Row_KeisanSetteiMaster)
    End Function
    ''' <summary>
    ''' Running next-ID counters raised by each add. The *_DataSet fields hold the highest number
    ''' seen while loading.
    ''' </summary>
    Private _ID_Max_Hyojyun As Integer
    Private _ID_Max_User As Integer
    Private _ID_Max_Hyojyun_DataSet As Integer
    Private _ID_Max_User_DataSet As Integer

    ''' <summary>
    ''' For standard rows it creates T130 and T131 rows from the dataset. Unlike the other helpers,
    ''' a failure here also shows a message box before logging.
    ''' </summary>
    Private Function DataSet_AddNewRow(row_KeisanSetteiMaster As Row_KeisanSetteiMaster) As Boolean
        Try
            If row_KeisanSetteiMaster.HyoujyunUser = "0" Then
                _dsHyoujyun.T130.NewT130Row()
                _dsHyoujyun.T131.NewT131Row()

            End If
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "追加エラー")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try
    End Function
    ''' <summary>
    ''' Deletes the header row (T130/T230) first and then the detail rows (T131/T231). It returns
    ''' True only when both deletes succeed; the detail delete is not attempted if the header delete
    ''' fails. Exceptions are logged and give False.
    ''' </summary>
    Private Function DataSet_RemoveRow(row_KeisanSetteiMaster As Row_KeisanSetteiMaster) As Boolean
        Try
            If row_KeisanSetteiMaster.HyoujyunUser = "0" Then
                If _dm_Hyoujyun.Delete_T130_L000(_dsHyoujyun, row_KeisanSetteiMaster.Row_T030_設計書.設計書No) Then
                    If _dm_Hyoujyun.Delete_T131_L000(_dsHyoujyun, row_KeisanSetteiMaster.Row_T030_設計書.設計書No) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                If _dm_User.Delete_T230_L000(_ds_User, row_KeisanSetteiMaster.Row_T030_設計書.設計書No) Then
                    If _dm_User.Delete_T231_L000(_ds_User, row_KeisanSetteiMaster.Row_T030_設計書.設計書No) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try
        Return False
    End Function
    ''' <summary>
    ''' Reverts every uncommitted add, edit and delete in all four tables of both datasets.
    ''' </summary>
    Private Sub DataSet_ChangeCancel()
        Try
            _ds_Hyoujyun.T130.RejectChanges()
            _ds_Hyoujyun.T131.RejectChanges()
            _ds_User.T230.RejectChanges()
            _ds_User.T231.RejectChanges()
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    Public Function UpdateDatabase() As Boolean

        For Each rowMeisai In Me.lstMeisai
            Dim keisanSetteiRow = TryCast(rowMeisai, Row_KeisanSetteiMaster)
            Dim T031 = keisanSetteiRow.Row_T031_設計書_積算
        Next


    End Function
    ''' <summary>
    ''' Only a Name change has an effect: it is copied into the T030 header's 初期値名称 so the saved
    ''' name follows edits. Any exception, including a missing header, is silently ignored.
    ''' </summary>
    Private Sub _Collection計算設定マスタ_ItemPropertyChanged(sender As Object, args As ItemPropertyChangedEventArgs)
        Try
            Dim row = TryCast(args.Item, Row_KeisanSetteiMaster)
            If row Is Nothing Then Exit Sub
            Select Case args.PropertyName
                Case "計算設定ID"
                Case "Name"
                    row.Row_T030_設計書.T030_A008_初期値名称 = row.Name
                Case "KeyWord"
            End Select

        Catch ex As Exception

        End Try
    End Sub
    Public Overrides Function 表示状態の保存(lstTvModel As List(Of TreeView_Model)) As Boolean

    End Function
End Class

' Fills the report-item rows of the main view model from a saved report pattern, and supplies the
' lists behind several combo boxes and the unit-price detail grids. get_帳票項目 loads a pattern into
' the shared _dic帳票 dictionary, parses its settings text and merges it into the 工事情報 row
' collection. The ItemPropertyChanged handler on _clt工事情報 reports item-value edits through the
' 設定内容更新 event. The fiscal-year combo is built from the clock year with Japanese-era labels, and
' the 歩掛 combo from Gloval_Protect.BukaNen. The unit-price helpers build, add or copy row_単価詳細設定
' rows, resolving 単価種類 data through ViewModel_Tanka against _lstTankaSyurui; every method except
' the year-combo builder catches exceptions, logs them and reports failure instead of rethrowing.
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports H2Classes
Imports H2Classes.Model
Imports SkClasses.WPF
Imports SkClasses.WPF.Collections
Imports SkClasses.Model
Imports System.Runtime.CompilerServices
Imports SkClasses.Common.SkStringMath
Imports H2Classes.Model.DataSet_Sagyo

Partial Public Class Kihon_ViewModel
    Implements IDisposable

#Region "項目値の設定"
    ''' <summary>
    ''' Merges the report pattern chosen in objSelectedItem into lst工事情報: ID picks the pattern in
    ''' _dic帳票 and ID2 the definition inside it. Rows named by the settings get their coordinate,
    ''' display flag, data type and pattern and definition IDs, and missing rows of sections other
    ''' than 基本情報 are created. Does nothing when objSelectedItem is Nothing, and on an exception it
    ''' logs and leaves the list partly updated.
    ''' </summary>
    Private Sub get_帳票項目(ByVal objSelectedItem As Row_Select_Base, ByRef lst工事情報 As ItemPropertyChangedObservableCollection(Of Row_工事情報))
        If objSelectedItem IsNot Nothing Then
            Dim myDic As New Dictionary
            Dim myStr As New SkStringData

            Try
                Dim cnt As Integer = lst工事情報.Where(Function(c) c.工事情報_項目分類 <> 0).Count

                Dim objInnsatu As New ViewModel.ViewModel_Innsatu
                Dim dic As New Dictionary(Of String, Object)
                ' Load_CyouhyouPattern reads the stored entry for this pattern and fills dic, and
                ' that result then replaces the entry, so the lookups below work on the loaded
                ' form.
                objInnsatu.Load_CyouhyouPattern(CType(_dic帳票(objSelectedItem.ID), Dictionary(Of String, Object)), dic)

                _dic帳票(objSelectedItem.ID) = dic
                Dim dic1 As New Dictionary(Of String, Object)
                ' The definition's 設定情報 text holds one setting per segment, separated by the
                ' literal token [改行]; each segment is a run of key=value pairs joined by ';', such
                ' as セクション=基本情報;フィールド名=…;項目名=…;出力指定=True.
                Dim sets() As String = Split(CType(CType(myDic.ValueGet(_dic帳票, objSelectedItem.ID, ""), Dictionary(Of String, Object))(objSelectedItem.ID2)("設定情報"), String), "[改行]")
                Dim lstset As New List(Of String)
                lstset.AddRange(sets)

                ' Layout and ownership are cleared on every row first, so a row that no setting
                ' names ends up hidden and unlinked from any pattern after the merge.
                For Each smpl0 As Row_工事情報 In lst工事情報
                    smpl0.工事情報_座標 = Nothing
                    smpl0.工事情報_表示 = False
                    smpl0.工事情報_項目_パターンID = Nothing
                    smpl0.工事情報_項目_定義ID = Nothing
                Next

                ' The six environment output fields must always be present; any that the pattern
                ' lacks is appended as a hidden 環境設定 setting, so a row for it is still created
                ' below.
                Dim li2 As New List(Of String)
                li2.Add("出力会社名")
                li2.Add("出力住所")
                li2.Add("出力氏名")
                li2.Add("出力電話")
                li2.Add("出力ファックス")
                li2.Add("出力回答者氏名")
                For Each smpl1 As String In li2
                    Dim s1 As String = ";フィールド名=" & smpl1 & ";項目名=" & smpl1 & ";"
                    ' Presence is tested as the substring ;フィールド名=X;項目名=X;, so a setting whose
                    ' field and item names differ, or whose keys come in another order, does not
                    ' count as present.
                    If lstset.Where(Function(c) c.Contains(s1)).FirstOrDefault Is Nothing Then
                        ' Because s1 starts with ';', the appended text reads
                        ' セクション=環境設定;テーブルID=;フィールド名=X;項目名=X;項目値=;出力指定=False;…, which gives an
                        ' empty テーブルID and an empty value.
                        lstset.Add("セクション=環境設定;テーブルID=" & s1 & "項目値=;出力指定=False;座標=;型=;エクセルシート番号=")
                    End If
                Next

                For Each setting As String In lstset
                    ' PrmGet reads the value of each key from the ';'-separated setting text.
                    Dim item1 As String = myStr.PrmGet(setting, "セクション", ";")
                    Dim Item2 As String = myStr.PrmGet(setting, "フィールド名", ";")
                    Dim Item3 As String = myStr.PrmGet(setting, "項目名", ";")
                    Dim Item4 As String = myStr.PrmGet(setting, "項目値", ";")
                    Dim Item5 As String = myStr.PrmGet(setting, "座標", ";")
                    Dim Item6 As String = myStr.PrmGet(setting, "型", ";")
                    Dim Item7 As Boolean
                    ' Only the text true, in any letter case, turns output on; a missing or
                    ' different value leaves the item hidden.
                    If myStr.PrmGet(setting, "出力指定", ";").ToLower = "true" Then
                        Item7 = True
                    Else
                        Item7 = False
                    End If
                    Dim DataType As EnumKomokuDataType
                    ' 文字型 and 数値型 must match exactly, while any type text containing 日付 counts as
                    ' a date; anything else leaves the enum at its default value.
                    Select Case Item6
                        Case "文字型"
                            DataType = EnumKomokuDataType.str
                        Case "数値型"
                            DataType = EnumKomokuDataType.num
                        Case Else
                            If Item6.Contains("日付") Then
                                DataType = EnumKomokuDataType.day
                            Else
                                DataType = Nothing
                            End If

                    End Select

                    Dim LikeItem As EnumKomokuCategory
                    ' Only the three known sections are merged; a setting with any other section,
                    ' or none, is skipped by Continue For.
                    Select Case item1
                        Case "環境設定"
                            LikeItem = EnumKomokuCategory.kankyou
                        Case "基本情報"
                            LikeItem = EnumKomokuCategory.kihon
                        Case "追加項目"
                            LikeItem = EnumKomokuCategory.tuika
                        Case Else
                            Continue For
                    End Select

                    ' 基本情報 settings only update rows that already exist, matched by field name,
                    ' and every matching row is updated. The stored item value is kept, and no row
                    ' is added for this section.
                    If LikeItem = EnumKomokuCategory.kihon Then
                        For i1 As Integer = 0 To lst工事情報.Count - 1
                            If lst工事情報(i1).工事情報_フィールド名 = Item2 Then
                                lst工事情報(i1).工事情報_座標 = Item5
                                lst工事情報(i1).工事情報_表示 = Item7
                                lst工事情報(i1).工事情報_項目_パターンID = objSelectedItem.ID
                                lst工事情報(i1).工事情報_項目_定義ID = objSelectedItem.ID2
                                lst工事情報(i1).工事情報_DataType = DataType
                            End If
                        Next
                    Else
                        Dim selectItem As IEnumerable(Of Row_工事情報)
                        ' The other sections match rows by item name rather than by field name.
                        selectItem = lst工事情報.Where(Function(c) c.工事情報_項目名 = Item3)

                        ' A missing row is created with an initial value. Environment items take
                        ' it from the current 環境設定, and 追加項目 items go through getDic任意登録項目 for the
                        ' current design document with Item4 passed in. An environment item not in
                        ' the six cases keeps the value from the setting text.
                        If selectItem.Count < 1 Then
                            Select Case LikeItem
                                Case EnumKomokuCategory.kankyou
                                    Select Case Item3
                                        Case "出力会社名"
                                            Item4 = _ViewModel_環境設定._環境設定.出力会社名
                                        Case "出力住所"
                                            Item4 = _ViewModel_環境設定._環境設定.出力住所
                                        Case "出力氏名"
                                            Item4 = _ViewModel_環境設定._環境設定.出力氏名
                                        Case "出力電話"
                                            Item4 = _ViewModel_環境設定._環境設定.出力TEL
                                        Case "出力ファックス"
                                            Item4 = _ViewModel_環境設定._環境設定.出力FAX
                                        Case "出力回答者氏名"
                                            Item4 = _ViewModel_環境設定._環境設定.出力回答者氏名
                                    End Select
                                Case EnumKomokuCategory.tuika
                                    Dim objInnsatu1 As New ViewModel.ViewModel_Innsatu
                                    objInnsatu1.getDic任意登録項目(T030_設計書インスタンス._T030_設計書.T030_M015, Item3, Item4)
                            End Select
                            Dim obj工事情報 As New Row_工事情報 With {
                                    .工事情報_項目名 = Item3,
                                    .工事情報_項目値 = Item4,
                                    .工事情報_DataType = DataType,
                                    .工事情報_座標 = Item5,
                                    .工事情報_表示 = Item7,
                                    .工事情報_フィールド名 = Item2,
                                    .工事情報_項目分類 = LikeItem,
                                    .工事情報_項目_パターンID = objSelectedItem.ID,
                                    .工事情報_項目_定義ID = objSelectedItem.ID2
                                    }
                            lst工事情報.Add(obj工事情報)
                        Else
                            ' An existing row keeps its value and only takes the layout, category
                            ' and IDs; when several rows share the item name, only the first is
                            ' changed.
                            selectItem.First.工事情報_DataType = DataType
                            selectItem.First.工事情報_座標 = Item5
                            selectItem.First.工事情報_表示 = Item7
                            selectItem.First.工事情報_項目分類 = LikeItem
                            selectItem.First.工事情報_項目_パターンID = objSelectedItem.ID
                            selectItem.First.工事情報_項目_定義ID = objSelectedItem.ID2
                        End If
                    End If
                Next
            Catch ex As Exception
                ' Failures are written to both the event log and the file log with the same
                ' message and are then swallowed, so the caller gets no sign of the error.
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            End Try

        End If

    End Sub
#End Region

    Friend Event 設定内容更新 As 設定内容更新EventHandler
    ''' <summary>
    ''' Raises 設定内容更新 only when a row reports a property change named 項目値; every other property name
    ''' falls into the empty Case Else and is ignored.
    ''' </summary>
    Private Function _clt工事情報_CollectionChanged(sender As Object, args As ItemPropertyChangedEventArgs) As Boolean Handles _clt工事情報.ItemPropertyChanged
        Try
            Select Case args.PropertyName
                Case "項目値"
                    RaiseEvent 設定内容更新()
                Case Else
            End Select
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Function

#Region "年度コンボボックス 2022/05/27"
    ''' <summary>
    ''' Builds the fiscal-year combo list: a blank first entry, then years from two years after the
    ''' clock year down to ten years before it, newest first. Each year is dated by appending /04/10
    ''' to it and labelled through the gy年度 format. For the year matched by the literal check, extra
    ''' entries with the two spellings of the Reiwa first-year label are inserted just before its
    ''' regular entry.
    ''' </summary>
    Friend Function get工事情報_年度コンボ() As List(Of 工事情報_年度コンボ)
        Dim lst工事情報_年度コンボ As New List(Of 工事情報_年度コンボ)

        '追加 空白行
        lst工事情報_年度コンボ.Add(New 工事情報_年度コンボ)
        ' The culture gets JapaneseCalendar, so the g and y specifiers produce the era name and
        ' the year within that era instead of Gregorian values.
        Dim ci As New System.Globalization.CultureInfo("ja-JP", False)
        ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        ' First loop, counting down: if the clock year is Y, it yields Y+2, Y+1 and Y in that
        ' order.
        For i1 As Integer = Year(Now) + 2 To Year(Now) Step -1
            Dim cls工事情報_年度コンボ As New 工事情報_年度コンボ
            cls工事情報_年度コンボ.日付 = CStr(i1) & "/04/10"
            ' CDate parses the year/month/day text with the current culture, so the dates depend
            ' on that culture accepting this form.
            Dim dt1 As DateTime = CDate(cls工事情報_年度コンボ.日付)
            cls工事情報_年度コンボ.年度 = dt1.ToString("gy年度", ci)
            ' When the matched year falls in this loop, it gets two extra entries, labelled 令和1年度
            ' and 令和元年度, ahead of its regular entry.
            If dt1 = #4/10/2019# Then
                'RowはKey項目が重複するため、年度だけが違うRowを追加するには、新規にLoadし追加する
                Dim cls工事情報_年度コンボ1 As New 工事情報_年度コンボ
                cls工事情報_年度コンボ1.日付 = CStr(#4/2/2019#)
                cls工事情報_年度コンボ1.年度 = "令和1年度"
                lst工事情報_年度コンボ.Add(cls工事情報_年度コンボ1)

                Dim cls工事情報_年度コンボ2 As New 工事情報_年度コンボ
                cls工事情報_年度コンボ2.日付 = CStr(#5/1/2019#)
                cls工事情報_年度コンボ2.年度 = "令和元年度"
                lst工事情報_年度コンボ.Add(cls工事情報_年度コンボ2)
            End If
            lst工事情報_年度コンボ.Add(cls工事情報_年度コンボ)
        Next

        ' Second loop, from Y-1 down to Y-10. Together with the first loop, the list covers
        ' thirteen years plus the blank, and here the matched year gets only the 令和元年度 extra
        ' entry.
        For i1 As Integer = Year(Now) - 1 To Year(Now) - 10 Step -1
            Dim cls工事情報_年度コンボ As New 工事情報_年度コンボ
            cls工事情報_年度コンボ.日付 = CStr(i1) & "/04/10"
            Dim dt1 As DateTime = CDate(cls工事情報_年度コンボ.日付)
            cls工事情報_年度コンボ.年度 = dt1.ToString("gy年度", ci)
            If dt1 = #4/10/2019# Then
                'RowはKey項目が重複するため、年度だけが違うRowを追加するには、新規にLoadし追加する
                Dim cls工事情報_年度コンボ1 As New 工事情報_年度コンボ
                cls工事情報_年度コンボ1.日付 = CStr(#5/1/2019#)
                cls工事情報_年度コンボ1.年度 = "令和元年度"
                lst工事情報_年度コンボ.Add(cls工事情報_年度コンボ1)
            End If
            lst工事情報_年度コンボ.Add(cls工事情報_年度コンボ)

        Next

        Return lst工事情報_年度コンボ
    End Function
#End Region
#Region "歩掛基準年月コンボボックス"
    ''' <summary>
    ''' 歩掛基準年月　全件データ取得
    ''' </summary>
    ''' <param name="lstBugakariNengetu_ComboBox"></param>
    ''' <param name="intNenGetu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetList_BugakariNengetu_ComboBox(ByRef lstBugakariNengetu_ComboBox As List(Of H2.Kihon.Kihon_Model.row_BugakariNengetu_ComboBox), ByVal intNenGetu As Integer, ByVal strRule As String) As Boolean

        Try
            ' The list passed in is cleared and refilled in place, so any bindings to the same
            ' instance see the new contents.
            lstBugakariNengetu_ComboBox.Clear()

            Dim obj As New ViewModel.ViewModel_歩掛年月日

            ' Entries are read from the last element of Gloval_Protect.BukaNen to the first, so
            ' the combo shows them in reverse of the stored order. The index is an Int16, so a
            ' count beyond its range makes CShort throw, and the method returns False.
            For ii As Int16 = CShort((Gloval_Protect.BukaNen.Count) - 1) To 0 Step -1
                Dim ii_nen As Integer
                ' TryParse leaves ii_nen at 0 for text that is not an integer, so such an entry
                ' still adds a row with value 0 instead of being skipped.
                Integer.TryParse(Gloval_Protect.BukaNen(ii), ii_nen)
                lstBugakariNengetu_ComboBox.Add(New H2.Kihon.Kihon_Model.row_BugakariNengetu_ComboBox(Nothing, ii_nen))
            Next

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
#End Region

#Region "単価詳細設定"

    Friend Function set_clt単価詳細設定_From設計書(ByRef cltKisoTankaSyousaiSettei As ObjectModel.ObservableCollection(Of Model.row_単価詳細設定), ByRef cltSonryouTankaSyousaiSettei As ObjectModel.ObservableCollection(Of Model.row_単価詳細設定)) As Boolean
        Try
            ' Only empties both collections in place and reports True; neither collection is
            ' refilled here.
            cltKisoTankaSyousaiSettei.Clear()
            cltSonryouTankaSyousaiSettei.Clear()
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 基礎単価詳細設定 or 損料単価詳細設定  i は 0～9
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TankaSyousaiSettei_Sagyou_SonryouTanka_IsNull(ByVal i As Integer, ByVal dr_U031 As DataSet_Sagyo.U031Row) As String

        Try
            Dim retStr As String = ""

            ' Maps i from 0 to 9 onto the columns M150 through M159 of the U031 row; for example,
            ' i = 3 reads M153_損料単価04位. A null column, or an i outside that range, yields an empty
            ' string.
            Select Case i
                Case 0
                    If Not dr_U031.IsM150_損料単価01位Null Then retStr = dr_U031.M150_損料単価01位
                Case 1
                    If Not dr_U031.IsM151_損料単価02位Null Then retStr = dr_U031.M151_損料単価02位
                Case 2
                    If Not dr_U031.IsM152_損料単価03位Null Then retStr = dr_U031.M152_損料単価03位
                Case 3
                    If Not dr_U031.IsM153_損料単価04位Null Then retStr = dr_U031.M153_損料単価04位
                Case 4
                    If Not dr_U031.IsM154_損料単価05位Null Then retStr = dr_U031.M154_損料単価05位
                Case 5
                    If Not dr_U031.IsM155_損料単価06位Null Then retStr = dr_U031.M155_損料単価06位
                Case 6
                    If Not dr_U031.IsM156_損料単価07位Null Then retStr = dr_U031.M156_損料単価07位
                Case 7
                    If Not dr_U031.IsM157_損料単価08位Null Then retStr = dr_U031.M157_損料単価08位
                Case 8
                    If Not dr_U031.IsM158_損料単価09位Null Then retStr = dr_U031.M158_損料単価09位
                Case 9
                    If Not dr_U031.IsM159_損料単価10位Null Then retStr = dr_U031.M159_損料単価10位
            End Select

            Return retStr

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' CollectionClass内単価詳細設定 1行
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCollection_TankaSyousaiSettei_Sub(ByRef cltTankaSyousaiSettei As ObjectModel.ObservableCollection(Of Model.row_単価詳細設定), ByRef intOrder As Integer, ByVal strSettei As String) As Boolean

        Try
            ' A setting has the form table:name. IndexOf > 0 requires a colon that is not the
            ' first character, so text like :name, or text without a colon, adds nothing and still
            ' returns True.
            If Not String.IsNullOrEmpty(strSettei) AndAlso strSettei.IndexOf(":") > 0 Then
                '登録対象
                Dim dr As New Model.row_単価詳細設定
                ' intOrder is shared by reference across calls and advances only when a row is
                ' added, so successive valid settings get orders 1, 2 and 3 when the caller starts
                ' at 0.
                intOrder = intOrder + 1
                dr.Order = intOrder
                ' The text is split at the first colon only: A:B:C gives table A and name B:C.
                dr.TankaKijyunTable = strSettei.Substring(0, strSettei.IndexOf(":"))
                dr.TankaName = strSettei.Substring(strSettei.IndexOf(":") + 1)

                Dim dr_TankaSyurui As New Row_TankaSyurui
                Dim obj單價 As New ViewModel.ViewModel_Tanka
                ' The 単価種類 number is looked up from _lstTankaSyurui by the table text; when
                ' nothing matches, 0 is stored.
                If obj單價.GetRow_TankaSyurui_From_TankaTable(dr_TankaSyurui, _lstTankaSyurui, dr.TankaKijyunTable) Then
                    dr.TankaSyuruiNo = dr_TankaSyurui.TankaSyuruiNo
                Else
                    dr.TankaSyuruiNo = 0
                End If
                dr.Comments = ""

                cltTankaSyousaiSettei.Add(dr)

            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' TankaSyuruiテーブルより Rowデータを取得 By strTankaSyuruiName
    ''' </summary>
    ''' <param name="dr_TankaSyurui"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetRow_TankaSyurui_From_TankaSyuruiName(ByRef dr_TankaSyurui As Row_TankaSyurui, ByVal lstTankaSyurui As List(Of Row_TankaSyurui), ByVal strTankaSyuruiName As String) As Boolean
        Try
            ' A Nothing list returns False without touching dr_TankaSyurui.
            If lstTankaSyurui Is Nothing Then
                Return False
            End If

            Dim answer As IEnumerable(Of Row_TankaSyurui)
            answer = lstTankaSyurui.Where(Function(q) q.TankaSyuruiName = strTankaSyuruiName)
            ' Only the first row with exactly this name is returned; when none matches,
            ' dr_TankaSyurui keeps the value the caller passed in.
            If answer.Count > 0 Then
                dr_TankaSyurui = answer.FirstOrDefault
                Return True
            End If
            Return False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' コレクションにRow追加　単価詳細設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function AddRow_TankaSyousaiSettei(ByRef cltTankaSyousaiSettei As ObjectModel.ObservableCollection(Of Model.row_単価詳細設定), ByVal intOrder As Integer, ByVal intTankaSyuruiNo As Integer) As Boolean

        Try
            ' The new row takes the given order and 単価種類 number with an empty name. Its table text
            ' is filled only when both the number lookup and the first-table lookup succeed;
            ' otherwise the row is still added without it.
            Dim dr As New Model.row_単価詳細設定
            dr.Order = intOrder
            dr.TankaSyuruiNo = intTankaSyuruiNo
            dr.TankaName = ""

            Dim dr_TankaSyurui As New Row_TankaSyurui
            Dim obj單價 As New ViewModel.ViewModel_Tanka
            If obj單價.GetRow_TankaSyurui_From_TankaSyuruiNo(dr_TankaSyurui, _lstTankaSyurui, dr.TankaSyuruiNo) Then
                Dim sstr As String = ""
                If obj單價.GetFirst_TableSyurui(sstr, dr_TankaSyurui.TableSyurui) Then
                    ' The first table of the kind's TableSyurui is converted to its 基準 name for
                    ' the row.
                    dr.TankaKijyunTable = obj單價.Convert_TableName_To_KijyunName(sstr)
                End If
            End If

            cltTankaSyousaiSettei.Add(dr)

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' コレクションにRow追加　単価詳細設定(選択Row Copy)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function CopyRow_TankaSyousaiSettei(ByRef cltTankaSyousaiSettei As ObjectModel.ObservableCollection(Of Model.row_単価詳細設定), ByVal intOrder As Integer, ByVal intCopyRow As Integer) As Boolean

        Try
            Dim dr As New Model.row_単価詳細設定
            dr.Order = intOrder
            ' intCopyRow indexes the same collection, and an index out of range throws, which is
            ' logged and returns False. The copy is appended at the end with the new intOrder, and
            ' the source row is left unchanged.
            dr.TankaSyuruiNo = cltTankaSyousaiSettei(intCopyRow).TankaSyuruiNo
            dr.TankaKijyunTable = cltTankaSyousaiSettei(intCopyRow).TankaKijyunTable
            dr.TankaName = cltTankaSyousaiSettei(intCopyRow).TankaName
            dr.Comments = cltTankaSyousaiSettei(intCopyRow).Comments

            cltTankaSyousaiSettei.Add(dr)

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' CollectionClass内単価詳細設定 1行Update
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function NewRow_単価詳細設定(ByRef cltTankaSyousaiSettei As ObjectModel.ObservableCollection(Of Model.row_単価詳細設定), ByVal dr_TankaSyousaiSettei As Model.row_単価詳細設定) As Boolean
        Try
            ' Appends the given row as passed, without setting its order or looking anything up.
            cltTankaSyousaiSettei.Add(dr_TankaSyousaiSettei)
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 帳票パターンルールUpdate
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function RuleUpdate_CyouhyouPattern(ByVal blnUpdate As Boolean, ByRef rowCyouhyouPattern As Row_CyouhyouPatternMaster) As Boolean

        Try

            ' A Nothing or empty Rule leaves Comments untouched. 画面指定 clears the message, and any
            ' other rule text sets the invalid-rule message.
            If String.IsNullOrEmpty(rowCyouhyouPattern.Rule) = False Then
                Select Case rowCyouhyouPattern.Rule
                    Case ""
                        rowCyouhyouPattern.Comments = "ルールがありません。"
                    Case "画面指定"
                        rowCyouhyouPattern.Comments = String.Empty
                    Case Else
                        rowCyouhyouPattern.Comments = "ルールが不正です。"
                End Select
            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#End Region

End Class

' Search entry points for the estimate screen: most of them read their inputs from the shared
' parameter dictionary gdicPrm by key and write the answer back under "return_value" as a
' delimited string, returning SKLOADOK or SKLOADNG. Replacement candidates and list definitions
' are handed to _Select_ViewModel_Kensaku_Controller. Multi-code name lookups first check a cache
' chosen by master kind, then fall back to a code search in VB6_Innsatu or binary searches in
' Kiniri_ViewModel. Each entry catches its own exceptions, writes them to the application event
' log and reports failure instead of throwing.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient

Imports H2.Parameter
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.View
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF
Imports System.Collections.Generic
Imports System.IO
Imports System.Drawing.Printing
Imports H2Classes.Model.KihonModel.Master
Imports System.Diagnostics.Contracts
Imports H2Classes.Model.H2Classes_Classes
Imports System.Text
Imports System.Windows

Namespace H2.Sekisan
Partial Public Class VB6_Kihon
#Region "Select_ビューモデル字"
#End Region

#Region "Select_クラスインスタンス"

#End Region

    ''' <summary>
    ''' Builds a search keyword from the marked row's kind, name/spec and unit, plus the row's rate
    ''' date and the design document's display setting and orderer. It passes the keyword to the
    ''' controller and stores the formatted candidates in "return_value".
    ''' </summary>
    Private Function 置換候補取得(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
        Try
            Dim sk As New SkClasses.Common.Dictionary
            Dim keyword As New Row_Select_検索キーワード

            '   画面の黒矢印行の情報より一致する明細行を検索する
            keyword.マスター区分 = sk.ValueGet(gdicPrm, "明細区分", "")
            keyword.名称_規格 = sk.ValueGet(gdicPrm, "検索キーワード_名称規格", "")
            keyword.単位 = sk.ValueGet(gdicPrm, "検索キーワード_単位", "")
            ' "sekisanno" is the index into the estimate row list. An index outside that list
            ' throws, and the Catch turns it into SKLOADNG.
            Dim i As Integer = sk.ValueGet(gdicPrm, "sekisanno", 0)
            keyword.歩掛年月日 = _vm_T030_設計書.childViewModel_T031_設計書_積算.lstT031_設計書_積算(i).T031_D000_歩掛年月日
            keyword.表示設定 = _vm_T030_設計書._T030_設計書.T030_M900_表示設定
            keyword.発注者名 = _vm_T030_設計書._T030_設計書.T030_A025_発注者名
            keyword.M900 = sk.ValueGet(gdicPrm, "M900", "")
            Dim lst置換候補 As List(Of Row_Select_検索結果) = _Select_ViewModel_Kensaku_Controller.置換候補取得(keyword)


            ' When the controller returns no list, the caller still gets a "return_value" key, set
            ' to an empty string, so it can tell "no candidates" apart from a failed call.
            If IsNothing(lst置換候補) Then
                ' Dictionary.Add throws if "return_value" is already in gdicPrm, so the caller
                ' must pass a dictionary without that key, or the call fails.
                gdicPrm.Add("return_value", "")
            Else
                Dim sReturn = String.Empty
                sReturn = setSelect_Row_戻り文字(lst置換候補, sReturn)
                gdicPrm.Add("return_value", sReturn)
            End If
            Return SKLOADOK
        Catch ex As Exception
            TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog).WriteEntry(ex.Message, EventLogEntryType.Warning)
        End Try
        Return SKLOADNG
    End Function
    ''' <summary>
    ''' Resolves one code to its detail rows for master kinds B/C, J, D/E and H/I. The result is a
    ''' tab-separated list of records, and each record is a set of "key=value" pairs joined by ";".
    ''' Any other kind returns SKLOADNG without setting "return_value".
    ''' </summary>
    Private Function 複数コード名称取得(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
        Try
            Dim skData As New SkClasses.Common.SkStringMath.SkStringData
            Dim sk As New SkClasses.Common.Dictionary
            Dim keyword As New Row_Select_検索キーワード
            keyword.マスター区分 = sk.ValueGet(gdicPrm, "明細区分", "")
            keyword.名称_規格 = sk.ValueGet(gdicPrm, "検索キーワード_名称規格", "")
            keyword.単位 = sk.ValueGet(gdicPrm, "検索キーワード_単位", "")
            keyword.コード = sk.ValueGet(gdicPrm, "検索キーワード_コード", "")
            keyword.検索モード = "複数コード名称取得"
            Dim sw As Integer = Environment.TickCount
            Dim enc As Encoding = Encoding.GetEncoding("shift_jis")
            'ログ書き込み
            If bln速度チェックログ書出し = True Then
                ' The speed log file name holds the weekday number, counted from Sunday = 1, so a
                ' Monday call appends to "CT2.log" in the current directory. It is written in
                ' Shift_JIS.
                Dim log As String = "CT" & Weekday(Today(), vbSunday).ToString & ".log"
                File.AppendAllText(log, Now.ToString("HH:mm:ss:") & Now.Millisecond & " 複数コード名称取得 回目 " & sk.ValueGet(gdicPrm, "明細区分", "") & " コード=" & keyword.コード & "  ," & Environment.NewLine, enc)
            End If

            Dim dic As Dictionary(Of String, Object)
            ' Picks the cache for this master kind. The two-letter pairs share one cache, so B and
            ' C codes, for example, are looked up in the same dictionary.
            Select Case keyword.マスター区分
                Case "B", "C"       '単価表
                    dic = _dic複数コード名称_単価表_Cache
                Case "J"
                    dic = _dic複数コード名称_機械運転_Cache ' 機械運転
                Case "D", "E"       '基礎単価
                    dic = _dic複数コード名称_基礎単価_Cache
                Case "H", "I"       '損料
                    dic = _dic複数コード名称_損料単価_Cache
                Case Else
                    Return SKLOADNG
            End Select
            Dim ret As New Row_Select_検索結果
            Dim reto As New Row_Select_検索結果_基礎単価
            Dim lst検索結果 As New List(Of 検索対象)
            Dim lst As New List(Of KensakuTaisyoMeisai_Model)
            'キャッシュ済み？
            If dic.ContainsKey(keyword.コード) Then
                lst = dic.Item(keyword.コード)
            Else
                ' Only kinds D and B go through the code search. Only they are stored back into
                ' the cache, and only when at least one row was found. The other kinds are
                ' searched again on every call.
                Select Case keyword.マスター区分
                    Case "D", "B"  '基礎単価
                        Dim cls As New VB6_Innsatu
                        Dim strコード As String = sk.ValueGet(gdicPrm, "検索キーワード_コード", "")
                        Dim strNendo As String = sk.ValueGet(gdicPrm, "歩掛年月", "")
                        ' cls.コード検索 reads its conditions from gdicPrm, so these keys are written
                        ' into the caller's dictionary first. "完全一致" is set to "False", and "歩掛年月"
                        ' is passed on as the reference rate date.
                        sk.ValueSet(gdicPrm, "コード", strコード)
                        sk.ValueSet(gdicPrm, "完全一致", "False")
                        sk.ValueSet(gdicPrm, "対象区分", keyword.マスター区分)
                        sk.ValueSet(gdicPrm, "基準歩掛年月日", strNendo)

                        cls.コード検索(gdicPrm, lst)
                        If lst.Count >= 1 Then
                            Dim vm_ken As New ViewModel_Kensaku
                            Dim sd As New SkStringData
                            If keyword.マスター区分 = "D" Then
                                dic.Add(keyword.コード, lst)

                            Else
                                ' For B, the first row's rate date by work type is kept on ret.
                                ' ret is read again only in the check before "return_value" is
                                ' written.
                                ret.工種別歩掛年月日 = skData.PrmGet(lst(0).M900, "工種別歩掛年月日")
                                dic.Add(keyword.コード, lst)
                            End If

                        End If


                    Case Else
                        Dim gVariable As Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), Global_Variable)
                        ' The priority order for the parameter center comes from the global
                        ' variable when that order is non-empty. Otherwise it is built once into
                        ' this instance's field, and only while that field is still empty.
                        If Not IsNothing(gVariable.dicパラメータセンタ_優先順 _
                         ) AndAlso Global_Variable.dicパラメータセンタ_優先順.Count > 0 Then
                            '優先順を取得する
                            _dicパラメータセンタ設定_優先順 = gVariable.dicパラメータセンタ_優先順
                        ElseIf IsNothing(Me._dicパラメータセンタ設定_優先順) _
                        OrElse Me._dicパラメータセンタ設定_優先順.Count = 0 Then

                            '優先順を取得する
                            Dim cParametercenter As New ViewModel_パラメータセンタ設定一覧
                            Dim lstParameterCengter = New List(Of PropertyCenter)
                            cParametercenter.Getパラメータセンタ設定値優先_AllForParameterStringBuilder(gdicPrm, lstParameterCengter)
                            ' Each gdicPrm entry whose key starts with "Dic_" is deserialized and
                            ' added under the key without that prefix. For example, "Dic_X"
                            ' becomes "X" in the priority order.
                            For Each kvp As KeyValuePair(Of String, Object) In gdicPrm
                                If Not String.IsNullOrWhiteSpace(kvp.Key) AndAlso kvp.Key.StartsWith("Dic_") Then
                                    Dim dicTemp = New Dictionary(Of String, Object)
                                    sk.dicserializeReverce(0, dicTemp, gdicPrm(kvp.Key))
                                    Me._dicパラメータセンタ設定_優先順.Add(skData.skReplace(kvp.Key, "Dic_", ""), dicTemp)
                                End If
                            Next


                        End If

                        Dim bln高速検索 As Boolean = False
                        ' The flag is set to True here, so the B/C and D/E branches below always
                        ' take the binary-search path.
                        bln高速検索 = True

                        Dim vm_kiniri As New Kiniri.Kiniri_ViewModel
                        Dim _ViewModel_Kensaku As New H2Classes.ViewModel.ViewModel_Kensaku
                        Dim _lstKensakuKekka = New List(Of Row_Select_検索結果)
                        Dim _lstKensakuTaisyouMeisai = New List(Of KensakuTaisyoMeisai_Model)
                        Dim _Select_ViewModel_Kensaku As New H2.Select.Select_ViewModel_Kensaku

                        Select Case keyword.マスター区分
                            Case "B", "C"       '単価表
                                If bln高速検索 Then
                                    Dim dic_T156 As Object = Application.Current.Properties("T156_単価表_明細_dic階層")
                                    ' Each binary search takes the code and the priority order,
                                    ' and its 検索対象 results are converted into the same
                                    ' KensakuTaisyoMeisai_Model rows that the cache holds.
                                    lst検索結果 = vm_kiniri.二分探索_T156(keyword.コード, _dicパラメータセンタ設定_優先順)
                                    lst = _ViewModel_Kensaku.lst検索対象_to_lstKensakuTaisyoMeisai(lst検索結果)
                                Else
                                    System.Windows.MessageBox.Show("この処理は使用しない")
                                    ' 通常検索
                                    ret = _Select_ViewModel_Kensaku_Controller.複数コード名称取得(keyword)
                                End If
                            Case "J"        '機械運転

                                lst検索結果 = vm_kiniri.二分探索_T154(keyword.コード, _dicパラメータセンタ設定_優先順)
                                lst = _ViewModel_Kensaku.lst検索対象_to_lstKensakuTaisyoMeisai(lst検索結果)
                            Case "D", "E"       '基礎単価
                                If bln高速検索 Then
                                    Dim dic_T116 As Object = Application.Current.Properties("T116_基礎単価_明細_dic階層")
                                    lst検索結果 = vm_kiniri.二分探索_T116(keyword.コード, _dicパラメータセンタ設定_優先順)
                                    lst = _ViewModel_Kensaku.lst検索対象_to_lstKensakuTaisyoMeisai(lst検索結果)
                                Else
                                    System.Windows.MessageBox.Show("この処理は使用しない")
                                    ' 通常検索
                                    ret = _Select_ViewModel_Kensaku_Controller.複数コード名称取得(keyword)
                                End If
                            Case "H", "I"       '損料
                                lst検索結果 = vm_kiniri.二分探索_T124(keyword.コード, _dicパラメータセンタ設定_優先順)
                                lst = _ViewModel_Kensaku.lst検索対象_to_lstKensakuTaisyoMeisai(lst検索結果)
                            Case Else
                                Return SKLOADNG
                        End Select

                End Select
            End If

            Dim sReturn As String = ""
            ' Records are joined by a tab, and the tab is added only once sReturn already has
            ' text. Two rows therefore give "A001=…;…" & Tab & "A001=…;…", with no trailing tab.
            For Each col In lst
                If Not (String.IsNullOrWhiteSpace(sReturn)) Then
                    sReturn &= "" & vbTab & ""
                End If
                ' The fields come from three places: A001 and A006–A008 are direct properties, the
                ' code, work number and work-type rate date come from M900, and the name, spec,
                ' unit and cost flags come from DicItiran.
                sReturn &= "A001=" & col.A001 _
                & ";A004=" & skData.PrmGet(col.M900, "コード") _
                & ";A006=" & col.A006 _
                & ";A007=" & col.A007 _
                & ";A008=" & col.A008 _
                & ";A011=" & skData.PrmGet(col.DicItiran, "名称") _
                & ";A012=" & skData.PrmGet(col.DicItiran, "規格") _
                & ";A014=" & skData.PrmGet(col.DicItiran, "単位") _
                & ";特殊製品=" & skData.PrmGet(col.DicItiran, "特殊製品") _
                & ";共通仮設費=" & skData.PrmGet(col.DicItiran, "共通仮設費") _
                & ";現場管理費=" & skData.PrmGet(col.DicItiran, "現場管理費") _
                & ";一般管理費=" & skData.PrmGet(col.DicItiran, "一般管理費") _
                & ";諸経費=" & skData.PrmGet(col.DicItiran, "諸経費") _
                & ";工種番号=" & skData.PrmGet(col.M900, "工種番号") _
                & ";工種別歩掛年月日=" & skData.PrmGet(col.M900, "工種別歩掛年月日")

            Next


            ' The price code from ret is appended only when rows were found, that code is set, and
            ' it differs from ret.ID.
            If Not (String.IsNullOrWhiteSpace(sReturn) OrElse String.IsNullOrWhiteSpace(ret.単価コード) OrElse ret.ID = ret.単価コード) Then
                sReturn &= ";A004=" & ret.単価コード & ";"
            End If

            ' An empty row list still stores "return_value" as an empty string and returns
            ' SKLOADOK.
            gdicPrm.Add("return_value", sReturn)

            'ログ書き込み
            If bln速度チェックログ書出し = True Then
                Dim log As String = "CT" & Weekday(Today(), vbSunday).ToString & ".log"
                File.AppendAllText(log, Now.ToString("HH:mm:ss:") & Now.Millisecond & " 複数コード名称取得 完了 " & keyword.コード & " " & sk.ValueGet(gdicPrm, "明細区分", "") & " ," & Environment.NewLine, enc)
            End If

            Return SKLOADOK
        Catch ex As Exception
            TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog).WriteEntry(ex.Message, EventLogEntryType.Warning)
        End Try
        Return SKLOADNG
    End Function
    ''' <summary>
    ''' Looks up the rows of the list definition named by "検索キーワード_一覧定義名" for the given master kind.
    ''' The rows are formatted the same way as the replacement candidates.
    ''' </summary>
    Private Function 一覧取得(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
        Try
            Dim sk As New SkClasses.Common.Dictionary
            Dim keyword As New Row_Select_検索キーワード

            keyword.マスター区分 = sk.ValueGet(gdicPrm, "明細区分", "")
            keyword.一覧定義名 = sk.ValueGet(gdicPrm, "検索キーワード_一覧定義名", "")
            Dim lst置換候補 As List(Of Row_Select_検索結果) = _Select_ViewModel_Kensaku_Controller.一覧取得(keyword)

            If IsNothing(lst置換候補) Then
                gdicPrm.Add("return_value", "")
            Else
                Dim sReturn = String.Empty
                sReturn = setSelect_Row_戻り文字(lst置換候補, sReturn)
                gdicPrm.Add("return_value", sReturn)
            End If
            Return SKLOADOK
        Catch ex As Exception
            ' On failure, the stack trace rather than the message goes to both the event log and
            ' the file log.
            TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog).WriteEntry(ex.StackTrace, EventLogEntryType.Warning)
            TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog).Append(ex.StackTrace, EventLogEntryType.Warning, 1)

        End Try
        Return SKLOADNG
    End Function
    ''' <summary>
    ''' Rewrites the table name from gdicPrm, then loads its unit prices. The prices are returned as
    ''' "A000=ID;C010=price" entries joined by "[改行]", together with the table's header details.
    ''' </summary>
    Private Function 単価取得_テーブル名指定(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
        Try
            Dim sk = New SkClasses.Common.Dictionary
            ' The name is split on "_". Its first part is the target kind, and its second part is
            ' the reference rate date, which is read as an integer.
            Dim strTableNameBuilder() As String = CType(sk.ValueGet(gdicPrm, "テーブル名", 0), String).Split("_"c)
            Dim strTableName As String = ""
            '　1番目に入った値は対象区分
            If strTableNameBuilder.Length > 2 Then
                For iCnt = 0 To strTableNameBuilder.Length - 1
                    '第二番目は基準歩掛年月日
                    If iCnt = 1 Then
                        Dim iNengou As Integer
                        If Integer.TryParse(strTableNameBuilder(iCnt), iNengou) Then
                            ' The second part is lowered by 200 as an integer. For example,
                            ' "X_230_Y" becomes "X_30_Y". If the second part is not an integer,
                            ' that segment and its "_" are left out.
                            strTableName &= "_" & (iNengou - 200).ToString()
                        End If
                    ElseIf iCnt = 0 Then
                        strTableName &= strTableNameBuilder(iCnt)
                    Else
                        strTableName &= "_" & strTableNameBuilder(iCnt)
                    End If
                Next
            End If

            Dim str結果 As String = ""
            Dim lstT117_単価表_行 As List(Of Row_Select_検索結果)
            Dim RowT012_基礎単価_基準年月 As Row_TankaName
            Dim cl = New ViewModel_KisoTanka
            If cl.GetLst単価取得_テーブル名指定(strTableName, lstT117_単価表_行, RowT012_基礎単価_基準年月) Then
                For Each row As Row_Select_検索結果 In lstT117_単価表_行
                    If str結果 <> "" Then
                        str結果 &= "[改行]"
                    End If
                    ' Only rows that are basic unit price rows add an ID and price. Rows of any
                    ' other type add no entry.
                    Dim roNew = TryCast(row, Row_Select_検索結果_基礎単価)

                    If roNew IsNot Nothing Then
                        str結果 &= "A000=" & roNew.ID & ";"
                        str結果 &= "C010=" & roNew.単価
                    End If
                Next
            End If
            ' The header keys "取得結果_…" are added only when the lookup returned the base-month row.
            ' "return_value" is added in every case, even when it is empty.
            If RowT012_基礎単価_基準年月 IsNot Nothing Then
                gdicPrm.Add("取得結果_FileName", RowT012_基礎単価_基準年月.FileName)
                gdicPrm.Add("取得結果_TableName", RowT012_基礎単価_基準年月.TableName)
                gdicPrm.Add("取得結果_TankaKijyunTable", RowT012_基礎単価_基準年月.TankaKijyunTable)
                gdicPrm.Add("取得結果_TankaName", RowT012_基礎単価_基準年月.TankaName)
            End If
            gdicPrm.Add("return_value", str結果)

            Return SKLOADOK
        Catch ex As Exception
            TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog).WriteEntry(ex.StackTrace, EventLogEntryType.Warning)
            TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog).Append(ex.StackTrace, EventLogEntryType.Warning, 1)
            Return SKLOADNG
        End Try
    End Function


    ''' <summary>
    ''' Opens the list definition viewer as a modal dialog. The dialog is given this instance's
    ''' controller so that it works with the same search state, and the call returns only after the
    ''' dialog closes.
    ''' </summary>
    Private Function 一覧定義Viewer() As Boolean
        Try
            Dim wind As New H2.Select.Select_View_一覧定義Viewer
            wind._Select_ViewModel_Kensaku_Controller = _Select_ViewModel_Kensaku_Controller
            wind.ShowDialog()
            Return SKLOADOK
        Catch ex As Exception
            TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog).WriteEntry(ex.Message, EventLogEntryType.Warning)
        End Try
        Return SKLOADNG
    End Function


End Class
End Namespace

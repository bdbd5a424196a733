' Provides a lookup of an expense category (経費区分) from a CSV list of design-document folders, plus
' ribbon and button handlers on the main window. GetJidoKeijoKeihiKubun picks one CSV file, finds
' the first row whose folder is a prefix of one of the given paths, and matches that row's name
' and spec against the expense-category combo box. It collects every diagnostic in one
' StringBuilder and writes it to the file log in the Finally block. The old-tanka-pattern import
' reads design rows from the shared dataset and turns qualifying designs into new 発注者 master rows
' under one new parent node. It copies tanka tables and a 歩掛年度 label onto each row, then saves
' them all in one UpdateDatabase call and reloads the combo box.
Imports System.Windows
Imports System.Windows.Threading
Imports H2.Kihon.Kihon_Function
Imports H2Classes
Imports H2Classes.Model
Imports SkClasses.Common

Partial Public Class Kihon_View
    Inherits System.Windows.Window



    ''' <summary>イベントログ用オブジェクト</summary>

    ''' <summary>ファイルログ用オブジェクト</summary>

    ''' <summary>自動計上テスト用。本番は False。</summary>

    ''' <summary>自動計上テスト用csvパス</summary>

    ''' <summary> ※現　在　未　使　用 ※ 自動計上からの呼び出しを受けて設計書の属する経費区分を返す</summary>
    ''' <param name="FilePath">検索対象の設計書パス</param>
    ''' <param name="Selectkeihi">検索結果の経費区分</param>
    ''' <returns>True : 該当の経費区分あり / False : 該当の経費区分なし</returns>
    ''' <remarks></remarks>
    Private Function GetJidoKeijoKeihiKubun(ByVal FilePath As String, ByRef Selectkeihi As Row_KeihikubunMaster) As Boolean
        ' flg is the return value and becomes True only when a combo-box row matches the CSV
        ' entry, so every early exit and every exception yields False.
        Dim flg As Boolean = False
        Dim myFile As SkClasses.Common.SkFile.SkFile
        Dim strb As System.Text.StringBuilder
        Dim AddString As String()
        Dim strCsvPath As String
        Dim input As String() = Nothing
        Dim splitCSV As String()
        Dim KeihiMeiKikaku As String = String.Empty
        Dim ShisetsuMei As String = String.Empty
        ' The matched row is held here and copied into the ByRef Selectkeihi only on success, so
        ' on failure the caller's variable keeps whatever it held before.
        Dim selected経費区分 As Row_KeihikubunMaster = Nothing
        ' Tells apart a design that is listed in the CSV but has no category from a design that is
        ' not listed at all, which picks the log message near the end.
        Dim isMatchフォルダ As Boolean = False

        Try
            ' Returns before any file access when the test flag is off; strb is still Nothing
            ' then, so the Finally block writes nothing to the log.
            If _blnTestModeJidoKeijo = False Then
                Return False
            End If
            ' Default location used when no explicit test CSV path is set; it may name a folder or
            ' a single file, and both cases are handled below.
            strCsvPath = "\\fileserver.example\Hinkan\H2\H2_条件自動設定_自動計上\00_34期_自動計上推進\14神奈川\調査対象リスト\神奈川自動計上検証用log\テスト自治体\QCWingシナリオ関連"
            ' Every message below goes into this builder rather than straight to the log, so one
            ' call produces one combined log entry in Finally.
            If strb Is Nothing Then
                strb = New System.Text.StringBuilder
                strb.Clear()
            End If

            'Fix:46物件により自動計上を進める中、テスト時など本番と異なる時間csvパスを指定したい場合
            'csvパス指定があればそれを優先して使用
            If (Not String.IsNullOrWhiteSpace(_strTestModeCsvPath)) AndAlso System.IO.File.Exists(_strTestModeCsvPath) Then
                ' An explicit path takes priority only when it names an existing file; the
                ' extension check ignores case, so ".CSV" is accepted as well.
                If System.IO.Path.GetExtension(_strTestModeCsvPath).ToLower <> ".csv" Then
                    strb.Append("指定のファイルがcsvファイルではありません。csvパス=")
                    strb.AppendLine(_strTestModeCsvPath)
                    Return False
                Else
                    'ファイル
                    strCsvPath = _strTestModeCsvPath
                End If
            Else
                'csvパス指定が無い場合は本番のcsvから判定する
                If String.IsNullOrWhiteSpace(strCsvPath) _
                OrElse ((Not System.IO.File.Exists(strCsvPath)) AndAlso (Not System.IO.Directory.Exists(strCsvPath))) Then
                    ' Reached when the explicit path is missing or not an existing file and the
                    ' default path is blank or names neither a file nor a folder.
                    strb.Append("指定のcsvパスが存在しません。csvファイルパス=")
                    ' If an explicit path was given but did not exist, that path is the one
                    ' reported, not the default location.
                    If (Not String.IsNullOrWhiteSpace(_strTestModeCsvPath)) Then
                        strb.AppendLine(_strTestModeCsvPath)
                    Else
                        strb.AppendLine(strCsvPath)
                    End If
                    Return False
                End If
                'ファイル
                If String.IsNullOrEmpty(System.IO.Path.GetExtension(strCsvPath)) AndAlso System.IO.Directory.Exists(strCsvPath) Then
                    ' A folder must hold exactly one .csv file; for example a folder with a.csv
                    ' and b.csv gives Length 2 and the call fails with the "more than one file"
                    ' message.
                    Dim aryPath As String() = System.IO.Directory.GetFiles(strCsvPath, "*" & ".csv")
                    If aryPath.Length = 0 Then
                        strb.Append("指定のcsvパスにcsvファイルが存在しません。csvパス=")
                        strb.AppendLine(strCsvPath)
                        Return False
                    ElseIf aryPath.Length > 1 Then
                        strb.Append("指定のcsvパスにcsvファイルが複数存在する為特定できません。csvパス=")
                        strb.AppendLine(strCsvPath)
                        Return False
                    Else
                        strCsvPath = aryPath(0)
                    End If
                ElseIf System.IO.Path.GetExtension(strCsvPath).ToLower <> ".csv" Then
                    ' A default path that names a file with a non-csv extension is rejected here,
                    ' after the folder case has been ruled out.
                    strb.Append("指定のファイルがcsvファイルではありません。csvパス=")
                    strb.AppendLine(strCsvPath)
                    Return False
                End If
            End If

            ' Checked only after the CSV path is resolved, so CSV configuration errors are still
            ' logged even when FilePath is blank.
            If String.IsNullOrWhiteSpace(FilePath) Then '空白ならば再設定できない
                Return False
            End If

            ' FilePath may carry several paths joined by the literal token "[,]"; the VB Split
            ' treats the whole token as one delimiter, so "C:\a\x.xls[,]D:\b\y.xls" gives two
            ' items.
            AddString = Split(FilePath, "[,]")

            Dim 操作ファイルが持つフォルダ名称 As String

            'csv一行(設計書)ごと ファイルパス[,]経費名称[,]経費規格
            If myFile Is Nothing Then myFile = New SkFile.SkFile
            ' The code treats input as one string per line of the chosen CSV file.
            myFile.Textfile_Input(strCsvPath, input)
            ' An empty file ends the lookup with False.
            If input.Length > 0 Then
                'splitCSV例   0:    ファイルパス
                '             1:    経費区分
                '             2:    経費区分(規格)
                For Each strline As String In input
                    ' A plain comma split with no quote handling, so a field that itself contains
                    ' a comma moves the later fields to higher indexes.
                    splitCSV = strline.Split(","c)

                    ' Rows with fewer than three fields or a blank path column are skipped and
                    ' never take part in matching.
                    If splitCSV.Length > 2 AndAlso Not String.IsNullOrWhiteSpace(splitCSV(0)) Then
                        操作ファイルが持つフォルダ名称 = splitCSV(0).ToLower.TrimEnd("\"c) & "\"

                        ' The CSV folder is lowercased and ends in exactly one backslash, so
                        ' "C:\Work\A" and "C:\Work\A\" both become "c:\work\a\"; this matches
                        ' "c:\work\a\x.xls" but not "c:\work\ab\x.xls".
                        For Each pathItem As String In AddString
                            ' Both sides are lowercased before the prefix test, so case
                            ' differences between the CSV and the given paths do not matter.
                            If Not String.IsNullOrEmpty(pathItem) AndAlso pathItem.ToLower.StartsWith(操作ファイルが持つフォルダ名称) Then
                                isMatchフォルダ = True
                                Exit For
                            End If
                        Next pathItem

                        ' The first CSV row that matches any given path wins, and the outer loop
                        ' stops, so later rows for the same folder are ignored.
                        If isMatchフォルダ Then
                            ' Name and spec are joined with CRLF because the combo-box rows are
                            ' compared on that combined form below; "X" and "Y" give "X" & vbCrLf
                            ' & "Y".
                            KeihiMeiKikaku = splitCSV(1) & vbCrLf & splitCSV(2)
                            ShisetsuMei = splitCSV(2)

                            strb.Append("ファイルパス=")
                            strb.Append(splitCSV(0))
                            strb.Append("　/　経費区分名称=")
                            strb.Append(splitCSV(1))
                            strb.Append("　/　経費区分規格=")
                            strb.AppendLine(splitCSV(2))
                            Exit For
                        End If
                    End If
                Next strline
            Else
                Return False
            End If

            ' When both CSV fields are blank the key is just vbCrLf, which is treated the same as
            ' having no category.
            If Not String.IsNullOrWhiteSpace(KeihiMeiKikaku) AndAlso KeihiMeiKikaku <> vbCrLf Then
                '経費区分(＝工種区分数値、旧工種番号)を一致させる
                For Each row As Row_Select_Base In Me.Select_View_ComboBox_経費区分.lstMeisai
                    ' Exact, case-sensitive comparison against row.Name, and only rows of type
                    ' Row_KeihikubunMaster are accepted; the first such row ends the search.
                    If row.Name = KeihiMeiKikaku Then
                        If TypeOf (row) Is Row_KeihikubunMaster Then
                            selected経費区分 = CType(row, Row_KeihikubunMaster)
                            flg = True
                            Exit For    '一致する経費区分が見つかった場合、ループを抜ける
                        End If
                    End If
                Next
            Else
                ' Records why no category could be set: either the row was found but holds no
                ' category, or no CSV row matched any given path.
                If isMatchフォルダ Then
                    strb.AppendLine("経費区分が指定されていない設計書です。")

                    If String.IsNullOrWhiteSpace(操作ファイルが持つフォルダ名称) Then
                        strb.AppendLine()
                    Else
                        strb.Append("設計書=")
                        strb.AppendLine(操作ファイルが持つフォルダ名称)
                    End If
                Else
                    strb.AppendLine("テストのCSVファイルに登録されていない設計書です。")
                    strb.Append("設計書パス=")
                    strb.AppendLine(FilePath)
                End If
            End If

            ' Reports the chosen row's ID, name and spec in the log so the outcome can be checked
            ' against the CSV entry.
            If selected経費区分 IsNot Nothing Then
                Selectkeihi = selected経費区分
                strb.AppendLine("経費区分が確定しました")
                strb.Append("経費区分ID=")
                strb.Append(selected経費区分.ID)
                strb.Append("　/　経費区分名称=")
                strb.Append(selected経費区分.Name)
                strb.Append("　/　経費区分規格=")
                strb.AppendLine(selected経費区分.Kikaku)
            Else
                strb.AppendLine("経費区分が確定できませんでした。")
            End If

        Catch ex As Exception
            ' Exceptions are logged as Error entries; a message box is shown only while the test
            ' flag is on.
            If Not myFilelog Is Nothing Then
                Me.myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
            End If
            If _blnTestModeJidoKeijo Then
                System.Windows.MessageBox.Show(ex.Message)
            End If
        Finally
            ' Flushes all collected messages as one Error entry, success messages included, then
            ' drops the builder.
            If Not myFilelog Is Nothing Then
                If Not strb Is Nothing Then
                    If strb.Length > 0 Then
                        Me.myFilelog.Append(strb.ToString(), EventLogEntryType.Error, 0)
                        strb.Clear()
                        strb = Nothing
                    End If
                End If
            End If
        End Try
        ' Returns True only when a combo-box row matched and no exception came after the match.
        Return flg
    End Function

    ''' <summary>AO-2 旧単価パターン読込</summary>
    Private Sub RibbonButton_旧単価パターン読込_Click(sender As Object, e As RoutedEventArgs)
        ' Turns design rows in the shared dataset into new 発注者 master rows marked as old tanka
        ' patterns, saves them, and reports how many were added.
        Try
            ' The dataset is taken from application properties; if it is absent or of another
            ' type, db is Nothing and the first query throws into the Catch block.
            Dim db = TryCast(System.Windows.Application.Current.Properties("dataset_user"), H2Classes.Model.DataSet_User)
            ' The parent hierarchy node is created once, before the scan, and does not depend on
            ' how many patterns are later added.
            Dim parentID As String = New [Select].Select_ViewModel_Haccyuusya().旧単価パターン階層追加()

            ' Only design numbers from 100000 to 199999 inclusive are import candidates.
            Dim temp1 As IEnumerable(Of DataSet_User.T230Row) = db.T230.Where(Function(c) 100000 <= c.L000_設計書No And c.L000_設計書No <= 199999)
            ' The master view works on the 発注者 list currently loaded in the combo box, and the new
            ' rows are added to that view's collection.
            Dim m_Master_View_Haccyuusya As New Master.Master_View_Haccyuusya(Me.Select_View_ComboBox_Haccyuusya.lstMeisai)
            Dim temp2 As List(Of DataSet_User.T230Row) = temp1.ToList
            Dim addKoumokuNO As Integer
            Dim addCnt As Integer = 0
            ' addrow is set again on each addition; it is the reference that later receives 歩掛年度
            ' and 単価パターンID.
            Dim addrow As New row_HaccyuusyaMaster
            ' The loop runs per T230 row, not per design, so a design with several qualifying rows
            ' leads to one master row for each of those rows.
            For Each t1 As DataSet_User.T230Row In temp2
                Dim 設計書ID As Integer = t1.L000_設計書No
                ' The count covers every T230 row with this design number, not just t1. A design
                ' is imported only when every one of its rows has an A008_初期値名称 value.
                Dim rowCount As Integer = db.T230.Where(Function(C) C.IsA008_初期値名称Null = True).Where(Function(c) c.L000_設計書No = 設計書ID).Count

                ' Zero means no row of this design lacks an A008_初期値名称 value, so the design
                ' qualifies for import.
                If rowCount <= 0 Then
                    Dim addRow2 As New row_HaccyuusyaMaster
                    ' Every imported row is given the user marker "Z".
                    addRow2.HyoujyunUser = "Z"

                    '項目NO
                    If addCnt = 0 Then
                        ' The highest design number in 20000000–29999999 is read from T230 only
                        ' before the first addition; after that the ID is counted up locally, so a
                        ' highest value of 20000005 gives 20000006, then 20000007.
                        addKoumokuNO = (From C In db.T230
                                        Where 20000000 <= C.L000_設計書No And
                                           C.L000_設計書No <= 29999999
                                        Order By C.L000_設計書No Descending).Select(Function(c) c.L000_設計書No).FirstOrDefault()
                    End If
                    ' When no number exists in that range, FirstOrDefault gives 0 and numbering
                    ' starts at 20000000.
                    If addKoumokuNO = 0 Then
                        addKoumokuNO = 20000000
                    Else
                        addKoumokuNO = addKoumokuNO + 1
                    End If
                    addRow2.ID = addKoumokuNO
                    addRow2.Name = t1.A008_初期値名称
                    addRow2.Kaisou_ParentID = parentID
                    '属性一覧に追加
                    m_Master_View_Haccyuusya._ViewModel_Haccyuusya._clt発注者マスター.Add(addRow2)
                    ' Gets the row just added by its ID; tanka tables are written to addRow2 and
                    ' the 歩掛年度 and pattern ID to this row.
                    addrow = m_Master_View_Haccyuusya._ViewModel_Haccyuusya._clt発注者マスター.Where(Function(c) c.ID = addRow2.ID).FirstOrDefault

                    ' Uses the first T231 row of the design; with none, the new row gets only its
                    ' display setting and pattern ID.
                    Dim t2 As DataSet_User.T231Row = db.T231.Where(Function(c) c.L000_設計書No = 設計書ID).FirstOrDefault
                    If t2 IsNot Nothing Then
                        Dim d000_対象年月日 As DateTime
                        ' A missing target date falls back to the latest 歩掛年月日 in the list; an
                        ' empty list makes First throw, and the whole import goes to the Catch
                        ' block.
                        If t2.IsD000_対象年月日Null Then
                            d000_対象年月日 = Me._Kihon_ViewModel_歩掛年月日.lst歩掛年度のみ.OrderByDescending(Function(a) a.歩掛年月日).First.歩掛年月日
                        Else
                            d000_対象年月日 = t2.D000_対象年月日
                        End If

                        ' Looks for a list entry whose 歩掛年月日 equals the target date exactly; a
                        ' match supplies the 歩掛年度 label directly.
                        Dim rows As IEnumerable(Of Row_歩掛年月日) = Me._Kihon_ViewModel_歩掛年月日.lst歩掛年度のみ.Where(Function(a) a.歩掛年月日 = d000_対象年月日)
                        m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                        Dim aryStr() As String
                        If rows.Count > 0 Then
                            addrow.歩掛年度 = rows.First.歩掛年度
                        Else
                            Dim smath As New SkClasses.Common.SkStringMath.SkStringMath
                            ' With no exact match, the label comes from Date_Time with the
                            ' "四月始和暦年度" key; a date on or after 2014/03/25 that falls on March
                            ' 25–31 is moved one year forward and given the suffix, so 2016/03/28
                            ' uses 2017/03/28 while 2016/03/24 is not moved.
                            If CDate("#2014/03/25#") <= d000_対象年月日 AndAlso d000_対象年月日.Month = 3 AndAlso 25 <= d000_対象年月日.Day AndAlso d000_対象年月日.Day <= 31 Then
                                addrow.歩掛年度 = String.Concat(smath.Date_Time("四月始和暦年度", CStr(d000_対象年月日.AddYears(1))), " 国交省暫定版")
                            Else
                                addrow.歩掛年度 = smath.Date_Time("四月始和暦年度", CStr(d000_対象年月日))
                            End If
                        End If

                        ' Each tanka field holds "table:name"; only values that split into exactly
                        ' two parts are copied, so "T01:労務" gives table "T01" and name "労務", while
                        ' "A:B:C" or "A" leave the row's fields unset.
                        If Not t2.IsM100_基礎単価01位Null Then
                            aryStr = t2.M100_基礎単価01位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso01TankaKijyunTable = aryStr(0)
                                addRow2.Kiso01TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM101_基礎単価02位Null Then
                            aryStr = t2.M101_基礎単価02位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso02TankaKijyunTable = aryStr(0)
                                addRow2.Kiso02TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM102_基礎単価03位Null Then
                            aryStr = t2.M102_基礎単価03位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso03TankaKijyunTable = aryStr(0)
                                addRow2.Kiso03TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM103_基礎単価04位Null Then
                            aryStr = t2.M103_基礎単価04位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso04TankaKijyunTable = aryStr(0)
                                addRow2.Kiso04TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM104_基礎単価05位Null Then
                            aryStr = t2.M104_基礎単価05位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso05TankaKijyunTable = aryStr(0)
                                addRow2.Kiso05TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM105_基礎単価06位Null Then
                            aryStr = t2.M105_基礎単価06位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso06TankaKijyunTable = aryStr(0)
                                addRow2.Kiso06TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM106_基礎単価07位Null Then
                            aryStr = t2.M106_基礎単価07位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso07TankaKijyunTable = aryStr(0)
                                addRow2.Kiso07TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM107_基礎単価08位Null Then
                            aryStr = t2.M107_基礎単価08位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso08TankaKijyunTable = aryStr(0)
                                addRow2.Kiso08TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM108_基礎単価09位Null Then
                            aryStr = t2.M108_基礎単価09位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso09TankaKijyunTable = aryStr(0)
                                addRow2.Kiso09TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM109_基礎単価10位Null Then
                            aryStr = t2.M109_基礎単価10位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso10TankaKijyunTable = aryStr(0)
                                addRow2.Kiso10TankaName = aryStr(1)
                            End If
                        End If

                        ' Fields 11 to 20 of the basic tanka follow the same "table:name" rule, so
                        ' each one is set only when its value has exactly one colon.
                        If Not t2.IsM110_基礎単価11位Null Then
                            aryStr = t2.M110_基礎単価11位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso11TankaKijyunTable = aryStr(0)
                                addRow2.Kiso11TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM111_基礎単価12位Null Then
                            aryStr = t2.M111_基礎単価12位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso12TankaKijyunTable = aryStr(0)
                                addRow2.Kiso12TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM112_基礎単価13位Null Then
                            aryStr = t2.M112_基礎単価13位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso13TankaKijyunTable = aryStr(0)
                                addRow2.Kiso13TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM113_基礎単価14位Null Then
                            aryStr = t2.M113_基礎単価14位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso14TankaKijyunTable = aryStr(0)
                                addRow2.Kiso14TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM114_基礎単価15位Null Then
                            aryStr = t2.M114_基礎単価15位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso15TankaKijyunTable = aryStr(0)
                                addRow2.Kiso15TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM115_基礎単価16位Null Then
                            aryStr = t2.M115_基礎単価16位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso16TankaKijyunTable = aryStr(0)
                                addRow2.Kiso16TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM116_基礎単価17位Null Then
                            aryStr = t2.M116_基礎単価17位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso17TankaKijyunTable = aryStr(0)
                                addRow2.Kiso17TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM117_基礎単価18位Null Then
                            aryStr = t2.M117_基礎単価18位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso18TankaKijyunTable = aryStr(0)
                                addRow2.Kiso18TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM118_基礎単価19位Null Then
                            aryStr = t2.M118_基礎単価19位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso19TankaKijyunTable = aryStr(0)
                                addRow2.Kiso19TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM119_基礎単価20位Null Then
                            aryStr = t2.M119_基礎単価20位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Kiso20TankaKijyunTable = aryStr(0)
                                addRow2.Kiso20TankaName = aryStr(1)
                            End If
                        End If

                        ' The ten 損料 tanka fields use the same two-part rule and fill the Sonryou
                        ' table and name pairs.
                        If Not t2.IsM150_損料単価01位Null Then
                            aryStr = t2.M150_損料単価01位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Sonryou01TankaKijyunTable = aryStr(0)
                                addRow2.Sonryou01TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM151_損料単価02位Null Then
                            aryStr = t2.M151_損料単価02位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Sonryou02TankaKijyunTable = aryStr(0)
                                addRow2.Sonryou02TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM152_損料単価03位Null Then
                            aryStr = t2.M152_損料単価03位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Sonryou03TankaKijyunTable = aryStr(0)
                                addRow2.Sonryou03TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM153_損料単価04位Null Then
                            aryStr = t2.M153_損料単価04位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Sonryou04TankaKijyunTable = aryStr(0)
                                addRow2.Sonryou04TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM154_損料単価05位Null Then
                            aryStr = t2.M154_損料単価05位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Sonryou05TankaKijyunTable = aryStr(0)
                                addRow2.Sonryou05TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM155_損料単価06位Null Then
                            aryStr = t2.M155_損料単価06位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Sonryou06TankaKijyunTable = aryStr(0)
                                addRow2.Sonryou06TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM156_損料単価07位Null Then
                            aryStr = t2.M156_損料単価07位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Sonryou07TankaKijyunTable = aryStr(0)
                                addRow2.Sonryou07TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM157_損料単価08位Null Then
                            aryStr = t2.M157_損料単価08位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Sonryou08TankaKijyunTable = aryStr(0)
                                addRow2.Sonryou08TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM158_損料単価09位Null Then
                            aryStr = t2.M158_損料単価09位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Sonryou09TankaKijyunTable = aryStr(0)
                                addRow2.Sonryou09TankaName = aryStr(1)
                            End If
                        End If
                        If Not t2.IsM159_損料単価10位Null Then
                            aryStr = t2.M159_損料単価10位.Split(CChar(":"))
                            If aryStr.Length = 2 Then
                                m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                                addRow2.Sonryou10TankaKijyunTable = aryStr(0)
                                addRow2.Sonryou10TankaName = aryStr(1)
                            End If
                        End If
                    End If

                    m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                    ' The display setting is given to every imported row, whether or not a T231
                    ' row was found.
                    addRow2.表示設定 = "207P版"

                    m_Master_View_Haccyuusya._ViewModel_Haccyuusya.変更機能(True)
                    ' The pattern ID keeps the source design number, which ties the new master row
                    ' back to its T230 design.
                    addrow.単価パターンID = t1.L000_設計書No

                    ' addCnt counts rows added; it also limits the ID lookup to the first addition
                    ' and builds the final message.
                    addCnt += 1
                End If
            Next

            ' With nothing qualifying, nothing is saved and the combo box is left as it was.
            If addCnt = 0 Then
                MessageBox.Show(Me, "追加対象の単価パターンはありませんでした。")
            ElseIf m_Master_View_Haccyuusya._ViewModel_Haccyuusya.UpdateDatabase = True Then
                Me.Select_View_ComboBox_Haccyuusya.lstMeisai = New List(Of Row_Select_Base)
                Me.Select_View_ComboBox_Haccyuusya.getItemsSource()
                MessageBox.Show(Me, CStr("単価パターンを" & addCnt & "件、発注者の「旧単価パターン」として取り込みました。"))
            Else
                ' On a failed save, the combo box still holds the list it had before the import.
                MessageBox.Show(Me, "発注者の保存に失敗しました。")
            End If

        Catch ex As Exception
            ' Failures are logged and a message is shown to the user. A missing dataset_user
            ' makes db Nothing, and the first query then throws and ends up here.
            If Not myEventlog Is Nothing Then
                ' The error is written as a Warning with event ID 1 to the event log and the file
                ' log, when each is available.
                Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            End If
            If Not myFilelog Is Nothing Then
                Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            End If
            ' The exception message is added to the user message so the cause is visible without
            ' the logs.
            MessageBox.Show(Me, "旧単価パターンの読込に失敗しました。" & ex.Message)
        End Try
    End Sub

    Private Sub Button_積算1_Click(sender As Object, e As RoutedEventArgs)
        ' Passes 1 to change積算, the only value this button uses.
        change積算(1)
    End Sub

    Public Function 複数設計書_入力チェック_False()
        ' Brings the 複数設計書 tab to the front.
        Me.TabItem_複数設計書.IsSelected = True
    End Function
End Class

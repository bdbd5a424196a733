Imports H2.Tankahyo
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media

''' <summary>
''' Each instance reads its shared objects from Application.Current.Properties when it is
''' constructed, so an instance created before those entries are stored has Nothing in the matching
''' fields. Several methods below create further instances of this class just to serialize a record,
''' and each of those instances repeats the lookups and owns its own SkStringData.
''' </summary>
Public Class ViewModel_Hosyu_kisoItiran
    ''' <summary>
    ''' TryCast yields Nothing rather than throwing when the "variable" entry is absent or holds
    ''' another type. 検索実行 dereferences this field, so a missing entry makes it end in its catch
    ''' block and return Nothing.
    ''' </summary>
    Dim Global_Variable As H2Classes.Model.Global_Variable = TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
    ''' <summary>
    ''' Every catch block that logs sends the same message to both this event log and the file log,
    ''' always with the Warning type and event id 1.
    ''' </summary>
    Dim myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Dim myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
    Dim Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Dim Global_CultureInfo As Globalization.CultureInfo = TryCast(Application.Current.Properties("ci"), Globalization.CultureInfo)

    ''' <summary>
    ''' All key/value parsing and building in this class goes through this per-instance helper:
    ''' PrmGet, PrmSet, skReplace, KeywordHenkanToKey and keyVlue文字列比較.
    ''' </summary>
    Dim skData As SkClasses.Common.SkStringMath.SkStringData = New SkClasses.Common.SkStringMath.SkStringData

    ''' <summary>
    ''' Collects the distinct 分類１, 分類２ and 分類３ values of the definitions, each kept in first-seen
    ''' order, to use as choice lists. Each dictionary only serves as a set of the values already
    ''' added. The output lists are appended to and never cleared, so entries from an earlier call
    ''' stay. Example: rows whose 分類１ values are "A", "B", "A" add two entries, "A" then "B", each
    ''' as ListClass(1, value, value).
    ''' </summary>
    Public Function 一覧分類リスト作成(ByRef lst一覧定義リスト As List(Of H2Classes.Model.Row_一覧定義リスト), ByRef lst分類１ As List(Of ListClass), ByRef lst分類２ As List(Of ListClass), ByRef lst分類３ As List(Of ListClass)) As Boolean
        Try
            Dim m_View As New ViewModel_Hosyu_kisoItiran
            Dim dic1 As New Dictionary(Of String, String)
            Dim dic2 As New Dictionary(Of String, String)
            Dim dic3 As New Dictionary(Of String, String)
            For Each row In lst一覧定義リスト
                If String.IsNullOrWhiteSpace(row.一覧定義名) Then Continue For
                Dim strヘッダ As String = row.一覧定義表題
                Dim str一覧定義名 As String = row.一覧定義名
                ' This copy only carries the three 分類 values to the checks below; it is not stored
                ' in any list.
                Dim temp_定義リスト As New H2Classes.Model.Row_一覧定義リスト
                temp_定義リスト.一覧定義名 = str一覧定義名
                temp_定義リスト.分類１ = row.分類１
                temp_定義リスト.分類２ = row.分類２
                temp_定義リスト.分類３ = row.分類３
                temp_定義リスト.一覧定義表題 = strヘッダ
                temp_定義リスト.一覧定義履歴 = row.一覧定義履歴
                temp_定義リスト.一覧定義詳細 = row.一覧定義詳細
                temp_定義リスト.備考 = row.備考
                temp_定義リスト.備考_社内 = row.備考_社内
                temp_定義リスト.検索方法 = row.検索方法
                temp_定義リスト.更新 = ""
                ' A 分類 value of Nothing makes ContainsKey throw ArgumentNullException. The catch
                ' then returns False, and the lists keep whatever entries earlier rows added.
                If Not dic1.ContainsKey(temp_定義リスト.分類１) Then
                    dic1.Add(temp_定義リスト.分類１, "")
                    lst分類１.Add(New ListClass(1, temp_定義リスト.分類１, temp_定義リスト.分類１))
                End If
                If Not dic2.ContainsKey(temp_定義リスト.分類２) Then
                    dic2.Add(temp_定義リスト.分類２, "")
                    lst分類２.Add(New ListClass(1, temp_定義リスト.分類２, temp_定義リスト.分類２))
                End If
                If Not dic3.ContainsKey(temp_定義リスト.分類３) Then
                    dic3.Add(temp_定義リスト.分類３, "")
                    lst分類３.Add(New ListClass(1, temp_定義リスト.分類３, temp_定義リスト.分類３))
                End If
            Next
            Return True
        Catch ex As Exception
            ' Failures here are not logged; the caller sees only False.
            Return False
        End Try
    End Function

#Region "一覧更新"
    ''' <summary>
    ''' Applies the edited values to the record through 一覧定義更新実行, serializes the result and compares
    ''' it field by field with the snapshot str一覧定義_Old. If nothing differs, it returns, showing a
    ''' message only in mode "更新". Otherwise it marks the record with 更新 = "更", shows a message in
    ''' mode "終了", and stores the new text as the snapshot, so the next call compares against this
    ''' state.
    ''' </summary>
    Public Sub 一覧更新(ByVal strMode As String, ByRef str一覧定義_Old As String, ByVal TextBox_一覧定義名_Text As String, ByVal ComboBox_分類１_Text As String, ByVal ComboBox_分類２_Text As String, ByVal ComboBox_分類３_Text As String, ByVal ComboBox_検索方法_Text As String, ByRef rec一覧定義リスト As H2Classes.Model.Row_一覧定義リスト)
        Try
            Dim m_view As New ViewModel_Hosyu_kisoItiran
            一覧定義更新実行(TextBox_一覧定義名_Text, ComboBox_分類１_Text, ComboBox_分類２_Text, ComboBox_分類３_Text, ComboBox_検索方法_Text, rec一覧定義リスト)
            ' Serializing also writes the 表題, 詳細 and 履歴 strings and the name back into the record,
            ' because 一覧定義ListTo文字列 takes the record ByRef.
            Dim strリスト文字 As String = m_view.一覧定義ListTo文字列(rec一覧定義リスト)
            ' An empty snapshot splits into one line instead of three, so 一覧定義_比較 reports no match
            ' and the record is marked as changed.
            If 一覧定義_比較(str一覧定義_Old, strリスト文字) = True Then
                If strMode = "更新" Then
                    strMode = ""
                    MessageBox.Show("更新項目はありませんでした。")
                End If
                Exit Sub    'もし変更がなければ
            End If
            If strMode = "終了" Then
                MessageBox.Show("編集中の定義を更新しました。")
            End If
            rec一覧定義リスト.更新 = "更"
            ' Since str一覧定義_Old is ByRef, the caller's snapshot moves forward only here, after a
            ' change was found.
            str一覧定義_Old = strリスト文字
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the five UI values into both the nested rec一覧定義表題, which the serializer reads, and
    ''' the flat fields, then round-trips the record through text. A blank name shows a message and
    ''' leaves the record untouched.
    ''' </summary>
    Public Sub 一覧定義更新実行(TextBox_一覧定義名_Text As String, ComboBox_分類１_Text As String, ComboBox_分類２_Text As String, ComboBox_分類３_Text As String, ComboBox_検索方法_Text As String, ByRef recRow_一覧定義リスト As H2Classes.Model.Row_一覧定義リスト)

        Try
            If String.IsNullOrWhiteSpace(TextBox_一覧定義名_Text) Then
                MessageBox.Show("一覧定義名が登録されていません。")
                Exit Sub
            End If
            recRow_一覧定義リスト.一覧定義名 = TextBox_一覧定義名_Text
            recRow_一覧定義リスト.rec一覧定義表題.一覧定義名 = TextBox_一覧定義名_Text
            recRow_一覧定義リスト.rec一覧定義表題.分類１ = ComboBox_分類１_Text
            recRow_一覧定義リスト.rec一覧定義表題.分類２ = ComboBox_分類２_Text
            recRow_一覧定義リスト.rec一覧定義表題.分類３ = ComboBox_分類３_Text
            recRow_一覧定義リスト.rec一覧定義表題.検索方法 = ComboBox_検索方法_Text
            recRow_一覧定義リスト.分類１ = ComboBox_分類１_Text
            recRow_一覧定義リスト.分類２ = ComboBox_分類２_Text
            recRow_一覧定義リスト.分類３ = ComboBox_分類３_Text
            recRow_一覧定義リスト.検索方法 = ComboBox_検索方法_Text
            ' The round trip replaces the caller's variable with a newly parsed object. Its name
            ' passes through skReplace with a space, and its detail values pass through
            ' KeywordHenkanToKey. The parser never sets 更新. Other references to the old object,
            ' such as a list entry, still point at the old object, and a parse failure leaves the
            ' caller's variable Nothing.
            Dim strリスト文字 As String = 一覧定義ListTo文字列(recRow_一覧定義リスト)
            recRow_一覧定義リスト = 一覧定義文字列ToList(strリスト文字)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the UI values to the record in place. A prompt appears only when a non-empty
    ''' snapshot exists and the serialized text differs from it both as a raw string and field by
    ''' field. No restores the record from the snapshot and returns False. Yes with a blank name
    ''' also restores it and returns False, and Yes otherwise marks 更新 = "更" and returns True.
    ''' Unchanged records and an empty snapshot return True without a prompt. Unlike 一覧更新, this
    ''' method does not advance the snapshot.
    ''' </summary>
    Public Function 一覧定義更新(ByVal strmode As String, ByVal TextBox_一覧定義名_text As String, ByVal ComboBox_分類１_text As String, ByVal ComboBox_分類２_text As String, ByVal ComboBox_分類３_text As String, ByVal ComboBox_検索方法_text As String, ByRef rec一覧定義リスト As H2Classes.Model.Row_一覧定義リスト, ByRef str一覧定義_Old As String, ByRef lst一覧定義リスト As List(Of H2Classes.Model.Row_一覧定義リスト)) As Boolean
        Try
            Dim m_View As New ViewModel_Hosyu_kisoItiran
            rec一覧定義リスト.rec一覧定義表題.一覧定義名 = TextBox_一覧定義名_text
            rec一覧定義リスト.rec一覧定義表題.分類１ = ComboBox_分類１_text
            rec一覧定義リスト.rec一覧定義表題.分類２ = ComboBox_分類２_text
            rec一覧定義リスト.rec一覧定義表題.分類３ = ComboBox_分類３_text
            rec一覧定義リスト.rec一覧定義表題.検索方法 = ComboBox_検索方法_text
            rec一覧定義リスト.分類１ = ComboBox_分類１_text
            rec一覧定義リスト.分類２ = ComboBox_分類２_text
            rec一覧定義リスト.分類３ = ComboBox_分類３_text
            rec一覧定義リスト.検索方法 = ComboBox_検索方法_text
            Dim strリスト文字 As String = m_View.一覧定義ListTo文字列(rec一覧定義リスト)

            ' The raw string inequality is checked first, so 一覧定義_比較 runs only when the texts
            ' differ. The field comparison can still find them equal, and then no prompt appears.
            If Not String.IsNullOrWhiteSpace(str一覧定義_Old) AndAlso str一覧定義_Old <> strリスト文字 AndAlso Not 一覧定義_比較(str一覧定義_Old, strリスト文字) Then
                Dim iresult As Integer = MessageBox.Show("編集中の定義が変更されています。変更内容を保存しますか?", "定義保存確認", MessageBoxButton.YesNo)
                If iresult = MessageBoxResult.No Then
                    ' Restoring replaces the caller's record variable with an object parsed from
                    ' the snapshot, which discards the UI values applied above.
                    rec一覧定義リスト = 一覧定義文字列ToList(str一覧定義_Old)
                    Return False
                ElseIf iresult = MessageBoxResult.Yes Then
                    If String.IsNullOrWhiteSpace(TextBox_一覧定義名_text) Then
                        MessageBox.Show("一覧定義名が登録されていません。元に戻します。")
                        rec一覧定義リスト = 一覧定義文字列ToList(str一覧定義_Old)
                        Return False
                    End If

                    For Each row In lst一覧定義リスト
                        If row.一覧定義名 = rec一覧定義リスト.一覧定義名 Then
                            Exit For
                        End If
                    Next
                    rec一覧定義リスト.更新 = "更"
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when both texts have exactly three lines, each pair of lines has the same
    ''' number of tab-separated parts, and keyVlue文字列比較 judges every pair of parts equal. The first
    ''' mismatch stops both loops. Example: old lines "a", "b&lt;tab&gt;c", "d" against new lines
    ''' "a", "b", "d" give False, because the second line has two parts in one text and one in the
    ''' other.
    ''' </summary>
    Public Function 一覧定義_比較(ByVal str一覧定義_Old As String, ByVal str一覧定義 As String) As Boolean
        Try
            Dim blnMatch As Boolean = True
            ' Text from 一覧定義ListTo文字列 or 一覧定義_Lstto文字列 has three lines unless a value itself
            ' contains a line break. The empty string that ListTo文字列 returns on error splits into
            ' one element and fails this check.
            If Split(str一覧定義_Old, vbNewLine).Count = 3 Then
                If Split(str一覧定義, vbNewLine).Count = 3 Then
                    For ii As Integer = 0 To Split(str一覧定義, vbNewLine).Count - 1
                        Dim str_Old行 As String = Split(str一覧定義_Old, vbNewLine)(ii)
                        Dim str_new行 As String = Split(str一覧定義, vbNewLine)(ii)
                        If Split(str_Old行, vbTab).Count = Split(str_new行, vbTab).Count Then
                            For jj As Integer = 0 To Split(str_Old行, vbTab).Count - 1
                                Dim strOld As String = Split(str_Old行, vbTab)(jj)
                                Dim strNew As String = Split(str_new行, vbTab)(jj)
                                ' Each part is a key=value record; the text before its first "="
                                ' becomes the key handed to PrmGet, with a line break as the
                                ' separator.
                                strOld = skData.PrmGet(strOld, Split(strOld, "=")(0), vbNewLine)
                                strNew = skData.PrmGet(strNew, Split(strNew, "=")(0), vbNewLine)
                                blnMatch = skData.keyVlue文字列比較(strOld, strNew)
                                If blnMatch = False Then
                                    Exit For
                                End If
                            Next
                        Else
                            blnMatch = False
                        End If
                        If blnMatch = False Then
                            Exit For
                        End If
                    Next
                Else
                    blnMatch = False
                End If
            Else
                blnMatch = False
            End If
            Return blnMatch
        Catch ex As Exception

            ' Unlike the other methods here, this one passes errors on to the caller instead of
            ' logging them.
            Throw (ex)
        End Try
    End Function

#End Region
#Region "一覧定義読込"
    ''' <summary>
    ''' Linear search comparing names after trimming both sides; returns the first matching index,
    ''' or -1 when none matches. A Nothing name throws inside the loop, and the catch logs it and
    ''' also returns -1, so -1 alone does not separate "not found" from a failure.
    ''' </summary>
    Public Function 一覧定義リスト_index(lst一覧定義リスト As List(Of H2Classes.Model.Row_一覧定義リスト), ByVal str一覧定義名 As String) As Integer
        Try
            Dim ii As Integer = 0
            For ii = 0 To lst一覧定義リスト.Count - 1
                If lst一覧定義リスト(ii).一覧定義名.Trim = str一覧定義名.Trim Then
                    Return ii
                End If
            Next
            Return -1
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Clears the list, splits the whole text on the "[定義]" marker and parses every chunk into one
    ''' record, including any empty chunk before a leading marker. A chunk that fails to parse adds
    ''' Nothing, because 一覧定義文字列ToList returns Nothing after showing its own message. Example:
    ''' "X[定義]Y" yields two records, parsed from "X" and "Y". Since the list is cleared first, a
    ''' failure midway leaves it partly filled.
    ''' </summary>
    Public Function 一覧定義読込(ByRef lst一覧定義リスト As List(Of H2Classes.Model.Row_一覧定義リスト), ByRef str一覧定義_全 As String) As Boolean
        Try
            lst一覧定義リスト.Clear()
            Dim tempFile As New SkClasses.Common.SkFile.SkFile
            Dim mojiArray() As String = Split(str一覧定義_全, "[定義]")
            For Each moji As String In mojiArray
                Dim 一覧定義表題 = skData.PrmGet(moji, "一覧定義表題", vbNewLine)
                Dim recItem = 一覧定義文字列ToList(moji)

                lst一覧定義リスト.Add(recItem)
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("一覧定義読込に失敗しました" & ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Parses one definition text. The three top-level values are read with a line break as
    ''' separator, and the header fields are then read from the 表題 value into both the flat fields
    ''' and rec一覧定義表題, so either view of the record is filled. 履歴 and 詳細 are split on tabs into one
    ''' row object per record. On any failure it logs, shows a message and returns Nothing.
    ''' </summary>
    Public Function 一覧定義文字列ToList(ByVal str一覧定義 As String) As H2Classes.Model.Row_一覧定義リスト
        Try
            Dim recRL As New H2Classes.Model.Row_一覧定義リスト
            Dim rec一覧定義表題 As New H2Classes.Model.Row_一覧定義表題
            Dim lst一覧定義詳細 As New List(Of H2Classes.Model.Row_一覧定義詳細)
            Dim lst一覧定義履歴 As New List(Of H2Classes.Model.Row_一覧定義履歴)
            recRL.rec一覧定義表題 = rec一覧定義表題
            recRL.lst一覧定義詳細 = lst一覧定義詳細
            recRL.lst一覧定義履歴 = lst一覧定義履歴
            recRL.一覧定義表題 = skData.PrmGet(str一覧定義, "一覧定義表題", vbNewLine)
            recRL.一覧定義履歴 = skData.PrmGet(str一覧定義, "一覧定義履歴", vbNewLine)
            recRL.一覧定義詳細 = skData.PrmGet(str一覧定義, "一覧定義詳細", vbNewLine)

            ' Both copies of 一覧定義名 pass through skReplace with a space and an empty string. A name
            ' read back can therefore differ from the header text, which 一覧定義保存 still uses
            ' unchanged for the file name.
            recRL.一覧定義名 = skData.skReplace(skData.PrmGet(recRL.一覧定義表題, "一覧定義名"), " ", "")
            recRL.分類１ = skData.PrmGet(recRL.一覧定義表題, "分類１")
            recRL.分類２ = skData.PrmGet(recRL.一覧定義表題, "分類２")
            recRL.分類３ = skData.PrmGet(recRL.一覧定義表題, "分類３")
            recRL.備考 = skData.PrmGet(recRL.一覧定義表題, "備考")
            recRL.備考_社内 = skData.PrmGet(recRL.一覧定義表題, "備考_社内")
            recRL.検索方法 = skData.PrmGet(recRL.一覧定義表題, "検索方法")

            recRL.rec一覧定義表題.一覧定義名 = skData.skReplace(skData.PrmGet(recRL.一覧定義表題, "一覧定義名"), " ", "")
            recRL.rec一覧定義表題.分類１ = skData.PrmGet(recRL.一覧定義表題, "分類１")
            recRL.rec一覧定義表題.分類２ = skData.PrmGet(recRL.一覧定義表題, "分類２")
            recRL.rec一覧定義表題.分類３ = skData.PrmGet(recRL.一覧定義表題, "分類３")
            recRL.rec一覧定義表題.備考 = skData.PrmGet(recRL.一覧定義表題, "備考")
            recRL.rec一覧定義表題.備考_社内 = skData.PrmGet(recRL.一覧定義表題, "備考_社内")
            recRL.rec一覧定義表題.検索方法 = skData.PrmGet(recRL.一覧定義表題, "検索方法")

            recRL.lst一覧定義履歴.Clear()
            For Each strline As String In Split(recRL.一覧定義履歴, vbTab)
                Dim recRL_Add As New H2Classes.Model.Row_一覧定義履歴
                recRL_Add.改訂年度 = skData.PrmGet(strline, "改訂年度")
                recRL_Add.改訂区分 = skData.PrmGet(strline, "改訂区分")
                recRL_Add.改定内容_社内 = skData.PrmGet(strline, "改定内容_社内")
                recRL_Add.改定内容_社外 = skData.PrmGet(strline, "改定内容_社外")
                recRL_Add.担当者 = skData.PrmGet(strline, "担当者")
                recRL_Add.資料名 = skData.PrmGet(strline, "資料名")
                recRL_Add.資料頁 = skData.PrmGet(strline, "資料頁")
                recRL_Add.備考 = skData.PrmGet(strline, "備考")
                recRL_Add.備考_社内 = skData.PrmGet(strline, "備考_社内")
                recRL.lst一覧定義履歴.Add(recRL_Add)
            Next

            recRL.lst一覧定義詳細.Clear()
            For Each strline As String In Split(recRL.一覧定義詳細, vbTab)
                Dim recRL_Add As New H2Classes.Model.Row_一覧定義詳細
                ' Each detail value is trimmed before KeywordHenkanToKey; 一覧定義ListTo文字列 trims
                ' again when writing the value back out.
                recRL_Add.区分 = skData.KeywordHenkanToKey(skData.PrmGet(strline, "区分").Trim)
                recRL_Add.階層 = skData.KeywordHenkanToKey(skData.PrmGet(strline, "階層").Trim)
                recRL_Add.キーワード = skData.KeywordHenkanToKey(skData.PrmGet(strline, "キーワード").Trim)
                recRL_Add.除外キーワード = skData.KeywordHenkanToKey(skData.PrmGet(strline, "除外キーワード").Trim)
                recRL_Add.単位 = skData.KeywordHenkanToKey(skData.PrmGet(strline, "単位").Trim)
                recRL_Add.除外単位 = skData.KeywordHenkanToKey(skData.PrmGet(strline, "除外単位").Trim)
                recRL_Add.除外コード = skData.KeywordHenkanToKey(skData.PrmGet(strline, "除外コード").Trim)
                recRL_Add.備考 = skData.KeywordHenkanToKey(skData.PrmGet(strline, "備考").Trim)
                recRL.lst一覧定義詳細.Add(recRL_Add)
            Next
            Return recRL
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("一覧定義読込に失敗しました" & ex.Message)
            Return Nothing
        End Try

    End Function
#End Region
#Region "一覧定義保存"
    ''' <summary>
    ''' Writes the definition text to a file inside strPath named after the 一覧定義名 in its header,
    ''' with the .itg extension. A missing trailing backslash is added first; for example, path
    ''' "defs" and name "X" give "defs\X.itg". An empty strPath makes Substring throw, which ends in
    ''' the catch with a message and False.
    ''' </summary>
    Public Function 一覧定義保存(ByVal strPath As String, ByVal str一覧定義 As String) As Boolean
        Try
            Dim tempfile As SkClasses.Common.SkFile.SkFile = New SkClasses.Common.SkFile.SkFile
            If strPath.Substring(strPath.Length - 1, 1) <> "\" Then
                strPath = strPath + "\"
            End If
            Dim str一覧定義表題 As String = skData.PrmGet(str一覧定義, "一覧定義表題", vbNewLine)
            Dim str一覧定義名 As String = skData.PrmGet(str一覧定義表題, "一覧定義名")
            Dim strファイル名 As String = strPath & str一覧定義名 & ".itg"
            tempfile.Textfile_Output(strファイル名, str一覧定義)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("一覧定義保存に失敗しました。" & ex.Message)
            Return False
        End Try
    End Function
#End Region
#Region "一覧定義ListTo文字列"
    ''' <summary>
    ''' Builds the three-line text from the nested rec一覧定義表題 and the two row lists, not from the
    ''' flat fields. As a side effect it stores the three strings and the name back into the record.
    ''' Header fields are added through PrmSet. History and detail rows are written as key=value
    ''' pairs joined by ";", with rows separated by tabs; for example, two detail rows give
    ''' "区分=a;階層=…;備考=x&lt;tab&gt;区分=b;…". Any error, such as a Nothing list, returns "".
    ''' </summary>
    Public Function 一覧定義ListTo文字列(ByRef recRow_一覧定義リスト As H2Classes.Model.Row_一覧定義リスト) As String
        Try
            Dim rec一覧定義表題 = recRow_一覧定義リスト.rec一覧定義表題
            Dim lst一覧定義詳細 = recRow_一覧定義リスト.lst一覧定義詳細
            Dim lst一覧定義履歴 = recRow_一覧定義リスト.lst一覧定義履歴
            Dim str一覧定義表題 = ""
            str一覧定義表題 = skData.PrmSet(str一覧定義表題, "一覧定義名=" & Nothingチェック(rec一覧定義表題.一覧定義名)).Trim
            str一覧定義表題 = skData.PrmSet(str一覧定義表題, "分類１=" & Nothingチェック(rec一覧定義表題.分類１)).Trim
            str一覧定義表題 = skData.PrmSet(str一覧定義表題, "分類２=" & Nothingチェック(rec一覧定義表題.分類２)).Trim
            str一覧定義表題 = skData.PrmSet(str一覧定義表題, "分類３=" & Nothingチェック(rec一覧定義表題.分類３)).Trim
            str一覧定義表題 = skData.PrmSet(str一覧定義表題, "備考=" & Nothingチェック(rec一覧定義表題.備考)).Trim
            str一覧定義表題 = skData.PrmSet(str一覧定義表題, "備考_社内=" & Nothingチェック(rec一覧定義表題.備考_社内)).Trim
            str一覧定義表題 = skData.PrmSet(str一覧定義表題, "検索方法=" & Nothingチェック(rec一覧定義表題.検索方法)).Trim

            Dim str一覧定義履歴 As String = ""
            For Each rec In lst一覧定義履歴
                ' A tab is added only after something has been written. Every row starts with
                ' "改訂年度=", so each row after the first is preceded by exactly one tab; the detail
                ' loop at 341 follows the same rule with "区分=".
                If Not String.IsNullOrWhiteSpace(str一覧定義履歴) Then
                    str一覧定義履歴 = str一覧定義履歴 & vbTab
                End If
                str一覧定義履歴 = str一覧定義履歴 & "改訂年度=" & Nothingチェック(rec.改訂年度).Trim
                str一覧定義履歴 = str一覧定義履歴 & ";改訂区分=" & Nothingチェック(rec.改訂区分).Trim
                str一覧定義履歴 = str一覧定義履歴 & ";改定内容_社内=" & Nothingチェック(rec.改定内容_社内).Trim
                str一覧定義履歴 = str一覧定義履歴 & ";改定内容_社外=" & Nothingチェック(rec.改定内容_社外).Trim
                str一覧定義履歴 = str一覧定義履歴 & ";担当者=" & Nothingチェック(rec.担当者).Trim
                str一覧定義履歴 = str一覧定義履歴 & ";資料名=" & Nothingチェック(rec.資料名).Trim
                str一覧定義履歴 = str一覧定義履歴 & ";資料頁=" & Nothingチェック(rec.資料頁).Trim
                str一覧定義履歴 = str一覧定義履歴 & ";備考=" & Nothingチェック(rec.備考).Trim
                str一覧定義履歴 = str一覧定義履歴 & ";備考_社内=" & Nothingチェック(rec.備考_社内).Trim
            Next

            Dim str一覧定義詳細 As String = ""
            For Each rec In lst一覧定義詳細
                If Not String.IsNullOrWhiteSpace(str一覧定義詳細) Then
                    str一覧定義詳細 = str一覧定義詳細 & vbTab
                End If
                str一覧定義詳細 = str一覧定義詳細 & "区分=" & Nothingチェック(rec.区分).Trim
                str一覧定義詳細 = str一覧定義詳細 & ";階層=" & Nothingチェック(rec.階層).Trim
                str一覧定義詳細 = str一覧定義詳細 & ";キーワード=" & Nothingチェック(rec.キーワード).Trim
                str一覧定義詳細 = str一覧定義詳細 & ";除外キーワード=" & Nothingチェック(rec.除外キーワード).Trim
                str一覧定義詳細 = str一覧定義詳細 & ";単位=" & Nothingチェック(rec.単位).Trim
                str一覧定義詳細 = str一覧定義詳細 & ";除外単位=" & Nothingチェック(rec.除外単位).Trim
                str一覧定義詳細 = str一覧定義詳細 & ";除外コード=" & Nothingチェック(rec.除外コード).Trim
                str一覧定義詳細 = str一覧定義詳細 & ";備考=" & Nothingチェック(rec.備考).Trim
            Next
            recRow_一覧定義リスト.一覧定義表題 = str一覧定義表題
            recRow_一覧定義リスト.一覧定義詳細 = str一覧定義詳細
            recRow_一覧定義リスト.一覧定義履歴 = str一覧定義履歴

            ' The flat name is overwritten from the nested header, so a name changed only in the
            ' flat field is lost here.
            recRow_一覧定義リスト.一覧定義名 = recRow_一覧定義リスト.rec一覧定義表題.一覧定義名
            Return "一覧定義表題=" & str一覧定義表題 & vbNewLine & "一覧定義詳細=" & str一覧定義詳細 & vbNewLine & "一覧定義履歴=" & str一覧定義履歴
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""   'error
        End Try
    End Function
    ''' <summary>
    ''' Turns Nothing into an empty string so the .Trim calls after it have a value to work on; any
    ''' other value is returned unchanged.
    ''' </summary>
    Private Function Nothingチェック(obj As Object) As Object
        If obj Is Nothing Then
            Return ""
        Else
            Return obj
        End If
    End Function
#End Region
#Region "一覧定義一括更新"
    ''' <summary>
    ''' Rebuilds the whole definition text only when str一覧定義_全 arrives holding the literal "一括".
    ''' That value acts as a request flag, and the result replaces it through ByRef. Records with 更新
    ''' = "削" are left out, and the rest are joined by a line break followed by "[定義]", so no marker
    ''' precedes the first definition. Example: records A, B (削) and C give A's text, a line break,
    ''' "[定義]", then C's text. Any other input only shows a message and leaves the text unchanged.
    ''' </summary>
    Public Function 一覧定義一括更新(ByVal strバージョン As String, ByRef str一覧定義_全 As String, ByVal strPath_一覧定義 As String, ByVal lst一覧定義リスト As List(Of H2Classes.Model.Row_一覧定義リスト), ByVal dic設定 As Dictionary(Of String, Object)) As String
        Try
            Dim m_scan As New SkClasses.Common.SkFile.SkFile
            Dim viewItiran_check As New View_Hosyu_kisoItiran_check
            If str一覧定義_全 = "一括" Then
                str一覧定義_全 = ""
                For Each rec一覧定義 In lst一覧定義リスト
                    If rec一覧定義.更新 = "削" Then
                        Continue For
                    End If
                    ' 一覧定義_Lstto文字列 reads the flat fields and the stored 詳細 and 履歴 strings. Edits
                    ' to the row lists reach this output only after 一覧定義ListTo文字列 has refreshed
                    ' those strings on the record.
                    Dim str一覧定義レコード As String = 一覧定義_Lstto文字列(rec一覧定義)
                    If Not String.IsNullOrWhiteSpace(str一覧定義_全) Then
                        str一覧定義_全 = str一覧定義_全 & vbNewLine & "[定義]"
                    End If
                    str一覧定義_全 = str一覧定義_全 & str一覧定義レコード
                Next
            Else
                MessageBox.Show("この機能は使用しない")
            End If
            viewItiran_check.Dispose()
            viewItiran_check = Nothing
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Produces the same three-line shape as 一覧定義ListTo文字列, but joins the header fields with ";"
    ''' directly and copies the stored 詳細 and 履歴 strings as they are. Nothing values concatenate as
    ''' empty strings under VB's &amp; operator.
    ''' </summary>
    Public Function 一覧定義_Lstto文字列(ByVal rec As H2Classes.Model.Row_一覧定義リスト) As String
        Dim strヘッダー As String = "一覧定義名=" & rec.一覧定義名 & ";分類１=" & rec.分類１ & ";分類２=" & rec.分類２ & ";分類３=" & rec.分類３
        strヘッダー = strヘッダー & ";備考=" & rec.備考 & ";備考_社内=" & rec.備考_社内 & ";検索方法=" & rec.検索方法
        Return "一覧定義表題=" & strヘッダー & vbNewLine & "一覧定義詳細=" & rec.一覧定義詳細 & vbNewLine & "一覧定義履歴=" & rec.一覧定義履歴
    End Function
#End Region
#Region "一覧定義リスト取得"
    ''' <summary>
    ''' Reads the file at strPath and splits its text on "[定義]", giving one element per definition
    ''' plus any text before the first marker; returns Nothing after logging on failure.
    ''' </summary>
    Public Function 一覧定義リスト取得(ByVal strPath As String) As String()
        Try
            Dim m_file As New SkClasses.Common.SkFile.SkFile
            Dim strTXT As String = ""
            m_file.Textfile_Input(strPath, strTXT)
            Return Split(strTXT, "[定義]")
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try
    End Function
#End Region
#Region "検索実行"

    ''' <summary>
    ''' Serializes the detail rows into one tab-separated string and reloads the search targets and
    ''' the hierarchy dictionary from application properties. It then passes both, with a new
    ''' settings dictionary, to ViewModel_Kensaku.一覧定義検索実行. The loaded values replace whatever was
    ''' passed for lst検索対象 and dic階層All. str使用KeyWord and str所要時間 are handed on ByRef so the callee
    ''' can set them. On failure it logs and returns Nothing.
    ''' </summary>
    Public Function 検索実行(ByVal lst検索対象 As List(Of H2Classes.Model.検索対象), ByVal lstRow_一覧定義詳細 As List(Of H2Classes.Model.Row_一覧定義詳細), ByRef str使用KeyWord As String, ByVal str評価順 As String, ByRef str所要時間 As String, ByVal str検索方法 As String, ByVal str階層 As String, ByVal dic階層All As Dictionary(Of Integer, String)) As List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
        Try
            Dim skDic As New SkClasses.Common.Dictionary
            Dim str一覧定義詳細 As String = ""
            Dim m_View As New H2Classes.ViewModel.ViewModel_Kensaku
            For Each rec一覧定義 In lstRow_一覧定義詳細

                If Not String.IsNullOrWhiteSpace(str一覧定義詳細) Then
                    str一覧定義詳細 = str一覧定義詳細 & vbTab
                End If
                str一覧定義詳細 = str一覧定義詳細 & "区分=" & rec一覧定義.区分
                ' A blank 階層 reuses the previous row's value, or the str階層 argument for the first
                ' row. For rows with 階層 "x", "" and "y", 階層文字列 converts "x", "x" and "y". 備考 is
                ' not included in this string.
                If Not String.IsNullOrWhiteSpace(rec一覧定義.階層) Then
                    str階層 = rec一覧定義.階層
                End If
                Dim str階層名称 As String = m_View.階層文字列(str階層, "")
                str一覧定義詳細 = str一覧定義詳細 & ";階層=" & str階層名称
                str一覧定義詳細 = str一覧定義詳細 & ";キーワード=" & rec一覧定義.キーワード
                str一覧定義詳細 = str一覧定義詳細 & ";除外キーワード=" & rec一覧定義.除外キーワード
                str一覧定義詳細 = str一覧定義詳細 & ";単位=" & rec一覧定義.単位
                str一覧定義詳細 = str一覧定義詳細 & ";除外単位=" & rec一覧定義.除外単位
                str一覧定義詳細 = str一覧定義詳細 & ";除外コード=" & rec一覧定義.除外コード
            Next
            Dim str検索対象文字 As String = ""
            Dim m_Vr As New H2.Select.Select_ViewModel_Data_基礎単価
            m_Vr.getItemsSource_Meisai_テキスト対応版()
            ' These entries are read right after getItemsSource_Meisai_テキスト対応版 runs; if one is
            ' missing or of another type, TryCast leaves Nothing.
            lst検索対象 = TryCast(Application.Current.Properties("T116_基礎単価_明細"), List(Of H2Classes.Model.検索対象))
            dic階層All = TryCast(Application.Current.Properties("T116_基礎単価_明細_dic階層"), Dictionary(Of Integer, String))
            Dim rec検索キーワード As New H2Classes.Model.Row_Select_検索キーワード
            rec検索キーワード.マスター区分 = "D"
            ' Records from the text file are added only when the priority dictionary exists and is
            ' empty; a Nothing dictionary skips this step.
            If Not IsNothing(Global_Variable.dicパラメータセンタ_優先順) AndAlso Global_Variable.dicパラメータセンタ_優先順.Count = 0 Then
                m_View.テキストファイル_To_KensakuTaisyoMeisai_Model_追加(rec検索キーワード, lst検索対象, Global_Variable.int基礎単価T116件数)
            End If
            m_View.HK追加データ再読込(lst検索対象, rec検索キーワード)
            ' The settings are built fresh here with 検索方法, 評価順 and mode "検索_2"; no 階層 key is set,
            ' unlike in 一覧定義検索 and 検索結果保存_実行.
            Dim dic設定 As New Dictionary(Of String, Object)
            skDic.ValueSet(dic設定, "検索方法", str検索方法)
            skDic.ValueSet(dic設定, "評価順", str評価順)
            skDic.ValueSet(dic設定, "モード", "検索_2")
            Return m_View.一覧定義検索実行(lst検索対象, str一覧定義詳細, str検索対象文字, str使用KeyWord, str所要時間, dic設定, dic階層All)

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Sets up the grid's columns once; if the first column already has a header, it returns True
    ''' without changes. Otherwise it uses reflection on Row_一覧定義リスト and turns each member whose
    ''' name contains "get_" (the property getters) into a column bound two-way to the property of
    ''' that name. The columns follow the order that GetMembers returns. Every column gets a
    ''' read-only multi-line text cell, and widths come from the Select Case, where 0 hides a
    ''' column. On failure it logs and returns False.
    ''' </summary>
    Public Function 一覧定義リストSpread_準備(ByRef GcSS_00 As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid) As Boolean
        Try
            If GcSS_00.Columns(0).Header <> "" Then
                Return True
            End If

            Dim MemberInfo As System.Reflection.MemberInfo() = GetType(H2Classes.Model.Row_一覧定義リスト).GetMembers(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.DeclaredOnly)
            Dim int列 = 0

            For Each sss As System.Reflection.MemberInfo In MemberInfo
                If sss.Name.Contains("get_") Then
                    ' ColumnCount grows by one per getter so that Columns(int列) exists before it
                    ' is configured.
                    GcSS_00.ColumnCount = int列 + 1

                    Dim bfield As New GrapeCity.Windows.SpreadGrid.BindingDataField
                    Dim bind = New Binding
                    bind.Mode = BindingMode.TwoWay
                    bind.Path = New PropertyPath(skData.skReplace(sss.Name, "get_", ""))
                    bfield.Binding = bind

                    GcSS_00.Columns(int列).DataField = bfield
                    GcSS_00.Columns(int列).Name = skData.skReplace(sss.Name, "get_", "")
                    GcSS_00.Columns(int列).Header = skData.skReplace(sss.Name, "get_", "")

                    Dim ssss As New GrapeCity.Windows.SpreadGrid.GeneralCellType
                    Dim ssss2 As New GrapeCity.Windows.SpreadGrid.ImageCellType
                    Dim ssss3 As New GrapeCity.Windows.SpreadGrid.TextCellType
                    ssss3.Multiline = True
                    ssss3.TextWrapping = TextWrapping.WrapWithOverflow


                    ssss3.UpdateSourceTrigger = GrapeCity.Windows.SpreadGrid.SpreadUpdateSourceTrigger.PropertyChanged
                    Dim ssss3Read As New GrapeCity.Windows.SpreadGrid.TextCellType
                    ssss3Read.Multiline = True
                    ssss3Read.TextWrapping = TextWrapping.WrapWithOverflow
                    ssss3Read.IsReadOnly = True
                    GcSS_00.Columns(int列).Focusable = True
                    GcSS_00.Columns(int列).Background = New SolidColorBrush(Colors.LightYellow)
                    GcSS_00.Columns(int列).CanUserSort = False
                    GcSS_00.Columns(int列).ShowSortIndicator = False
                    GcSS_00.Columns(int列).CanUserAutoFit = True
                    GcSS_00.Columns(int列).CanUserFilter = False
                    GcSS_00.Columns(int列).CanUserResize = True
                    GcSS_00.Columns(int列).CellType = ssss3Read
                    Dim headerName As String = skData.skReplace(sss.Name, "get_", "")
                    GcSS_00.Columns(int列).Header = headerName
                    ' 分類１, 分類２, 分類３ and 検索方法 are the only columns that allow filtering. 一覧定義表題,
                    ' 一覧定義履歴 and every property not listed are hidden with width 0.
                    Select Case headerName
                        Case "分類１"
                            GcSS_00.Columns(int列).Width = 70
                            GcSS_00.Columns(int列).CanUserFilter = True
                        Case "分類２"
                            GcSS_00.Columns(int列).Width = 70
                            GcSS_00.Columns(int列).CanUserFilter = True
                        Case "分類３"
                            GcSS_00.Columns(int列).Width = 70
                            GcSS_00.Columns(int列).CanUserFilter = True
                        Case "検索方法"
                            GcSS_00.Columns(int列).Width = 70
                            GcSS_00.Columns(int列).CanUserFilter = True
                        Case "一覧定義名"
                            GcSS_00.Columns(int列).Width = 150
                        Case "一覧定義表題"
                            GcSS_00.Columns(int列).Width = 0

                        Case "一覧定義履歴"
                            GcSS_00.Columns(int列).Width = 0

                        Case "一覧定義詳細"
                            GcSS_00.Columns(int列).Width = 400

                        Case "更新"
                            GcSS_00.Columns(int列).Width = 40
                        Case "備考"
                            GcSS_00.Columns(int列).Width = 120
                        Case Else
                            GcSS_00.Columns(int列).Width = 0
                    End Select
                    int列 += 1
                End If
            Next
            GcSS_00.DefaultRowHeight = 40
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Filters results by a comma-separated hierarchy keyword matched position by position. The
    ''' n-th keyword is looked for as a substring of the n-th comma-separated part of 階層名, and one
    ''' hit keeps the record. Example: keyword "A,B" keeps "xA,y" through its first part and "p,qB"
    ''' through its second, but drops "B,A". Keywords beyond the number of parts are skipped, and a
    ''' blank keyword keeps every record. On failure it logs and returns Nothing.
    ''' </summary>
    Public Function 検索結果_階層キーワード絞込(str階層KeyWord As String, ByVal lstKensakuTaisyoMeisai_全結果 As List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)) As List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
        Try
            Dim lstKensakuTaisyoMeisai As New List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)

            For Each rec検索対象 In lstKensakuTaisyoMeisai_全結果
                Dim ii階層数 As Integer = 0
                Dim blnAdd As Boolean = False  '追加するかのフラグ

                If String.IsNullOrWhiteSpace(str階層KeyWord) Then   '階層KeyWordがなしなら
                    blnAdd = True
                Else    '階層keywordがあれば
                    For Each strKeyWord In Split(str階層KeyWord, ",")
                        If Split(rec検索対象.階層名, ",").Count > ii階層数 Then
                            If Split(rec検索対象.階層名, ",")(ii階層数).Contains(strKeyWord) Then
                                blnAdd = True
                                Exit For
                            End If
                        End If
                        ii階層数 += 1
                    Next
                End If
                If blnAdd = True Then
                    lstKensakuTaisyoMeisai.Add(rec検索対象)
                End If

            Next

            Return lstKensakuTaisyoMeisai
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try
    End Function
#End Region
#Region "検索結果"
    ''' <summary>
    ''' Runs the definition search once for each entry of lst_発注者階層 and appends the hits to "検索結果_"
    ''' &amp; strVersion &amp; ".txt" in the folder dic設定("検索結果パス"). Every written row has twelve
    ''' tab-separated columns in the order of the header line. The caller's dic設定 is changed,
    ''' because 検索方法, 階層 and 評価順 are written into it. int件数 grows by one per hierarchy entry, not
    ''' per result row, and is never reset here.
    ''' </summary>
    Public Function 検索結果保存_実行(ByVal lst検索対象 As List(Of H2Classes.Model.検索対象), ByVal str一覧定義詳細 As String, lst_発注者階層 As List(Of ListClass), ByVal strVersion As String, ByVal str更新 As String, ByVal str一覧定義名 As String, ByVal str検索方法 As String, ByVal dic設定 As Dictionary(Of String, Object), ByRef int件数 As Integer, ByVal dic階層All As Dictionary(Of Integer, String)) As Boolean
        Try
            Dim m_file As New SkClasses.Common.SkFile.SkFile
            Dim skDic As New SkClasses.Common.Dictionary
            Dim m_Skdata As ViewModel_Hosyu_kisoItiran = New ViewModel_Hosyu_kisoItiran
            Dim m_View As New H2Classes.ViewModel.ViewModel_Kensaku
            Dim lstKensakuTaisyoMeisai As New List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
            Dim str使用キーWord As String = ""
            Dim str評価順 As String = ""
            Dim str所要時間 As String = ""
            ' Tabs between detail records become line breaks before searching, whereas 検索実行 passes
            ' them tab-separated.
            str一覧定義詳細 = skData.skReplace(str一覧定義詳細, vbTab, vbNewLine)
            Dim str階層 As String = ""
            Dim str一覧定義_標準 As String = ""

            skDic.ValueSet(dic設定, "検索方法", str検索方法)
            skDic.ValueSet(dic設定, "階層", str階層)
            skDic.ValueSet(dic設定, "評価順", str評価順)

            ' A missing 検索結果パス key makes the indexer throw, and an empty path fails in Substring;
            ' both end in the catch and return False.
            Dim strPath As String = dic設定("検索結果パス")
            If strPath.Substring(strPath.Length - 1, 1) <> "\" Then
                strPath = strPath & "\"
            End If
            ' CreateDirectory does nothing when the folder already exists, so repeated runs reuse
            ' it.
            IO.Directory.CreateDirectory(strPath)

            For Each rec As ListClass In lst_発注者階層
                ' Each entry's Disp is converted with "[優先]最優先" as the second argument and becomes
                ' the 階層 setting for this pass only; the next pass overwrites it.
                Dim str検索階層 As String = m_View.階層文字列(rec.Disp, "[優先]最優先")
                skDic.ValueSet(dic設定, "階層", str検索階層)
                lstKensakuTaisyoMeisai = m_View.一覧定義検索実行(lst検索対象, str一覧定義詳細, str一覧定義_標準, str使用キーWord, str所要時間, dic設定, dic階層All)

                Dim str検索結果文字 As String = ""
                ' The header line is prepended whenever the file does not exist at that moment.
                If Not IO.File.Exists(strPath & "検索結果_" & strVersion & ".txt") Then
                    str検索結果文字 = "Version" & vbTab & "検索方法" & vbTab & "更新" & vbTab & "更新日" & vbTab & "一覧定義名" & vbTab & "発注者階層" & vbTab & "orgコード" & vbTab & "発注者コード" & vbTab &
                      "名称" & vbTab & "規格" & vbTab & "単位" & vbTab & "検索対象文字列" & vbNewLine
                End If
                ' More than 200 hits, so 201 or more, are replaced by one summary row whose 名称
                ' column holds a marker text and whose code columns stay empty. Exactly 200 hits
                ' are still written in full.
                If lstKensakuTaisyoMeisai.Count > 200 Then
                    '件数が200以上なら表示しない
                    lstKensakuTaisyoMeisai.Clear()
                    str検索結果文字 = str検索結果文字 & strVersion
                    str検索結果文字 = str検索結果文字 & vbTab & str検索方法
                    str検索結果文字 = str検索結果文字 & vbTab & str更新
                    str検索結果文字 = str検索結果文字 & vbTab & Format(Date.Now, "yyy/MM/dd")
                    str検索結果文字 = str検索結果文字 & vbTab & str一覧定義名
                    str検索結果文字 = str検索結果文字 & vbTab & rec.Disp
                    str検索結果文字 = str検索結果文字 & vbTab
                    str検索結果文字 = str検索結果文字 & vbTab
                    str検索結果文字 = str検索結果文字 & vbTab & "検索結果200件以上"
                    str検索結果文字 = str検索結果文字 & vbTab
                    str検索結果文字 = str検索結果文字 & vbTab
                    str検索結果文字 = str検索結果文字 & vbTab & vbNewLine
                Else

                    ' Each hit becomes one row; the result's 備考 fills the last column, which the
                    ' header names 検索対象文字列.
                    For Each rec検索結果 In lstKensakuTaisyoMeisai

                        Dim str名称 As String = CStr(rec検索結果.名称)
                        Dim str規格 As String = CStr(rec検索結果.規格)
                        Dim str単位 As String = CStr(rec検索結果.単位)

                        str検索結果文字 = str検索結果文字 & strVersion
                        str検索結果文字 = str検索結果文字 & vbTab & str検索方法
                        str検索結果文字 = str検索結果文字 & vbTab & str更新
                        str検索結果文字 = str検索結果文字 & vbTab & Format(Date.Now, "yyy/MM/dd")
                        str検索結果文字 = str検索結果文字 & vbTab & str一覧定義名
                        str検索結果文字 = str検索結果文字 & vbTab & rec.Disp
                        str検索結果文字 = str検索結果文字 & vbTab & rec検索結果.A010
                        str検索結果文字 = str検索結果文字 & vbTab & rec検索結果.システムコード
                        str検索結果文字 = str検索結果文字 & vbTab & str名称
                        str検索結果文字 = str検索結果文字 & vbTab & str規格
                        str検索結果文字 = str検索結果文字 & vbTab & str単位
                        str検索結果文字 = str検索結果文字 & vbTab & rec検索結果.備考 & vbNewLine
                    Next
                End If
                int件数 += 1
                m_file.Textfile_Append(strPath & "検索結果_" & strVersion & ".txt", str検索結果文字)
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Finds the definition named str定義名 in the full text and runs ViewModel_Kensaku.一覧定義検索実行 with
    ''' that definition's 詳細 string. Only the first definition whose trimmed name matches is used.
    ''' When no name matches, or on failure, the returned list is empty.
    ''' </summary>
    Public Function 一覧定義検索(ByVal dic設定 As Dictionary(Of String, Object), ByVal str定義名 As String, ByVal str一覧定義_全 As String, ByVal lst検索対象 As List(Of H2Classes.Model.検索対象), ByVal str評価順 As String, ByRef str検索方法 As String, ByRef str使用KeyWord As String, ByRef str所要時間 As String, ByVal dic階層All As Dictionary(Of Integer, String)) As List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
        Dim lstResult_一般定義検索 As New List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
        Try
            Dim m_File As New SkClasses.Common.SkFile.SkFile
            Dim m_Dic As New SkClasses.Common.Dictionary
            Dim m_view As New H2Classes.ViewModel.ViewModel_Kensaku
#Region "一覧定義を分割"
            Dim mojiArray() As String = Split(str一覧定義_全, "[定義]")
            If mojiArray.Length = 0 Then
                Return lstResult_一般定義検索
            End If
#End Region

#Region "一覧定義を取得"
            For Each 定義 As String In mojiArray
                定義 = 定義.TrimEnd()
                Dim str一覧定義表題 As String = skData.PrmGet(定義, "一覧定義表題", vbNewLine)
                Dim str一覧定義詳細 As String = skData.PrmGet(定義, "一覧定義詳細", vbNewLine)
                If str定義名.Trim = skData.PrmGet(str一覧定義表題, "一覧定義名").Trim Then
                    ' The definition's own 検索方法 is used only when the caller passed none. Because
                    ' the parameter is ByRef, the caller then receives the value taken from the
                    ' definition.
                    If String.IsNullOrWhiteSpace(str検索方法) Then
                        str検索方法 = skData.PrmGet(str一覧定義表題, "検索方法").Trim
                    End If
                    Dim str階層 = ""
                    Dim str検索対象文字 = ""
                    ' dic設定 is the caller's dictionary, so these settings stay in it after the
                    ' call; 階層 is set to an empty string for this search.
                    m_Dic.ValueSet(dic設定, "検索方法", str検索方法)
                    m_Dic.ValueSet(dic設定, "階層", str階層)
                    m_Dic.ValueSet(dic設定, "評価順", str評価順)
                    lstResult_一般定義検索 = m_view.一覧定義検索実行(lst検索対象, str一覧定義詳細, str検索対象文字, str使用KeyWord, str所要時間, dic設定, dic階層All)
                    Exit For
                End If
            Next
#End Region
            Return lstResult_一般定義検索
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return lstResult_一般定義検索
        End Try
    End Function
End Class

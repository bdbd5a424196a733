' Stores, copies, moves and deletes print template records, and copies template cell blocks
' between spread grids. Template data comes from up to four .xls files on disk as byte arrays,
' plus a serialized dictionary. It goes into a row of T182 (標準) in _dsHyoujyun or T282 (ユーザー) in
' _dsUser, keyed by pattern ID, template ID and the fixed values 2, 0 and 0. Copy reads a stored
' record through _ViewModel_Innsatu1 and writes it under new keys, move is copy followed by
' deletion of the source, and deletion goes through Delete_Teigi before the table changes are
' pushed. Grid copies go through clipboard copy/paste on GcSpreadGrid followed by row-height
' copying, and failures are logged to myEventlog and myFilelog and returned as False.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Kihon
Imports H2.Select
Imports H2Classes.Model
Imports SkClasses
Imports SkClasses.Model
Imports SkClasses.Common
Imports SkClasses.WPF

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged
    Implements IDisposable

    ' イベントログ書き込み

    ' 例外ログファイル書き込み

    Public Function TemplateSave_toField_FromFile(
ByVal strExcelFolderPath As String,
ByVal strKanrikubun As String,
ByVal strPaternID As String,
ByVal strTemplateID As String,
ByVal dic親 As Dictionary(Of String, Object)
    ) As Boolean
        ' Reads the four template files for one pattern/template pair and stores them, with the
        ' serialized dictionary, into the record chosen by strKanrikubun. Any read failure returns
        ' False before anything is stored, while a failing store only shows a message and the
        ' function still returns True.
        Try
            'ファイルを読み込む
            Dim bytfsE010 As Byte()
            ' Suffixes "0" to "3" pick the four files: with folder C:\T, pattern P1 and template
            ' T5, the third read opens C:\T\P1_T52.xls. A file that does not exist leaves its
            ' array Nothing, and a Nothing array leaves the matching E01x column unchanged when
            ' stored.
            If TemplateSave_fromFile_toObj("0", strExcelFolderPath, bytfsE010, strPaternID, strTemplateID) = False Then Return False
            Dim bytfsE011 As Byte()
            If TemplateSave_fromFile_toObj("1", strExcelFolderPath, bytfsE011, strPaternID, strTemplateID) = False Then Return False
            Dim bytfsE012 As Byte()
            If TemplateSave_fromFile_toObj("2", strExcelFolderPath, bytfsE012, strPaternID, strTemplateID) = False Then Return False
            Dim bytfsE013 As Byte()
            If TemplateSave_fromFile_toObj("3", strExcelFolderPath, bytfsE013, strPaternID, strTemplateID) = False Then Return False

            Dim dic As New SkClasses.Common.Dictionary
            Dim strDictionary As String = ""
            ' With a dictionary, its serialized text goes to M010_計算式. Without one, the empty
            ' string is passed, which is not Nothing, so the stored M010 value is replaced by "".
            If dic親 IsNot Nothing Then
                'シリアル化
                dic.dicserialize(0, dic親, strDictionary)
            Else
                strDictionary = ""
            End If
            If TemplateSave_toField_fromObj(strKanrikubun, strPaternID, strTemplateID, bytfsE010, bytfsE011, bytfsE012, bytfsE013, strDictionary) = False Then
                MessageBox.Show("テンプレートデータの保存に失敗しました")
            End If


            Return True
        Catch ex As Exception
            '例外メッセージ表示
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            ' Exceptions from reading or storing are written to both the event log and the file
            ' log and turned into False.
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    Public Function TemplateSave_fromFile_toObj(
ByVal strNo As String,
ByVal strExcelFolderPath As String,
ByRef bytfs As Byte(),
ByVal strPaternID As String,
ByVal strTemplateID As String
    ) As Boolean
        ' Builds the file name as folder\pattern_template + strNo + ".xls" and delegates to the
        ' overload that takes the full path. For example, folder D:\X, pattern A, template 01 and
        ' strNo "0" give D:\X\A_010.xls.
        Try
            Dim strExcelFullPath As String = strExcelFolderPath + "\" + strPaternID + "_" + strTemplateID + strNo + ".xls"
            Return TemplateSave_fromFile_toObj(strNo, strExcelFolderPath, bytfs, strPaternID, strTemplateID, strExcelFullPath)
        Catch ex As Exception
            '例外メッセージ表示
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    Public Function TemplateSave_fromFile_toObj(
    ByVal strNo As String,
    ByVal strExcelFolderPath As String,
    ByRef bytfs As Byte(),
    ByVal strPaternID As String,
    ByVal strTemplateID As String,
    ByVal strExcelFullPath As String
    ) As Boolean
        Try
            ' 【警告】
            ' あらかじめFileExistsで、ファイルの存在を確認してください。
            ' バイナリーファイル
            ' オープン
            If System.IO.File.Exists(strExcelFullPath) Then

                Dim fs1 As New FileStream(strExcelFullPath, FileMode.OpenOrCreate, FileAccess.Read)
                ' バイト配列を宣言（コンストラクター）する
                ReDim bytfs(fs1.Length - 1)
                ' Read( バッファ , オフセット（開始位置）, 最大数（はじめから全部で良い) )
                fs1.Read(bytfs, 0, Convert.ToInt32(fs1.Length))
                fs1.Close()
            End If

            Return True
        Catch ex As Exception
            '例外メッセージ表示
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    Public Function TemplateCopy(
ByVal strExcelFolderPath As String,
ByVal strFromKanrikubun As String,
ByVal strFromPaternID As String,
ByVal strFromTemplateID As String,
ByVal strToKanrikubun As String,
ByVal strToPaternID As String,
ByVal strToTemplateID As String
) As Boolean
        ' Object matches the template parameters of TemplateSave_toField_fromObj, which receives
        ' these values unchanged.
        Dim bytfsE010 As Object
        Dim bytfsE011 As Object
        Dim bytfsE012 As Object
        Dim bytfsE013 As Object
        Dim strDictionary As String
        Try
            '元を読み込む
            Dim vm_Innsatu As New H2.Innsatu.Innsatu_ViewModel
            Dim dicE010 As New Dictionary(Of String, Object)
            ' Loads the four template objects and the definition dictionary of the source record
            ' through _ViewModel_Innsatu1. If this fails, nothing is written to the destination.
            If _ViewModel_Innsatu1.TemplateRead_fromField_toObj(strFromKanrikubun, strFromPaternID, strFromTemplateID, bytfsE010, bytfsE011, bytfsE012, bytfsE013, dicE010) = False Then
                MessageBox.Show("テンプレートデータの読み込みに失敗しました")
                Return False
            End If
            Dim dic As New SkClasses.Common.Dictionary

            Dim dicE011 As New Dictionary(Of String, Object)
            dic.dicserializeReverce(0, dicE011, strDictionary)


            '先を登録する

            dicE010("テンプレートID") = strToTemplateID
            ' The definition dictionary gets the destination template ID and category (分類1) and is
            ' then wrapped under the key "定義" before serialization, so the stored M010 text
            ' carries the destination keys rather than the source ones.
            dicE010("分類1") = strToKanrikubun
            Dim strDicE010 As String = ""
            Dim dicfield As New Dictionary(Of String, Object)
            dicfield.Add("定義", dicE010)
            dic.dicserialize(0, dicfield, strDicE010)
            strDictionary = strDicE010


            ' Writes all four templates and the rebuilt definition under the destination keys.
            ' Templates read as Nothing leave the destination columns as they were.
            If TemplateSave_toField_fromObj(strToKanrikubun, strToPaternID, strToTemplateID, bytfsE010, bytfsE011, bytfsE012, bytfsE013, strDictionary) = False Then
                MessageBox.Show("テンプレートデータの保存に失敗しました")
                Return False
            End If


            Return True
        Catch ex As Exception
            '例外メッセージ表示
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function


    Public Function TemplateSave_toField_fromObj(
ByVal strKanrikubun As String,
ByVal strPaternID As String,
ByVal strTemplateID As String,
ByVal objE010 As Object,
ByVal objE011 As Object,
ByVal objE012 As Object,
ByVal objE013 As Object,
ByVal objM010 As String
    ) As Boolean
        Dim Ds_Hyoujyun_rec As DataSet_Hyoujyun.T182Row
        Dim Ds_User_rec As DataSet_User.T282Row
        ' Finds or creates the row keyed by L000 = 2, the pattern ID, A000 = 0, the template ID
        ' and A001 = 0, then writes each non-Nothing argument into its column. The row is in T182
        ' of _dsHyoujyun for "標準" or T282 of _dsUser for "ユーザー". "設計書" and any other category
        ' touch no table and still return True.
        Try

            Dim CS_Kihon = Global_Variable.CS_Hyoujyun
            Dim CS_User = Global_Variable.CS_User

            Dim dataman_Kihon As New DataManager_Hyoujyun(CS_Kihon)
            Dim dataman_User As New DataManager_User(CS_User)

            '帳票区分
            Dim intL000 As Integer = 2

            ' A000 and A001 are fixed at 0 and L000 at 2. The same L000 value is passed to
            ' Delete_Teigi in TemplateDelete_Rec.
            Dim intA000 As Integer = 0
            Dim intA001 As Integer = 0


            Select Case strKanrikubun
                Case "標準"
                    ' Lookup comes first; if no row exists, one is added and the lookup is
                    ' repeated so that Ds_Hyoujyun_rec refers to the new row.
                    If dataman_Kihon.Get_T182_L000_A000_I000_A001_L001(
                            _dsHyoujyun,
                            Ds_Hyoujyun_rec,
                            intL000,
                            strPaternID,
                            intA000,
                            strTemplateID,
                            intA001
                            ) = False Then
                        dataman_Kihon.AddNew_T182_L000_A000_A001_I000_L001(
                            _dsHyoujyun,
                            intL000,
                            strPaternID,
                            intA000,
                            strTemplateID,
                            intA001
                            )
                    End If
                    ' The second lookup must succeed; if the added row still cannot be found, the
                    ' exception raised here ends in the Catch and the method returns False.
                    If dataman_Kihon.Get_T182_L000_A000_I000_A001_L001(
                            _dsHyoujyun,
                            Ds_Hyoujyun_rec,
                            intL000,
                            strPaternID,
                            intA000,
                            strTemplateID,
                            intA001
                            ) = False Then
                        Throw New Exception("エクセルファイル保存先のレコードがありません。→パターンID:" + strPaternID + "テンプレートID:" + strTemplateID)
                    Else
                        ' Each column is overwritten only when a value was given, so passing
                        ' Nothing keeps the stored template and one file can be updated without
                        ' clearing the others.
                        If Not objE010 Is Nothing Then
                            Ds_Hyoujyun_rec("E010_テンプレート１") = objE010
                        End If
                        If Not objE011 Is Nothing Then
                            Ds_Hyoujyun_rec("E011_テンプレート２") = objE011
                        End If
                        If Not objE012 Is Nothing Then
                            Ds_Hyoujyun_rec("E012_テンプレート３") = objE012
                        End If
                        If Not objE013 Is Nothing Then
                            Ds_Hyoujyun_rec("E013_テンプレート４") = objE013
                        End If
                        If Not objM010 Is Nothing Then
                            Ds_Hyoujyun_rec("M010_計算式") = objM010
                        End If
                    End If
                ' Same find-or-add-then-write sequence as the 標準 branch, against T282 in _dsUser.
                Case "ユーザー"
                    If dataman_User.Get_T282_L000_A000_I000_A001_L001(
                            _dsUser,
                            Ds_User_rec,
                            intL000,
                            strPaternID,
                            intA000,
                            strTemplateID,
                            intA001
                            ) = False Then
                        dataman_User.AddNew_T282_L000_A000_A001_I000_L001(
                            _dsUser,
                            intL000,
                            strPaternID,
                            intA000,
                            strTemplateID,
                            intA001
                            )
                    End If
                    If dataman_User.Get_T282_L000_A000_I000_A001_L001(
                            _dsUser,
                            Ds_User_rec,
                            intL000,
                            strPaternID,
                            intA000,
                            strTemplateID,
                            intA001
                            ) = False Then
                        Throw New Exception("エクセルファイル保存先のレコードがありません。→パターンID:" + strPaternID + "テンプレートID:" + strTemplateID)

                    Else
                        If Not objE010 Is Nothing Then
                            Ds_User_rec("E010_テンプレート１") = objE010
                        End If
                        If Not objE011 Is Nothing Then
                            Ds_User_rec("E011_テンプレート２") = objE011
                        End If
                        If Not objE012 Is Nothing Then
                            Ds_User_rec("E012_テンプレート３") = objE012
                        End If
                        If Not objE013 Is Nothing Then
                            Ds_User_rec("E013_テンプレート４") = objE013
                        End If
                        If Not objM010 Is Nothing Then
                            Ds_User_rec("M010_計算式") = objM010
                        End If
                    End If
                ' 設計書 is accepted but writes nothing.
                Case "設計書"

            End Select

            Return True
        Catch ex As Exception
            ' Unlike the other methods here, this one shows the exception text to the user before
            ' logging it.
            MessageBox.Show(ex.Message)
            '例外メッセージ表示
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    'テンプレートコピー
    Public Function TemplateCopyAll(
        ByVal FromL000,
        ByVal ToL000
        ) As Boolean
        MessageBox.Show("使用していない")
        System.Diagnostics.Debugger.Break()
        Try

            Dim CS_Kihon = Global_Variable.CS_Hyoujyun

            Dim dataman_Kihon As New DataManager_Hyoujyun(CS_Kihon)
            ' FromL000 and ToL000 have no declared type and are passed to Copy_T182_L000 on the
            ' standard dataset unchanged.
            dataman_Kihon.Copy_T182_L000(_dsHyoujyun, FromL000, ToL000)

            Return True
        Catch ex As Exception
            '例外メッセージ表示
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    Public Function TemplateMove(
ByVal strExcelFolderPath As String,
ByVal strFromKanrikubun As String,
ByVal strFromPaterID As String,
ByVal strFromTemplateID As String,
ByVal strToKanrikubun As String,
ByVal strToPaterID As String,
ByVal strToTemplateID As String
        ) As Boolean
        ' Moves a template by copying it to the destination keys and then deleting the source
        ' record. If the copy fails, the source is kept.
        Try
            If TemplateCopy(
strExcelFolderPath,
strFromKanrikubun,
strFromPaterID,
strFromTemplateID,
strToKanrikubun,
strToPaterID,
strToTemplateID
) = False Then
                MessageBox.Show("レコードのコピーに失敗しました。")
                Return False
            End If
            ' The source is deleted only when at least one of category, pattern ID or template ID
            ' differs. Moving 標準/P1/T1 onto 標準/P1/T1 is just a copy, so the record is not removed.
            If Not (strFromKanrikubun = strToKanrikubun And strFromPaterID = strToPaterID And strFromTemplateID = strToTemplateID) Then
                If TemplateDelete_Rec(strFromKanrikubun, strFromPaterID, strFromTemplateID) = False Then
                    MessageBox.Show("テンプレートの削除に失敗しました。")
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            '例外メッセージ表示
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    Public Function TemplateDelete(
        ByVal strKanrikubun As String,
        ByVal strPaternID As String,
        ByVal strTemplateID As String
        ) As Boolean
        ' A failed deletion is only reported in a message that includes the three keys, and the
        ' function returns True unless an exception occurs.
        Try
            If TemplateDelete_Rec(strKanrikubun, strPaternID, strTemplateID) = False Then
                MessageBox.Show("テンプレートの削除に失敗しました。⇒管理区分:" + strKanrikubun + "　パターンID:" + strPaternID + "　テンプレートID:" + strTemplateID)
            End If

            Return True
        Catch ex As Exception
            '例外メッセージ表示
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function


    Public Function TemplateDelete_Rec(
    ByVal strKanrikubun,
    ByVal strPaternID,
    ByVal strTemplateID
    ) As Boolean
        Try
            ' Validation runs before any deletion. The category check is a substring test against
            ' "標準ユーザー設計書", so "標準", "ユーザー" and "設計書" pass, while blank or unrelated text is
            ' rejected with a message and False.
            If Trim(strKanrikubun) = "" Or (("標準ユーザー設計書".Contains(strKanrikubun) = False)) Then
                MessageBox.Show("管理区分が正しくありません。⇒" & strKanrikubun)
                Return False
            End If
            If Trim(strPaternID) = "" Then
                MessageBox.Show("パターンIDが正しくありません。⇒" & strPaternID)
                Return False
            End If
            If Trim(strTemplateID) = "" Then
                MessageBox.Show("テンプレートIDが正しくありません。⇒" & strTemplateID)
                Return False
            End If
            ' L000 = 2 matches the value used when the record is written in
            ' TemplateSave_toField_fromObj.
            Dim intL000 = 2

            Dim vm_teigi As New H2.Innsatu.Innsatu_ViewModel
            ' Delete_Teigi runs on a fresh Innsatu_ViewModel instance. Only when it returns True
            ' is the matching table of this class's dataset sent with T182_Update or T282_Update.
            If vm_teigi.Delete_Teigi(strKanrikubun, intL000, strPaternID, strTemplateID) Then
                Select Case strKanrikubun
                    Case "標準"
                        Dim CS_Hyoujyun = Global_Variable.CS_Hyoujyun
                        Dim dataman_Hyoujyun As New DataManager_Hyoujyun(CS_Hyoujyun)

                        ' AcceptChanges runs only after a successful update, so a failed update
                        ' leaves the row states pending in _dsHyoujyun. The same holds for _dsUser
                        ' below.
                        If dataman_Hyoujyun.T182_Update(_dsHyoujyun) Then
                            _dsHyoujyun.T182.AcceptChanges()
                        End If
                    Case "ユーザー"
                        Dim CS_User = Global_Variable.CS_User
                        Dim dataman_user As New DataManager_User(CS_User)

                        If dataman_user.T282_Update(_dsUser) Then
                            _dsUser.T282.AcceptChanges()
                        End If

                    Case "設計書"

                End Select


            End If

            ' Returns True even when Delete_Teigi returns False, so only validation failures and
            ' exceptions give False.
            Return True
        Catch ex As Exception
            '例外メッセージ表示
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    Public Function G2_SS_CellCopy(
    ByVal intSheetNo As Integer,
    ByVal recTemplateProperty As TemplateProperty,
    ByVal FromGcSpread1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
    ByRef ToGcSpread1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
    ByVal intPage As Integer,
    ByVal ToLeft As Integer
    ) As Boolean
        ' Gets the template's area for the given sheet from TemplateSize, then forwards to the
        ' nine-argument overload, which places the copy by page number.
        Try

            Dim FromTop As Integer = 0
            Dim FromLeft As Integer = 0


            Dim FromRows As Integer = 0
            Dim FromCols As Integer = 0

            If TemplateSize(
            intSheetNo,
            recTemplateProperty,
            FromRows,
            FromCols,
FromTop,
FromLeft
    ) = False Then
                ' If the size cannot be determined, no grid is touched.
                MessageBox.Show("テンプレートサイズの取得に失敗しました。")
                Return False
            End If
            Return G2_SS_CellCopy(
                intSheetNo,
                FromRows,
                FromCols,
FromTop,
FromLeft,
FromGcSpread1,
ToGcSpread1,
intPage,
ToLeft
)

            Return True
        Catch ex As Exception
            '例外メッセージ表示
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function


    Public Function G2_SS_CellCopy(
ByVal FromRowIndex As Integer,
ByVal FromColIndex As Integer,
ByVal FromRows As Integer,
ByVal FromCols As Integer,
ByVal ToRowIndex As Integer,
ByVal ToColIndex As Integer,
ByVal FromGcSpread1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
ByRef ToGcSpread1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
) As Boolean
        ' Copies a block by selecting it, copying it to the clipboard and pasting at the
        ' destination's active cell. Positions are zero-based and sizes are row and column counts.
        ' The All options are used for both copy and paste.
        Try
            ' ① コピー元を範囲選択する
            FromGcSpread1.Select(New CellRange(FromRowIndex, FromColIndex, FromRows, FromCols), SelectionType.[New])

            ' ② コピーする項目を決める
            FromGcSpread1.ClipboardCopyOptions = ClipboardCopyOptions.All
            '  ③ コピーする
            FromGcSpread1.EditCommands.Copy.Execute(FromGcSpread1)

            ' ⑤ 貼り付け先を選択する
            ToGcSpread1.ActiveCellPosition = New CellPosition(ToRowIndex, ToColIndex)
            ' ⑥ 貼り付ける項目を決める
            ToGcSpread1.ClipboardPasteOptions = ClipboardPasteOptions.All
            ' ⑦ 貼り付ける
            ToGcSpread1.EditCommands.Paste.Execute(ToGcSpread1)
            ' After pasting, both grids are reset to a single selected top-left cell. The
            ' destination selection border is drawn white with no line style, so no selection
            ' frame shows.
            ToGcSpread1.CanCellOverflow = True
            FromGcSpread1.Select(New CellRange(0, 0, 1, 1), SelectionType.[New])
            ToGcSpread1.Select(New CellRange(0, 0, 1, 1), SelectionType.[New])
            ToGcSpread1.SelectionBorder = New BorderLine(System.Windows.Media.Colors.White, BorderLineStyle.None)

            '行をコピー
            For intRowIndex As Integer = 0 To FromRows - 1
                ' Row heights are copied separately after the paste: destination row ToRowIndex +
                ' i takes the height of source row FromRowIndex + i.
                ToGcSpread1.Rows(intRowIndex + ToRowIndex).Height = FromGcSpread1.Rows(intRowIndex + FromRowIndex).Height
            Next

            ' The destination's column count becomes FromCols, the width of the copied block, not
            ' ToColIndex + FromCols; with ToColIndex 0 both agree.
            ToGcSpread1.ColumnCount = FromCols

            Return True
        Catch ex As Exception
            '例外メッセージ表示
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    Public Function G2_SS_CellCopy(
ByVal intSheetNo As Integer,
ByVal FromTop As Integer,
ByVal FromLeft As Integer,
ByVal FromRows As Integer,
ByVal FromCols As Integer,
ByVal FromGcSpread1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
ByRef ToGcSpread1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
ByVal intPage As Integer,
ByVal ToLeft As Integer
) As Boolean
        ' Here FromTop and FromLeft are the one-based first row and column, and FromRows and
        ' FromCols the one-based last row and column, inclusive. Each page of the template is
        ' pasted below the previous one.
        Try

            ' Example: FromTop 3 and FromRows 20 give CopyRows 18.
            Dim CopyRows As Integer = FromRows - FromTop + 1

            ' Page 0 starts at zero-based row FromTop - 1, the same row as in the source. With the
            ' numbers above, page 2 starts at 2 + 2 * 18 = 38.
            Dim ToRowIndex As Integer = FromTop - 1 + intPage * CopyRows

            '行数を増やす

            ToGcSpread1.RowCount = ToRowIndex + CopyRows

            ' The destination was just resized to end exactly after this page (38 + 18 = 56 rows
            ' in the example), which also drops any rows below it. The source is enlarged when
            ' needed so that the selection lies inside it.
            If FromGcSpread1.RowCount < FromRows Then
                FromGcSpread1.RowCount = FromRows
            End If
            ' The selection starts at zero-based column FromLeft - 1 and spans FromCols -
            ' (FromLeft - 1) columns. FromLeft 2 and FromCols 10 select zero-based columns 1 to 9,
            ' which are one-based columns 2 to 10.
            If FromGcSpread1.ColumnCount < FromCols Then
                FromGcSpread1.ColumnCount = FromCols
            End If


            ' ① コピー元を範囲選択する
            FromGcSpread1.Select(New CellRange(FromTop - 1, FromLeft - 1, CopyRows, FromCols - (FromLeft - 1)), SelectionType.[New])

            ' ② コピーする項目を決める
            FromGcSpread1.ClipboardCopyOptions = ClipboardCopyOptions.All
            '  ③ コピーする
            FromGcSpread1.EditCommands.Copy.Execute(FromGcSpread1)


            ToGcSpread1.RowCount = ToRowIndex + CopyRows

            ' ⑤ 貼り付け先を選択する
            ToGcSpread1.ActiveCellPosition = New CellPosition(ToRowIndex, FromLeft - 1)
            ' ⑥ 貼り付ける項目を決める
            ToGcSpread1.ClipboardPasteOptions = ClipboardPasteOptions.All
            ' ⑦ 貼り付ける
            ToGcSpread1.EditCommands.Paste.Execute(ToGcSpread1)
            ' The paste lands at the source's own column FromLeft - 1 on the destination row of
            ' this page, so the columns line up with the source.
            ToGcSpread1.CanCellOverflow = True

            '行をコピー
            For intRowIndex As Integer = 0 To CopyRows - 1
                ' Row heights follow page by page: destination row ToRowIndex + i takes the height
                ' of source row FromTop - 1 + i.
                ToGcSpread1.Rows(intRowIndex + ToRowIndex).Height = FromGcSpread1.Rows(FromTop - 1 + intRowIndex).Height
            Next

            ' The clipboard is cleared after the paste, so anything the user had copied before
            ' this call is gone as well.
            Clipboard.Clear()
            Return True
        Catch ex As Exception
            '例外メッセージ表示
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
End Class

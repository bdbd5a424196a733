' Marks tree nodes by depth and drives Excel through COM to lay out and merge print sheets. For
' the tree, the recursive walk calls the single-node method for every descendant, and each node's
' underline marker depends on its level and, for 内訳表 selections, on its 区分. For a template, the
' template overload turns the output range into rows, and the row overload pastes that block of
' whole rows down the sheet, ten times and then in ten-block units depending on the page count.
' Other helpers copy a sheet between workbooks, read the last print row, and convert column
' letters, numbers and cell addresses. Each method catches its own errors, writes them to
' myEventlog and myFilelog, and returns False, an empty string or -1.
Imports System.ComponentModel
Imports H2.Kihon.Models
Imports Microsoft.Office.Interop.Excel
Imports GrapeCity.Spreadsheet.Api

Imports FarPoint.Excel
Imports System.Runtime.InteropServices

Imports SkClasses.Common.SkStringMath.SkStringData
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic

Imports SkClasses.Common.SpreadJ.SkSpreadJ
Imports GrapeCity.Spreadsheet
Imports H2.Kihon

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged, IDisposable


#Region "Tree内容に応じた色付"
    ''' <summary>
    ''' treeの色付
    ''' </summary>
    ''' <param name="recTreeView_Model"></param>
    ''' <param name="lstU000_U040_Kijyun"></param>
    ''' <param name="strselectLevel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TreeViewItem_ItemColor_set(ByRef recTreeView_Model As TreeView_Model,
                                               ByVal lstU000_U040_Kijyun As List(Of H2Classes.Model.Row_U000_U040),
                                               ByVal strselectLevel As String) As Boolean
        Dim retBooL As Boolean

        Try
            ' ForeColor is cleared first, so a node that fails the checks below ends up with no
            ' marker. The list is indexed by the node's RecNo, so RecNo must be a valid position
            ' in lstU000_U040_Kijyun; otherwise the exception is logged and False is returned.
            recTreeView_Model.ForeColor = ""
            Dim strKbn = lstU000_U040_Kijyun(recTreeView_Model.RecNo).U040_A006_区分

            ' For a selection containing 内訳表, only rows whose 区分 is "A" go on to the level test.
            ' Any other row returns True with ForeColor left empty.
            If strselectLevel.Contains("内訳表") AndAlso "A" <> strKbn Then
                Return True
            End If
            ' Only the text before the first underscore is the level limit, so a selection of
            ' "3_x" keeps "3". A non-numeric prefix leaves the node unmarked.
            strselectLevel = Split(strselectLevel, "_")(0)

            If IsNumeric(strselectLevel) Then
                ' Nodes at or above the chosen depth are marked. With a limit of 2, levels 1 and 2
                ' get "Underline" and level 3 stays empty.
                If recTreeView_Model.Level <= CInt(strselectLevel) Then
                    recTreeView_Model.ForeColor = "Underline"
                End If
            End If
            retBooL = True
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            retBooL = False
        End Try
        Return retBooL
    End Function

    ''' <summary>
    ''' treeの色付
    ''' </summary>
    ''' <param name="recTreeView_Model"></param>
    ''' <param name="lstU000_U040_Kijyun"></param>
    ''' <param name="strselectLevel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TreeViewItem_ItemColor_sub(ByRef recTreeView_Model As TreeView_Model,
                                               ByVal lstU000_U040_Kijyun As List(Of H2Classes.Model.Row_U000_U040),
                                               ByVal strselectLevel As String) As Boolean
        Dim retBooL As Boolean

        Try
            Dim skstr As New SkClasses.Common.SkStringMath.SkStringData
            ' Walks the subtree depth first. The node passed in is not marked itself, only its
            ' descendants. A failure inside the called methods is logged there and the loop goes
            ' on. An out-of-range RecNo fails at the lookup here, which ends this level's loop.
            For Each nowU040 In recTreeView_Model.Children
                Dim strKbn = lstU000_U040_Kijyun(nowU040.RecNo).U040_A006_区分

                TreeViewItem_ItemColor_set(nowU040, lstU000_U040_Kijyun, strselectLevel)
                If nowU040.Children.Count > 0 Then TreeViewItem_ItemColor_sub(nowU040, lstU000_U040_Kijyun, strselectLevel)
            Next
            retBooL = True
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            retBooL = False
        End Try
        Return retBooL
    End Function

#Region "Excel関連"
    ''' <summary>
    ''' Excelセルのコピー
    ''' </summary>
    ''' <param name="wSheetExcel"></param>
    ''' <param name="recTemplateProperty"></param>
    ''' <param name="intPage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Public Overloads Function ExcelCellsCopy(ByVal wSheetExcel As Object,
                                             ByVal recTemplateProperty As TemplateProperty,
                                             ByRef intPage As Integer) As Boolean
        Dim intHaniColStart As Integer = 0
        Dim intHaniRowStart As Integer = 0

        Dim intHaniColEnd As Integer = 0
        Dim intHaniRowEnd As Integer = 0

        Dim intRowStart As Integer = 0
        Dim intRowCnt As Integer = 0

        ' The first range setting must hold a colon. When it splits into exactly two parts, such
        ' as "A5:H40", both corners are parsed, and only their rows are used further.
        Try
            'input only 1 area making.
            If Not recTemplateProperty.出力範囲1.Contains(":") Then
                System.Windows.MessageBox.Show("テンプレートの出力範囲の設定がなされていません")
                Return False
            ElseIf Split(recTemplateProperty.出力範囲1, ":").Count = 2 Then
                'only 1ZahyoMojiretu
                ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲1, ":")(0), intHaniColStart, intHaniRowStart)
                ' The Integer overload of ExcelColRowBunkatu is picked because the ByRef arguments
                ' are Integers. For "A5:H40" this gives rows 5 and 40 and an intRowCnt of 35.
                ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲1, ":")(1), intHaniColEnd, intHaniRowEnd)

                intRowStart = intHaniRowStart
                intRowCnt = intHaniRowEnd - intHaniRowStart
            ElseIf Split(recTemplateProperty.出力範囲2, ":").Count = 1 Then
                '1 ZahyoMojiretu
                ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2, ":")(0), intHaniColStart, intHaniRowStart)
                ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2, ":")(1), intHaniColEnd, intHaniRowEnd)

                intRowStart = intHaniRowStart
                intRowCnt = intHaniRowEnd - intHaniRowStart
            ElseIf Split(recTemplateProperty.出力範囲3, ":").Count = 1 Then
                ' The later branches look at 出力範囲2 and 出力範囲3. For the third range a message
                ' reports it as unsupported, and nothing is copied.
                System.Windows.MessageBox.Show("出力範囲３は、この機能は対応していません。")
                Return False
            Else
                System.Windows.MessageBox.Show("テンプレートの出力範囲の設定がなされていません")
                Return False
            End If

            intHaniRowStart = intRowStart
            ' intRowCnt is end minus start, so the end used here is the range's
            ' end. "A5:H40" gives rows 5 to 40.
            intHaniRowEnd = intRowStart + intRowCnt

            ' intPage is passed on by reference and decides, in the row overload, whether the
            ' larger second round of copies runs.
            ExcelCellsCopy(wSheetExcel, intHaniRowStart, intHaniRowEnd, intPage)

            Return True
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Excelセルのコピー
    ''' </summary>
    ''' <param name="wSheetExcel"></param>
    ''' <param name="intHaniRowStart"></param>
    ''' <param name="intHaniRowEnd"></param>
    ''' <param name="intPage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function ExcelCellsCopy(ByVal wSheetExcel As Object,
                                             ByVal intHaniRowStart As Integer, ByVal intHaniRowEnd As Integer,
                                             ByRef intPage As Integer) As Boolean
        Try

            Dim intRowStart As Integer = 0
            ' The block height counts both ends, so rows 5 to 40 give a height of 36.
            Dim intHaniRowMid = intHaniRowEnd - intHaniRowStart + 1
            'First 
            intRowStart = 0

            ' The incoming start row only feeds the height. The source rows are recomputed as 0 to
            ' height − 1, and the first paste row is the height itself.
            intHaniRowStart = intRowStart
            intHaniRowEnd = intRowStart + intHaniRowMid - 1
            'Second
            intRowStart = intHaniRowEnd + 1

            'next
            For ii = 0 To 9
                ' The same block is pasted ten times, one under another, so the sheet ends up with
                ' eleven stacked blocks counting the source. Any failed paste stops the method
                ' with False.
                If Not ExcelCellsCopy_Sub(wSheetExcel,
                                          intHaniRowStart,
                                          intHaniRowEnd,
                                          intRowStart) Then

                    Return False
                End If
                ' Each step moves the paste row on by the height. With a height
                ' of 35, the ten pastes land at rows 35, 70, 105, 140, 175 and so on.
                intRowStart = intRowStart + intHaniRowMid
            Next


            ' Below 9 pages the ten-block round is enough. A value of exactly 9 passes this check,
            ' but 9 \ 10 is 0, so the second loop runs no times.
            If intPage < 9 Then
                Return True
            End If

            ' The second round works in units of ten blocks. With a height of 35, intRowStart is
            ' 385 after the first loop, so the source becomes rows 385 to 734 and the first paste
            ' row is 735. With intPage 25, 25 \ 10 gives two pastes, at 735 and 1085.
            intHaniRowMid = intHaniRowMid * 10

            intHaniRowStart = intRowStart
            intHaniRowEnd = intRowStart + intHaniRowMid - 1
            'Second
            intRowStart = intHaniRowEnd + 1

            'next
            For ii = 1 To intPage \ 10
                If Not ExcelCellsCopy_Sub(wSheetExcel,
                                          intHaniRowStart,
                                          intHaniRowEnd,
                                          intRowStart) Then

                    Return False
                End If
                intRowStart = intRowStart + intHaniRowMid
            Next

            Return True
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Excelデータのコピー
    ''' </summary>
    ''' <param name="wSheetExcel"></param>
    ''' <param name="intHaniRowStart"></param>
    ''' <param name="intHaniRowEnd"></param>
    ''' <param name="intRowStart"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExcelCellsCopy_Sub(ByVal wSheetExcel As Object,
                                       ByVal intHaniRowStart As Integer, ByVal intHaniRowEnd As Integer,
                                       ByVal intRowStart As Integer) As Boolean

        Dim oRng As Object = Nothing
        Dim mld As New SkClasses.Common.Runtime.Mershal

        Try
            ' A row-only address such as "5:40" selects whole rows, so every column in that band
            ' goes to the clipboard through the application's Selection.
            oRng = wSheetExcel.Range(intHaniRowStart.ToString & ":" & intHaniRowEnd.ToString)
            oRng.[Select]()
            wSheetExcel.Application.Selection.Copy()
            ' The source range is released before oRng is reused for the target. Finally releases
            ' whatever oRng last held.
            mld.ReleaseComObject(oRng)

            ' The paste goes to the application's active sheet, at column A of the target row.
            ' wSheetExcel therefore needs to be the active sheet for Select to work and for the
            ' source and destination to be the same sheet.
            oRng = wSheetExcel.Range("A" & intRowStart.ToString)
            oRng.[Select]()
            wSheetExcel.Application.ActiveSheet.Paste()

            mld.ReleaseComObject(oRng)
            Return True
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        Finally
            mld.ReleaseComObject(oRng)
        End Try
    End Function


    ''' <summary>
    ''' 指定したエクセルファイルの指定シートを指定された既に存在するエクセルファイルに追記する
    ''' </summary>
    ''' <param name="strBaseFile"></param>
    ''' <param name="strBaseSheet"></param>
    ''' <param name="strFromFile"></param>
    ''' <param name="strFromSheet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExcelSheetMerge(ByVal strBaseFile As String, ByVal strBaseSheet As String,
                                    ByVal strFromFile As String, ByVal strFromSheet As String) As Boolean

        ' A separate Excel instance is created for each merge. Finally quits it on both success
        ' and failure, after releasing both workbooks.
        Dim objExcelApp As Object = New Microsoft.Office.Interop.Excel.Application() '新しいExcelアプリアインスタンス作成

        Dim oBaseWBook As Object = Nothing    '基となるExcel Workbook
        Dim oFromWBook As Object = Nothing   'コピー元となるExcel Workbook
        Dim mld As New SkClasses.Common.Runtime.Mershal

        Try
            ' Both files are checked before Excel opens anything. A missing file becomes an
            ' exception, which is logged and turns into a False result.
            If Not FileIO.FileSystem.FileExists(strBaseFile) Then
                Throw New Exception("ベースとなるエクセルファイルが存在しません⇒" & strBaseFile)
            End If

            If Not FileIO.FileSystem.FileExists(strFromFile) Then
                Throw New Exception("コピー元のエクセルファイルが存在しません⇒" & strFromFile)
            End If

            'Workbook を開く
            oBaseWBook = objExcelApp.Workbooks.Open(strBaseFile)
            oFromWBook = objExcelApp.Workbooks.Open(strFromFile)

            ' ExcelgetSheetIndex returns 0 for a name it cannot find, which is what these checks
            ' test. An empty base sheet name skips its check, and in the workbook overload it
            ' means append after the last sheet.
            If ExcelgetSheetIndex(strFromSheet, oFromWBook.Sheets) = 0 Then
                Throw New Exception("コピー元エクセルファイルで指定されたシートが存在しません⇒" & strFromSheet)
            End If
            If strBaseSheet <> "" Then
                If ExcelgetSheetIndex(strBaseSheet, oBaseWBook.Sheets) = 0 Then
                    Throw New Exception("ベースエクセルファイルで指定されたシートが存在しません⇒" & strBaseSheet)
                End If
            End If

            ' The workbook overload does the copy. The base workbook is saved only when that copy
            ' reports success.
            If Not ExcelSheetMerge(oBaseWBook, strBaseSheet, oFromWBook, strFromSheet) Then
                Throw New Exception("シートのコピーに失敗しました。" & strFromSheet & "⇒" & strBaseSheet)
            End If

            ' Alerts are switched off around save and close so Excel does not stop on a prompt.
            ' The source workbook is closed with no Save call.
            objExcelApp.DisplayAlerts = False
            oBaseWBook.Save()
            oBaseWBook.Close() 'デフォルトのブックを閉じる
            oFromWBook.Close() 'デフォルトのブックを閉じる
            objExcelApp.DisplayAlerts = True
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        Finally
            mld.ReleaseComObject(oBaseWBook)
            mld.ReleaseComObject(oFromWBook)
            objExcelApp.Quit() '解放
            mld.ReleaseComObject(objExcelApp)
        End Try
        ' Reached only when the Try finished without an exception, since the Catch returns False
        ' first.
        Return True
    End Function

    ''' <summary>
    ''' 印刷範囲の最終行取得
    ''' </summary>
    ''' <param name="FromSheet"></param>
    ''' <param name="intPageCyo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExcelSheetPageCyoSyutoku(ByVal FromSheet As Object, ByRef intPageCyo As Object) As Boolean
        Dim oPageSetup As Object
        Dim mld As New SkClasses.Common.Runtime.Mershal

        Try
            oPageSetup = FromSheet.PageSetup()

            ' PrintArea comes back as an absolute A1 address. When nothing is set there is no page
            ' range, and the method fails.
            If oPageSetup.PrintArea = Nothing Then
                Throw New Exception("ページ範囲が正しく設定されていません。")
            End If
            Dim strPagebunkatu As String = oPageSetup.PrintArea
            If Not strPagebunkatu.Contains(":") Then
                Throw New Exception("ページ範囲が正しく設定されていません。⇒" & strPagebunkatu)
            End If

            ' Take "$A$1:$H$40". The part after the colon is "$H$40", and Mid from position 2
            ' drops the leading $ to give "H$40". The text after the remaining $ then gives
            ' intPageCyo = 40, the last printed row.
            strPagebunkatu = Mid(Split(strPagebunkatu, ":")(1), 2)
            If Not strPagebunkatu.Contains("$") Then
                Throw New Exception("ページ範囲が正しく設定されていません。⇒" & strPagebunkatu)
            End If

            ' intPageCyo is a ByRef Object and receives an Integer. It is set just before True is
            ' returned, so a failed parse leaves it unchanged.
            intPageCyo = CInt(Split(strPagebunkatu, "$")(1))

            Return True
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        Finally
            mld.ReleaseComObject(oPageSetup)
        End Try
    End Function

    Public Function ExcelSheetMerge(ByVal oWBookBase As Object, ByVal strBaseSheet As String,
                               ByVal oWBookFrom As Object, ByVal strFromSheet As String) As Boolean

        Dim mld As New SkClasses.Common.Runtime.Mershal
        Dim objFromSheets As Object
        Dim objFromSheet As Microsoft.Office.Interop.Excel.Worksheet

        Dim objBaseSheets As Object
        Dim objBaseSheet As Microsoft.Office.Interop.Excel.Worksheet

        Try
            'コピー元のシートを取得
            If strBaseSheet <> "" Then
                objFromSheets = oWBookFrom.Sheets
                objFromSheet = objFromSheets(strFromSheet)
                objBaseSheets = oWBookBase.Sheets
                objBaseSheet = objBaseSheets(strBaseSheet)
                'シート名を指定してシートをコピー
                objFromSheet.Copy(After:=objBaseSheet)
            Else
                objFromSheets = oWBookFrom.Sheets
                objFromSheet = objFromSheets(strFromSheet)
                objBaseSheets = oWBookBase.Sheets
                'シートインデックスを指定してシートをコピー
                objBaseSheet = objBaseSheets(objBaseSheets.Count)
                objFromSheet.Copy(After:=objBaseSheet)

            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        Finally
            ' All four COM references are released whether the copy worked or not. The workbooks
            ' stay open for the caller to save and close.
            mld.ReleaseComObject(objFromSheet)
            mld.ReleaseComObject(objBaseSheet)
            mld.ReleaseComObject(objFromSheets)
            mld.ReleaseComObject(objBaseSheets)
        End Try

        Return True
    End Function
    ''' <summary>
    ''' シート番号取得
    ''' </summary>
    ''' <param name="sheetName"></param>
    ''' <param name="shs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ExcelgetSheetIndex(ByVal sheetName As String, ByVal shs As Object) As Integer
        Dim i As Integer = 0


        ' Returns the 1-based position, in the collection passed in, of the first sheet whose Name
        ' matches. 0 is kept free to mean not found, so callers test against 0.
        For Each sh In shs
            'シートの名称を比較する
            If sheetName = sh.Name Then
                'シート名が一致する場合はシートインデックスを返す
                Return i + 1
            End If
            i += 1
        Next

        'シート名が存在しない場合はゼロを返す
        Return 0
    End Function
    ''' <summary>
    ''' エクセルの列文字列から列番号に変換
    ''' </summary>
    ''' <param name="strColRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExcelColChrtoNo(ByVal strColRow As String) As Integer
        ' Only one or two letters are accepted, so columns beyond ZZ cannot be converted here.
        ' Other lengths show a message and return -1. The arithmetic works on character codes with
        ' "A" at 65, so uppercase is expected: "C" gives 3 and "AB" gives 1 × 26 + 2 = 28.
        If Len(strColRow) < 1 Or Len(strColRow) > 2 Then
            MsgBox("列文字列" & strColRow & "が正しくありませ。列文字を'A' 'AB'などで指定してください。")
            Return -1

        ElseIf Len(strColRow) = 1 Then
            '列文字列の比較
            Return (Asc(strColRow) - 64)
        ElseIf Len(strColRow) = 2 Then
            '2文字の場合
            Return (Asc(Mid(strColRow, 1, 1)) - 64) * 26 + (Asc(Mid(strColRow, 2, 1)) - 64)
        Else
            MsgBox("列番号が大きすぎて処理できません。")
            Return -1
        End If
    End Function

    ''' <summary>
    ''' 意列番号から列文字列に変換
    ''' </summary>
    ''' <param name="intCol"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExcelColNotoChr(ByVal intCol As Integer) As String

        Dim strColRow As String = ""
        Dim intTmp As Integer = 0

        Try
            intTmp = intCol
            If intCol > 456976 Then     '456976 = 26の4乗
                Throw New Exception("数値" & intTmp & "が大きすぎて対応できません")
            End If
            ' Both range checks throw into the Catch, so a bad number is logged and comes back as
            ' an empty string.
            If intCol < 1 Then
                Throw New Exception("列番号" & intCol & "が正しくありませ。列番号は1以上の正の整数です。")
            End If

            ' Each letter position uses a floored quotient. When that quotient is -1, the
            ' character code comes out as 64, which is "@", and the position is dropped. For 28,
            ' this top position gives -1 and is skipped. The next position gives Int(27 / 26 − 1)
            ' = 0, which is "A", and the last gives 27 Mod 26 + 65, which is "B", so the result is
            ' "AB".
            If Chr(Int((intCol - 1) / 26 ^ 3 - 1) Mod 26 + 1 + 64) <> "@" Then
                strColRow = strColRow + Chr(Int((intCol - 1) / 26 ^ 3 - 1) Mod 26 + 1 + 64)
            End If
            ' This letter exists only from 703 on, the first three-letter column. For 703 it gives
            ' "A", and the next two positions also give "A", so the result is "AAA".
            If intCol > 702 Then
                strColRow = strColRow + Chr(Int((intCol - 703) / 26 ^ 2) Mod 26 + 1 + 64)
            End If
            If Chr(Int((intCol - 1) / 26 - 1) Mod 26 + 1 + 64) <> "@" Then
                strColRow = strColRow + Chr(Int((intCol - 1) / 26 - 1) Mod 26 + 1 + 64)
            End If
            ' The last letter is (intCol − 1) Mod 26 mapped onto A to Z, so 26 gives "Z" and 27
            ' gives "A".
            strColRow = strColRow + Chr(Int(intCol / 1 - 1) Mod 26 + 1 + 64)
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

        Return strColRow
    End Function

    ''' <summary>
    ''' Excelの座標文字列を分解して列と行に返す
    ''' </summary>
    ''' <param name="strZahyoMojiretu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExcelColRowBunkatu(ByVal strZahyoMojiretu As String, ByRef strCol As String, ByRef strRow As String) As Boolean
        Dim strColOut As String = ""
        Dim strRowOut As String = ""

        ' Dollar signs of absolute addresses are removed first, so "$B$12" is read as "B12".
        strZahyoMojiretu = Replace(strZahyoMojiretu, "$", "")

        Try
            ' Letters go to the column part. The first character that sorts below "A", normally a
            ' digit, starts the row part, which takes the rest of the string. "B12" gives "B" and
            ' "12", and an address with no digits leaves the row empty.
            For ii = 1 To Len(strZahyoMojiretu)
                If Mid(strZahyoMojiretu, ii, 1) >= "A" Then
                    strColOut = strColOut & Mid(strZahyoMojiretu, ii, 1)
                Else
                    strRowOut = Mid(strZahyoMojiretu, ii)
                    Exit For
                End If
            Next

            strRow = strRowOut
            strCol = strColOut

            Return True
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>The number form: the column letters as a number (A = 1) and the row as a number ("B3" gives 2 and 3).</summary>
    Public Function ExcelColRowBunkatu(ByVal strZahyoMojiretu As String, ByRef intCol As Integer, ByRef intRow As Integer) As Boolean
        Dim strCol As String = "", strRow As String = ""
        ' The Boolean result is whatever the text split returned. The column letters are converted
        ' by SkExcel's ExcelColChrToNo, and Val turns the row text into a number, giving 0 for an
        ' empty row.
        ExcelColRowBunkatu = ExcelColRowBunkatu(strZahyoMojiretu, strCol, strRow)
        intCol = New SkClasses.Common.SkExcel().ExcelColChrToNo(strCol)
        intRow = Val(strRow)
    End Function

#End Region
#End Region

End Class

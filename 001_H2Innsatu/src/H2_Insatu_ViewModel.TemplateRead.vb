' Builds SpreadGrid columns and cells from type names, keeps a template property record in sync
' with a definition dictionary, bulk-replaces text in selected grid cells, and moves template
' workbooks between stored byte data, files on disk and the grid. Loading runs TemplateRead, then
' TemplateRead_fromField_toFile, which calls TemplateRead_fromObj_toFile, and then
' TemplateRead_Gcss. Saving runs the reverse path through TemplateSave_ExcelFile. The read and
' save paths must build the same file name from folder, pattern ID, template ID and a size digit.
' Most methods log exceptions to the event log and the file log and return False instead of
' rethrowing.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2.Innsatu.SampleData_Property
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports H2Classes.Model.Dao_SQLite
Imports System.IO
Imports System.IO.Compression

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged, IDisposable


#Region "ログ"
    ' イベントログ
    ' ファイルログ

#End Region

#Region "ビューモデル"

#End Region


#Region "グレープシティ　Spreadの処理"

    ''' <summary>
    ''' テンプレート帳票パターンから辞書への同期
    ''' </summary>
    ''' <param name="dic定義"></param>
    ''' <returns></returns>
Public Function set帳票パターン同期(ByRef dic定義 As Dictionary(Of String, Object), recTemplateProperty As TemplateProperty) As Boolean
    ' Syncs in both directions key by key: a key missing from dic定義 is filled from
    ' recTemplateProperty, and a key already present overwrites the record's property. Values
    ' already in the dictionary therefore win over the record.
    Try
        Dim sm As New SkClasses.Common.SkStringMath.SkStringMath

        Dim ds As New SkClasses.Common.SkStringMath.SkStringData

        Dim dic As New SkClasses.Common.Dictionary
        ' dic定義 is ByRef, so keys added through dic.ValueSet stay in the caller's dictionary after
        ' the call.
        If Not dic定義.ContainsKey("テンプレートID") Then
            dic.ValueSet(dic定義, "テンプレートID", recTemplateProperty.テンプレートID)
        Else
            recTemplateProperty.テンプレートID = dic定義("テンプレートID")
        End If
        If Not dic定義.ContainsKey("テンプレート名") Then
            dic.ValueSet(dic定義, "テンプレート名", recTemplateProperty.テンプレート名)
        Else
            recTemplateProperty.テンプレート名 = dic定義("テンプレート名")
        End If
        ' The dictionary key 分類1 pairs with the record property 管理区分; the two names differ, so a
        ' rename must change both sides.
        If Not dic定義.ContainsKey("分類1") Then
            dic.ValueSet(dic定義, "分類1", recTemplateProperty.管理区分)
        Else
            recTemplateProperty.管理区分 = dic定義("分類1")
        End If

        If Not dic定義.ContainsKey("帳票種類") Then
            dic.ValueSet(dic定義, "帳票種類", recTemplateProperty.帳票種類)
        Else
            recTemplateProperty.帳票種類 = dic定義("帳票種類")
        End If
        If Not dic定義.ContainsKey("対象表") Then
            dic.ValueSet(dic定義, "対象表", recTemplateProperty.対象表)
        Else
            recTemplateProperty.対象表 = dic定義("対象表")
        End If

        If Not dic定義.ContainsKey("出力") Then
            dic.ValueSet(dic定義, "出力", recTemplateProperty.出力)
        Else
            recTemplateProperty.出力 = dic定義("出力")
        End If
        If Not dic定義.ContainsKey("備考") Then
            dic.ValueSet(dic定義, "備考", recTemplateProperty.備考)
        Else
            recTemplateProperty.備考 = dic定義("備考")
        End If
        If Not dic定義.ContainsKey("社内備考") Then
            dic.ValueSet(dic定義, "社内備考", recTemplateProperty.社内備考)
        Else
            recTemplateProperty.社内備考 = dic定義("社内備考")
        End If
        If Not dic定義.ContainsKey("設定情報") Then
            dic.ValueSet(dic定義, "設定情報", recTemplateProperty.設定情報)
        Else
            recTemplateProperty.設定情報 = dic定義("設定情報")
        End If

        ' Only the branch where the dictionary already holds 定義情報 also fills the range and
        ' record-count properties below. When the key is missing, those properties keep their
        ' current values.
        If Not dic定義.ContainsKey("定義情報") Then
            dic.ValueSet(dic定義, "定義情報", recTemplateProperty.定義情報)
        Else
            recTemplateProperty.定義情報 = dic定義("定義情報")

            ' Each sub-value is pulled out of the 定義情報 text by ds.PrmGet under the given parameter
            ' name.
            recTemplateProperty.出力範囲1 = ds.PrmGet(dic定義("定義情報"), "出力範囲1")
            recTemplateProperty.出力範囲2 = ds.PrmGet(dic定義("定義情報"), "出力範囲2")
            recTemplateProperty.出力範囲3 = ds.PrmGet(dic定義("定義情報"), "出力範囲3")

            recTemplateProperty.Excel出力列 = ds.PrmGet(dic定義("定義情報"), "Excel出力列")

            recTemplateProperty.開始レコード1 = ds.PrmGet(dic定義("定義情報"), "開始レコード1")
            recTemplateProperty.終了レコード1 = ds.PrmGet(dic定義("定義情報"), "終了レコード1")
            recTemplateProperty.明細当行数1 = ds.PrmGet(dic定義("定義情報"), "明細当行数1")

            recTemplateProperty.開始レコード2 = ds.PrmGet(dic定義("定義情報"), "開始レコード2 ")
            recTemplateProperty.終了レコード2 = ds.PrmGet(dic定義("定義情報"), "終了レコード2 ")
            recTemplateProperty.明細当行数2 = ds.PrmGet(dic定義("定義情報"), "明細当行数2")

            recTemplateProperty.開始レコード3 = ds.PrmGet(dic定義("定義情報"), "開始レコード3 ")
            recTemplateProperty.終了レコード3 = ds.PrmGet(dic定義("定義情報"), "終了レコード3 ")
            recTemplateProperty.明細当行数3 = ds.PrmGet(dic定義("定義情報"), "明細当行数3")
        End If
        If Not dic定義.ContainsKey("経費明細情報") Then
            dic.ValueSet(dic定義, "経費明細情報", recTemplateProperty.経費明細情報)
        Else
            recTemplateProperty.経費明細情報 = dic定義("経費明細情報")
        End If

        Return True

    Catch ex As Exception
        ' If an assignment fails partway, the updates already made to the dictionary and record
        ' remain, and the method returns False.
        myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
        myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        Return False
    End Try

End Function

    ''' <summary>
    ''' Sets the column's name and header, and sets its width only when strWidth is numeric. It then
    ''' picks a cell type by a trimmed, case-insensitive match on strType, so " number " selects the
    ''' Number type.
    ''' </summary>
    Public Function gcss_TypeColumn(ByRef Column1 As Column, strName As String, strHeader As String, strType As String, strWidth As String, strList() As String) As Boolean
        Try
            Dim ds As New SkClasses.Common.SkStringMath.SkStringData

            Column1.Name = strName
            Column1.Header = strHeader
            If IsNumeric(strWidth) Then
                Column1.Width = CType(strWidth, Integer)
            End If

            Select Case Trim(LCase(strType))
                Case LCase("CheckBox")
                    Column1.CellType = New CheckBoxCellType() ' セル チェック ボックスとして扱う

                Case LCase("Number")
                    Dim numberCellType2 = New NumberCellType()
                    numberCellType2.SpinButtonVisibility = CellButtonVisibility.OnMouseOver
                    Column1.CellType = numberCellType2

                Case LCase("Numberカンマ無し")
                    Dim numberCellTypeNoComma = New NumberCellType()
                    numberCellTypeNoComma.SpinButtonVisibility = CellButtonVisibility.Never

                    ' This number type hides the spin button and limits the integer part to 9
                    ' digits.
                    numberCellTypeNoComma.FieldSet = New Editors.NumberFieldSet("#,,,-,")
                    numberCellTypeNoComma.FieldSet.IntegerPart.MaxDigits = 9

                    Column1.CellType = numberCellTypeNoComma
                Case LCase("Text")
                    Column1.CellType = New TextCellType()

                ' strList is used directly as the combo items, so the caller's array becomes the
                ' list's source.
                Case LCase("ComboBox")
                    Dim comboBoxCellType1 = New ComboBoxCellType()
                    comboBoxCellType1.ItemsSource = strList
                    Column1.CellType = comboBoxCellType1

                Case LCase("Date")
                    Dim dateTimeCellType2 = New DateTimeCellType()
                    dateTimeCellType2.FieldSet = New Editors.DateFieldSet("yyyy年MM月dd日")
                    dateTimeCellType2.DisplayFieldSet = New Editors.DateDisplayFieldSet("yyyy年MM月dd日")
                    dateTimeCellType2.WatermarkDisplayNull = "＜未入力＞"
                    dateTimeCellType2.WatermarkDisplayNullForeground = New SolidColorBrush(Colors.LightGray)
                    dateTimeCellType2.WatermarkDisplayEmptyEra = "{[yyyy年MM月dd日]}"
                    Column1.CellType = dateTimeCellType2

                Case LCase("Button")
                    Dim buttonCellType1 = New ButtonCellType()
                    buttonCellType1.Content = strHeader
                    Column1.CellType = buttonCellType1

                ' An unknown type name only shows a message and leaves the column's cell type
                ' unchanged. The method still returns True, so callers cannot tell this case from
                ' success.
                Case Else
                    MessageBox.Show(strName & "項目プロパティーCelltypeが不正です" & strType)
            End Select
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Parses a spec of the form name=value[:]type, with a third [:] part listing comma-separated
    ''' items for the combo types. There is no Try here, so a spec without "=" or "[:]" raises an
    ''' index exception to the caller.
    ''' </summary>
    Public Sub gcss_TypeCell(ByRef Cell1 As Cell, strMojiretu As String)
        Dim ds As New SkClasses.Common.SkStringMath.SkStringData

        ' Only the first two "=" segments are used. For "a=b=c[:]Text", strReal is "b", so the
        ' text after the second "=" is ignored.
        Dim strItemName As String = Split(strMojiretu, "=")(0)
        Dim strReal As String = Split(strMojiretu, "=")(1)


        Dim strValue As String = Split(strReal, "[:]")(0)
        Dim strType As String = Split(strReal, "[:]")(1)

        Cell1.Focusable = True

        Select Case Trim(LCase(strType))
            Case LCase("CheckBox")
                Cell1.CellType = New CheckBoxCellType() ' セル チェック ボックスとして扱う

                ' The value is kept only when it is a non-blank substring of "true false". "True"
                ' keeps its original casing, while "yes" or a blank becomes "true".
                If Not (LCase("true false").Contains(LCase(strValue))) Or Trim(strValue) = "" Then
                    Cell1.Value = "true"
                Else
                    Cell1.Value = strValue
                End If


            Case LCase("Number")
                Dim numberCellType2 = New NumberCellType()
                numberCellType2.SpinButtonVisibility = CellButtonVisibility.OnMouseOver
                Cell1.CellType = numberCellType2

                ' A non-numeric value becomes 0, and a message names the item and the rejected
                ' text.
                If Not IsNumeric(strValue) Then
                    Cell1.Value = 0
                    MessageBox.Show(strItemName & "項目プロパティー数値項目が不正です" & strValue)
                Else
                    Cell1.Value = strValue
                End If

            Case LCase("Text")
                Cell1.CellType = New TextCellType()
                Cell1.Value = strValue

            Case LCase("ComboBox")
                Dim comboBoxCellType1 = New ComboBoxCellType()
                ' The combo types need the third [:] part; if it is missing, indexing it throws.
                Dim strList As String = Split(strReal, "[:]")(2)
                comboBoxCellType1.ItemsSource = Split(strList, ",")
                Cell1.CellType = comboBoxCellType1
                Cell1.Value = strValue

            Case LCase("EditableCombobox")
                Dim comboBoxCellType1 = New ComboBoxCellType()
                Dim strList As String = Split(strReal, "[:]")(2)
                comboBoxCellType1.IsEditable = True
                comboBoxCellType1.ItemsSource = Split(strList, ",")

                Cell1.CellType = comboBoxCellType1
                Cell1.Value = strValue


            Case LCase("Date")

                Dim dateTimeCellType2 = New DateTimeCellType()
                dateTimeCellType2.FieldSet = New Editors.DateFieldSet("yyyy年MM月dd日")
                dateTimeCellType2.DisplayFieldSet = New Editors.DateDisplayFieldSet("yyyy年MM月dd日")
                dateTimeCellType2.WatermarkDisplayNull = "＜未入力＞"
                dateTimeCellType2.WatermarkDisplayNullForeground = New SolidColorBrush(Colors.LightGray)
                dateTimeCellType2.WatermarkDisplayEmptyEra = "{[yyyy年MM月dd日]}"

                Cell1.CellType = dateTimeCellType2
                Cell1.Value = strValue

            Case LCase("Button")
                Dim buttonCellType1 = New ButtonCellType()

                ' The button shows the item name as its caption, and the cell's value is left as
                ' it was.
                buttonCellType1.Content = strItemName

                Cell1.CellType = buttonCellType1


            ' Focusable has already been set to True, so even an unknown type leaves the cell
            ' focusable, with its type and value unchanged.
            Case Else
                MessageBox.Show(strItemName & "項目プロパティーCelltypeが不正です" & strType)

        End Select

    End Sub

#End Region


    ''' <summary>
    ''' Replaces strOrg with strDest in the selected cells, then passes each changed cell to
    ''' CodeUpdate so the change is confirmed as 手入力. It returns True in every path, including when
    ''' no range is selected and when the user answers No.
    ''' </summary>
    Public Function G2_SS_Chikan(lstTemplateProperty As List(Of TemplateProperty), ByRef gcSS As GcSpreadGrid, strOrg As String, strDest As String, ByRef lstU000_U040_Kijyun As List(Of Row_U000_U040), ByRef lstU000_U040_Taisyo As List(Of Row_U000_U040), ByRef lstZenhyoList As List(Of ZenhyoList), ByRef lstTreeView_Model As List(Of TreeView_Model), RibbonComboBox_TreeHeder_Text As String, ByRef TabControl1 As TabControl, dicL005 As Dictionary(Of Integer, String)) As Boolean
        If gcSS.SelectedRanges.Count = 0 Then
            MessageBox.Show("範囲が選択されていません")
            Return True

        ElseIf MessageBox.Show("選択範囲の一括置換を実行します。［" & strOrg & "]を[" & strDest & "]に置換", "一括置換の実行", MessageBoxButton.YesNo) = MessageBoxResult.No Then
            Return True

        Else

            Dim vmTukekae = New H2_Insatu_ViewModelCodeTukekae

            '一括置換指定がある設計書ID。
            Dim dicSekkeisyoID As New Dictionary(Of Integer, String)

            ' Cells are visited range by range, then column by column, with rows inside each
            ' column.
            For i As Integer = 0 To gcSS.SelectedRanges.Count - 1
                For j As Integer = 0 To gcSS.SelectedRanges(i).ColumnCount - 1
                    For k As Integer = 0 To gcSS.SelectedRanges(i).RowCount - 1
                        Dim rw As Integer = gcSS.SelectedRanges(i).Row + k
                        Dim cl As Integer = gcSS.SelectedRanges(i).Column + j
                        ' The first comma-separated part of the row's レコードID cell is taken as an
                        ' index into lstU000_U040_Kijyun. A non-integer value or an index out of
                        ' range throws, and nothing here catches it.
                        Dim index As Integer = CType(Split(gcSS(rw, "レコードID").Value, ",")(0), Integer)
                        Dim intSekkeisyoID As Integer = lstU000_U040_Kijyun(index).U000_L005_設計書階引用ID.Value
                        ' Only the first visited cell for each 設計書 ID is replaced and updated. For
                        ' example, if rows 3 and 4 share ID 7, row 4 is skipped even when it also
                        ' contains strOrg.
                        If Not dicSekkeisyoID.ContainsKey(intSekkeisyoID) Then
                            dicSekkeisyoID.Add(intSekkeisyoID, "")

                            ' Replace treats strOrg as literal text. A cell holding Nothing is
                            ' read as an empty string.
                            Dim str置換後 As String = Replace(gcSS(rw, cl).Value, strOrg, strDest)

                            '一番難しいところ：置換結果を戻す。（ここ以降呼出関数側。）
                            gcSS(rw, cl).Value = str置換後

                            ' 設計書の確定（Update）処理
                            CodeUpdate("手入力", gcSS, rw, str置換後, lstU000_U040_Kijyun, lstU000_U040_Taisyo, lstZenhyoList, lstTreeView_Model, RibbonComboBox_TreeHeder_Text, TabControl1, lstTemplateProperty, dicL005)

                        End If

                    Next
                Next
            Next


            Return True
        End If


    End Function

#Region "テンプレート　EXCEL　DABASE　READ"

    ''' <summary>
    ''' テンプレートパターンIDを指定してテンプレートも含めて帳票パターンをデータベースから読み込み
    ''' </summary>
    ''' <param name="FolderPath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
Public Function TemplateRead(ByRef GcSpread1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, strWorkExcelFolder As String, ByRef strExcelFilePath As String, strKanriubun As String, strPaternID As String, strTemplateID As String, strSize As String) As Boolean
    ' Runs two steps in order: write the template bytes to a file, then open that file in the
    ' grid.
    Try

        ' strExcelFilePath is ByRef and is set by this step. The next line depends on that value.
        If Not TemplateRead_fromField_toFile(strWorkExcelFolder, strExcelFilePath, strKanriubun, strPaternID, strTemplateID, strSize) Then Return False

        If Not TemplateRead_Gcss(GcSpread1, strExcelFilePath) Then Return False

        Return True

    Catch ex As Exception
        myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
        myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Return False
    End Try

End Function


''' <summary>
''' Reads the three size variants through _ViewModel_Innsatu1, picks one by strSize, writes it to
''' the work folder, and returns its path through strExcelFilePath.
''' </summary>
Public Function TemplateRead_fromField_toFile(strWorkExcelFolderPath As String, ByRef strExcelFilePath As String, strKanrikubun As String, strPaternID As String, strTemplateID As String, strSize As String) As Boolean
    Try

        Dim fsS As Object
        Dim fsM As Object
        Dim fsL As Object
        Dim fs As Object

        Dim dic定義 As New Dictionary(Of String, Object)

        ' dic定義 is filled by this call but is not used later in this method.
        If Not _ViewModel_Innsatu1.TemplateRead_fromField_toObj(strKanrikubun, strPaternID, strTemplateID, fsS, fsM, fsL, Nothing, dic定義) Then
            MessageBox.Show("テンプレートデータのフィールドからの読み込みに失敗しました")
            Return False
        End If

        Dim strSizeNo As String = ""
        ' Maps the size label to a digit that becomes part of the file name: 最小ページ is 0, ミドルページ is
        ' 1 and 最大ページ is 2. Any other label stops the method with a message and returns False.
        Select Case strSize
            Case "最小ページ"
                strSizeNo = "0"
                fs = fsS
            Case "ミドルページ"
                strSizeNo = "1"
                fs = fsM
            Case "最大ページ"
                strSizeNo = "2"
                fs = fsL
            Case Else
                MessageBox.Show("テンプレートのサイズ指定が正しくありません")
                Return False
        End Select

        If Not TemplateRead_fromObj_toFile(strSizeNo, strWorkExcelFolderPath, fs, strPaternID, strTemplateID) Then Return False

        ' This path must match the one built in TemplateRead_fromObj_toFile. For a folder W,
        ' pattern P1, template T1 and ミドルページ, both give W\P1_T11.xls.
        strExcelFilePath = strWorkExcelFolderPath & "\" & strPaternID & "_" & strTemplateID & strSizeNo & ".xls"

        Return True

    Catch ex As Exception
        myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
        myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        Return False
    End Try

End Function

''' <summary>
''' バイナリーオブジェクトをテンプレート用のエクセルファイルにWRITE
''' </summary>
''' <param name="FolderPath">エクセルパス</param>
''' <returns></returns>
''' <remarks></remarks>
Public Function TemplateRead_fromObj_toFile(strNo As String, strExcelFolderPath As String, ByRef bytfs As Byte(), strPaternID As String, strTemplateID As String) As Boolean
        Try
            ' The size digit is appended directly after the template ID, with no separator.
            Dim strFilePath As String = strExcelFolderPath & "\" & strPaternID & "_" & strTemplateID & strNo & ".xls"

            Dim fos As Stream = Nothing
            Dim bw As BinaryWriter = Nothing
            Try
                ' テンプレート用の既存のエクセルファイルがあった場合、上書きされる
                fos = File.Open(strFilePath, FileMode.Create, FileAccess.Write)
                ' FileMode.Create replaces any existing file with the same name, so the previous
                ' work copy is overwritten.
                bw = New BinaryWriter(fos)
                ' エクセルファイルにWRITE
                bw.Write(bytfs)
            Catch ex As Exception
                ' The inner handler logs and rethrows, and the outer handler logs again and
                ' returns False, so one write failure produces two log entries.
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Throw ex
            Finally
                ' Both the writer and the stream are closed in Finally, so the file handle is
                ' released even when the write fails.
                If bw IsNot Nothing Then
                    bw.Close()
                End If
                If fos IsNot Nothing Then
                    fos.Close()
                End If
            End Try

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

    End Function

    ''' <summary>
    ''' テンプレート用のエクセルファイルをシートにReaDする readした後Streamは閉じる
    ''' </summary>
    ''' <param name="FolderPath">エクセルパス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TemplateRead_Gcss(ByRef GcSpread1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, strExcelFullPathRead As String) As Boolean
        Try

            Dim intSheet01 As Integer = 0

            ' A missing file is turned into an exception so that it goes through the same logging
            ' and returns False. Only sheet index 0 is then opened into the grid.
            If Not FileIO.FileSystem.FileExists(strExcelFullPathRead) Then
                Throw New Exception("指定のファイルが存在しません。⇒" & strExcelFullPathRead)
            End If

            ' EXCELファイルをspread1にREAD
            GcSpread1.OpenExcel(strExcelFullPathRead, New ExcelOpenSettings With {.SheetIndex = intSheet01})

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

    End Function

#End Region

#Region "テンプレート　spread DABASE　WRITE"

    ''' <summary>
    ''' Grapeシティーのテンプレートをエクセルファイルに書き込み→保存
    ''' </summary>
    ''' <param name="FolderPath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
Public Function TemplateSave_ExcelFile(ByRef GcSpread1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, strExcelWorkPath As String, strKanrikubun As String, strPaternID As String, strTemplateID As String, strMode As String) As Boolean
    Try

        ' A mode outside the three labels leaves strSizeNo empty, so the file is saved as
        ' W\P1_T1.xls with no size digit.
        Dim strSizeNo As String = ""
        Dim strExcelFilePath_Save As String
        Select Case strMode
            Case "最小ページ"
                strSizeNo = "0"
            Case "ミドルページ"
                strSizeNo = "1"
            Case "最大ページ"
                strSizeNo = "2"
        End Select

        ' The name is built the same way as on the read path, so the save overwrites the work file
        ' that TemplateRead_fromObj_toFile wrote for the same size.
        strExcelFilePath_Save = strExcelWorkPath & "\" & strPaternID & "_" & strTemplateID & strSizeNo & ".xls"

        ' 拡張子によって異なるフォーマットで保存
        Dim saveSettings = New ExcelSaveSettings()
        ' The name built above ends in .xls, so the Xls format is the one chosen here.
        If strExcelFilePath_Save.Contains(".xlsx") Then
            ' Microsoft Office (.xlsx)
            saveSettings.FileFormat = ExcelFileFormat.Xlsx
        Else
            ' Microsoft Office (.xls)
            saveSettings.FileFormat = ExcelFileFormat.Xls
        End If

        ' The grid content is written to disk first, because the next call reads from the work
        ' folder.
        GcSpread1.SaveExcel(strExcelFilePath_Save, saveSettings)

        ' The result of TemplateSave_toField_FromFile is not checked, so this method returns True
        ' even if that step reports failure.
        TemplateSave_toField_FromFile(strExcelWorkPath, strKanrikubun, strPaternID, strTemplateID, Nothing)

        Return True

    Catch ex As Exception
        myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
        myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        Return False
    End Try

End Function


#End Region

End Class

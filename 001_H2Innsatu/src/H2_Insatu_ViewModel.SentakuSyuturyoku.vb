' Builds the column layout of a SpreadGrid from the properties declared on ZenhyoList, using
' reflection so that each property getter becomes one bound grid column. Per-property settings for
' width, cell type, header, focus and filtering are then applied by name, and an extra unbound
' multiline column named その他 is appended at the end. Setup runs only once per grid: a first column
' that already has a header makes the call return True without changing anything. Any exception is
' written to both the event log and the file log, and the call reports False.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports Microsoft.Win32
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses
Imports SkClasses.WPF
Imports SkClasses.Model

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' Returns True when the grid was configured or was already configured, and False when an
    ''' exception stopped the setup partway, in which case the grid may be left partly built.
    ''' </summary>
    Public Overloads Function SentakuSyuturyoku(ByRef GcSS_00 As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid, ByVal int_Global_Variable_Program_Mode As Integer) As Boolean
        Try
            ' A non-empty header on column 0 means an earlier call already built the columns, so
            ' the layout is not rebuilt and the current grid state is kept.
            If GcSS_00.Columns(0).Header <> "" Then
                SentakuSyuturyoku = True
                Exit Function
            End If
            ' DeclaredOnly limits the list to members declared on ZenhyoList itself, not inherited
            ' ones, and it includes static as well as instance members; the columns appear in
            ' whatever order reflection returns these members.
            Dim My_Member As System.Reflection.MemberInfo() = GetType(ZenhyoList).GetMembers(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.DeclaredOnly Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static)
            Dim i = 0
            ' The grid is cleared before columns are added, and AutoGenerateColumns is turned off
            ' so that only the columns built here exist.
            GcSS_00.Reset()
            GcSS_00.AutoGenerateColumns = False
            GcSS_00.CanUserDragFill = True
            GcSS_00.RowDragMode = DragMode.Both
            For Each m As System.Reflection.MemberInfo In My_Member
                ' Only property getters (names such as get_数量) produce columns; setters, fields
                ' and other methods are skipped, and i counts the columns created so far.
                If m.Name.Contains("get_") Then
                    ' The column count is raised by one before each column is configured, so that
                    ' Columns(i) exists when it is accessed.
                    GcSS_00.ColumnCount = i + 1
                    Dim t_BindingDataField As BindingDataField = New GrapeCity.Windows.SpreadGrid.BindingDataField '初めにDataField設定
                    Dim t_binding As System.Windows.Data.Binding = New System.Windows.Data.Binding
                    ' The binding path is the property name with the get_ prefix removed; for
                    ' example, get_数量 binds to 数量.
                    t_binding.Path = New PropertyPath(Replace(m.Name, "get_", ""))
                    ' Any property whose name contains 名称_規格 is bound OneWay, so edits in the grid
                    ' are not written back to it; every other column is bound TwoWay.
                    If (m.Name.Contains("名称_規格")) Then
                        t_binding.Mode = System.Windows.Data.BindingMode.OneWay
                    Else
                        t_binding.Mode = System.Windows.Data.BindingMode.TwoWay
                    End If
                    t_BindingDataField.Binding = t_binding
                    GcSS_00.Columns(i).DataField = t_BindingDataField
                    ' Name keeps the raw property name even when the Select below replaces the
                    ' Header with a display label, so code that looks columns up by Name still
                    ' uses the property name.
                    GcSS_00.Columns(i).Name = Replace(m.Name, "get_", "")
                    GcSS_00.Columns(i).Header = Replace(m.Name, "get_", "")
                    Dim col_CellType_G As GeneralCellType = New GrapeCity.Windows.SpreadGrid.GeneralCellType
                    Dim col_CellType_Image As ImageCellType = New GrapeCity.Windows.SpreadGrid.ImageCellType
                    ' These are the defaults for every property column: not focusable, light
                    ' yellow, no sorting and no filtering. The cases below override them per
                    ' property.
                    GcSS_00.Columns(i).Focusable = False
                    GcSS_00.Columns(i).Background = New SolidColorBrush(Colors.LightYellow)
                    GcSS_00.Columns(i).CanUserSort = False
                    GcSS_00.Columns(i).ShowSortIndicator = False
                    GcSS_00.Columns(i).CanUserAutoFit = True
                    GcSS_00.Columns(i).CanUserFilter = False
                    GcSS_00.Columns(i).CanUserResize = True
                    ' A width of 0 hides a column while its binding stays in place. For example,
                    ' 出力 becomes a visible 30-wide checkbox column that can take focus and be
                    ' filtered, whereas レコードID stays bound but hidden.
                    Select Case Replace(m.Name, "get_", "")
                        Case "出力"
                            GcSS_00.Columns(i).Width = 30
                            GcSS_00.Columns(i).CellType = New CheckBoxCellType
                            GcSS_00.Columns(i).Focusable = True
                            GcSS_00.Columns(i).CanUserFilter = True
                        Case "明細種別"
                            GcSS_00.Columns(i).Width = 60
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                            GcSS_00.Columns(i).Header = "種別"
                        Case "レベル"
                            GcSS_00.Columns(i).Width = 30
                            GcSS_00.Columns(i).CellType = New NumberCellType
                            GcSS_00.Columns(i).Focusable = False
                            GcSS_00.Columns(i).CanUserFilter = True
                            GcSS_00.Columns(i).Background = New SolidColorBrush(Colors.LightYellow)
                        Case "レコードID"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "行番号"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "階層順"
                            GcSS_00.Columns(i).Width = 40
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                            GcSS_00.Columns(i).ShowSortIndicator = True
                        Case "ページ番号"
                            GcSS_00.Columns(i).Width = 40
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                            GcSS_00.Columns(i).Header = "ページ指定"
                            GcSS_00.Columns(i).Focusable = True
                            GcSS_00.Columns(i).CanUserFilter = True
                            ' The page-number column gets a white background, which sets it apart
                            ' from the light yellow read-only columns because it is one of the
                            ' focusable ones.
                            GcSS_00.Columns(i).Background = New SolidColorBrush(Colors.White)
                        Case "累積ページ番号"
                            GcSS_00.Columns(i).Width = 40
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                            GcSS_00.Columns(i).Header = "ページ"
                        Case "表示ページ番号"               'この列は作業用
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "積算番号"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "歩掛年月"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType() With {.FormatString = "yyyy/MM/dd"}
                        Case "区分"
                            GcSS_00.Columns(i).Width = 40
                            ' 区分 values are shown as images through MyImageConverter. The filter
                            ' drop-down for this column uses MyConverter_KubunImage so that its
                            ' entries match the displayed images.
                            col_CellType_Image.Stretch = Stretch.None
                            col_CellType_Image.ImageConverter = New MyImageConverter
                            GcSS_00.Columns(i).CellType = col_CellType_Image
                            Dim FilterDropDownList_N As FilterDropDownList = New FilterDropDownList
                            FilterDropDownList_N.Converter = New MyConverter_KubunImage
                            GcSS_00.Columns(i).FilterDropDownList = FilterDropDownList_N
                            GcSS_00.Columns(i).CanUserFilter = True
                        Case "ユーザー"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "タイプ"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "コード"
                            GcSS_00.Columns(i).Width = 120
                            Dim col_CellType_T As TextCellType = New GrapeCity.Windows.SpreadGrid.TextCellType
                            ' Codes typed into this editable column are limited to 30 characters.
                            col_CellType_T.MaxLength = 30
                            GcSS_00.Columns(i).CellType = col_CellType_T
                            GcSS_00.Columns(i).Background = New SolidColorBrush(Colors.White)
                            GcSS_00.Columns(i).Focusable = True
                            GcSS_00.Columns(i).ShowSortIndicator = True
                        Case "付替コード"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "名称"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "規格"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "名称_規格"
                            GcSS_00.Columns(i).Width = 250
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "備考"             'この列は現場委員会以外ののための拡張仕様用
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "明細備考"
                            ' 明細備考 is shown under the header 摘要 as an editable multiline text
                            ' column.
                            Dim col_CellType_T As New TextCellType
                            col_CellType_T.Multiline = True
                            GcSS_00.Columns(i).Width = 100
                            GcSS_00.Columns(i).CellType = col_CellType_T
                            GcSS_00.Columns(i).Background = New SolidColorBrush(Colors.White)
                            GcSS_00.Columns(i).Focusable = True
                            GcSS_00.Columns(i).Header = "摘要"
                        Case "数量"
                            GcSS_00.Columns(i).Width = 70
                            ' The format adds thousands separators and keeps up to three decimals,
                            ' with a minus sign for negatives. For example, 1234.5 shows as
                            ' 1,234.5 and -0.1234 shows as -0.123.
                            GcSS_00.Columns(i).CellType = New GeneralCellType() With {.FormatString = "#,##0.###;-#,##0.###"}
                        Case "単位"
                            GcSS_00.Columns(i).Width = 40
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "単価"
                            GcSS_00.Columns(i).Width = 70
                            GcSS_00.Columns(i).CellType = New GeneralCellType() With {.FormatString = "#,##0.###;-#,##0.###"}
                        Case "金額"
                            GcSS_00.Columns(i).Width = 70
                            GcSS_00.Columns(i).CellType = New GeneralCellType() With {.FormatString = "#,##0.###;-#,##0.###"}
                        Case "カナ名"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "キーワード"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "更新日"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType() With {.FormatString = "yyyy/MM/dd"}
                        Case "コード_編集"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "名称編集"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "規格編集"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "数量編集"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        Case "単位編集"
                            GcSS_00.Columns(i).Width = 0
                            GcSS_00.Columns(i).CellType = New GeneralCellType
                        ' A property not listed above is hidden with width 0 and keeps the default
                        ' settings from before the Select.
                        Case Else
                            GcSS_00.Columns(i).Width = 0
                    End Select
                    ' i advances only for getters, so after the loop it equals the number of
                    ' property columns and is the index of the next free column.
                    i = i + 1
                End If
            Next


            ' The extra column at index i has no DataField, so its contents are not bound to any
            ' ZenhyoList property. It gets the same defaults as the property columns, plus a
            ' 300-wide multiline text cell.
            GcSS_00.ColumnCount = i + 1
            GcSS_00.Columns(i).Focusable = False
            GcSS_00.Columns(i).Background = New SolidColorBrush(Colors.LightYellow)
            GcSS_00.Columns(i).CanUserSort = False
            GcSS_00.Columns(i).ShowSortIndicator = False
            GcSS_00.Columns(i).CanUserAutoFit = True
            GcSS_00.Columns(i).CanUserFilter = False
            GcSS_00.Columns(i).CanUserResize = True
            GcSS_00.Columns(i).Width = 300
            Dim col_CellType_Sonota As New TextCellType
            col_CellType_Sonota.Multiline = True
            GcSS_00.Columns(i).CellType = col_CellType_Sonota
            GcSS_00.Columns(i).Name = "その他"
            GcSS_00.Columns(i).Header = "その他"

            ' In any mode other than 1, hidden (width 0) columns cannot be resized, which stops
            ' users from dragging them back into view. In mode 1 they stay resizable, and this
            ' loop reuses i as its index.
            If int_Global_Variable_Program_Mode <> 1 Then
                For i = 0 To GcSS_00.ColumnCount - 1
                    If GcSS_00.Columns(i).Width = 0 Then
                        GcSS_00.Columns(i).CanUserResize = False
                    End If
                Next
            End If
            ' The 40-unit default row height leaves room for several lines in the multiline 摘要 and
            ' その他 cells.
            GcSS_00.DefaultRowHeight = 40

            SentakuSyuturyoku = True
        Catch ex As Exception
            ' The exception message is logged as a warning with event id 1 to both logs. Columns
            ' built before the failure are not removed.
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            SentakuSyuturyoku = False
        End Try
    End Function
End Class

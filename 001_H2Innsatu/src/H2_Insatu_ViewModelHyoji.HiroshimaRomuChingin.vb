' Fills the Hiroshima-format preview sheets. It shows the other-cover user control, and it writes
' labour-survey rows and labour wage amounts into a GcSpreadGrid. The labour-survey method lays
' out numbered job rows from row 7 downward as "n)name" and turns some job names into display
' names. The two wage methods later read column 1 of those rows, strip the "n)" prefix and turn
' the display names back before looking up wages. Wages go into columns starting at
' _intCol労務入力開始列, two columns per company. Each method catches exceptions, logs them and returns
' False instead of throwing.
Option Explicit On

Imports System.ComponentModel
Imports System.Windows
Imports H2.Kihon.Core.Utility
Imports H2.Select.ViewModel
Imports H2.Select.ViewModel.H2_SelectViewModel
Imports H2Classes.Common
Imports H2Classes.Model
Imports H2Classes.ViewModel.H2_ViewModel
Imports H2Classes.ViewModel.H2_ViewModel.H2_画像表紙設定_ViewModel
Imports SkClasses.Common
Imports SkClasses.Common.Extensions
Imports SkClasses.Common.File
Imports SkClasses.Common.SceneInfo
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF
Imports SkClasses.WPF.Framework
Imports SkClasses.WPF.Messe
Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, INotifyPropertyChanged

#Region "Disp"

    ''' <summary>
    ''' 広島版　その他表紙プレビュー　その他表紙ユーザーコントロールを表示
    ''' </summary>
    Public Function Disp_Sonota_Hiroshima(strNo As String, recTemplateProperty As TemplateProperty,
                 dic設定値 As Dictionary(Of String, Object),
                 dic帳票 As Dictionary(Of String, Object),
                 dic定数 As Dictionary(Of String, Object),
                 ByRef dic基本項目 As Dictionary(Of String, String),
                 ByRef dic追加項目 As Dictionary(Of String, String),
                 strパターンID As String,
                 strTemplateID() As String,
                 strWorkExcelFileFullPath As String,
                 strTemplateExcelFileWorkPath As String,
                 ByRef gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
                 lstU000_U040_Kijyun As List(Of Row_U000_U040),
                 lstU000_U040_Taisyo As List(Of Row_U000_U040),
                 HyoshiMode As HyoshiMode,
                   ByRef H2_InsatuSttei_UC1 As H2.Innsatu.H2_InsatuSttei_UC) As Boolean

        Try

            ' The control is created only on the first call; later calls reuse the instance passed
            ' by reference, so the caller keeps it between previews.
            If H2_InsatuSttei_UC1 Is Nothing Then H2_InsatuSttei_UC1 = New H2_InsatuSttei_UC

            '帳票定義値をUserControlに引き渡す
            H2_InsatuSttei_UC1.GcSSImage_01 = gcss
            ' strNo is a 1-based number held as text: for strNo "2" the definition is taken from
            ' strTemplateID(1) under the pattern ID. A non-numeric strNo or a missing key throws
            ' and ends in the Catch, returning False.
            H2_InsatuSttei_UC1._dic帳票定義 = dic帳票.Item(strパターンID)(strTemplateID(CInt(strNo) - 1))
            H2_InsatuSttei_UC1._strWorkExcelFileFullPath = strWorkExcelFileFullPath
            H2_InsatuSttei_UC1._strTemplateExcelFileWorkPath = strTemplateExcelFileWorkPath
            H2_InsatuSttei_UC1._dic設定値 = dic設定値
            H2_InsatuSttei_UC1._dic定数 = dic定数
            H2_InsatuSttei_UC1._dic基本項目 = dic基本項目
            H2_InsatuSttei_UC1._dic追加項目 = dic追加項目
            H2_InsatuSttei_UC1._strPaternID = strパターンID
            H2_InsatuSttei_UC1._lstU000_U040_Kijyun = lstU000_U040_Kijyun
            H2_InsatuSttei_UC1._lstU000_U040_Taisyo = lstU000_U040_Taisyo

            H2_InsatuSttei_UC1._UCBackgroundColor = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.White)
            H2_InsatuSttei_UC1.Visibility = Visibility.Visible
            H2_InsatuSttei_UC1._ImageScrollBarVisible = False

            ' Kaishi is called only after every field above is assigned, so it runs with this
            ' call's definitions, paths and lists.
            H2_InsatuSttei_UC1.Kaishi("表紙形式")
            H2_InsatuSttei_UC1.Visibility = Visibility.Visible

            'Printの場合にはテンプレートへの出力を行う。
            If HyoshiMode = H2_Insatu_ViewModelHyoji.HyoshiMode.Print Then
                ' Only Print mode exports the settings to the template; other modes only display
                ' the cover.
                H2_InsatuSttei_UC1.TemplateExportSetting()
            End If

            ' The grid is read back after Kaishi and any export, so the caller's ByRef gcss refers
            ' to the grid the control holds now.
            gcss = H2_InsatuSttei_UC1.GcSSImage_01

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 内訳書　広島
    ''' </summary>
    Private Function Disp_Preview_Hiroshima_Initial労務賃金Set(GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, 広島内訳設計書Data As H2_HiroshimaUtiwake) As Boolean
        ' Returns False without touching the grid when no data is given.
        If 広島内訳設計書Data Is Nothing Then Return False
        Try
            '労務単価決定
            Dim d労務単価Min As Decimal
            Dim d労務単価Max As Decimal
            Dim str職種 As String

            ' Min goes into this column and Max into the next one.
            Dim 列set As Integer = _intCol労務入力開始列
            ' Row 7 is the first numbered job row written by Disp_Preview_Hiroshima_労務調書労務費Set.
            Dim rowS As Integer = 7
            Dim rowE As Integer = GcSp.RowCount - 1

            For row As Integer = rowS To rowE

                str職種 = GcSp.Cells(row, 1).Text
                If String.IsNullOrWhiteSpace(str職種) Then Continue For
                ' Drops the "n)" number prefix, so "3)交通誘導員A" becomes "交通誘導員A". With no ")"
                ' IndexOf gives -1 and the whole text is kept.
                str職種 = str職種.Substring(str職種.IndexOf(")") + 1)

                ' Turns the display names used in the sheet back into the key names of the wage
                ' dictionaries.
                Select Case str職種
                    Case "機械設備製作工標準賃金" : str職種 = "機械設備製作工"
                    Case "交通誘導員A" : str職種 = "交通誘導警備員A"
                    Case "交通誘導員B" : str職種 = "交通誘導警備員B"
                End Select

                ' A missing dictionary or a missing job counts as 0.
                If 広島内訳設計書Data.労務単価Min IsNot Nothing AndAlso 広島内訳設計書Data.労務単価Min.ContainsKey(str職種) Then
                    d労務単価Min = 広島内訳設計書Data.労務単価Min.Item(str職種)
                Else
                    d労務単価Min = 0
                End If
                If 広島内訳設計書Data.労務単価Max IsNot Nothing AndAlso 広島内訳設計書Data.労務単価Max.ContainsKey(str職種) Then
                    d労務単価Max = 広島内訳設計書Data.労務単価Max.Item(str職種)
                Else
                    d労務単価Max = 0
                End If
                ' When only one bound is known it is copied to the other: Min 0 and Max 15000
                ' gives 15000 in both columns. Both 0 stays 0.
                If d労務単価Min = 0 Then
                    If Not d労務単価Max = 0 Then
                        d労務単価Min = d労務単価Max
                    End If
                Else
                    If d労務単価Max = 0 Then
                        d労務単価Max = d労務単価Min
                    End If
                End If

                ' A zero is written as an empty cell rather than 0.
                If d労務単価Min = 0 Then
                    GcSp.Cells(row, 列set).Value = Nothing
                Else
                    GcSp.Cells(row, 列set).Value = d労務単価Min
                End If
                If d労務単価Max = 0 Then
                    GcSp.Cells(row, 列set + 1).Value = Nothing
                Else
                    GcSp.Cells(row, 列set + 1).Value = d労務単価Max
                End If

            Next '行

            Return True
        Catch ex As Exception
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 内訳書　広島（回帰処理で表示）
    ''' </summary>
    Public Function Disp_Preview_Hiroshima_労務賃金Set(GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, 広島内訳設計書Data As H2_HiroshimaUtiwake) As Boolean

        If 広島内訳設計書Data Is Nothing Then Return False

        ' Number of subcontractor companies shown. Together with the main company they give
        ' 下請負表示列数 + 1 companies of two columns each.
        Dim i下請負表示列数 As Integer = 広島内訳設計書Data.下請負表示列数
        If 広島内訳設計書Data.dic労務賃金 Is Nothing Then Return False
        ' Each value holds the per-column wages for one job as text joined by "[_列_]".
        Dim dic労務賃金 As Dictionary(Of String, Object) = 広島内訳設計書Data.dic労務賃金

        Try
            '労務単価決定
            Dim str単価() As String
            Dim d労務単価Min As String
            Dim str職種 As String

            Dim 列set As Integer

            Dim rowS As Integer = 7
            Dim rowE As Integer = GcSp.RowCount - 1

            For row As Integer = rowS To rowE

                str職種 = GcSp.Cells(row, 1).Text
                If String.IsNullOrWhiteSpace(str職種) Then Continue For
                str職種 = str職種.Substring(str職種.IndexOf(")") + 1)

                Select Case str職種
                    Case "機械設備製作工標準賃金" : str職種 = "機械設備製作工"
                    Case "交通誘導員A" : str職種 = "交通誘導警備員A"
                    Case "交通誘導員B" : str職種 = "交通誘導警備員B"
                End Select

                '労務賃金
                If dic労務賃金.ContainsKey(str職種) Then
                    d労務単価Min = CStr(dic労務賃金.Item(str職種))
                Else
                    ' A job with no saved wages is left unchanged unless AutoSet最低賃金 is on. In
                    ' that case a nonzero initial minimum wage goes into the first wage column
                    ' only.
                    d労務単価Min = ""
                    If 広島内訳設計書Data.AutoSet最低賃金 = False Then
                        Continue For
                    Else
                        Dim d最低賃金 As Decimal = 広島内訳設計書Data.GetInitial最低賃金(str職種)
                        If d最低賃金 = 0 Then
                            Continue For
                        Else
                            GcSp.Cells(row, _intCol労務入力開始列).Value = d最低賃金
                            Continue For
                        End If
                    End If
                End If

                ' Splits the saved text into one piece per column; "12000[_列_]13000" gives pieces
                ' for the first two columns.
                str単価 = Split(d労務単価Min, "[_列_]")
                列set = _intCol労務入力開始列
                ' Covers two columns per company: with 下請負表示列数 = 2 this is indexes 0 to 5. The
                ' loop stops early when the pieces run out, leaving later cells as they were.
                For i会社 As Integer = 0 To i下請負表示列数 * 2 + 1
                    Dim d労務単価 As Decimal
                    ' Fewer pieces than columns ends the row. Only a missing first column may fall
                    ' back to the initial minimum wage.
                    If str単価.Length < i会社 + 1 Then
                        If i会社 = 0 Then
                            If 広島内訳設計書Data.AutoSet最低賃金 = False Then
                                Exit For
                            Else
                                Dim d最低賃金 As Decimal = 広島内訳設計書Data.GetInitial最低賃金(str職種)
                                If d最低賃金 = 0 Then
                                    Exit For
                                Else
                                    GcSp.Cells(row, _intCol労務入力開始列).Value = d最低賃金
                                    Exit For
                                End If
                            End If
                        End If
                        Exit For
                    End If
                    ' An unparseable piece counts as 0. In the first column, AutoSet最低賃金
                    ' substitutes the initial minimum wage instead.
                    If str単価(i会社) Is Nothing OrElse Decimal.TryParse(str単価(i会社), d労務単価) = False Then
                        If i会社 = 0 Then
                            If 広島内訳設計書Data.AutoSet最低賃金 = False Then
                                d労務単価 = 0
                            Else
                                d労務単価 = 広島内訳設計書Data.GetInitial最低賃金(str職種)
                            End If
                        Else
                            d労務単価 = 0
                        End If
                    End If
                    ' Zero is shown as an empty cell.
                    If d労務単価 = 0 Then
                        GcSp.Cells(row, i会社 + 列set).Value = Nothing
                    Else
                        GcSp.Cells(row, i会社 + 列set).Value = d労務単価
                    End If
                Next '会社

            Next '行

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 内訳書　広島(現場調書・工種種目等,労務調書)
    ''' </summary>
    Public Function Disp_Preview_Hiroshima_労務調書労務費Set(GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, 広島内訳設計書Data As H2_HiroshimaUtiwake) As Boolean
        If 広島内訳設計書Data Is Nothing Then Return False

        ' These three sheet kinds are laid out by the _Fukuyama method, and its result is returned
        ' directly.
        Select Case 広島内訳設計書Data.帳票種類
            Case 広島県内訳書種類.現場調書_工種種目等_広島,
                 広島県内訳書種類.現場調書_工種種目等_尾道_福山,
                 広島県内訳書種類.労務調書_広島
                Return Disp_Preview_Hiroshima_労務調書労務費Set_Fukuyama(GcSp, 広島内訳設計書Data)
        End Select

        Dim str単価 As String
        Dim i下請負表示列数 As Integer = 広島内訳設計書Data.下請負表示列数
        Dim dic労務費会社名 As New Dictionary(Of Integer, Decimal)
        Dim str職種 As String = ""

        Try
            ' Company names go into row 4 above the first column of each company's pair, so j = 1
            ' lands at _intCol労務入力開始列 + 2. A missing or empty name leaves its cell unchanged.
            If 広島内訳設計書Data.dic会社情報 IsNot Nothing Then
                Dim dic会社名 As Dictionary(Of String, Object) = 広島内訳設計書Data.dic会社情報
                For j As Integer = 0 To i下請負表示列数
                    Dim strKey As String = "会社名_" & j.ToString
                    If dic会社名.ContainsKey(strKey) Then
                        str単価 = CStr(dic会社名.Item(strKey))
                    Else
                        str単価 = ""
                    End If
                    If str単価 = "" Then
                    Else
                        GcSp.Cells(4, _intCol労務入力開始列 + (j * 2)).Text = str単価
                    End If
                Next
            End If
            Dim dic会社情報 As New SkStringData

            '行カウント
            Dim intCount As Integer = 7

            '行カウント
            If GcSp.RowCount < 広島内訳設計書Data.T114労務費.Count + 6 + 1 Then
                ' Makes room for every record from row 7 on; for 40 records the grid gets at least
                ' 47 rows.
                GcSp.RowCount = 広島内訳設計書Data.T114労務費.Count + 6 + 1
            End If
            Dim strキー_集計区分 As String = ""

            For Each row As Row_T114 In 広島内訳設計書Data.T114労務費
                ' Records with 設計書No above 10000 are skipped and get no row.
                If row.L000_設計書No > 10000 Then Continue For
                ' From the second written row on, a change of user summary group inserts two empty
                ' numbered rows as a separator. A change from "規格:" to a blank group inserts none.
                If intCount - 6 > 1 Then
                    If strキー_集計区分 <> row.A020_ユーザー集計区分 Then
                        If strキー_集計区分 = "規格:" AndAlso String.IsNullOrWhiteSpace(row.A020_ユーザー集計区分) Then
                            '規格はノーカウント
                        Else
                            For waritsuke As Integer = 0 To 1
                                Disp_Preview_Hiroshima労務調書_SSRowSet(GcSp, intCount)
                                ' The number shown is intCount - 6, so row 7 shows "1)".
                                GcSp.Cells(intCount, 1).Value = CStr(intCount - 6) & ")"
                                intCount += 1
                            Next
                        End If
                    End If
                End If

                ' Rows past 50 get the row setup from Disp_Preview_Hiroshima労務調書_SSRowSet before
                ' being filled.
                If intCount > 50 Then
                    Disp_Preview_Hiroshima労務調書_SSRowSet(GcSp, intCount)
                End If

                strキー_集計区分 = row.A020_ユーザー集計区分
                ' The display name comes from the 職種表示 parameter read from M900_M_予備1. When it is
                ' empty, the record's A011_名称 is used.
                str職種 = dic会社情報.PrmGet(row.M900_M_予備1, "職種表示")
                If String.IsNullOrWhiteSpace(str職種) Then
                    ' Turns key names into the display names that the wage methods later turn
                    ' back.
                    Select Case row.A011_名称
                        Case "機械設備製作工"
                            str職種 = "機械設備製作工標準賃金"
                        Case "交通誘導警備員A"
                            str職種 = "交通誘導員A"
                        Case "交通誘導警備員B"
                            str職種 = "交通誘導員B"
                        Case Else
                            str職種 = row.A011_名称
                    End Select
                    GcSp.Cells(intCount, 1).Value = CStr(intCount - 6) & ")" & str職種
                Else
                    Select Case str職種
                        Case "機械設備製作工"
                            str職種 = "機械設備製作工標準賃金"
                        Case "交通誘導警備員A"
                            str職種 = "交通誘導員A"
                        Case "交通誘導警備員B"
                            str職種 = "交通誘導員B"
                    End Select
                    GcSp.Cells(intCount, 1).Value = CStr(intCount - 6) & ")" & str職種
                End If

                ' Column 2 takes the design unit price when it is above zero, otherwise the
                ' entered unit price if one exists. The grid is widened to 26 columns before
                ' writing.
                If 広島内訳設計書Data.設計単価 IsNot Nothing AndAlso 広島内訳設計書Data.設計単価.ContainsKey(row.A011_名称) AndAlso 広島内訳設計書Data.設計単価.Item(row.A011_名称) > 0 Then
                    If GcSp.ColumnCount < 26 Then GcSp.ColumnCount = 26
                    GcSp.Cells(intCount, 2).Value = 広島内訳設計書Data.設計単価.Item(row.A011_名称)
                ElseIf 広島内訳設計書Data.入力単価 IsNot Nothing AndAlso 広島内訳設計書Data.入力単価.ContainsKey(row.A011_名称) Then
                    If GcSp.ColumnCount < 26 Then GcSp.ColumnCount = 26
                    GcSp.Cells(intCount, 2).Value = 広島内訳設計書Data.入力単価.Item(row.A011_名称)
                End If

                ' Column 3 takes the minimum labour unit price looked up by the record's name.
                If 広島内訳設計書Data.労務単価Min IsNot Nothing AndAlso 広島内訳設計書Data.労務単価Min.ContainsKey(row.A011_名称) Then
                    If GcSp.ColumnCount < 26 Then GcSp.ColumnCount = 26
                    GcSp.Cells(intCount, 3).Value = 広島内訳設計書Data.労務単価Min.Item(row.A011_名称)
                End If

                intCount += 1
            Next

            ' Pads with empty numbered rows up to "54)". After 30 records with no separators,
            ' intCount is 37, so rows "31)" to "54)" are added.
            Do Until (intCount - 6) >= 55
                Disp_Preview_Hiroshima労務調書_SSRowSet(GcSp, intCount)
                GcSp.Cells(intCount, 1).Value = CStr(intCount - 6) & ")"
                intCount += 1
            Loop

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

        Return True

    End Function


#End Region

End Class

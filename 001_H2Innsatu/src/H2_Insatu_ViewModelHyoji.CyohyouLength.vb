' Measures how tall the parts of a print template are on a GcSpreadGrid and shows cover-style
' ("表紙形式") templates in a tab, handing back their grid. Cyohyou_PartLength adds up row heights for
' the header, one detail block and the footer, computes a page height, and saves all four as named
' values in the template's その他 string. Cyohyou_HyoLength and Cyohyou_KaipageHantei read those
' values back, so PartLength must run first on the same TemplateProperty. Disp_Hyoshi fills a
' settings user control from dictionaries and returns its Excel path and grid. Most methods catch
' exceptions, write a warning to the event log and file log, and return False.
Imports System.ComponentModel
Imports GrapeCity.Documents.Excel
Imports GrapeCity.Documents.Excel.Drawing
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Excel
Imports H2Classes.Model
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF
Imports System.IO.Compression
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports H2.Select
Imports SkClasses.Model.Row_M020_PC別ポート
Imports SkClasses.Model
Imports SkClasses.Model.Row_M300_職員
Imports Microsoft.Office.Interop
Imports SkClasses.Common.Class_function
Imports FarPoint.Excel

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable
    Implements INotifyPropertyChanged

#Region "印刷"

    ''' <summary>
    ''' 表紙行数の計算
    ''' </summary>
    ''' <param name="recTemplateProperty"></param>
    ''' <param name="lstTemplatekomokuProperty"></param>
    ''' <param name="gcss"></param>
    ''' <returns></returns>
    Public Function Cyohyou_PartLength(ByVal recTemplateProperty As TemplateProperty，
                                       ByVal lstTemplatekomokuProperty As List(Of TemplateKomokuProperty)，
                                       ByVal gcss As GcSpreadGrid) As Boolean
        ' Builds the heights from gcss.Rows(i).Height over three row ranges, which meet at the
        ' detail start row found in the 明細 items and the end row parsed from 出力範囲1. The method
        ' itself always returns True; it does not catch exceptions.
        Dim myVM As New H2_Insatu_ViewModel
        Dim ss As New SkStringData
        Dim c1intHeaderHeight, c2intHeaderHeight, c3intHeaderHeight As Integer
        c1intHeaderHeight = 0               'ヘダー高
        c2intHeaderHeight = 0               '明細行高
        c3intHeaderHeight = 0               'フッター高
        Dim c4intHeaderHeight, c5intHeaderHeight As Integer
        c4intHeaderHeight = 0               'ページ高（Total）
        c5intHeaderHeight = 0               'デフォルト行高
        Dim ヘダー行, フッター行, Start明細行, 終了行 As Integer
        ヘダー行 = 0
        フッター行 = 0
        Start明細行 = 0
        終了行 = 0
        Dim _Komokuproperty As New TemplateKomokuProperty
        ' The message only warns; execution goes on to split the range anyway.
        If recTemplateProperty.出力範囲1.Contains(":") = False Then
            MessageBox.Show("出力範囲の定義が正しくありません⇒" & recTemplateProperty.出力範囲1)
        End If
        ' Only the text after the colon, the end cell of the output range, is parsed, and 終了行 as
        ' filled here bounds the header and footer loops.
        myVM.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲1, ":")(1), フッター行, 終了行)
        ' Start明細行 starts equal to ヘダー行 (0), which marks it as not yet set, so the first 明細 item
        ' sets it and later ones can only lower it; e.g. 座標 "3:5,4:6" gives dd(0) "3:5" and a
        ' candidate row of 5.
        Start明細行 = ヘダー行
        For Each k As TemplateKomokuProperty In lstTemplatekomokuProperty
            If k.セクション = "明細" Then
                ' The last 明細 item in the list supplies 明細当行数, 開始 and 終了, whichever item gave the
                ' smallest start row.
                _Komokuproperty = k
                If k.座標.Contains(":") = True Then
                    Dim dd() As String = Split(k.座標, ",")
                    If Start明細行 = ヘダー行 OrElse Start明細行 > CDbl(Split(dd(0), ":")(1)) Then
                        Start明細行 = CInt(Split(dd(0), ":")(1))
                    End If
                End If
            End If
        Next

        'c1行数=
        For i As Integer = 終了行 To Start明細行 - 1 Step 1
            ' Header height covers rows from 終了行 up to the row before the detail start; when 終了行
            ' is not below Start明細行 the loop body never runs and the height stays 0.
            c1intHeaderHeight = c1intHeaderHeight + gcss.Rows(i).Height
        Next

        '明細1行
        For i As Integer = Start明細行 To Start明細行 + _Komokuproperty.明細当行数 - 1 Step 1
            ' One detail record spans 明細当行数 grid rows, so its height is the sum over that many
            ' rows from Start明細行.
            c2intHeaderHeight = c2intHeaderHeight + gcss.Rows(i).Height
        Next

        'フッター行
        For i As Integer = Start明細行 + _Komokuproperty.明細当行数 To 終了行 Step 1
            ' Footer rows run from just past the detail block through 終了行 inclusive.
            c3intHeaderHeight = c3intHeaderHeight + gcss.Rows(i).Height
        Next


        'ページ高さを計算
        c4intHeaderHeight = c1intHeaderHeight + (c2intHeaderHeight * (_Komokuproperty.終了 - _Komokuproperty.開始 + 1))
        ' The key names written here are the ones Cyohyou_HyoLength and Cyohyou_KaipageHantei read
        ' back.
        recTemplateProperty.その他 = ss.PrmSet(recTemplateProperty.その他, "ヘダー高", c1intHeaderHeight)
        recTemplateProperty.その他 = ss.PrmSet(recTemplateProperty.その他, "明細高", c2intHeaderHeight)
        recTemplateProperty.その他 = ss.PrmSet(recTemplateProperty.その他, "フッター高", c3intHeaderHeight)
        recTemplateProperty.その他 = ss.PrmSet(recTemplateProperty.その他, "ページ高", c4intHeaderHeight)

        Return True

    End Function

    ''' <summary>
    ''' Gcss表紙部の行数を返す
    ''' I/O：O
    ''' </summary>
    ''' <param name="recTemplateProperty"></param>
    ''' <param name="intGyosu"></param>
    ''' <param name="intHeight"></param>
    ''' <returns></returns>
    Public Function Cyohyou_HyoLength(ByVal recTemplateProperty As TemplateProperty，
                                      ByVal intGyosu As Integer，
                                      ByRef intHeight As Integer) As Boolean
        ' Reads the heights saved by Cyohyou_PartLength and returns header + detail × intGyosu +
        ' footer through intHeight; e.g. 40, 20 and 30 with 3 rows give 40 + 60 + 30 = 130.
        Try
            Dim ss As New SkStringData
            Dim c1intHeaderHeight, c2intHeaderHeight, c3intHeaderHeight As Integer
            c1intHeaderHeight = CInt(ss.PrmGet(recTemplateProperty.その他, "ヘダー高"))                'ヘダー高
            c2intHeaderHeight = CInt(ss.PrmGet(recTemplateProperty.その他, "明細高"))                '明細行高
            c3intHeaderHeight = CInt(ss.PrmGet(recTemplateProperty.その他, "フッター高"))             'フッター高
            intHeight = c1intHeaderHeight + c2intHeaderHeight * intGyosu + c3intHeaderHeight
            Return True
        Catch ex As Exception
            ' A missing or non-numeric stored value makes CInt throw, so the method logs it and
            ' returns False, leaving intHeight unchanged.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Compares the stored ページ高 with the row count and table length, and removes grid rows when the
    ''' table fits on the page.
    ''' </summary>
    Public Function Cyohyou_KaipageHantei(ByVal intHyoLength As Integer，
                                          ByVal intGyoSu As Integer，
                                          ByVal recTemplateProperty As TemplateProperty，
                                          ByRef gcSS As GcSpreadGrid，
                                          ByVal intTopGyosu As Integer，
                                          ByVal intPage As Integer) As Boolean
        Try
            Dim ss As New SkStringData
            '各種初期化
            Dim intGyou As Integer = 0      '行の値
            Dim intPage_Height As Integer = 0       '改ページ区切り高さ
            Dim intRemaining As Integer = 0         '残り高さ
            Dim strGrid_Value As String = ""        '各グリット値の指定
            Dim strGrid_NextValue As String = ""        '次のグリット値の指定
            Dim strXY As String = ""     '座標カラム（ストア用）
            Dim c4intHeaderHeight, c5intHeaderHeight As Integer
            c4intHeaderHeight = 0

            Dim A1intHeaderHeight, A2intHeaderHeight As Integer
            A1intHeaderHeight = 0       '現在営業所行
            A2intHeaderHeight = 0       '次の営業所行

            For ha As Integer = 0 To gcSS.RowCount - 1 Step 1
                If intGyou + intRemaining > intPage_Height Then
                    '改ページ区切りを超える場合
                    If strGrid_NextValue <> strGrid_Value Then
                        Dim cs As Integer = CInt(strXY)
                        For r As Integer = cs To ha Step 1
                        Next

                    End If
                End If

            Next
            ' intGyou is still 0 here, so the test is effectively ページ高 ≥ intHyoLength; when it
            ' holds, Rows.Remove(1, 3) removes three rows starting at index 1.
            If CDbl(ss.PrmGet(recTemplateProperty.その他, "ページ高")) >= intGyou + intHyoLength Then
                gcSS.Rows.Remove(1, 3)
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try


    End Function
#End Region

    ''' <summary>
    ''' strNo is a 1-based tab number used both to find the named controls "ScrollViewer_",
    ''' "TabItem_" and "GcSS_" plus strNo and to pick the template ID; results come back through
    ''' strExcelFilePath, intIdx and gcss.
    ''' </summary>
    Public Function Disp_Hyoshi(strNo As String，
                                ByRef TabControl1 As TabControl，
                                recTemplateProperty As TemplateProperty，
                                dic設定値 As Dictionary(Of String, Object)，
                                dic帳票 As Dictionary(Of String, Object)，
                                dic定数 As Dictionary(Of String, Object)，
                                ByRef dic基本項目 As Dictionary(Of String, String)，
                                ByRef dic追加項目 As Dictionary(Of String, String)，
                                strパターンID As String，
                                ByVal strTemplateID() As String,
                                ByVal strWorkExcelFileFullPath As String，
                                ByVal strTemplateExcelFileWorkPath As String，
                                ByRef strExcelFilePath As String，
                                ByRef intIdx As Integer，
                                ByRef gcss As GcSpreadGrid，
                                lstU000_U040_Kijyun As List(Of Row_U000_U040)，
                                lstU000_U040_Taisyo As List(Of Row_U000_U040)，
                                HyoshiMode As HyoshiMode,
                                ByRef Grid_ColumnDefinition_TabControl0_Collespand As Boolean,
                                ByRef Grid_ColumnDefinition_TabContorl0_Width As GridLength
                                ) As Boolean
        Try
            Dim c1_CtrlTemplateHyouhi As New H2_InsatuSttei_UC
            Dim scr1 As New ScrollViewer


            ' An existing H2_InsatuSttei_UC in the scroll viewer is reused; otherwise the new
            ' control is placed there. If a named element is not found, TryCast gives Nothing and
            ' the next member access throws, which the Catch turns into False.
            scr1 = TryCast(TabControl1.FindName("ScrollViewer_" & strNo), ScrollViewer)
            If scr1.Content IsNot Nothing Then
                c1_CtrlTemplateHyouhi = CType(scr1.Content, H2_InsatuSttei_UC)
            Else
                scr1.Content = c1_CtrlTemplateHyouhi
            End If


            TryCast(TabControl1.FindName("TabItem_" & strNo), TabItem).Visibility = System.Windows.Visibility.Visible

            scr1.Visibility = System.Windows.Visibility.Visible

            ' strNo is 1-based but strTemplateID is 0-based, so strNo "2" selects strTemplateID(1)
            ' under the given pattern ID.
            c1_CtrlTemplateHyouhi._dic帳票定義 = dic帳票(strパターンID)(strTemplateID(CInt(strNo) - 1))
            c1_CtrlTemplateHyouhi._strWorkExcelFileFullPath = strWorkExcelFileFullPath

            c1_CtrlTemplateHyouhi._strTemplateExcelFileWorkPath = strTemplateExcelFileWorkPath


            c1_CtrlTemplateHyouhi._dic設定値 = dic設定値
            c1_CtrlTemplateHyouhi._dic定数 = dic定数
            c1_CtrlTemplateHyouhi._dic基本項目 = dic基本項目
            c1_CtrlTemplateHyouhi._dic追加項目 = dic追加項目


            c1_CtrlTemplateHyouhi._strPaternID = strパターンID
            c1_CtrlTemplateHyouhi._lstU000_U040_Kijyun = lstU000_U040_Kijyun
            c1_CtrlTemplateHyouhi._lstU000_U040_Taisyo = lstU000_U040_Taisyo
            c1_CtrlTemplateHyouhi._UCBackgroundColor = New SolidColorBrush(Colors.White)

            c1_CtrlTemplateHyouhi.Visibility = System.Windows.Visibility.Visible

            c1_CtrlTemplateHyouhi._ImageScrollBarVisible = False
            ' The tab's own grid is hidden so only the user control shows the cover layout.
            TryCast(TabControl1.FindName("GcSS_" & strNo), GcSpreadGrid).Visibility = Visibility.Collapsed

            ' Kaishi runs before _strExcelFilePath is read, so the returned path reflects this
            ' run.
            c1_CtrlTemplateHyouhi.Kaishi("表紙形式")
            c1_CtrlTemplateHyouhi.Visibility = System.Windows.Visibility.Visible
            strExcelFilePath = c1_CtrlTemplateHyouhi._strExcelFilePath
            CType(TabControl1.FindName("TabItem_" & strNo), TabItem).Header = recTemplateProperty.テンプレート名
            ' SelectedIndex is set straight from strNo, so tab "2" selects index 2.
            TabControl1.SelectedIndex = CInt(strNo)
            intIdx = TabControl1.SelectedIndex

            ' Only Print mode runs the export settings; Preview just displays.
            If HyoshiMode = H2_Insatu_ViewModelHyoji.HyoshiMode.Print Then
                c1_CtrlTemplateHyouhi.TemplateExportSetting()
            End If
            ' The grid reference is taken before the control is disposed, and the scroll viewer
            ' still holds the control as its content.
            gcss = c1_CtrlTemplateHyouhi.GcSSImage_01

            c1_CtrlTemplateHyouhi.Dispose()
            c1_CtrlTemplateHyouhi = Nothing
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Walks the hierarchy depth-first from str親レコードID and copies every matching descendant into
    ''' dicKaiso_W; the child's Decimal key, as text, becomes the parent ID for the next level.
    ''' </summary>
    Private Function 合算合計列積上(ByVal strLevel_0 As String, ByVal intWork As Integer, ByVal str親レコードID As String, ByVal dicKaiso As Dictionary(Of Decimal, String), ByRef dicKaiso_W As Dictionary(Of Decimal, String)) As Boolean
        Try
            Dim ss As New SkStringData
            For Each ki As KeyValuePair(Of Decimal, String) In dicKaiso
                ' A record matches only when its 設計番号 equals intWork, its 明細種別 is "経費積上", its
                ' parent is the current record, and its depth is at most strLevel_0.
                If ss.PrmGet(ki.Value, "設計番号") = intWork.ToString AndAlso ss.PrmGet(ki.Value, "明細種別") = "経費積上" AndAlso str親レコードID = ss.PrmGet(ki.Value, "親レコードID") AndAlso CInt(ss.PrmGet(ki.Value, "階層の深さ").Trim) <= CInt(strLevel_0) Then
                    ' 一時treeに入る
                    dicKaiso_W.Add(ki.Key, ki.Value)
                    Dim strレコードID As String = ki.Key.ToString()
                    ' The result of the recursive call is discarded, so a failure deep in the tree
                    ' does not stop sibling records from being collected.
                    Call 合算合計列積上(strLevel_0, intWork, strレコードID, dicKaiso, dicKaiso_W)
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

#Region "IDisposable Support"

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only sets the flag; calling it again leaves disposedValue True.
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        ' Finalization is suppressed once Dispose(True) has run.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
''' <summary>
''' Disp_Hyoshi checks only for Print; any other value, Preview included, skips the export settings.
''' </summary>
Public Enum HyoshiMode
    Preview = 4
    Print = 2
End Enum


End Class

''' <summary>
''' Handler signature for progress updates carrying a percentage and a text.
''' </summary>
Public Delegate Sub ProgressBaer_changedEventHandler(valuePercent As Integer, ValueText As String)
''' <summary>
''' As a Structure it is a value type, so assigning or passing it copies all five properties.
''' </summary>
Public Structure PDFMeisaiInfo
    ''' <summary>
    ''' マートPDFID
    ''' </summary>
    Public Property PDFID As String
    ''' <summary>
    ''' 明細行数-Gcss上の行数
    ''' </summary>
    Public Property Meisai行数 As Integer
    ''' <summary>
    ''' Excelシート番号（0ベース）
    ''' </summary>
    Public Property sheetNo As Integer

    ''' <summary>
    ''' SpeadのTableID
    ''' </summary>
    ''' <returns></returns>
    Public Property TableID As Integer
    ''' <summary>
    ''' 明細ID（Table内の）
    ''' </summary>
    ''' <returns></returns>
    Public Property MeisaiID As Integer
End Structure

' Supports the print-settings screen: it copies Excel page setup between sheets, applies a zoom
' slider to the spread grids and settings controls on the tabs, loads design or work data for one
' key, and copies user-entered items into the item dictionaries. Tab content is found through
' FindName with a fixed prefix plus the index string that StrSuti builds from a position. Each
' method catches its own exceptions, writes the message to both the event log and the file log,
' and returns False.
Imports System.ComponentModel
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports System.Windows.Controls
Imports H2Classes.Model
Imports GrapeCity.Windows.SpreadGrid.ClipBoard
Imports SkClasses.Common.SkStringMath
Imports GrapeCity.Windows.SpreadGrid.Designer
Imports SkClasses.WPF.Gakusyu
Imports H2Classes.ViewModel
Imports SkClasses.WPF.SkGCSpreadWPF
Imports SkGcSpread_Addin
Imports SkClasses.WPF
Imports System.Windows.Documents
Imports System.Windows.Controls.Primitives
Imports H2Classes.Model.DataSet_H_Public
Imports SkClasses.Common
Imports SkClasses.WPF.SkComboBox
Imports System.Drawing.Printing
Imports GrapeCity.Windows.SpreadGrid.Printing
Imports SkClasses.WPF.Validation
Imports H2Classes.Win.SKPDFViewer

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' Copies the listed PageSetup properties from FromSheet to ToSheet through late binding, after
    ''' first calling ExcelSheetPageCyoSyutoku on the source with an offset of 0. It returns True
    ''' only when every assignment succeeds.
    ''' </summary>
    Public Function ExcelCopyPageSetup(ByRef FromSheet As Object, ByRef ToSheet As Object) As Boolean
        Dim objExcel, objExcel_PageSetup As Object
        Dim csMarshal As New SkClasses.Common.Runtime.Mershal
        Try
            Dim ipOffset As Integer = 0

            ExcelSheetPageCyoSyutoku(FromSheet, ipOffset)

            objExcel_PageSetup = ToSheet.PageSetup
            objExcel = FromSheet.PageSetup

            ' The assignments run in order, so if one throws, the rest are skipped and ToSheet
            ' keeps a mix of old and copied settings while the function returns False.
            With objExcel_PageSetup
                .PrintTitleRows = objExcel.PrintTitleRows
                .PrintTitleColumns = objExcel.PrintTitleColumns
                .PrintArea = objExcel.PrintArea
                .LeftMargin = objExcel.LeftMargin
                .RightMargin = objExcel.RightMargin
                .TopMargin = objExcel.TopMargin
                .BottomMargin = objExcel.BottomMargin
                .HeaderMargin = objExcel.HeaderMargin
                .FooterMargin = objExcel.FooterMargin
                .PrintHeadings = objExcel.PrintHeadings
                .PrintGridlines = objExcel.PrintGridlines
                .PrintNotes = objExcel.PrintNotes
                .PrintQuality = objExcel.PrintQuality
                .CenterHorizontally = objExcel.CenterHorizontally
                .CenterVertically = objExcel.CenterVertically
                .Orientation = objExcel.Orientation
                .Draft = objExcel.Draft
                .PaperSize = objExcel.PaperSize
                .FirstPageNumber = objExcel.FirstPageNumber
                .Order = objExcel.Order
                .BlackAndWhite = objExcel.BlackAndWhite
                .Zoom = objExcel.Zoom
                .FitToPagesWide = objExcel.FitToPagesWide
                .FitToPagesTall = objExcel.FitToPagesTall
                .PrintErrors = objExcel.PrintErrors
            End With

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        Finally
            ' Runs on success and failure alike, releasing both PageSetup COM references taken
            ' above.
            csMarshal.ReleaseComObject(objExcel_PageSetup)
            csMarshal.ReleaseComObject(objExcel)
            objExcel_PageSetup = Nothing
            objExcel = Nothing
            csMarshal = Nothing

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Resizes the grids through GcSSHeight first, then passes the slider value to the settings
    ''' control inside each tab whose template has 帳票種類 0. Loop position ii is 1-based, so template
    ''' ii sits at list index ii - 1.
    ''' </summary>
    Public Function ScaleSliderChanged(ByRef TabControl1 As TabControl, ScaleSlider As Slider, lstTemplateProperty As List(Of TemplateProperty)) As Boolean
        Try
            GcSSHeight(TabControl1, ScaleSlider)
            Try
                Dim csStrConv As New SkClasses.Common.SkStringMath.SkStringMath
                For ii As Integer = 1 To lstTemplateProperty.Count
                    Dim dpPanel As New DockPanel
                    Dim strIndex As String = csStrConv.StrSuti("D2", ii)
                    TabControl1.FindName("DockPanel_" & strIndex)

                    If lstTemplateProperty(ii - 1).帳票種類 = 0 Then
                        Dim dpscrollviewer As New ScrollViewer
                        Dim dpsupport As New H2_InsatuSttei_UC

                        dpscrollviewer = TryCast(TabControl1.FindName("ScrollViewer_" & strIndex), ScrollViewer)
                        If dpscrollviewer.Content IsNot Nothing Then
                            dpsupport = dpscrollviewer.Content

                            ' Hands the current slider value to the settings control shown in this
                            ' tab's ScrollViewer.
                            dpsupport.InsatuSettei_ScaleChange(ScaleSlider.Value)
                            dpsupport.Dispose()

                        End If
                    End If
                Next

            Catch ex As Exception
                MessageBox.Show("H2_InsatuSttei_UC1のキャストに失敗しました")
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            End Try


            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Always tries ten positions, whatever the template count. gc is Nothing when no grid named
    ''' GcS_ plus the index exists, and SSHeight receives it as it is.
    ''' </summary>
    Public Sub GcSSHeight(ByRef TabControl1 As TabControl, ScaleSlider As Slider)

        If TabControl1 Is Nothing Then
            Exit Sub
        End If

        Dim csStrConv As New SkClasses.Common.SkStringMath.SkStringMath

        For ii As Integer = 1 To 10


            Dim strIndex As String = csStrConv.StrSuti("D2", ii)

            Dim gc As GrapeCity.Windows.SpreadGrid.GcSpreadGrid = TabControl1.FindName("GcS_" & strIndex)

            SSHeight(gc, TabControl1, ScaleSlider)
        Next

    End Sub

    ''' <summary>
    ''' Fills one data set for key L000: T tables of dsSekkeisyo when the flag is True, otherwise U
    ''' tables of dsSagyo. Tables 030 and 031 are always filled, 000 is added when strMode contains
    ''' 印刷, and 040 is added when it contains 印刷 but not 起動. For example, "印刷" fills 030, 031, 000
    ''' and 040, "印刷起動" fills 030, 031 and 000, and "" fills only 030 and 031.
    ''' </summary>
    Public Function Read_Sekeisyo(strMode As String, ByRef L000 As Integer, DataManager_Sekkeisyo1 As DataManager_Sekkeisyo, DataManager_Sagyo1 As DataManager_Sagyo, bln_Global_Variable_Sekkeisyo_Data As Boolean, ByRef dsSekkeisyo As DataSet_Sekkeisyo, ByRef dsSagyo As DataSet_Sagyo) As Boolean
        Try
            If bln_Global_Variable_Sekkeisyo_Data = True Then
                DataManager_Sekkeisyo1.T030_FillBy_L000(dsSekkeisyo, L000)
                DataManager_Sekkeisyo1.T031_FillBy_L000(dsSekkeisyo, L000)

                If strMode.Contains("印刷") Then
                    DataManager_Sekkeisyo1.T000_FillBy_L000(dsSekkeisyo, L000)
                    If strMode.Contains("起動") = False Then
                        DataManager_Sekkeisyo1.T040_FillBy_L000(dsSekkeisyo, L000)
                    End If
                End If
            Else
                DataManager_Sagyo1.U030_FillBy_L000(dsSagyo, L000)
                DataManager_Sagyo1.U031_FillBy_L000(dsSagyo, L000)
                If strMode.Contains("印刷") Then
                    DataManager_Sagyo1.U000_FillBy_L000(dsSagyo, L000)
                    If strMode.Contains("起動") = False Then
                        ' Only this fill's result is checked, and its failure only shows a
                        ' message, so the function still returns True.
                        If DataManager_Sagyo1.U040_FillBy_L000(dsSagyo, L000) = False Then
                            MessageBox.Show("U040_FillBy_L00 fillに失敗")
                        End If
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Takes the tab index from the part of TabItem1.Name after the first underscore. For a kind-0
    ''' template, it reads 任意登録項目 from that tab's settings control and writes each entry's 項目値 into
    ''' the matching keys of dic基本項目 and dic追加項目. A Nothing tab or a name without an underscore
    ''' returns True with nothing changed.
    ''' </summary>
    Public Function Hyoshi_Update(ByRef dic設定値 As Dictionary(Of String, Object), ByRef dic基本項目 As Dictionary(Of String, String), ByRef dic追加項目 As Dictionary(Of String, String), TabControl1 As TabControl, TabItem1 As TabItem, lstTemplateProperty As List(Of TemplateProperty)) As Boolean
        Try
            If TabItem1 Is Nothing Then
                Return True
            End If


            Dim csStrConv As New SkClasses.Common.SkStringMath.SkStringMath
            If Split(TabItem1.Name, "_").Count > 1 Then
                ' For a tab named "Tab_3", position 3 gives lstTemplateProperty(2) and the viewer
                ' name ScrollViewer_ plus the index string for 3. A non-numeric suffix makes CInt
                ' throw, so the function returns False.
                Dim strIndex As String = csStrConv.StrSuti("D2", CInt(Split(TabItem1.Name, "_")(1)))


                If lstTemplateProperty(CInt(Split(TabItem1.Name, "_")(1)) - 1).帳票種類 = 0 Then

                    Dim 設定情報 As String = lstTemplateProperty(CInt(Split(TabItem1.Name, "_")(1)) - 1).設定情報

                    Dim dpscrollviewer As New ScrollViewer

                    Dim dpsupport As New H2_InsatuSttei_UC
                    dpscrollviewer = TryCast(TabControl1.FindName("ScrollViewer_" & strIndex), ScrollViewer)
                    If dpscrollviewer.Content IsNot Nothing Then
                        dpsupport = dpscrollviewer.Content
                    Else
                        ' Exit Function without Return yields the default False, so an empty
                        ' viewer counts as a failure.
                        Exit Function
                    End If

                    ' Called before _dic設定値 is read, so whatever it commits is included in the
                    ' value copied below.
                    dpsupport.Image01_CommitEditing()
                    If dpsupport._dic設定値.ContainsKey("任意登録項目") = False Then
                        MessageBox.Show("_dic設定値に「任意登録項目」の登録がありません")
                    Else
                        Dim str任意登録項目 As String = dpsupport._dic設定値("任意登録項目")

                        ' The indexer adds the key when it is absent and overwrites it otherwise.
                        dic設定値("任意登録項目") = str任意登録項目


                        ' A new entry starts only where [改行] is directly followed by フィールド名, while
                        ' other [改行] stay inside an entry. For example,
                        ' "フィールド名=A[改行]項目値=1[改行]フィールド名=B" becomes "フィールド名=A[改行]項目値=1" and
                        ' "フィールド名=B".
                        Dim strArr As String() = Split(Replace(str任意登録項目, "[改行]フィールド名", "[[改行]]フィールド名"), "[[改行]]")
                        Dim csData As New SkClasses.Common.SkStringMath.SkStringData

                        For Each str As String In strArr
                            Dim name As String = csData.PrmGet(str, "項目名")
                            Dim value As String = csData.PrmGet(str, "項目値")

                            ' Entries with an empty 項目名 are matched by their フィールド名 instead.
                            If name = "" Then
                                name = csData.PrmGet(str, "フィールド名")
                            End If

                            If dic基本項目.ContainsKey(name) Then
                                ' For 事業年度, it scans the template's 設定情報 entries and uses the
                                ' first one whose フィールド名 is 事業年度 and whose 型 starts with 日付文字型.
                                ' value is passed to 日付文字列 with that 型, and what value holds
                                ' afterwards is stored.
                                If name = "事業年度" Then
                                    Dim strArr2 As String() = Split(設定情報, "[改行]")
                                    For Each str2 As String In strArr2
                                        If "事業年度" = csData.PrmGet(str2, "フィールド名") AndAlso csData.PrmGet(str2, "型").StartsWith("日付文字型") Then
                                            csData.日付文字列(csData.PrmGet(str2, "型"), value)
                                            Exit For

                                        End If
                                    Next

                                End If
                                ' The stored string is the result of PrmSet applied to the
                                ' existing entry with "項目値=" & value, not the bare value. A name
                                ' found in both dictionaries updates both.
                                dic基本項目(name) = csData.PrmSet(dic基本項目(name), "項目値=" & value)
                            End If
                            If dic追加項目.ContainsKey(name) Then
                                dic追加項目(name) = csData.PrmSet(dic追加項目(name), "項目値=" & value)
                            End If
                        Next
                    End If
                    dpsupport.Dispose()
                    dpsupport = Nothing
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
    ''' Performs the same merge on a settings control passed in directly. This version has no tab
    ''' lookup, template-kind check, commit call or 事業年度 date handling. A missing 任意登録項目 key shows a
    ''' message, and the function still returns True.
    ''' </summary>
    Public Function Hyoshi_Update(ByRef dic設定値 As Dictionary(Of String, Object), ByRef dic基本項目 As Dictionary(Of String, String), ByRef dic追加項目 As Dictionary(Of String, String), H2_InsatuSttei_UC1 As H2_InsatuSttei_UC) As Boolean


        Try
            Dim csStrConv As New SkClasses.Common.SkStringMath.SkStringMath

            If H2_InsatuSttei_UC1._dic設定値.ContainsKey("任意登録項目") = False Then
                MessageBox.Show("_dic設定値に「任意登録項目」の登録がありません")
            Else
                Dim str任意登録項目 As String = H2_InsatuSttei_UC1._dic設定値("任意登録項目")

                dic設定値("任意登録項目") = str任意登録項目

                ' As in the tab overload, only a [改行] followed by フィールド名 starts a new entry.
                Dim strArr As String() = Split(Replace(str任意登録項目, "[改行]フィールド名", "[[改行]]フィールド名"), "[[改行]]")
                Dim csData As New SkClasses.Common.SkStringMath.SkStringData


                For Each str As String In strArr
                    Dim name As String = csData.PrmGet(str, "項目名")
                    Dim value As String = csData.PrmGet(str, "項目値")
                    If name = "" Then
                        name = csData.PrmGet(str, "フィールド名")
                    End If
                    If dic基本項目.ContainsKey(name) Then
                        dic基本項目(name) = csData.PrmSet(dic基本項目(name), "項目値=" & value)
                    End If
                    If dic追加項目.ContainsKey(name) Then
                        dic追加項目(name) = csData.PrmSet(dic追加項目(name), "項目値=" & value)
                    End If
                Next



            End If
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
End Class

' Turns delimited PDF detail descriptors into records and page maps, derives page counts for a
' template, reduces a hierarchy ID to one digit by following parent IDs, and prepares two spread
' grids from a template before values are written into them. Shared logs, datasets and settings
' are taken from Application.Current.Properties when an instance is built. Template reading and
' value filling are handed to a separate H2_Insatu_ViewModel instance and to G2_GetAtaiData_GI.
' G2_Renzoku reads the rows that ExecTemplate_gcSS_Open loads into gcSpreadGrid3, so the grids are
' opened before it runs. The template and fill methods write failures to the event and file logs
' and return False instead of throwing.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports FenleTra.Common
Imports FenleTra.Common.SkLog
Imports FenleTra.Common.SkStringMath
Imports NorsaVik.NorsaVik
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Partial Public Class H2_Insatu_ViewModelHyoji
    Implements System.IDisposable
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' These fields are resolved once, when the instance is constructed, so the application must
    ''' store each entry before creating this view model. TryCast leaves a field as Nothing if its
    ''' key is missing or holds another type, and later calls on it would then fail.
    ''' </summary>
    Dim myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
    Dim myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)
    Dim Gloval_Protect As NorsaVik_GI = TryCast(Application.Current.Properties("protect"), NorsaVik_GI)
    Dim Global_Variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
    Dim Global_CultureInfo As CultureInfo = TryCast(Application.Current.Properties("ci"), CultureInfo)
    Dim _dsSys As DataSet_Sys = TryCast(Application.Current.Properties("dataset_sys"), DataSet_Sys)
    Public _dsSagyo As DataSet_Sagyo = TryCast(Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
    Dim _dsHyoujyun As DataSet_Hyoujyun = TryCast(Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
    Dim _dsUser As DataSet_User = TryCast(Application.Current.Properties("dataset_user"), DataSet_User)
    Dim _dsSonota As DataSet_Sonota = TryCast(Application.Current.Properties("dataset_sonota"), DataSet_Sonota)
    ''' <summary>
    ''' A private helper instance that reads templates into the grids and loads item properties for
    ''' them.
    ''' </summary>
    Dim _H2_Insatu_ViewModel1 As New H2_Insatu_ViewModel


    ''' <summary>
    ''' The input holds records separated by "|", and each record holds fields separated by ",": PDF
    ''' ID, sheet number, table ID, detail ID and detail row count.
    ''' </summary>
    Private Function GetPDFMeisaiInfoDic(strPDFMeisaiInfo As String) As Dictionary(Of Integer, PDFMeisaiInfo)
        Dim strInfos() As String = strPDFMeisaiInfo.Split(CType("|", Char))
        Dim rtn As New Dictionary(Of Integer, PDFMeisaiInfo)
        For Each strInfo As String In strInfos
            Dim recPDFMeisaiInfo As New PDFMeisaiInfo
            Dim strInfoData() As String = strInfo.Split(CType(",", Char))
            For i = 0 To strInfoData.Length - 1
                Select Case i
                    Case 0
                        '帳票ID
                        recPDFMeisaiInfo.PDFID = strInfoData(i)
                    ' If the sheet number or table ID is not an integer, the record is marked with
                    ' detail ID -1 and its remaining fields are skipped.
                    Case 1
                        'シートNO
                        If Not Integer.TryParse(strInfoData(i), recPDFMeisaiInfo.sheetNo) Then
                            recPDFMeisaiInfo.MeisaiID = -1
                            Exit For
                        End If
                    Case 2
                        'TableID
                        If Not Integer.TryParse(strInfoData(i), recPDFMeisaiInfo.TableID) Then
                            recPDFMeisaiInfo.MeisaiID = -1
                            Exit For
                        End If
                    ' If the detail ID or row count is not an integer, the record is marked -1 and
                    ' parsing moves on to the next field. A bad detail ID therefore cannot be
                    ' restored by a good row count.
                    Case 3
                        '明細ID
                        If Not Integer.TryParse(strInfoData(i), recPDFMeisaiInfo.MeisaiID) Then
                            recPDFMeisaiInfo.MeisaiID = -1
                            Continue For
                        End If
                    Case 4
                        '明細行数
                        If Not Integer.TryParse(strInfoData(i), recPDFMeisaiInfo.Meisai行数) Then
                            recPDFMeisaiInfo.MeisaiID = -1
                            Continue For
                        End If
                End Select
            Next
            ' Only records with a positive detail ID are kept. For a duplicate ID the last record
            ' wins, so "A,1,2,5,3|B,x,2,6,1|C,2,2,5,4" yields the single key 5 mapped to C.
            If recPDFMeisaiInfo.MeisaiID > 0 Then
                If rtn.ContainsKey(recPDFMeisaiInfo.MeisaiID) Then
                    rtn(recPDFMeisaiInfo.MeisaiID) = recPDFMeisaiInfo
                Else
                    rtn.Add(recPDFMeisaiInfo.MeisaiID, recPDFMeisaiInfo)
                End If
            End If
        Next
        Return rtn
    End Function
    Public Function GetPDFMeisaiInfo(M900 As String) As PDFMeisaiInfo
        Dim sdb As New SkStringData
        ' Reads the values named pdfid, pdfmid, pdf行数 and PDF読込p from the parameter string and
        ' passes them to the overload below.
        Return GetPDFMeisaiInfo(sdb.PrmGet(M900, "pdfid"), sdb.PrmGet(M900, "pdfmid"), sdb.PrmGet(M900, "pdf行数"), sdb.PrmGet(M900, "PDF読込p"))
    End Function
    Public Function GetPDFMeisaiInfo(PDFID As String, pdfmisa As String, PDF行数 As String, pdfsheetNo As String) As PDFMeisaiInfo
        Dim recPDFMeisaiInfo As New PDFMeisaiInfo
        recPDFMeisaiInfo.PDFID = PDFID
        '明細ID
        If Not Integer.TryParse(pdfmisa, recPDFMeisaiInfo.MeisaiID) Then
            recPDFMeisaiInfo.MeisaiID = -1
        End If
        '明細行数
        If Not Integer.TryParse(PDF行数, recPDFMeisaiInfo.Meisai行数) Then
            recPDFMeisaiInfo.Meisai行数 = -1
            recPDFMeisaiInfo.MeisaiID = -1
        End If
        'シートNO
        If Not Integer.TryParse(pdfsheetNo, recPDFMeisaiInfo.sheetNo) Then
            recPDFMeisaiInfo.sheetNo = 0
        End If
        Return recPDFMeisaiInfo
    End Function
    ''' <summary>
    ''' 明細情報から次の明細へ移行
    ''' </summary>
    ''' <param name="dicPDF">PDFの明細情報</param>
    ''' <returns>各PDFのIDのページ区切り番号</returns>
    Public Function GetPageKugiriData(dicPDF As Dictionary(Of Integer, PDFMeisaiInfo)) As Dictionary(Of String, Integer)
        Dim dic As New Dictionary(Of String, Integer)
        If dicPDF Is Nothing Then
            Return dic
        End If
        Dim pdfitems = From i In dicPDF.Values Select i
        '次回のシートNo
        Dim intPageKugiriNo As Integer = 0
        ' The starting value is -1 so that the first record always starts break 1, even when its
        ' sheet number is 0.
        Dim tmpSheetNo As Integer = -1
        ' Records are taken in the dictionary's enumeration order, and the break number rises by
        ' one each time the sheet number differs from the previous record's. Each PDF ID keeps the
        ' break of its last record: the sheets (A,1),(A,1),(B,2),(A,3) give A→3 and B→2.
        For Each recPDF In pdfitems
            Dim PDFID As String = recPDF.PDFID
            If tmpSheetNo <> recPDF.sheetNo Then
                tmpSheetNo = recPDF.sheetNo
                intPageKugiriNo += 1
            End If
            If dic.ContainsKey(PDFID) Then
                dic(PDFID) = intPageKugiriNo
            Else
                dic.Add(PDFID, intPageKugiriNo)
            End If
        Next
        Return dic

    End Function

    ''' <summary>
    ''' 複数単価表（単価のみ）のページ番号を取得
    ''' </summary>
    ''' <param name="dicPDF">PDF情報</param>
    ''' <param name="intPageOffset">複数単価表からの基本ページ差</param>
    ''' <param name="dicPageKugiri">現在のページ区切り記録（Nothing可)</param>
    ''' <returns>ページ区切り記録</returns>
    Public Function GetPDFSheetNo(dicPDF As Dictionary(Of Integer, PDFMeisaiInfo), intPageOffset As Integer, dicPageKugiri As Dictionary(Of Integer, Integer)) As Dictionary(Of Integer, Integer)
        ' The caller's dictionary is filled in place and returned, so calls with different offsets
        ' add to one shared page map.
        If dicPageKugiri Is Nothing Then
            dicPageKugiri = New Dictionary(Of Integer, Integer)
        End If
        If dicPDF Is Nothing Then
            Return dicPageKugiri
        End If
        Dim ItemsPDF = From i In dicPDF.Values Select i

        Dim int印刷頁 As Integer = 0
        ' Unlike GetPageKugiriData, this starts at 0, so leading records with sheet number 0 add
        ' no page entry.
        Dim tmpSheetNo As Integer = 0
        For Each recPDF In dicPDF
            ' The previous record's sheet number is compared with the current one. Each time they
            ' differ, the page advances and page plus offset maps to that sheet number. With
            ' offset 10 and sheet numbers 1,1,2 this gives 11→1 and 12→2. Existing keys are
            ' overwritten.
            If tmpSheetNo <> recPDF.Value.sheetNo Then
                Dim intSheetNo As Integer = recPDF.Value.sheetNo
                tmpSheetNo = recPDF.Value.sheetNo
                int印刷頁 += 1
                If dicPageKugiri.ContainsKey(int印刷頁 + intPageOffset) Then
                    dicPageKugiri(int印刷頁 + intPageOffset) = recPDF.Value.sheetNo
                Else
                    dicPageKugiri.Add(int印刷頁 + intPageOffset, recPDF.Value.sheetNo)
                End If
            End If
        Next
        Return dicPageKugiri
    End Function

    Public Function GetHukusuTankahyoPageCount(recTemplate As TemplateProperty, dicPageKomokuAll As Dictionary(Of String, Object)) As Integer
        Try
            ' A page map stored under the prefixed key takes priority. If that entry is not a
            ' Dictionary(Of Integer, Integer), TryCast gives Nothing and the overload returns 0.
            If dicPageKomokuAll.ContainsKey("複数単価表ページ番号_" & recTemplate.テンプレートID) Then
                Dim dicPageHenkan As Dictionary(Of Integer, Integer) = TryCast(dicPageKomokuAll.Item("複数単価表ページ番号_" & recTemplate.テンプレートID), Dictionary(Of Integer, Integer))

                Return GetHukusuTankahyoPageCount(dicPageHenkan)
            ElseIf dicPageKomokuAll.ContainsKey(recTemplate.テンプレートID) Then
                Dim dicPageKomoku As Dictionary(Of Integer, String) = TryCast(dicPageKomokuAll.Item(recTemplate.テンプレートID), Dictionary(Of Integer, String))
                If dicPageKomoku Is Nothing Then
                    Return 0
                Else
                    Return dicPageKomoku.Count
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 20)
            Throw
        End Try


    End Function
    ''' <summary>
    ''' Returns the highest sheet number in the page map, not the number of entries: {11→1, 12→2,
    ''' 13→2} gives 2. A Nothing or empty map gives 0.
    ''' </summary>
    Public Function GetHukusuTankahyoPageCount(dicPageHenkan As Dictionary(Of Integer, Integer)) As Integer
        If dicPageHenkan Is Nothing = False AndAlso dicPageHenkan.Count > 0 Then
            Return dicPageHenkan.Values.Max
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' 工事費No取得
    ''' </summary>
    ''' <param name="intKaisoID">階層ID</param>
    ''' <param name="dicItiran">読み込み一覧</param>
    Public Function GetKojihiNo(intKaisoID As Integer, dicItiran As Dictionary(Of Integer, String)) As Integer
        Dim intOyaKaisoID As Integer = -1
        Dim strKaisoL As String
        Dim sdb As New SkStringData
        ' The entry for the ID is a parameter string whose 親レコードID value names the parent. A
        ' missing entry or an unparsable parent gives -1.
        If dicItiran.ContainsKey(intKaisoID) Then
            strKaisoL = dicItiran(intKaisoID)
            If Integer.TryParse(sdb.PrmGet(strKaisoL, "親レコードID"), intOyaKaisoID) Then
                ' A parent of 100 or more is resolved through its own parent, and the recursive
                ' result is used. Parents below 100 stop the walk.
                If intOyaKaisoID >= 100 Then
                    intOyaKaisoID = Me.GetKojihiNo(intOyaKaisoID, dicItiran)
                End If
            Else
                intOyaKaisoID = -1
            End If
        Else
            intOyaKaisoID = -1
        End If
        ' A positive result is reduced to its last digit. A parent of 23 gives 3, and a chain
        ' 305→120→7 gives 7, because a recursive result is already a single digit and Mod 10
        ' leaves it unchanged. A result of 0 stays 0.
        If intOyaKaisoID > 0 Then
            intOyaKaisoID = intOyaKaisoID Mod 10

        End If

        Return intOyaKaisoID
    End Function


    ''' <summary>
    ''' 工事費No取得
    ''' </summary>
    ''' <param name="intKaisoID">階層ID</param>
    ''' <param name="lstU400_U000">対象一覧</param>
    Public Function GetKojihiNo(intKaisoID As Integer, lstU400_U000 As List(Of Row_U000_U040)) As Integer
        Dim intOyaKaisoID As Integer = -1
        Dim sdb As New SkStringData

        ' The same walk as the overload above, but the parent comes from U000_L004 of the first
        ' row whose U000_L005 matches the ID.
        Dim recU300 = (From i In lstU400_U000 Where i.U000_L005_設計書階層ID = intKaisoID).FirstOrDefault
        If recU300 Is Nothing = False Then
            ' A row whose parent number has no value gives -1, just as a missing row does.
            If recU300.U000_L004_設計書階層親No.HasValue Then

                If recU300.U000_L004_設計書階層親No.HasValue Then
                    intOyaKaisoID = recU300.U000_L004_設計書階層親No.Value
                    ' Parents below 100 end the walk, and parents of 100 or more are resolved
                    ' recursively.
                    If intOyaKaisoID < 100 Then
                    Else
                        intOyaKaisoID = Me.GetKojihiNo(intOyaKaisoID, lstU400_U000)

                    End If
                Else
                    intOyaKaisoID = -1

                End If
            Else
                intOyaKaisoID = -1


            End If


        Else
            intOyaKaisoID = -1


        End If
        ' A positive result is reduced to its last digit, as in the dictionary overload.
        If intOyaKaisoID > 0 Then
            intOyaKaisoID = intOyaKaisoID Mod 10

        End If

        Return intOyaKaisoID
    End Function


    ''' <summary>
    ''' Rounds the height down to a multiple of 0.75 (13.5/18). For 10 this gives Int(13.33)=13,
    ''' then 13*13.5/18 = 9.75. Int rounds toward negative infinity, so negative inputs move further
    ''' from zero.
    ''' </summary>
    Public Function Pixcel補正(PointHeight As Double) As Double
        Dim intPoint As Double = Int(PointHeight * 18 / 13.5)
        Return (intPoint * 13.5) / 18

    End Function
    Public Property _Progressbar_Text As Object
    ''' <summary>
    ''' The setter raises PropertyChanged on every assignment, even when the value is unchanged, so
    ''' bound progress controls refresh each time.
    ''' </summary>
    Public Property Progressbar_Value As Double
        Get
            Return _Progressbar_Value
        End Get
        Set(value As Double)
            _Progressbar_Value = value
            OnPropertyChanged("Progressbar_Value")
        End Set
    End Property

    Public Property _dic定数 As Dictionary(Of String, Object)
    Public Property _dic追加項目 As Dictionary(Of String, String)
    ''' <summary>
    ''' Raises PropertyChanged for the given name. The name must match the property name exactly for
    ''' bindings to pick up the change.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
    ''' <summary>
    ''' Starts at column index 4. Nothing in this part of the class changes it.
    ''' </summary>
    Private _intCol労務入力開始列 As Integer = 4
    Private _SSHiroshimaDefaultHeight As Double = 0.0

#Region "G2入力テンプレート 連続帳票"
    Public Function G2_Renzoku(intRuisekiPageNo As Integer, strTemplateID As String, strTemplateExcelFileWorkPath As String, strWorkExcelFileFullPath As String, ByRef gcSpreadGrid1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByRef gcSpreadGrid3 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByRef dicItiran As Dictionary(Of Decimal, String), dicL002_L003 As Dictionary(Of Integer, Integer), ByRef recTemplateProperty As TemplateProperty, intSekisanNo As Integer(), lstU000_U040_Kijyun As List(Of Row_U000_U040), lstU000_U040_Taisyo As List(Of Row_U000_U040), recGI_U030 As Object, recGI_U030_1 As Object, strPaternID As String, ByRef dicPageKomoku As Dictionary(Of Integer, String), dic基本項目 As Dictionary(Of String, String), dic追加項目 As Dictionary(Of String, String), dicL005 As Dictionary(Of Integer, String), ByRef dic定数 As Dictionary(Of String, Object), ByRef DsSekkeisyo As H2Classes.Model.DataSet_Sekkeisyo, ByRef DsSagyo As DataSet_Sagyo) As Boolean
        Try
            Dim rowPagesTemplateKomokuProperty As New List(Of TemplateKomokuProperty)
            ' A failure here only shows a message. Processing continues with whatever item
            ' properties the list holds.
            If Me._H2_Insatu_ViewModel1.G2_SS_SetTemplateKomokuProperty(0, recTemplateProperty, rowPagesTemplateKomokuProperty, dic基本項目, dic追加項目) = False Then
                MessageBox.Show("テンプレートの項目プロパティーの読み込みに失敗しました。")

            End If
            Dim intRecCntPageGyo As Integer = 0
            ' Every page is written to sheet 1 so that the output forms one continuous sheet.
            Dim intSheetNo As Integer = 1 'シート番号を全て1として、連続させる
            ' G2_Renzoku_Sub logs its own failures. When it fails, this function returns False.
            If G2_Renzoku_Sub(intRuisekiPageNo, intSheetNo, recTemplateProperty,
                                  rowPagesTemplateKomokuProperty, strTemplateExcelFileWorkPath,
                                  strWorkExcelFileFullPath,
                                  intRecCntPageGyo, strTemplateID, gcSpreadGrid1, gcSpreadGrid3,
                                 dicItiran, dicL002_L003, intSekisanNo, lstU000_U040_Kijyun, lstU000_U040_Taisyo, recGI_U030, recGI_U030_1, strPaternID, dicPageKomoku, dicL005, dic定数, DsSekkeisyo, DsSagyo) = False Then
                Return False
            End If
            Dim tmpExcelFileName As String = strWorkExcelFileFullPath & Trim(intSheetNo) & ".xls"
            ' Once filling succeeds, the gridlines of gcSpreadGrid3 are made transparent so that
            ' they do not appear in the output.
            gcSpreadGrid3.HorizontalGridLine = New GrapeCity.Windows.SpreadGrid.BorderLine(Colors.Transparent, GrapeCity.Windows.SpreadGrid.BorderLineStyle.None)
            gcSpreadGrid3.VerticalGridLine = New GrapeCity.Windows.SpreadGrid.BorderLine(Colors.Transparent, GrapeCity.Windows.SpreadGrid.BorderLineStyle.None)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' SSへのテンプレートの読込及びSSへの埋め込みの準備
    ''' </summary>
    ''' <param name="strPaternID">パターンID</param>
    ''' <param name="recTemplateProperty">テンプレートプロパティー</param>
    Public Function ExecTemplate_Record_Fill(strPaternID As String, recTemplateProperty As TemplateProperty) As Boolean
        Try

            ' The management category decides which dataset receives the template rows. Standard
            ' templates fill _dsHyoujyun and user templates fill _dsUser, each using its
            ' connection string from Global_Variable. 設計書 and any other category load nothing but
            ' still return True.
            Select Case recTemplateProperty.管理区分
                Case Is = "標準"
                    Dim dmHyoujun As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
                    dmHyoujun.T182_Fill_key(_dsHyoujyun, 0, strPaternID, 0, recTemplateProperty.テンプレートID, 0)
                Case Is = "ユーザー"
                    Dim dmUser As New DataManager_User(Global_Variable.CS_User)
                    dmUser.T282_FillBy_Key(_dsUser, 0, strPaternID, 0, recTemplateProperty.テンプレートID, 0)
                Case Is = "設計書"

            End Select
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' SSへのテンプレートの読込及びSSへの埋め込みの準備
    ''' </summary>
    ''' <param name="strPaternID">パターンID</param>
    ''' <param name="recTemplateProperty">テンプレートプロパティー</param>
    Public Function ExecTemplate_gcSS_Open(strPaternID As String, recTemplateProperty As TemplateProperty, ByRef gcSpreadGrid1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByRef gcSpreadGrid3 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, strTemplateExcelFileWorkPath As String) As Boolean
        Try
            Dim sdb As New SkStringData
            Dim str管理区分 As String = recTemplateProperty.管理区分
            ' Both grids are reset before loading so that no cells or settings remain from a
            ' previous template.
            gcSpreadGrid1.Reset()
            gcSpreadGrid3.Reset()
            ' A failed read into gcSpreadGrid1 is fatal: the exception is logged and the method
            ' returns False.
            If Me._H2_Insatu_ViewModel1.TemplateRead(gcSpreadGrid1, strTemplateExcelFileWorkPath, "", str管理区分, strPaternID, recTemplateProperty.テンプレートID, "最小ページ") = False Then
                Throw New Exception("最小ページのテンプレートンの読み込みに失敗しました。⇒" & recTemplateProperty.テンプレートID)
            End If
            ' Only gcSpreadGrid1's headers are hidden here. G2_Renzoku_Sub hides gcSpreadGrid3's
            ' headers.
            gcSpreadGrid1.RowHeader.IsVisible = False
            gcSpreadGrid1.ColumnHeader.IsVisible = False

            ' A failed read into gcSpreadGrid3 only shows a message, and the method still returns
            ' True.
            If Me._H2_Insatu_ViewModel1.TemplateRead(gcSpreadGrid3, strTemplateExcelFileWorkPath, "", str管理区分, strPaternID, recTemplateProperty.テンプレートID, "最小ページ") = False Then
                MessageBox.Show("最小ページのテンプレートの読み込みに失敗しました")
            End If
            ' Cell overflow is enabled on both grids so that long text can run into empty
            ' neighbouring cells.
            gcSpreadGrid1.CanCellOverflow = True
            gcSpreadGrid3.CanCellOverflow = True

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 一元登録の印刷処理のサブ
    ''' </summary>
    ''' <param name="intSheetNo">シート番号</param>
    ''' <param name="recTemplateProperty">テンプレートプロパティー</param>
    ''' <param name="lstTemplateKomokuProperty">項目プロパティー</param>
    ''' <param name="strTemplateExcelFileWorkPath">テンプレートエクセルの作業フォルダー</param>
    ''' <param name="strWorkExcelFileFullPath">作業フォルダーに作成されたエクセルファイル(フルパス)</param>
    Private Function G2_Renzoku_Sub(intRuisekiPageNo As Integer, intSheetNo As Integer, ByRef recTemplateProperty As TemplateProperty, lstTemplateKomokuProperty As List(Of TemplateKomokuProperty), strTemplateExcelFileWorkPath As String, strWorkExcelFileFullPath As String, ByRef intRecCntPageGyo As Integer, strTemplateID As String, ByRef gcSpreadGrid1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByRef gcSpreadGrid3 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByRef dicItiran As Dictionary(Of Decimal, String), dicL002_L003 As Dictionary(Of Integer, Integer), intSekisanNo As Integer(), lstU000_U040_Kijyun As List(Of Row_U000_U040), lstU000_U040_Taisyo As List(Of Row_U000_U040), recGI_U030 As Object, recGI_U030_1 As Object, strPaternID As String, ByRef dicPageKomoku As Dictionary(Of Integer, String), dicL005 As Dictionary(Of Integer, String), ByRef dic定数 As Dictionary(Of String, Object), ByRef DsSekkeisyo As H2Classes.Model.DataSet_Sekkeisyo, ByRef DsSagyo As DataSet_Sagyo) As Boolean
        Try
            Dim sdb As New SkStringData
            Dim str管理区分 As String = recTemplateProperty.管理区分
            ' A fully transparent selection border, together with Focusable=False, keeps any
            ' selection or focus mark out of the rendered grids.
            Dim recBorderLine As New GrapeCity.Windows.SpreadGrid.BorderLine(System.Windows.Media.Color.FromArgb(0, 255, 255, 255), GrapeCity.Windows.SpreadGrid.BorderLineStyle.None)
            gcSpreadGrid1.Focusable = False
            gcSpreadGrid1.SelectionBorder = recBorderLine

            gcSpreadGrid3.Focusable = False
            gcSpreadGrid3.SelectionBorder = recBorderLine
            ' Row heights are saved only for report type 1, for templates that hide unfilled
            ' details or use the single-page multi-price layout, or for templates with a second
            ' output range.
            If recTemplateProperty.帳票種類 = 1 OrElse recTemplateProperty.Is未入力明細非表示 OrElse recTemplateProperty.Is1ページ複数単価表 OrElse Trim(recTemplateProperty.出力範囲2) <> "" Then
                '可変位置行の値がセットし終わって行単位に非表示になる場合の高さを保持
                Dim strGyoTakasOrg As String = ""
                ' Builds "row_height" pairs joined by ":" and records hidden rows as 0. Rows 0
                ' (20), 1 (hidden) and 2 (15) give "0_20:1_0:2_15". The heights are captured
                ' before G2_GetAtaiData_GI runs, so they are the template's own heights.
                For intGyo As Integer = 0 To gcSpreadGrid3.RowCount - 1
                    If strGyoTakasOrg <> "" Then
                        strGyoTakasOrg &= ":"
                    End If
                    If gcSpreadGrid3.Rows(intGyo).IsVisible = False Then

                        strGyoTakasOrg &= intGyo & "_" & 0
                    Else
                        strGyoTakasOrg &= intGyo & "_" & gcSpreadGrid3.Rows(intGyo).Height
                    End If
                Next
                ' The list is stored under 行高 in その他. Because recTemplateProperty is passed ByRef,
                ' the caller sees the updated value.
                recTemplateProperty.その他 = sdb.PrmSet(recTemplateProperty.その他, "行高=" & strGyoTakasOrg)
            End If
            gcSpreadGrid3.RowHeader.IsVisible = False
            gcSpreadGrid3.ColumnHeader.IsVisible = False

            ' Writes the values into the grids. A False result becomes an exception so that it is
            ' logged in the catch block and reported as False.
            If Me.G2_GetAtaiData_GI(intRuisekiPageNo, intSheetNo, gcSpreadGrid1, gcSpreadGrid3, recTemplateProperty, lstTemplateKomokuProperty, intRecCntPageGyo, dicItiran, dicL002_L003, intSekisanNo, lstU000_U040_Kijyun, lstU000_U040_Taisyo, recGI_U030, recGI_U030_1, dicPageKomoku, dicL005, dic定数, DsSekkeisyo, DsSagyo) = False Then
                Throw New Exception("値の取り出しとSS上への表示に失敗しました")
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

#End Region

End Class

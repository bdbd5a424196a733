' Pulls logs, culture, protection and shared datasets out of the application's property bag into
' fields, exposes a progress value for binding, and turns a template's settings string into
' TemplateKomokuProperty records. The six-argument G2_SS_SetTemplateKomokuProperty uses intInit
' and a blank-settings check to choose between the five-argument overload and a direct call to
' G2_SS_GetProperty_User_All. That parser first writes item values from two dictionaries into the
' settings string, then reads each section back as a record with numeric defaults of 1. Three
' helpers hit-test a GcSpreadGrid to report which row header, column header or cell a mouse event
' landed on.
Option Strict On

Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Input
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Design
Imports GrapeCity.Windows.SpreadGrid.Editors
Imports H2.Insatu
Imports H2.Kihon
Imports H2.Kouji
Imports H2.Select
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.Win.SKPDFViewer
Imports RibbonControlsLibrary
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Model
Imports SkClasses.WPF
Imports SkClasses.WPF.App
Imports SkClasses.WPF.Design
Imports SkClasses.WPF.skControls
Imports SkClasses.WPF.skControls.Editors
Imports SkClasses.Win.SkGcSpread
Imports SkProtection.SkProtection
Imports skClasses.WPF.Gakusyu

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged, IDisposable
    ''' <summary>
    ''' Each field is filled once, when the instance is created, from a keyed entry in
    ''' Application.Current.Properties; TryCast leaves a field Nothing when the stored object is of
    ''' another type, so later calls such as myEventlog.WriteEntry depend on the startup code having
    ''' stored the right type.
    ''' </summary>
    Private myEventlog As SkEventLog = TryCast(Application.Current.Properties("eventlog"), SkEventLog)
    Private myFilelog As SkFileLog = TryCast(Application.Current.Properties("filelog"), SkFileLog)
    Private Gloval_Protect As SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection_GI)
    Private Global_Variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
    Private Global_CultureInfo As CultureInfo = TryCast(Application.Current.Properties("ci"), CultureInfo)
    Private _dsSys As DataSet_Sys = TryCast(Application.Current.Properties("dataset_sys"), DataSet_Sys)
    Public _dsSagyo As DataSet_Sagyo = TryCast(Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
    Public _dsSekkeisyo As DataSet_Sekkeisyo = TryCast(Application.Current.Properties("dataset_sekkeisyo"), DataSet_Sekkeisyo)
    Private _dsHyoujyun As DataSet_Hyoujyun = TryCast(Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
    Private _dsUser As DataSet_User = TryCast(Application.Current.Properties("dataset_user"), DataSet_User)
    Private _dsSonota As DataSet_Sonota = TryCast(Application.Current.Properties("dataset_sonota"), DataSet_Sonota)
    Private _dsGakusyu As DataSet_Gakusyu = TryCast(Application.Current.Properties("dataset_gakusyu"), DataSet_Gakusyu)
    Shared _dic基本項目 As Dictionary(Of String, String)


#Region "プログレスバー"
    Public Event ProgressBaer_changed As ProgressBaer_changedEventHandler
    Public Property _Progressbar_Text As Object
    ''' <summary>
    ''' The value is kept in a String backing field and converted back with CType on read, so a set
    ''' of 42.5 is returned as 42.5; every set raises PropertyChanged so bound progress controls
    ''' redraw, and before any set the getter converts Nothing and yields 0.
    ''' </summary>
    Public Property Progressbar_Value As Double
        Set(value As Double)
            _Progressbar_Value = CType(value, String)
            OnPropertyChanged("Progressbar_Value")
        End Set
        Get
            Return CType(_Progressbar_Value, Double)
        End Get
    End Property

    Dim _Progressbar_Value As String
#End Region
#Region "PropertyChanged"
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Callers pass the property name as a literal string, so it must match the public property
    ''' name exactly or bindings will not refresh.
    ''' </summary>
    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Property _strWorkExcelFileFullPath As String

    Public Delegate Sub Update_ProgressChangedEventHandler(valuePercent As Integer)
    Public Event Update_ProgressChanged As Update_ProgressChangedEventHandler

#End Region


    Dim _ViewModel_Innsatu1 As ViewModel_Innsatu = New ViewModel_Innsatu
#Region "内訳"
    'プロパティ
    Private 直工_内訳表_R_Ｎ_丸め桁 As Decimal
    ''' <summary>
    ''' Decimal settings grouped by sheet kind, each with its own 丸め桁 and 端数処理 values, plus 表題 and
    ''' 有効桁 values for the unit-price style sheets and a 階層数 for each of the two breakdown groups.
    ''' </summary>
    Private 直工_内訳表_R_Ｎ_端数処理 As Decimal

    Private 直工_Ｎ_階層数 As Decimal
    Private 直工_内訳表_L_Ｎ_丸め桁 As Decimal
    Private 直工_内訳表_L_Ｎ_端数処理 As Decimal

    Private 直工_内訳表_R_Ｎ_表題端数処理 As Decimal
    Private 直工_内訳表_L_Ｎ_表題端数処理 As Decimal

    Private 共通仮設費_内訳表_R_Ｎ_表題端数処理 As Decimal
    Private 共通仮設費_内訳表_L_Ｎ_表題端数処理 As Decimal

    Private 特別単端表_明細丸め桁 As Decimal
    Private 特別単端表_明細端数処理 As Decimal
    Private 特別単端表_表題端数処理 As Decimal
    Private 特別単端表_表題有効桁 As Decimal

    Private 標準単価表_明細丸め桁 As Decimal
    Private 標準単価表_明細端数処理 As Decimal
    Private 標準単価表_表題端数処理 As Decimal
    Private 標準単価表_表題有効桁 As Decimal

    Private 施工パッケージ_明細丸め桁 As Decimal
    Private 施工パッケージ_明細端数処理 As Decimal
    Private 施工パッケージ_表題端数処理 As Decimal
    Private 施工パッケージ_表題有効桁 As Decimal

    Private 機械運転単価表_明細丸め桁 As Decimal
    Private 機械運転単価表_明細端数処理 As Decimal
    Private 機械運転単価表_表題端数処理 As Decimal
    Private 機械運転単価表_表題有効桁 As Decimal

    Private 共通仮設費_内訳表_R_Ｎ_丸め桁 As Decimal
    Private 共通仮設費_内訳表_R_Ｎ_端数処理 As Decimal

    Private 共通仮設費_Ｎ_階層数 As Decimal
    Private 共通仮設費_内訳表_L_Ｎ_丸め桁 As Decimal
    Private 共通仮設費_内訳表_L_Ｎ_端数処理 As Decimal

    Private 端数処理_マイナス As Decimal
#End Region

#Region "TableAdaRecord変更"
    ''' <summary>
    ''' String-keyed lookups for table adapters and two kinds of unit prices; they start as Nothing
    ''' and must be created before use.
    ''' </summary>
    Dim _dicTankaTableAdapter As Dictionary(Of String, System.Data.OleDb.OleDbDataAdapter)
    Dim _dic労務設計単価 As Dictionary(Of String, Decimal)
    Dim _dic専用単価 As Dictionary(Of String, Decimal)

#End Region

#Region "Dispose処理"
    Dim DataManager_gakusyu As DataManager_Gakusyu

    Private disposedValue As Boolean
#End Region


    ''' <summary>
    ''' Shared lists live on the class, not the instance, so their contents are visible to and
    ''' persist across every H2_Insatu_ViewModel.
    ''' </summary>
    Private Shared _lstZenhyoListWork As List(Of ZenhyoList) = New List(Of ZenhyoList)
    Private Shared _lstZenhyoListKeihiMeisai As List(Of ZenhyoList) = New List(Of ZenhyoList)
    Private Shared _lstZenhyoListTumiage As List(Of ZenhyoList) = New List(Of ZenhyoList)


    ''' <summary>
    ''' 備考項目（[*]のみ）の場合の、項目内の行タイトルを指定するディクショナリー
    ''' </summary>
    ''' <remarks></remarks>
    Shared _BikouItemNameAndTitleDictionary As New Dictionary(Of String, String)() From
                            {
                              {"備考_表紙_工事番号[*]のみ", "工事番号"},
                              {"備考_表紙_概要[*]のみ", "概要"},
                              {"備考_表紙_変更概要[*]のみ", "変更概要"},
                              {"備考_表紙_理由[*]のみ", "理由"},
                              {"備考_表紙_備考[*]のみ", "備考"}
                            }

    ''' <summary>
    ''' Returns True both when 設定情報 is Nothing and when it is empty, after showing a message, so
    ''' callers see False only when G2_SS_GetProperty_User_All fails.
    ''' </summary>
    Public Function G2_SS_SetTemplateKomokuProperty(ByVal intBunrui As Integer, ByVal recTemplateProperty As TemplateProperty, ByRef TemplateKomokuPropertyList1 As List(Of TemplateKomokuProperty), ByVal dic基本項目 As Dictionary(Of String, String), ByVal dic追加項目 As Dictionary(Of String, String)) As Boolean
        ' The Nothing check must come before the Length test, which would otherwise throw on a
        ' missing settings string.
        If recTemplateProperty.設定情報 Is Nothing Then
            MessageBox.Show("設定情報が登録されていません。")
            Return True
        End If

        If recTemplateProperty.設定情報.Length > 0 Then
            If Not G2_SS_GetProperty_User_All(recTemplateProperty.設定情報, TemplateKomokuPropertyList1, dic基本項目, dic追加項目) Then
                MessageBox.Show("項目テンプレートのユーザー設定適用に失敗しました。")
                Return False
            End If
        Else
            MessageBox.Show("テンプレートの設定情報がありません")
        End If

        Return True
    End Function

    Public Function G2_SS_SetTemplateKomokuProperty(ByVal intInit As Integer, ByVal intBunrui As Integer, ByVal recTemplateProperty As TemplateProperty, ByRef TemplateKomokuPropertyList1 As List(Of TemplateKomokuProperty), ByVal dic基本項目 As Dictionary(Of String, String), ByVal dic追加項目 As Dictionary(Of String, String)) As Boolean
        ' Trim turns Nothing into an empty string, so a missing settings string also routes here;
        ' Or evaluates both sides, which is harmless since neither has side effects.
        If intInit = 1 Or Trim(recTemplateProperty.設定情報).Length = 0 Then
            If Not G2_SS_SetTemplateKomokuProperty(intBunrui, recTemplateProperty, TemplateKomokuPropertyList1, dic基本項目, dic追加項目) Then
                Return False
            End If
        End If

        ' With intInit 0 and a non-blank string only this block runs; with intInit 0 and a blank
        ' string both blocks run; any other intInit besides 1 with a non-blank string runs
        ' neither, leaving the list untouched and returning True.
        If intInit = 0 Then
            If Not G2_SS_GetProperty_User_All(recTemplateProperty.設定情報, TemplateKomokuPropertyList1, dic基本項目, dic追加項目) Then
                MessageBox.Show("項目テンプレートのユーザー設定適用に失敗しました。")
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' strSettei is ByRef because the substituted string is written back to the caller; the list is
    ''' cleared first, so after an exception it holds only the records added before the failure.
    ''' </summary>
    Public Function G2_SS_GetProperty_User_All(ByRef strSettei As String, ByRef lstTemplateKomokuProperty As List(Of TemplateKomokuProperty), ByVal dic基本項目 As Dictionary(Of String, String), ByVal dic追加項目 As Dictionary(Of String, String)) As Boolean
        Try
            Dim skStr As New SkStringData
            lstTemplateKomokuProperty.Clear()

            ' Only an [改行] that directly precedes セクション is marked as a record boundary, so
            ' "セクション=A…[改行]セクション=B…" becomes two items while an [改行] inside an item's text stays
            ' where it is.
            Dim arySettei() As String = Split(Replace(strSettei, "[改行]セクション", "[[改行]]セクション"), "[[改行]]")
            Dim strResult As String = ""
            For Each strLine As String In arySettei
                Dim strKoumokuMei As String = skStr.PrmGet(strLine, "項目名")
                ' Rows with no 項目名 fall back to フィールド名 as the dictionary key.
                If strKoumokuMei = "" Then
                    strKoumokuMei = skStr.PrmGet(strLine, "フィールド名")
                End If

                ' The section name is wrapped in brackets and searched for in a fixed list, so
                ' "基本情報" matches "[基本情報]" and an empty section gives "[]", which never matches.
                ' Only the 項目値 parameter of the dictionary entry is copied. dic基本項目 is checked
                ' first, so a key in both dictionaries takes its value from dic基本項目.
                If "[任意項目]　[基本情報]　[環境設定]".Contains("[" & skStr.PrmGet(strLine, "セクション") & "]") Then
                    If dic基本項目.ContainsKey(strKoumokuMei) Then
                        strLine = skStr.PrmSet(strLine, "項目値=" & skStr.PrmGet(dic基本項目(strKoumokuMei), "項目値"))
                    ElseIf dic追加項目.ContainsKey(strKoumokuMei) Then
                        strLine = skStr.PrmSet(strLine, "項目値=" & skStr.PrmGet(dic追加項目(strKoumokuMei), "項目値"))
                    End If
                End If

                ' A [基本項目] row is looked up by its 項目計算式 instead of its name; this runs after the
                ' section check, so its value overwrites any value set just above.
                If strKoumokuMei = "[基本項目]" Then
                    Dim strKeisanshiki As String = skStr.PrmGet(strLine, "項目計算式")
                    If strKeisanshiki <> "" Then
                        If dic基本項目.ContainsKey(strKeisanshiki) Then
                            strLine = skStr.PrmSet(strLine, "項目値=" & skStr.PrmGet(dic基本項目(strKeisanshiki), "項目値"))
                        ElseIf dic追加項目.ContainsKey(strKeisanshiki) Then
                            strLine = skStr.PrmSet(strLine, "項目値=" & skStr.PrmGet(dic追加項目(strKeisanshiki), "項目値"))
                        End If
                    End If
                End If

                ' Items are rejoined with a single [改行], so the second split below yields the same
                ' boundaries as the first.
                If strResult <> "" Then
                    strResult &= "[改行]"
                End If
                strResult &= strLine
            Next
            strSettei = strResult

            Dim aryItem() As String = Split(Replace(strSettei, "[改行]セクション", "[[改行]]セクション"), "[[改行]]")
            For Each strItem As String In aryItem
                Dim recProperty As New TemplateKomokuProperty
                ' Items with an empty section, the literal header value セクション, or 定義 are skipped
                ' and produce no record.
                If Not (skStr.PrmGet(strItem, "セクション") = "" Or skStr.PrmGet(strItem, "セクション") = "セクション" Or skStr.PrmGet(strItem, "セクション") = "定義") Then
                    recProperty.フィールド名 = skStr.PrmGet(strItem, "フィールド名")
                    recProperty.項目名 = skStr.PrmGet(strItem, "項目名")
                    recProperty.項目値 = skStr.PrmGet(strItem, "項目値")
                    recProperty.セクション = skStr.PrmGet(strItem, "セクション")
                    ' A missing 出力指定 means output is on; text that CBool cannot read raises, and
                    ' the Catch turns that into a False result.
                    If skStr.PrmGet(strItem, "出力指定") = "" Then
                        recProperty.出力指定 = True
                    Else
                        recProperty.出力指定 = CBool(skStr.PrmGet(strItem, "出力指定"))
                    End If
                    recProperty.出力条件 = skStr.PrmGet(strItem, "出力条件")
                    recProperty.項目計算式 = skStr.PrmGet(strItem, "項目計算式")
                    recProperty.置換情報 = skStr.PrmGet(strItem, "置換情報")
                    recProperty.座標 = skStr.PrmGet(strItem, "座標")
                    ' Each numeric field defaults to 1 when absent or non-numeric. 項目ID and
                    ' エクセルシート番号 are kept as strings. The others go through CInt, so 枠="2.5" passes
                    ' IsNumeric and rounds half to even to 2, and a value beyond Integer range
                    ' overflows into the Catch.
                    If IsNumeric(skStr.PrmGet(strItem, "項目ID")) Then
                        recProperty.項目ID = skStr.PrmGet(strItem, "項目ID")
                    Else
                        recProperty.項目ID = CStr(1)
                    End If
                    If IsNumeric(skStr.PrmGet(strItem, "テーブルID")) Then
                        recProperty.テーブルID = CInt(skStr.PrmGet(strItem, "テーブルID"))
                    Else
                        recProperty.テーブルID = 1
                    End If
                    If IsNumeric(skStr.PrmGet(strItem, "フィールドID")) Then
                        recProperty.フィールドID = CInt(skStr.PrmGet(strItem, "フィールドID"))
                    Else
                        recProperty.フィールドID = 1
                    End If
                    If IsNumeric(skStr.PrmGet(strItem, "枠")) Then
                        recProperty.枠 = CInt(skStr.PrmGet(strItem, "枠"))
                    Else
                        recProperty.枠 = 1
                    End If
                    recProperty.型 = skStr.PrmGet(strItem, "型")
                    recProperty.コントロール = skStr.PrmGet(strItem, "コントロール")
                    If IsNumeric(skStr.PrmGet(strItem, "エクセルシート番号")) Then
                        recProperty.エクセルシート番号 = skStr.PrmGet(strItem, "エクセルシート番号")
                    Else
                        recProperty.エクセルシート番号 = CStr(1)
                    End If
                    If IsNumeric(skStr.PrmGet(strItem, "ページ")) Then
                        recProperty.ページ = CInt(skStr.PrmGet(strItem, "ページ"))
                    Else
                        recProperty.ページ = 1
                    End If
                    recProperty.経費項目名 = skStr.PrmGet(strItem, "経費項目名")
                    recProperty.エクセル計算式 = skStr.PrmGet(strItem, "エクセル計算式")
                    If IsNumeric(skStr.PrmGet(strItem, "方向")) Then
                        recProperty.方向 = CInt(skStr.PrmGet(strItem, "方向"))
                    Else
                        recProperty.方向 = 1
                    End If
                    If IsNumeric(skStr.PrmGet(strItem, "開始")) Then
                        recProperty.開始 = CInt(skStr.PrmGet(strItem, "開始"))
                    Else
                        recProperty.開始 = 1
                    End If
                    If IsNumeric(skStr.PrmGet(strItem, "終了")) Then
                        recProperty.終了 = CInt(skStr.PrmGet(strItem, "終了"))
                    Else
                        recProperty.終了 = 1
                    End If
                    If IsNumeric(skStr.PrmGet(strItem, "明細当行数")) Then
                        recProperty.明細当行数 = CInt(skStr.PrmGet(strItem, "明細当行数"))
                    Else
                        recProperty.明細当行数 = 1
                    End If
                    If IsNumeric(skStr.PrmGet(strItem, "次ページへのステップ")) Then
                        recProperty.次ページへのステップ = CInt(skStr.PrmGet(strItem, "次ページへのステップ"))
                    Else
                        recProperty.次ページへのステップ = 1
                    End If
                    If IsNumeric(skStr.PrmGet(strItem, "出力方法")) Then
                        recProperty.出力方法 = CInt(skStr.PrmGet(strItem, "出力方法"))
                    Else
                        recProperty.出力方法 = 1
                    End If
                    lstTemplateKomokuProperty.Add(recProperty)
                End If
            Next

            Return True
        Catch ex As System.Exception
            ' A failure is logged as a warning to both the event log and the file log, and False
            ' is returned; the settings string passed in has already been rewritten by then.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Hit-tests at the mouse position relative to the grid and returns the row index only when the
    ''' point is on a row header, else -1, which callers can test for as "not on a row header".
    ''' </summary>
    Public Function MouseHitRowHead(ByVal gcss As GcSpreadGrid, ByVal e As MouseButtonEventArgs) As Integer
        Dim hitInfo As HitTestInfo = gcss.HitTest(e.GetPosition(gcss))
        If TypeOf hitInfo Is CellHitTestInfo Then
            Dim cellInfo As CellHitTestInfo = DirectCast(hitInfo, CellHitTestInfo)
            If cellInfo.Area = SpreadArea.RowHeader Then
                Return cellInfo.RowIndex
            End If
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Same as MouseHitRowHead but for the column header, returning the column index or -1.
    ''' </summary>
    Public Function MouseHitColHead(ByVal gcss As GcSpreadGrid, ByVal e As MouseButtonEventArgs) As Integer
        Dim hitInfo As HitTestInfo = gcss.HitTest(e.GetPosition(gcss))
        If TypeOf hitInfo Is CellHitTestInfo Then
            Dim cellInfo As CellHitTestInfo = DirectCast(hitInfo, CellHitTestInfo)
            If cellInfo.Area = SpreadArea.ColumnHeader Then
                Return cellInfo.ColumnIndex
            End If
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Takes a HitTestInfo the caller already computed and returns it as CellHitTestInfo only when
    ''' it lies in the cell area; headers and non-cell hits give Nothing.
    ''' </summary>
    Public Function MouseHitCells(ByVal gcss As GcSpreadGrid, ByVal e As HitTestInfo) As CellHitTestInfo
        Dim hitInfo As HitTestInfo = e
        If TypeOf hitInfo Is CellHitTestInfo Then
            Dim cellInfo As CellHitTestInfo = DirectCast(hitInfo, CellHitTestInfo)
            If cellInfo.Area = SpreadArea.Cells Then
                Return cellInfo
            End If
        End If
        Return Nothing
    End Function

End Class

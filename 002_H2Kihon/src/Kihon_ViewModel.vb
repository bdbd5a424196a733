' Holds the basic-information selections of a design document (orderer, calculation setting,
' unit-price date, unit-price area, work-rate year) and builds the lists the screen shows from
' them. Shared datasets, logs and culture are fetched from the application's property bag by key
' when an instance is created. Selected_単価適用日 has no storage of its own and goes through the
' unit-price detail view model that each constructor creates. GetList_単価地区_ComboBox and
' GetList_設定内容 read the current selections, so those must be set first; on an exception both log a
' warning and return False. Read自動読込歩掛年度 does nothing unless the design-document constructor
' supplied an instance.
Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports H2.Kihon.Kihon_Model
Imports SkClasses.WPF.Commands
Imports H2Classes.ViewModel
Imports SkClasses.WPF.Collections
Imports H2Classes.Model
Imports H2Classes.WPF.Design
Imports System.Globalization
Imports SkClasses.Common.SkLog
Imports H2Classes.Model.Kihon_Model

Partial Public Class Kihon_ViewModel
    Implements IDisposable

    ''' <summary>
    ''' Each shared object is looked up by key in Application.Current.Properties when the instance
    ''' is constructed; TryCast yields Nothing if the key is absent or holds a different type.
    ''' </summary>
    Private Gloval_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(System.Windows.Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Private Global_Variable As Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), Global_Variable)
    Private Global_CultureInfo As CultureInfo = TryCast(System.Windows.Application.Current.Properties("ci"), CultureInfo)
    ''' <summary>
    ''' These two logs receive the warning written by the catch blocks of the GetList methods.
    ''' </summary>
    Protected myEventlog As SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SKEventLog)
    Protected myFilelog As SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SKFileLog)

    Private _dsSys As DataSet_Sys = TryCast(System.Windows.Application.Current.Properties("dataset_sys"), DataSet_Sys)
    Private _dsHyoujyun As DataSet_Hyoujyun = TryCast(System.Windows.Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
    Private _dsUser As DataSet_User = TryCast(System.Windows.Application.Current.Properties("dataset_user"), DataSet_User)
    Private _dsSonota As DataSet_Sonota = TryCast(System.Windows.Application.Current.Properties("dataset_sonota"), DataSet_Sonota)
    Friend _lstTankaSyurui As List(Of Row_TankaSyurui) = TryCast(System.Windows.Application.Current.Properties("lst_tankasyurui"), List(Of Row_TankaSyurui))
    Friend _lstTankaName As List(Of Row_TankaName) = TryCast(System.Windows.Application.Current.Properties("lst_tankaname"), List(Of Row_TankaName))

    Friend T030_設計書インスタンス As ViewModel_T030_設計書
    ''' <summary>
    ''' Created eagerly; get環境設定 fills this same instance through Fill_And_SetInstance.
    ''' </summary>
    Private __ViewModel_環境設定 As ViewModel_環境設定 = New ViewModel_環境設定
    Friend Property _ViewModel_環境設定 As ViewModel_環境設定
        Get
            Return __ViewModel_環境設定
        End Get
        Set(value As ViewModel_環境設定)
            __ViewModel_環境設定 = value
        End Set
    End Property

    Friend _Kihon_ViewModel_単価詳細設定 As Kihon_ViewModel_単価詳細設定

    Public Selected_発注者マスター As row_HaccyuusyaMaster = New row_HaccyuusyaMaster
    ''' <summary>
    ''' 計算設定は２か所使用している。
    ''' １．単価詳細設定ウインドウ
    ''' ２．経費項目画面の発注者設定
    ''' この２つは、別インスタンスなので、ViewModelの中の用意された「計算設定」は独立しており、
    ''' 内容更新はイベント設定で行っており、
    ''' 「カスタマイズ」に対する説明も、UC_経費項目の中に記載している
    ''' </summary>
    Private _Selected_計算設定 As Row_KeisanSetteiMaster = New Row_KeisanSetteiMaster

    Friend Property Selected_計算設定 As Row_KeisanSetteiMaster
        Get
            Return _Selected_計算設定
        End Get
        Set(value As Row_KeisanSetteiMaster)
            _Selected_計算設定 = value
        End Set
    End Property

    ''' <summary>
    ''' Does not replace _Selected_計算設定 but updates it in place. A leading "-" on the argument's ID
    ''' marks a customized setting: "-12" sets the flag True and this object's ID to "12" (TrimStart
    ''' removes every leading dash, so "--12" also gives "12"). Without the dash the flag becomes
    ''' False and this object's ID is left as it was. The filter keyword is copied in both cases,
    ''' and a Nothing argument changes nothing.
    ''' </summary>
    Public Function set計算設定カスタマイズ(Selected_計算設定 As Row_KeisanSetteiMaster)
        If Selected_計算設定 IsNot Nothing Then
            If Selected_計算設定.ID.StartsWith("-") Then
                _Selected_計算設定.カスタマイズされている = True
                _Selected_計算設定.ID = Selected_計算設定.ID.TrimStart("-"c)
            Else
                _Selected_計算設定.カスタマイズされている = False
            End If
            _Selected_計算設定.経費区分_絞込キーワード = Selected_計算設定.経費区分_絞込キーワード
        End If
    End Function

    ''' <summary>
    ''' Reads and writes the detail view model directly, so the value is shared with that window
    ''' rather than held here.
    ''' </summary>
    Friend Property Selected_単価適用日 As Integer
        Get
            Return _Kihon_ViewModel_単価詳細設定.selected単価適用日
        End Get
        Set(value As Integer)
            _Kihon_ViewModel_単価詳細設定.selected単価適用日 = value
        End Set
    End Property

    Friend Selected_単価地区 As Row_Select_Base = New Row_Select_Base

#Region "歩掛年度関連プロパティ定義 2022-12-23"

    Private _Selected_歩掛年月日 As Row_歩掛年月日
    Friend Property Selected_歩掛年月日 As Row_歩掛年月日
        Get
            Return _Selected_歩掛年月日
        End Get
        Set(value As Row_歩掛年月日)
            _Selected_歩掛年月日 = value
        End Set
    End Property

    '丁張 2023 8/15
    Private _Selected_歩掛年度 As String
    Friend Property Selected_歩掛年度 As String
        Get
            Return _Selected_歩掛年度
        End Get
        Set(value As String)
            _Selected_歩掛年度 = value
        End Set
    End Property

    '積／実歩掛年度 2023/8/15
    Private _Selected_工種別歩掛年度 As String
    Friend Property Selected_工種別歩掛年度 As String
        Get
            Return _Selected_工種別歩掛年度
        End Get
        Set(value As String)

            _Selected_工種別歩掛年度 = value
        End Set
    End Property
    ''' <summary>
    ''' 「測量設計書」では当然使わないので、使用できない
    ''' </summary>
    Friend Property Enable工種別歩掛年度 As Boolean = False
#End Region

    ''' <summary>
    ''' ２４時間稼働日、盛土区分、一般運転手、自走式・・・、積上げ補正区分（新）などが入っている
    ''' </summary>
    Friend Property Selected_週休補正区分 As String

    ''' <summary>
    ''' Keys compare case-insensitively under the current culture; the setter below keeps that
    ''' comparer.
    ''' </summary>
    Private _Selected_週休補正係数Dictionary As New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)

    ''' <summary>
    ''' Selected_週休補正係数の円滑化対応
    ''' 
    ''' 一番大元は、Row_JyutyuFile_easy を修正した事、
    ''' これにより、Write側で、VCSV系データの場合、Dictionary/Byte[]を渡せるようになった事、
    ''' 
    ''' 従って、Read側で、Dataset_easy で T030_O020_単価詳細設定_週休補正 をDictionaly/Byte[]で受ければよかった
    ''' 
    ''' 
    ''' </summary>
    Public Property Selected_週休補正係数Dictionary As Dictionary(Of String, String)
        Get
            Return _Selected_週休補正係数Dictionary
        End Get
        Set(value As Dictionary(Of String, String))
            ' Nothing is stored as is. Otherwise the entries are copied into a new dictionary, so
            ' later changes to the caller's dictionary do not reach this one; keys that differ
            ' only in case make the copy throw ArgumentException.
            If IsNothing(value) Then
                _Selected_週休補正係数Dictionary = Nothing
                Return
            End If
            _Selected_週休補正係数Dictionary = New Dictionary(Of String, String)(value, StringComparer.CurrentCultureIgnoreCase)
        End Set
    End Property

    ''' <summary>
    ''' Selected_経費区分 の円滑化対応
    ''' </summary>
    Friend Selected_経費区分 As Row_KeihikubunMaster = New Row_KeihikubunMaster

    Friend Selected_帳票パターン As Row_CyouhyouPatternMaster = New Row_CyouhyouPatternMaster

    Friend _lstBugakariNengetu_ComboBox_旧仕様 As New List(Of row_BugakariNengetu_ComboBox)

    Friend _lst単価適用日_ComboBox As New List(Of row_単価適用日_ComboBox)
    Friend _lst単価地区 As New List(Of Row_Select_Base)
    ''' <summary>
    ''' GetList_設定内容 searches this collection by 工事情報_項目名 to fill the construction-name, place and
    ''' date cells.
    ''' </summary>
    Friend WithEvents _clt工事情報 As New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Row_工事情報)
    Friend _clt設定内容 As New ObservableCollection(Of row_設定内容)

#Region "自動読込に使用"

    ''発注者の自動読込に使う

    ''単価適用日については、int型であり、DateTypeからInt型に変換するためのロジック


#End Region

#Region "自動読込に使用 : 基本情報タブ必須 "

#End Region

#Region "自動読込に使用　: 歩掛年度り用意される"

    ''' <summary>
    ''' 自動読込関連は作り直し
    ''' 「歩掛年度チェック」
    ''' 「積算基準書適用年度版」
    ''' は直接自動読込はせず、Kihon_Vmのインスタンスを作る際に発注図書情報を見て引き取り用意する。
    ''' </summary>
    Protected _自動読込_歩掛年月日 As String '取得後実行

#End Region

    Private disposedValue As Boolean

    ''' <summary>
    ''' Both constructors create the unit-price detail view model, which Selected_単価適用日 depends on.
    ''' </summary>
    Public Sub New()
        _Kihon_ViewModel_単価詳細設定 = New Kihon_ViewModel_単価詳細設定
    End Sub

    ''' <summary>
    ''' 設計書ViewModelからのインスタンスを生成するためのコンストラクター
    ''' </summary>
    ''' <param name="設計書ViewModel"></param>
    Public Sub New(設計書ViewModel As ViewModel_T030_設計書)
        _Kihon_ViewModel_単価詳細設定 = New Kihon_ViewModel_単価詳細設定
        ' Read自動読込歩掛年度 needs this reference; the parameterless constructor leaves it Nothing.
        T030_設計書インスタンス = 設計書ViewModel
    End Sub

    ''' <summary>
    ''' 歩掛年度系の自動読込処理
    ''' </summary>
    Public Sub Read自動読込歩掛年度()
        ' Without a design document or its data, neither the auto-read flag nor the
        ' standard-edition value is touched.
        If Me.T030_設計書インスタンス Is Nothing Then Return
        If Me.T030_設計書インスタンス._T030_設計書 Is Nothing Then Return

        '歩掛年度の自動読込を実施するか否かの設定となる「歩掛年月を自動読込(true/false)」のセット
        自動読込_歩掛年度チェック = Not String.IsNullOrWhiteSpace(T030_設計書インスタンス._T030_設計書.T030_M900_自動読込歩掛年月)


        '基本情報タブ、発注者一覧での内容読込、単価適用日の歩掛年度欄で利用するための適用年版（西暦年）値の取得
        '2023/09/11　年度または年版

        Dim 自動読込されている基本情報タブの設定内容 = Get自動読込発注図書値Dictionary(T030_設計書インスタンス._T030_設計書.T030_M900_自動読込基本情報)

        ' If the auto-read dictionary is missing or lacks the key, 自動読込_積算基準書適用年版 keeps its
        ' previous value.
        If 自動読込されている基本情報タブの設定内容 Is Nothing Then Return
        If Not 自動読込されている基本情報タブの設定内容.ContainsKey("積算基準書適用年版") Then Return
        自動読込_積算基準書適用年版 = CStr(自動読込されている基本情報タブの設定内容("積算基準書適用年版"))


    End Sub

    Friend Function get環境設定()
        _ViewModel_環境設定.Fill_And_SetInstance()
    End Function

    Friend Function GetList_単価地区_ComboBox() As Boolean

        Dim coll As IEnumerable(Of Row_TankaName)
        Dim resultColl As IEnumerable(Of Row_TankaName)

        Try

            ' Cleared before the query, so a failure part way through leaves a partly filled list
            ' and returns False.
            _lst単価地区.Clear()

            ' Starts from the area names of the latest areas only, keeping those whose unit-price
            ' type matches the orderer's standard type; the query is deferred until ToList below.
            coll = New ViewModel_Tanka().GetList_TankaName_最新地区のみ.Where(
            Function(c) c.TankaSyuruiNo = Selected_発注者マスター.get基準_単価種類No
        )

            '○発注者が数種類の課単価に対応する場合、前段で単価種類を絞り込む

            If Selected_発注者マスター IsNot Nothing AndAlso Not String.IsNullOrEmpty(Selected_発注者マスター.ID) _
        AndAlso Not String.IsNullOrEmpty(Selected_発注者マスター.地区コード) Then
                ' The orderer's area codes are a semicolon-separated list: "13;14" keeps only rows
                ' whose area code is 13 or 14. Without an orderer ID or area code, every area of
                ' the type is kept.
                Dim 発注者の地区コード = Selected_発注者マスター.地区コード.Split(";"c)

                coll = coll.Where(Function(a) 発注者の地区コード.Any(Function(b) b = a.TableName_地区コード))
            End If

            ' Sorted by area code, then Distinct removes duplicates according to Row_TankaName's
            ' own equality.
            resultColl = coll.OrderBy(Function(a) a.TableName_地区コード).Distinct

            ' Each remaining row becomes a combo entry with the area code as ID and the area name
            ' as Name.
            For Each item In resultColl.ToList
                Dim tmp = New Row_Select_Base
                tmp.ID = item.TableName_地区コード
                tmp.Name = item.ChikuName

                _lst単価地区.Add(tmp)

            Next

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    Friend Function GetList_設定内容() As Boolean
        Try

            _clt設定内容.Clear()

            ' Input dates are parsed with a Japanese culture set to the Gregorian calendar, so
            ' western years are read; output is formatted with the shared culture, where "gg"
            ' prints the era.
            Dim dateStr As New CultureInfo("ja-JP", False)
            dateStr.DateTimeFormat.Calendar = New GregorianCalendar()

            Dim str発注者 = ""
            ' The orderer name is shown only when the orderer has a calculation-setting rule.
            If Selected_発注者マスター.KeisanSetteiRule IsNot Nothing Then
                str発注者 = Selected_発注者マスター.Name
            End If

            Dim str計算設定 = ""
            If Selected_計算設定 IsNot Nothing Then
                str計算設定 = Selected_計算設定.Name
            End If

            Dim str単価適用日 = ""

            ' The unit-price date is an integer year and month: 202304 is formatted as
            ' "2023/04/01", parsed, then printed as era, year and month. Values of 1998 or less
            ' leave the cell blank.
            If Selected_単価適用日 > 1998 Then
                str単価適用日 = Date.Parse(Format(Selected_単価適用日, "0000/00/'01'"), dateStr).ToString("gg yy年度MM月", Global_CultureInfo)
            End If
            Dim str単価地区 = ""
            If Selected_単価地区 IsNot Nothing Then
                str単価地区 = Selected_単価地区.Name
            End If
            Dim str工事名1 = ""
            ' The first item with this name wins. If there is no item, the cell stays blank.
            Dim FItem As Row_工事情報 = _clt工事情報.Where(Function(c) c.工事情報_項目名 = "工事名1").FirstOrDefault
            If FItem IsNot Nothing Then
                str工事名1 = FItem.工事情報_項目値
            End If

            Dim str工事場所 = ""
            FItem = _clt工事情報.Where(Function(c) c.工事情報_項目名 = "工事場所").FirstOrDefault
            If FItem IsNot Nothing Then
                str工事場所 = FItem.工事情報_項目値
            End If

            Dim str入札日 = ""
            FItem = _clt工事情報.Where(Function(c) c.工事情報_項目名 = "入札日").FirstOrDefault
            ' IsDate guards the parse; a missing or non-date value leaves the cell blank instead
            ' of throwing.
            If FItem IsNot Nothing AndAlso IsDate(FItem.工事情報_項目値) Then
                str入札日 = Date.Parse(FItem.工事情報_項目値, dateStr).ToString("ggyy年度MM月dd日", Global_CultureInfo)
            End If

            Dim str工期開始 = ""
            FItem = _clt工事情報.Where(Function(c) c.工事情報_項目名 = "工期開始").FirstOrDefault
            If FItem IsNot Nothing AndAlso IsDate(FItem.工事情報_項目値) Then
                str工期開始 = Date.Parse(FItem.工事情報_項目値, dateStr).ToString("ggyy年度MM月dd日", Global_CultureInfo)
            End If

            Dim str工期終了 = ""
            FItem = _clt工事情報.Where(Function(c) c.工事情報_項目名 = "工期終了").FirstOrDefault
            If FItem IsNot Nothing AndAlso IsDate(FItem.工事情報_項目値) Then
                str工期終了 = Date.Parse(FItem.工事情報_項目値, dateStr).ToString("ggyy年度MM月dd日", Global_CultureInfo)
            End If


            ' Five rows, each pairing a basic-information label and value on the left with a
            ' construction-information label and value on the right, in this fixed order.
            _clt設定内容.Add(New row_設定内容("発注者", str発注者, "工事名", str工事名1))
            _clt設定内容.Add(New row_設定内容("計算設定", str計算設定, "工事場所", str工事場所))

            _clt設定内容.Add(New row_設定内容("単価適用日", str単価適用日, "入札日", str入札日))
            _clt設定内容.Add(New row_設定内容("単価地区", str単価地区, "工期開始", str工期開始))
            ' The work-rate year is shown as stored, without date formatting.
            _clt設定内容.Add(New row_設定内容("歩掛年度", Selected_歩掛年度, "工期終了", str工期終了))

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try
    End Function

#Region "単価適用日"

    ''' <summary>
    ''' 単価適用日の戻り値は保留 2023/06/13
    ''' </summary>
    ''' <param name="lstTankaTekiyoubi_ComboBox"></param>
    ''' <returns></returns>
    Friend Function GetList_単価適用日_ComboBox(ByRef lstTankaTekiyoubi_ComboBox As List(Of row_単価適用日_ComboBox), strSaiyou As String)
        ' Delegates to a fresh instance of the library Kihon_ViewModel, passing the current
        ' orderer; the ByRef list is passed on, and that call's result is returned unchanged.
        Dim vm = New H2Classes.ViewModel.Kihon_ViewModel
        Return vm.GetList_単価適用日_ComboBox(lstTankaTekiyoubi_ComboBox, strSaiyou, Selected_発注者マスター)

    End Function

#End Region

End Class

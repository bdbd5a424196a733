' Builds and holds the calculation-setting data for one of several sources: a design/estimate
' number pair, the T030/T031 design-book view models, a Row_KeisanSetteiMaster, or a parameter
' dictionary for line-item modes. Each overloaded constructor first runs the parameterless one,
' then records _Mode and the design/estimate numbers, calls Load計算設定説明 where its branch does,
' loads settings from its source, calls Set率掛け設定モード and sets the 明細Type to "内訳". _Mode, fixed at
' construction, later steers the save-time check and the contents of the rounding-choice lists.
' The logs, Global_Variable and _dataset_Sonota are read from Application.Current.Properties.
#Region "Imports"

Imports System.ComponentModel
Imports System.Windows
Imports H2.Common
Imports H2.Model
Imports H2.Select
Imports H2.Kaisetsu
Imports H2Classes.Model
Imports H2Classes.ViewModel

Imports H2.ViewModel
Imports SkClasses

Imports H2.Kihon.H2PrepFunciton


#End Region

''' <summary>
''' 設計Module移行用モジュール
''' </summary>
''' <remarks></remarks>

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements INotifyPropertyChanged, IDisposable

#Region "コンストラクタとメンバー"

    ''' <summary>
    ''' TryCast yields Nothing when the property is missing or of another type, so these fields may
    ''' be Nothing; the master constructor tests Global_Variable for exactly that case.
    ''' </summary>
    Protected myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Protected myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)

    Protected Global_Variable As H2Classes.Model.Global_Variable = TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
    Protected _dataset_Sonota As H2Classes.Model.DataSet_Sonota = TryCast(Application.Current.Properties("dataset_sonota"), H2Classes.Model.DataSet_Sonota)

    Public Event 内訳レベル明細サンプルCollectionChanged As 内訳レベル明細サンプルCollectionChangedEventHandler

#End Region 'コンストラクタとメンバー

#Region "プロパティー"

    ''' <summary>
    ''' Row whose 設定値 the property below exposes; with no current row the property returns an empty
    ''' string instead of throwing.
    ''' </summary>
    Protected _current端数処理中計算設定明細 As Row_KeisanSettei_Meisai

    ''' <summary>
    ''' Set to "基本", "マスタ" or the caller's SetteiMode by the matching constructor; the
    ''' design/estimate-number constructor leaves it Nothing, so the mode checks in this class match
    ''' nothing there.
    ''' </summary>
    Private _Mode As String

    Public ReadOnly Property Current端数処理中計算設定明細設定値 As String
        Get
            If _current端数処理中計算設定明細 Is Nothing Then
                Return ""
            End If
            Return _current端数処理中計算設定明細.設定値
        End Get
    End Property
    Public ReadOnly Property Mode As String
        Get
            Return _Mode
        End Get
    End Property

    Private _dicPrm明細 As Dictionary(Of String, Object)
    Protected _vm_T030_設計書 As ViewModel_T030_設計書
    Protected _vm_T031_設計書_積算 As ViewModel_T031_設計書_積算

    ''' <summary>
    ''' Filled on first use by Creat特殊端数処理 and reused afterwards.
    ''' </summary>
    Private _dic特殊端数処理 As Dictionary(Of String, String) = Nothing

#End Region

#Region "フィールド"

    Protected _L000_SekkeisyoNo As Integer  ''22/05/19
    Protected _L001_SekisanNo As Integer  ''22/05/19

    Protected _歩掛年月日 As DateTime
    Protected _blnタイヤ損耗費引継ぎ As Boolean = False

    Protected _Current計算設定TabIndex As Integer = 10
    Protected _Current計算設定SubTabIndex As Integer = 0


    Protected _Current計算設定端数処理Index As Integer = 0
    ''' <summary>
    ''' マスタの場合
    ''' </summary>
    ''' <remarks></remarks>

    Private _計算設定マスタ As Row_Select_Base

    '20160608
    Protected _検索Index As Integer
    Protected _検索Index_端数処理 As Integer
    Protected _vm明細種類別端数処理 As Kihon_ViewModel_明細種類別端数処理

    Private _ErrorMessageエイリアス関数 As String = Nothing
    Private _ErrorTitleエイリアス関数 As String = Nothing

#End Region

#Region "コンストラクタ"


    Public Sub New()
        Sakusei_dicHasuKeta()
        _Current計算設定TabIndex = 10 '20200428 計算設定編集区分が基本設計書用にExcel設定を追加した　暫定対応（基本設計書は読み込みの前にスタートするため)

        '20130126  20130206
        _歩掛年月日 = Today

        ' Both search positions start at -1 before any search has run.
        _検索Index = -1
        _検索Index_端数処理 = -1

    End Sub

    ''' <summary>
    ''' Keeps the two numbers, then loads settings from the work data only when
    ''' Global_Variable.Sekkeisyo_Data is False; otherwise the settings are not loaded here.
    ''' </summary>
    Public Sub New(SekkeisyoNo As Integer, SekisanNo As Integer)
        Me.New()
        _L000_SekkeisyoNo = SekkeisyoNo
        _L001_SekisanNo = SekisanNo

        Load計算設定説明()

        If Global_Variable.Sekkeisyo_Data = False Then
            GetKeisanSettei_Sagyo(SekkeisyoNo, SekisanNo)
        End If


        Set率掛け設定モード()
        Current計算設定_端数処理設定_明細Type = "内訳"
    End Sub


    ''' <summary>
    ''' Design-book mode: numbers and view models are copied only when the T030 row exists, but the
    ''' settings are loaded from the view models either way, so the numbers stay 0 when it is
    ''' absent.
    ''' </summary>
    Public Sub New(vm設計書T030 As ViewModel_T030_設計書, vm設計書T031 As ViewModel_T031_設計書_積算)
        Me.New()

        _Mode = "基本"
        If vm設計書T030._T030_設計書 IsNot Nothing Then

            _L000_SekkeisyoNo = vm設計書T030._T030_設計書.設計書No   '20220519
            _L001_SekisanNo = vm設計書T030._T030_設計書.積算ID   '20220519

            _vm_T030_設計書 = vm設計書T030
            _vm_T031_設計書_積算 = vm設計書T031

            ' 明細種類リスト is read from the "直工機能設定" section of the T030 parameter-center setting and
            ' turned back into keys.
            Dim ss As New SkClasses.Common.SkStringMath.SkStringData
            明細種類リスト = ss.KeywordHenkanToKey(ss.Get_dicserializeValue(vm設計書T030._T030_設計書.T030_M900_パラメータセンタ設定, "直工機能設定", "明細種類リスト"))
        End If

        Load計算設定説明()

        GetKeisanSettei_ViewModel設計書(vm設計書T030, vm設計書T031)

        Set率掛け設定モード()
        Current計算設定_端数処理設定_明細Type = "内訳"

    End Sub

    ''' <summary>
    ''' Master mode. Editability is decided before loading. With no Global_Variable it is editable.
    ''' In 代理店 mode, 代理店 data is read-only unless Can強制編集Mode allows it, and other data is editable.
    ''' In any other mode CanUserEditable alone decides.
    ''' </summary>
    Public Sub New(rowKeisanSetteiMaster As Row_KeisanSetteiMaster)
        Me.New()

        _Mode = "マスタ"
        _計算設定マスタ = rowKeisanSetteiMaster

        If Global_Variable Is Nothing Then
            IsReadOnly = False
        Else
            If Global_Variable.Program_Mode = ProgramMode.代理店 Then
                If rowKeisanSetteiMaster.Is代理店data Then
                    IsReadOnly = True
                    If rowKeisanSetteiMaster.Can強制編集Mode Then '管理者変更モード
                        IsReadOnly = False
                    End If
                Else
                    IsReadOnly = False
                End If
            Else
                If rowKeisanSetteiMaster.CanUserEditable Then
                    IsReadOnly = False
                Else
                    IsReadOnly = True
                End If
            End If

        End If

        ' Numbers are taken only when the master row carries a T030 row; the load below still runs
        ' with whatever rows it has.
        If rowKeisanSetteiMaster.Row_T030_設計書 IsNot Nothing Then

            _L000_SekkeisyoNo = rowKeisanSetteiMaster.Row_T030_設計書.設計書No   '20250305
            _L001_SekisanNo = rowKeisanSetteiMaster.Row_T030_設計書.積算ID   '20250305

        End If

        Load計算設定説明()

        GetKeisanSettei_Row_設計書(rowKeisanSetteiMaster.Row_T030_設計書, rowKeisanSetteiMaster.Row_T031_設計書_積算)

        Set率掛け設定モード()
        Current計算設定_端数処理設定_明細Type = "内訳"

    End Sub


    ''' <summary>
    ''' Only the listed modes load anything; any other SetteiMode leaves just the defaults from the
    ''' parameterless constructor and the stored _Mode.
    ''' </summary>
    Public Sub New(SetteiMode As String, dicPrm As Dictionary(Of String, Object))
        Me.New()

        _Mode = SetteiMode

        Select Case _Mode
            Case "明細"

                Load計算設定説明()


                _dicPrm明細 = dicPrm
                GetKeisanSettei_Dic_明細(dicPrm)     'EH_Meisai 工種、ID、明細No,単価名(現在はPropレベル名値)必須
                ''基本設計書タイトルー用の直工設定タッチなど　20131129　20131206
                Set率掛け設定モード()
                Current計算設定_端数処理設定_明細Type = "内訳"

            Case "明細項目別", "明細プロパティ項目別"
                Load計算設定説明()


                _dicPrm明細 = dicPrm
                GetKeisanSettei_Dic_明細_項目別(dicPrm)   ''そのまま、これを使う 20111126　20120304
                ''基本設計書タイトルー用の直工設定タッチなど　20131129　20131206
                Set率掛け設定モード()
                ' Tab index 0 here overrides the 10 set by the parameterless constructor.
                _Current計算設定TabIndex = 0
                Current計算設定_端数処理設定_明細Type = "内訳"

            Case "明細種類別端数処理", "明細種類別端数処理編集"
                Load計算設定説明()

                _dicPrm明細 = dicPrm

                '.内訳空白の項目は、明細種類別指定の場合
                GetKeisanSettei_Dic_ForEH_MeisaiSyuruiBetsu(dicPrm)
                'CurrentDataContextのTypeはないので設定
                IsReadOnly = False
                Set率掛け設定モード()
                _Current計算設定TabIndex = 0
                Current計算設定_端数処理設定_明細Type = "内訳"
        End Select

    End Sub


#End Region

#Region "ボタンコマンド　保存時チェック"

    ''' <summary>
    ''' Returns True only in "明細" mode when 諸雑費有効桁 has a value while 小数端数処理 is blank; every other
    ''' mode and combination returns False.
    ''' </summary>
    Public Function CheckInputMeisaiSettei() As Boolean
        Dim ret As Boolean = False

        Select Case Me._Mode
            Case "明細"

                Dim r端数処理_単位当り_小数端数処理 = (From a In _KeisanSettei_MeisaiCollection Where a.名称_ID = "表題_単位当たり_小数端数処理").FirstOrDefault
                Dim r端数処理_単位当り_諸雑費有効桁 = (From a In _KeisanSettei_MeisaiCollection Where a.名称_ID = "表題_単位当たり_諸雑費有効桁").FirstOrDefault

                ' For example, 諸雑費有効桁 "3" with 小数端数処理 "" gives True; both filled, or both blank,
                ' gives False.
                If String.IsNullOrWhiteSpace(r端数処理_単位当り_諸雑費有効桁.設定値) = False AndAlso String.IsNullOrWhiteSpace(r端数処理_単位当り_小数端数処理.設定値) Then
                    ret = True
                End If
        End Select

        Return ret
    End Function
#End Region

#Region "共通関数"

    ''' <summary>
    ''' Builds once the map from rounding formula (key) to display label (value); later calls keep
    ''' the existing map.
    ''' </summary>
    Private Sub Creat特殊端数処理()
        If _dic特殊端数処理 Is Nothing Then
            _dic特殊端数処理 = New Dictionary(Of String, String)
            _dic特殊端数処理.Clear()
            ' The key formula is evaluated as written, inner step first. For instance
            ' "切り捨て(四捨五入(数値, 1), 0)" rounds to one decimal place, then truncates to an integer,
            ' which its label names as second-decimal rounding then decimal truncation.
            _dic特殊端数処理.Add("切り捨て(有効桁(数値, 3, '四捨五入'), 0)", "有効3桁四捨五入小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(有効桁(数値, 3, '切り上げ'), 0)", "有効3桁切り上げ小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(有効桁(数値, 3, '切り捨て'), 0)", "有効3桁切り捨て小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(有効桁(数値, 4, '四捨五入'), 0)", "有効4桁四捨五入小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(有効桁(数値, 4, '切り上げ'), 0)", "有効4桁切り上げ小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(有効桁(数値, 4, '切り捨て'), 0)", "有効4桁切り捨て小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(四捨五入(数値, 1), 0)", "小数第２位四捨五入小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(切り上げ(数値, 1), 0)", "小数第２位切り上げ小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(切り捨て(数値, 1), 0)", "小数第２位切り捨て小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(四捨五入(数値, 2), 0)", "小数第３位四捨五入小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(切り上げ(数値, 2), 0)", "小数第３位切り上げ小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(切り捨て(数値, 2), 0)", "小数第３位切り捨て小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(四捨五入(数値, 3), 0)", "小数第４位四捨五入小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(切り上げ(数値, 3), 0)", "小数第４位切り上げ小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(切り捨て(数値, 3), 0)", "小数第４位切り捨て小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(四捨五入(数値, 4), 0)", "小数第５位四捨五入小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(切り上げ(数値, 4), 0)", "小数第５位切り上げ小数切り捨て")
            _dic特殊端数処理.Add("切り捨て(切り捨て(数値, 4), 0)", "小数第５位切り捨て小数切り捨て")


        End If

    End Sub

    ''' <summary>
    ''' Builds the choice list for a rounding item; the T400 rows pass through リスト表示判定 with 表示区分 and
    ''' the Index value of リスト表示区分. Any other KomokuName returns an empty list.
    ''' </summary>
    Friend Function Get_選択リスト端数処理Parameter(KomokuName As String, 表示区分 As String) As List(Of 端数処理方法Parameter)
        Dim リスト As New List(Of 端数処理方法Parameter)
        Select Case KomokuName

            Case "小数端数処理" '(koumokuName, "元単位当り数量小数端数処理"), (koumokuName, "単位当り数量小数端数処理"), (koumokuName, "数量計算小数端数処理", (koumokuName, "単位当り単価小数端数処理"), (koumokuName, "単価計算小数端数処理")

                Dim Ｔ400リスト = Get_端数処理選択リストFromT400()

                For Each T400Row In Ｔ400リスト
                    If リスト表示判定(T400Row.M900_M_予備1, 表示区分, リスト表示区分.Index) = True Then
                        Dim Ｒ端数処理Parameter As New 端数処理方法Parameter
                        ' Rows numbered below 3 get "小数第１位" prefixed to their list text, so row 2
                        ' displays "小数第１位" followed by its A010_リストデータ; the value is always the
                        ' row number.
                        If T400Row.L003_行 < 3 Then
                            Ｒ端数処理Parameter.名称 = "小数第１位" & T400Row.A010_リストデータ
                        Else
                            Ｒ端数処理Parameter.名称 = T400Row.A010_リストデータ
                        End If
                        Ｒ端数処理Parameter.Value = T400Row.L003_行
                        リスト.Add(Ｒ端数処理Parameter)
                    End If
                Next




            Case "明細種類別小数端数処理"
                Dim Ｔ400リスト = Get_端数処理選択リストFromT400()

                Dim dic As New Dictionary(Of String, String)


                ' "設定しない" is always the first choice in this list, with the same text as name and
                ' value.
                Dim Ｒ端数処理Parameter_dumy As New 端数処理方法Parameter
                Ｒ端数処理Parameter_dumy.名称 = "設定しない"
                Ｒ端数処理Parameter_dumy.Value = "設定しない"
                リスト.Add(Ｒ端数処理Parameter_dumy)
                dic.Add("設定しない", "設定しない")
                For Each T400Row In Ｔ400リスト
                    If リスト表示判定(T400Row.M900_M_予備1, 表示区分, リスト表示区分.Index) = True Then
                        Dim Ｒ端数処理Parameter As New 端数処理方法Parameter
                        Ｒ端数処理Parameter.名称 = T400Row.A010_リストデータ
                        Ｒ端数処理Parameter.Value = T400Row.L003_行
                        リスト.Add(Ｒ端数処理Parameter)
                        ' The dictionary is keyed by list text, so two visible rows with the same
                        ' text make Add throw.
                        dic.Add(T400Row.A010_リストデータ, T400Row.L003_行)

                    End If
                Next


                ' The special truncation formulas are added only in "明細" and "明細プロパティ項目別" modes,
                ' with the formula as the value and the label as the name; "計算式" is then appended
                ' last in every mode.
                If _Mode = "明細" OrElse _Mode = "明細プロパティ項目別" Then
                    Creat特殊端数処理()
                    For Each kvp In _dic特殊端数処理
                        If String.IsNullOrEmpty(kvp.Value) = False Then
                            リスト.Add(New 端数処理方法Parameter With {.名称 = kvp.Value, .Value = kvp.Key})
                        End If
                    Next
                End If

                リスト.Add(New 端数処理方法Parameter With {.名称 = "計算式", .Value = "計算式"})


            Case "明細種類別明細単価小数端数処理"

                Dim Ｔ400リスト = Get_端数処理選択リストFromT400()



                Dim dic As New Dictionary(Of String, String)

                For Each T400Row In Ｔ400リスト
                    If リスト表示判定(T400Row.M900_M_予備1, 表示区分, リスト表示区分.Index) = True Then
                        Dim Ｒ端数処理Parameter As New 端数処理方法Parameter
                        Ｒ端数処理Parameter.名称 = T400Row.A010_リストデータ
                        Ｒ端数処理Parameter.Value = T400Row.L003_行
                        リスト.Add(Ｒ端数処理Parameter)
                        ' Same list text again throws; this dictionary is what the merge below
                        ' uses to skip names already present.
                        dic.Add(T400Row.A010_リストデータ, T400Row.L003_行)

                    End If
                Next

                ' The per-line-type view model is created on first need and kept in the field for
                ' later calls.
                If _vm明細種類別端数処理 Is Nothing Then
                    _vm明細種類別端数処理 = New Kihon_ViewModel_明細種類別端数処理
                End If


                ' Each per-line-type option whose name is not already among the T400 texts is
                ' appended, with its name used as the value too.
                For Each Ri In _vm明細種類別端数処理.Get端数処理Parameter
                    If dic.ContainsKey(Ri.名称) = False Then
                        Dim Ｒ端数処理Parameter As New 端数処理方法Parameter
                        Ｒ端数処理Parameter.名称 = Ri.名称
                        Ｒ端数処理Parameter.Value = Ri.名称
                        リスト.Add(Ｒ端数処理Parameter)
                    End If

                Next


        End Select


        ' Options keep the order they were added in: placeholder or T400 rows first, then formulas
        ' or merged options, then "計算式" where added.
        Return リスト
    End Function


#End Region

End Class

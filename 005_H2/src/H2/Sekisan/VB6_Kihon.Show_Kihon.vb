Option Strict Off
Imports H2Classes.Model
Imports H2Classes.ViewModel

Namespace H2.Sekisan
    Partial Public Class VB6_Kihon

        ''' <summary>
        ''' The dispatcher behind Show_Kihon(Scripting.Dictionary), Show_Kihon_OrderedDictionary and
        ''' Getパラメータセンタ設定値優先. It reads "モード" and hands the call on:
        ''' Progress needs no start-up; every other mode runs the COM start-up (ApplicationSub), points the
        ''' connection at the host's data ("data", .tmp = design database), loads the design document
        ''' ("sekkeisyono") when it changed and the mode reads it, then: 新規 / 変更 / HK_Web起動 open 002's
        ''' basic-settings window (centred on the host's window, 親Left/親Top/親Width/親Height), 基本情報取得, 単価取得_テーブル名指定 and
        ''' パラメータセンタ設定値優先取得 return text in the dictionary, and the search modes
        ''' (Global_Const_マスター選択モード) go to 検索エンジン起動_初期化処理. Results and "errormessage" are
        ''' written into gdicPrm.
        ''' </summary>
        Public Function Show_Kihon(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
            Dim dic As New SkClasses.Common.Dictionary
            Dim モード As String = CStr(dic.ValueGet(gdicPrm, "モード", ""))
            Try
                Select Case モード
                    Case "Progress"
                        If CStr(dic.ValueGet(gdicPrm, "処理", "")) = "起動" Then
                            ProgressViewStart(gdicPrm)
                        End If
                        Return Show_ProgressView(gdicPrm)
                End Select

                Return Show_Kihon_起動(gdicPrm, モード)

            Catch ex As Exception
                dic.ValueSet(gdicPrm, "errormessage", ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>The modes that need the start-up, a window or the databases (kept apart from the plain modes).</summary>
        Private Function Show_Kihon_起動(ByRef gdicPrm As Dictionary(Of String, Object), ByVal モード As String) As Boolean
            Dim dic As New SkClasses.Common.Dictionary
            Try
                If Kihon_Startup(gdicPrm) = False Then Return False

                Dim blnRet As Boolean = False
                Select Case モード
                    Case "新規", "変更", "HK_Web起動"
                        Dim view As New H2.Kihon.Kihon_View(_vm_T030_設計書, モード = "新規")
                        Dim center As System.Windows.Point = GetCenterLocation(gdicPrm)
                        If center.X <> 0 OrElse center.Y <> 0 Then
                            view.WindowStartupLocation = System.Windows.WindowStartupLocation.Manual
                            AddHandler view.Loaded, Sub()
                                                        view.Left = center.X - view.ActualWidth / 2
                                                        view.Top = center.Y - view.ActualHeight / 2
                                                    End Sub
                        End If
                        blnRet = (view.ShowDialog = True)

                    Case "パラメータセンタ設定値優先取得"
                        blnRet = パラメータセンタ設定値優先取得(gdicPrm)

                    Case "基本情報取得"
                        blnRet = H2_KihonView_Select_View_ComboBox_Haccyuusya_ViewModel AndAlso get基本情報(gdicPrm)

                    Case "単価取得_テーブル名指定"
                        blnRet = 単価取得_テーブル名指定(gdicPrm)

                    Case "IN_JidouPrmHosyu"
                        Dim strText As String = CStr(dic.ValueGet(gdicPrm, "引渡変数", ""))
                        blnRet = IN_JidouPrmHosyu_Kaishi(strText)
                        dic.ValueSet(gdicPrm, "引渡変数", strText)

                    Case "選択画面表示", "置換画面表示", "置換候補取得", "複数コード名称取得", "Ct標準テキスト作成_読込",
                         "一覧定義Viewer", "一覧取得", "登録単価_マスター照合", "検索対象明細文字列_絞込"
                        blnRet = 検索エンジン起動(gdicPrm)

                    Case Else
                        dic.ValueSet(gdicPrm, "errormessage", モード & "は未対応のモードです。")
                        blnRet = False
                End Select

                If ReleaseMemory_GcCollect_実行判定(モード) Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
                Return blnRet

            Catch ex As Exception
                dic.ValueSet(gdicPrm, "errormessage", ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' COM start-up for the modes that show windows or read data: shared state, program kind and mode of
        ''' the host, its database ("data") and, for the modes that read it, the design document when it or the
        ''' data path changed.
        ''' </summary>
        Private Function Kihon_Startup(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
            Dim dic As New SkClasses.Common.Dictionary
            Dim cApp As New ApplicationSub
            If cApp.VB6_Application_Startup_Global() = False Then
                dic.ValueSet(gdicPrm, "errormessage", cApp.StartupMessage)
                Return False
            End If
            cApp.Application_Startup_IniFile()
            Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), Global_Variable)
            Global_Variable.Program_Kubu = CInt(dic.ValueGet(gdicPrm, "ProKubu", 0))
            Global_Variable.Program_Mode = CInt(dic.ValueGet(gdicPrm, "ProMode", 2))
            Gloval_Protect = TryCast(System.Windows.Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
            Try
                cApp.VB6_Application_Startup_Protect(gdicPrm)
            Catch ex As ApplicationException
                dic.ValueSet(gdicPrm, "errormessage", cApp.StartupMessage)
                Return False
            End Try
            cApp.Application_Startup_Variable()
            If cApp.VB6_Application_Startup_Data(gdicPrm) = False Then
                dic.ValueSet(gdicPrm, "errormessage", cApp.StartupMessage)
                Return False
            End If

            Dim strData As String = CStr(dic.ValueGet(gdicPrm, "data", ""))
            If strData <> "" Then
                Global_Variable.Sekkeisyo_Data = (IO.Path.GetExtension(strData).ToLower = ".tmp")
                If Global_Variable.Sekkeisyo_Data Then
                    Global_Variable.CS_Sekkeisyo = skDBAccess.Get_ConnectionString("Microsoft.ACE.OLEDB.12.0", strData, Global_Variable.Workgroup_FilePath,
                                                                                   Global_Const.CT_SEKKEISYO_TBL.PASSWORD, "CTﾕｰｻﾞｰ", "<WORKGROUP_PASSWORD>")
                Else
                    Global_Variable.CS_Sagyo = skDBAccess.Get_ConnectionString("Microsoft.ACE.OLEDB.12.0", strData, Global_Variable.Workgroup_FilePath,
                                                                               Global_Const.CT_SAGYO_TBL.PASSWORD, "CTﾕｰｻﾞｰ", "<WORKGROUP_PASSWORD>")
                End If
            End If

            ' Only the windows, 基本情報取得 and the search modes read the design document: the others answer without
            ' one (Getパラメータセンタ設定値優先 passes no "sekkeisyono").
            Select Case CStr(dic.ValueGet(gdicPrm, "モード", ""))
                Case "パラメータセンタ設定値優先取得", "単価取得_テーブル名指定", "IN_JidouPrmHosyu"
                    Return True
            End Select
            If _vm_T030_設計書 Is Nothing OrElse getBln設計書の切り替え(gdicPrm) = False Then
                _設計書ID = CInt(dic.ValueGet(gdicPrm, "sekkeisyono", 0))
                _前回DataPath = strData
                _vm_T030_設計書 = New ViewModel_T030_設計書(_設計書ID)
                If _vm_T030_設計書.Fill_And_SetInstance() = False Then
                    _vm_T030_設計書 = Nothing
                    dic.ValueSet(gdicPrm, "errormessage", "設計書(" & _設計書ID & ")を読み込めませんでした。")
                    Return False
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' The search modes: the search settings come from the open design document's 積算 ("sekisanno") and
        ''' from the caller's dictionary (歩掛年月日, 単価適用日, 単価地区_ID, the hierarchy settings of the
        ''' parameter center).
        ''' </summary>
        Private Function 検索エンジン起動(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
            Dim dic As New SkClasses.Common.Dictionary
            Dim sekisanNo As Integer = CInt(dic.ValueGet(gdicPrm, "sekisanno", 0))
            Dim rowT031 As Row_T031_設計書_積算 = Nothing
            Dim lstT031 = _vm_T030_設計書.childViewModel_T031_設計書_積算.lstT031_設計書_積算
            If lstT031 IsNot Nothing AndAlso sekisanNo >= 0 AndAlso sekisanNo < lstT031.Count Then
                rowT031 = lstT031(sekisanNo)
            End If

            ' 発注者: the 積算's client master, else the one named by the caller.
            Dim row発注者 As row_HaccyuusyaMaster = Nothing
            If H2_KihonView_Select_View_ComboBox_Haccyuusya_ViewModel Then
                Dim str発注者 As String = CStr(dic.ValueGet(gdicPrm, "発注者", ""))
                For Each r In _H2_KihonView_Select_View_ComboBox_Haccyuusya_ViewModel.lstMeisai
                    If (rowT031 IsNot Nothing AndAlso r.ID = rowT031.T031_A036_発注者マスター_ID) OrElse
                       (rowT031 Is Nothing AndAlso str発注者 <> "" AndAlso r.Name = str発注者) Then
                        row発注者 = TryCast(r, row_HaccyuusyaMaster)
                        Exit For
                    End If
                Next
            End If

            Dim 歩掛年月日 As DateTime
            If Not DateTime.TryParse(CStr(dic.ValueGet(gdicPrm, "歩掛年月日", "")), 歩掛年月日) Then
                If rowT031 IsNot Nothing Then
                    歩掛年月日 = rowT031.T031_D000_歩掛年月日
                Else
                    歩掛年月日 = Date.Today
                End If
            End If
            Dim 単価詳細設定 As Dictionary(Of Int32, String) = Nothing
            If rowT031 IsNot Nothing Then 単価詳細設定 = rowT031.T031_単価詳細設定_基礎01_20

            Return 検索エンジン起動_初期化処理(gdicPrm,
                                     CStr(dic.ValueGet(gdicPrm, "画面モード", "")),
                                     CInt(dic.ValueGet(gdicPrm, "単価適用日", 0)),
                                     CStr(dic.ValueGet(gdicPrm, "単価地区_ID", "")),
                                     歩掛年月日,
                                     row発注者,
                                     Nothing,
                                     CStr(dic.ValueGet(gdicPrm, "県単価階層名_パラメータセンター", "")),
                                     CStr(dic.ValueGet(gdicPrm, "県単価階層名_表示非表示", "")),
                                     CStr(dic.ValueGet(gdicPrm, "起動時基本単価階層指定", "")),
                                     CStr(dic.ValueGet(gdicPrm, "単価表階層優先順_パラメータセンター", "")),
                                     単価詳細設定)
        End Function

        ''' <summary>
        ''' パラメータセンタ設定値優先取得: the value ("設定値") of the item 設定項目名 of the settings group 種類, from the
        ''' setting texts 設定_明細 / 設定_積算 / 設定_発注者 / 設定_システム in their priority order, else the item's
        ''' initial value (H2Classes ViewModel_パラメータセンタ設定一覧, the rule the search uses too). False when
        ''' the group has no such item.
        ''' </summary>
        Private Function パラメータセンタ設定値優先取得(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
            Dim 設定値 As String = New ViewModel_パラメータセンタ設定一覧().Getパラメータセンタ設定値優先ForParameterStringBuilder(gdicPrm)
            If String.IsNullOrEmpty(設定値) Then Return False
            Dim dic As New SkClasses.Common.Dictionary
            dic.ValueSet(gdicPrm, "設定値", 設定値)
            Return True
        End Function

    End Class
End Namespace

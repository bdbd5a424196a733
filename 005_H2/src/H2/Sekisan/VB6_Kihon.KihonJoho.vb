' Builds values for a caller that passes its parameters in a Dictionary: a window center point
' from the parent's position, the path of a standard master MDB, and a summary of basic settings
' for one estimate row. get基本情報 reads the design and estimate numbers, resolves the orderer,
' calculation setting, unit price date, price region and work-rate year through view models, and
' writes one semicolon-separated string back into the same dictionary. It reads the class fields
' _vm_T030_設計書 and the orderer combo view model, which must already hold data, and it sets _設計書ID.
' On an exception, each method beeps, logs to the "filelog" application property if present, and
' returns a default instead of throwing.
#Region " Imports "

Imports System.Windows
Imports H2Classes.Model
Imports H2Classes.Model.DataSet_Sys
Imports H2Classes.ViewModel
Imports H2.Select
Imports System.Windows.Documents
Imports H2Classes.WPF.Design
Imports System.Windows.Controls
Imports Microsoft.VisualBasic.FileIO

#End Region

Namespace H2.Sekisan
Partial Public Class VB6_Kihon

#Region " Private "
#End Region

#Region " Method "


    ''' <summary>
    ''' Both 親Left and 親Top must be present and numeric; width and height are optional and count as
    ''' 0 when missing or unparseable. Every value is divided by 15 before GetOwnerCenter is called,
    ''' so 親Left "1500" and 親Top "3000" with no size give GetOwnerCenter(100, 200, 0, 0).
    ''' </summary>
    Private Function GetCenterLocation(ByVal gdicPrm As Dictionary(Of String, Object)) As Windows.Point
        Dim ownerLeft As Double             '起動元メイン画面の座標(ポイント)
        Dim ownerTop As Double
        Dim ownerWidth As Double            'メイン画面のサイズ(ポイント)
        Dim ownerHeight As Double

        If gdicPrm.ContainsKey("親Left") AndAlso gdicPrm.ContainsKey("親Top") Then

            Dim _strownerLeft As String
            Dim _strownerTop As String

            _strownerLeft = CType(gdicPrm("親Left"), String)
            '一応チェック
            Dim _bln As Boolean = System.Decimal.TryParse(_strownerLeft, ownerLeft)
            If _bln Then
                _strownerTop = CType(gdicPrm("親Top"), String)
                _bln = System.Decimal.TryParse(_strownerTop, ownerTop)
                If _bln Then
                    '親Widthや親Heightが無くても計算できるように
                    If Not (gdicPrm.ContainsKey("親Width") AndAlso Double.TryParse(CType(gdicPrm("親Width"), String), ownerWidth)) Then ownerWidth = 0
                    If Not (gdicPrm.ContainsKey("親Height") AndAlso Double.TryParse(CType(gdicPrm("親Height"), String), ownerHeight)) Then ownerHeight = 0

                    ' When only one of width or height is 0, the else branch runs and passes 0 for
                    ' that side anyway.
                    If ownerWidth = 0 AndAlso ownerHeight = 0 Then
                        Return SkClasses.WPF.Windows.ExSize.GetOwnerCenter(ownerLeft / 15, ownerTop / 15, 0, 0)
                    Else
                        Return SkClasses.WPF.Windows.ExSize.GetOwnerCenter(ownerLeft / 15, ownerTop / 15, ownerWidth / 15, ownerHeight / 15)
                    End If
                End If
            End If
        End If

        ' Reached when a key is missing or Left or Top fails to parse; the caller gets (0,0).
        Dim _CenterLocation As Windows.Point
        _CenterLocation.X = 0
        _CenterLocation.Y = 0
        Return _CenterLocation

    End Function
    ''' <summary>
    ''' 積算標準マスタmdbのパスを取得する
    ''' SelmeLinのものを読み込む
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getCt標準MDBm元パス() As String
        Try
            Dim _motoName = ""
            ' The registry is read only when a protection object is stored under "protect"; its
            ' Registry_Name forms part of the key path, and the value read is MotoName under the
            ' INI subkey.
            Dim _protect = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
            If _protect IsNot Nothing Then
                _motoName = CType(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" _
                                                  & "CT" & _protect.Registry_Name & "\INI", "MotoName", Nothing), String)
            End If

            ' Fallback source: the first S000 row whose link table name equals KIJUN_TABLE
            ' supplies the MDB file name. It is used only when the table has more than two rows.
            If String.IsNullOrWhiteSpace(_motoName) Then
                'レジストリに無い場合
                Dim _workds = TryCast(Application.Current.Properties("dataset_sys"), DataSet_Sys)
                If _workds IsNot Nothing AndAlso _workds.S000.Count > 2 Then
                    Dim _s000 = (From c In _workds.S000 Where c.A000_リンクテーブル名 = Global_Const.CT_SEKKEISYO_TBL.KIJUN_TABLE).FirstOrDefault
                    If _s000 IsNot Nothing Then
                        _motoName = _s000.A011_ファイル_MDB
                    End If
                End If
            End If

            Return _motoName
        Catch ex As Exception
            Beep()
            Dim _filelog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
            If _filelog IsNot Nothing Then
                _filelog.Append(ex.ToString, EventLogEntryType.Error, 0)
            End If

        End Try
        Return ""

    End Function

    ''' <summary>
    ''' On success the result is added under "return_value". Dictionary.Add throws if that key
    ''' already exists, and the catch turns this into False.
    ''' </summary>
    Private Function get基本情報(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
        Try
            Dim _sekisanNo As Integer

            Dim _filelog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
            '速度チェック
            If bln速度チェックログ書出し Then _filelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " get基本情報 開始", EventLogEntryType.Information, 1)

            Dim _dic = New SkClasses.Common.Dictionary
            ' A missing key falls back to 0. The estimate number is then used directly as an index
            ' into lstT031_設計書_積算, so an out-of-range value throws and the method returns False.
            _設計書ID = CType(_dic.ValueGet(gdicPrm, "sekkeisyono", 0), Integer)
            _sekisanNo = CType(_dic.ValueGet(gdicPrm, "sekisanno", 0), Integer)
            '発注者
            Dim _row_HaccyuusyaMaster As row_HaccyuusyaMaster = Nothing
            ' Linear search for the orderer whose ID equals the estimate row's orderer master ID.
            ' If none matches, the orderer name, calculation setting and region all stay "".
            For Each _row In _H2_KihonView_Select_View_ComboBox_Haccyuusya_ViewModel.lstMeisai
                If _row.ID = _vm_T030_設計書.childViewModel_T031_設計書_積算.lstT031_設計書_積算(_sekisanNo).T031_A036_発注者マスター_ID Then
                    _row_HaccyuusyaMaster = TryCast(_row, row_HaccyuusyaMaster)
                    Exit For
                End If
            Next


            Dim _HaccyuusyaName As String = ""
            If _row_HaccyuusyaMaster IsNot Nothing Then
                _HaccyuusyaName = _row_HaccyuusyaMaster.Name
            End If

            '計算設定
            Dim _KeisanSetteiName As String = ""

            ' The calculation setting list is loaded and searched only when an orderer was found.
            If _row_HaccyuusyaMaster IsNot Nothing Then
                Dim _KeisanSettei As New Select_ViewModel_KeisanSettei
                _KeisanSettei.getItemsSource()

                For Each _row In _KeisanSettei.lstMeisai
                    If _row.ID = _vm_T030_設計書.childViewModel_T031_設計書_積算.lstT031_設計書_積算(_sekisanNo).T031_A042_計算設定マスター_ID Then
                        _KeisanSetteiName = TryCast(_row, Row_KeisanSetteiMaster).Name
                        Exit For
                    End If
                Next
            End If

            '速度チェック
            If bln速度チェックログ書出し Then _filelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " 計算設定getItemsSource 完了", EventLogEntryType.Information, 1)

            ' The view model gets the found orderer, or Nothing, before it supplies the unit price
            ' date and the package standard name.
            Dim _Kihon_ViewModel As New H2.Kihon.Kihon_ViewModel(_vm_T030_設計書) _
                               With {
                                   .Selected_発注者マスター = _row_HaccyuusyaMaster
                           }
            '単価適用日
            Dim _tankaTekiyoubi As String = _Kihon_ViewModel.get単価適用日(_sekisanNo)
            '速度チェック
            If bln速度チェックログ書出し Then _filelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " get単価適用日 完了", EventLogEntryType.Information, 1)


            '単価地区
            Dim _tankaName As String = ""
            If _row_HaccyuusyaMaster IsNot Nothing Then
                Dim _vm_Tanka As New ViewModel_Tanka
                Dim _tankaList As List(Of Row_TankaName) = _vm_Tanka.GetList_TankaName_最新地区のみ
                ' Takes the first entry in the latest-region list whose name equals either of the
                ' orderer's two region names, then maps it to a display name.
                Dim _tanka = (From c In _tankaList Where c.ChikuName = _row_HaccyuusyaMaster.TankaChikuName1 _
                                                                         OrElse c.ChikuName = _row_HaccyuusyaMaster.TankaChikuName2 _
                              ).FirstOrDefault
                If _tanka IsNot Nothing Then
                    Dim _chiku = New ViewModel_単価地区()
                    _tankaName = _chiku.Get地区名(_tanka.ChikuName)
                End If
            End If
            '速度チェック
            If bln速度チェックログ書出し Then _filelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " 歩掛年度getItemsSource 開始", EventLogEntryType.Information, 1)

            '歩掛年度
            Dim _ayearName As String = ""
            Dim _ay As New ViewModel_歩掛年月日
            _ay.getItemsSource()
            ' Inclusive range test. A work-rate date equal to a row's 終了年月日 still matches, and
            ' when ranges overlap the first row in the list wins.
            Dim _row_歩掛年月日 As Row_歩掛年月日 = (From c In _ay.lst歩掛年月日全て Where c.開始年月日 <= _vm_T030_設計書.childViewModel_T031_設計書_積算.lstT031_設計書_積算(_sekisanNo).T031_D000_歩掛年月日 _
                                              AndAlso c.終了年月日 >= _vm_T030_設計書.childViewModel_T031_設計書_積算.lstT031_設計書_積算(_sekisanNo).T031_D000_歩掛年月日).FirstOrDefault
            If _row_歩掛年月日 IsNot Nothing Then
                _ayearName = _row_歩掛年月日.歩掛年度
            End If
            '速度チェック
            If bln速度チェックログ書出し Then _filelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " 歩掛年度getItemsSource 完了", EventLogEntryType.Information, 1)


            ' The package standard name is chosen by the same work-rate date used for the year
            ' lookup.
            Dim _接尾_施工パッケージ_基準名 = _Kihon_ViewModel.get施工パッケージ基準名(_vm_T030_設計書.childViewModel_T031_設計書_積算.lstT031_設計書_積算(_sekisanNo).T031_D000_歩掛年月日)

            ' The result has the form "発注者=X;計算設定=Y;単価適用日=...;単価地区=...;歩掛年度=...;施工パッケージ基準名=...". A
            ' lookup that found nothing leaves an empty value, for example "計算設定=;".
            gdicPrm.Add("return_value", "発注者=" & _HaccyuusyaName _
                                        & ";計算設定=" & _KeisanSetteiName _
                                        & ";単価適用日=" & _tankaTekiyoubi _
                                        & ";単価地区=" & _tankaName _
                                        & ";歩掛年度=" & _ayearName _
                                        & ";施工パッケージ基準名=" & _接尾_施工パッケージ_基準名)

            Return True

        Catch ex As Exception
            Beep()
            Dim _filelog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
            If _filelog IsNot Nothing Then
                _filelog.Append(ex.ToString, EventLogEntryType.Error, 0)
            End If
        End Try
        ' Reached only after a caught exception; in that case no return_value was added.
        Return False
    End Function


#End Region

End Class
End Namespace

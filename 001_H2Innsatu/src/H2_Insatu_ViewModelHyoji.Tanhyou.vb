' Lays out one sheet of a print template in a GcSpreadGrid. G2_GetAtaiData_GI makes sure the grid
' is tall enough. It then builds the hierarchy (dicKaiso) and table (dicHyo) key dictionaries from
' the sheet's table-240 item and hands them to G2_GetAtaiData_Tanhyou. That method builds a code
' list and branches on the template's 帳票種類: 0 for the cover, 1 for per-work-type breakdown, 2 for
' breakdown/unit-price, and 3 for list form, which 一覧表形式 sorts and filters before calling the
' shared sub routine. Page offsets, dicPageKomoku and dic定数 are passed ByRef, so results build up
' across calls, and failures are written to both the event log and the file log.
Option Strict Off
Imports System.ComponentModel
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Innsatu.StySetteiInfo
Imports H2Classes.Model
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkConvert
Imports SkClasses.Common.SkDateTime
Imports SkClasses.WPF.Converters
Imports SkClasses.WPF.Gakusyu
Imports SkClasses.Win.SkGcSpread
Partial Public Class H2_Insatu_ViewModelHyoji : Implements IDisposable, INotifyPropertyChanged
#Region "ログ"

#End Region

#Region "参照元のビューモデル"

#End Region

    ''' <summary>
    ''' シート複写(ref Gcsp As GcSpradGrid)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function G2_GetAtaiData_GI(ByVal strTemplateID As String, ByVal intSheetNo As Integer, ByVal GcSpTemplate As GcSpreadGrid, ByRef GcSp As GcSpreadGrid, ByVal recTemplateProperty As TemplateProperty, ByVal lstTemplateKomokuProperty As List(Of TemplateKomokuProperty), ByRef intRecCntPageGyo As Integer, ByRef dicItiran As Dictionary(Of Decimal, String), ByVal dicL002_L003 As Dictionary(Of Integer, Integer), ByVal intSekisanNo() As Integer, ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040), ByVal lstU000_U040_Taisyo As List(Of Row_U000_U040), ByVal recGI_U030 As Object, ByVal recGI_U030_1 As Object, ByRef dicPageKomoku As Dictionary(Of Integer, String), ByVal dicL005 As Dictionary(Of Integer, String), ByRef dic定数 As Dictionary(Of String, Object), ByRef DsSekkeisyo As DataSet_Sekkeisyo, ByRef DsSagyo As DataSet_Sagyo) As Boolean
        Dim sttCommon As New SkClasses.Common.SkStringMath.SkStringData

        Dim lngSsSyokaiPage As Integer = 0
        Dim lngSheetSize_Row As Integer = 0
        Dim lngSheetSize_Col_Ss As Integer = 0
        Dim lngSheetSize_Col_Xl As Integer = 0
        Dim lngSheetSize_Row_Xl As Integer = 0

        ' TemplateSize fills the four size variables by reference, and only the row count is used
        ' here; a False result aborts before the grid is touched.
        If Not _H2_Insatu_ViewModel1.TemplateSize(intSheetNo, recTemplateProperty, lngSheetSize_Col_Ss, lngSheetSize_Row_Xl, lngSheetSize_Row, lngSheetSize_Col_Xl) Then
            Throw New Exception("エクセルシートのサイズ取得に失敗しました")
        End If

        ' The grid only grows. A grid already taller than the template keeps its extra rows.
        If GcSp.RowCount < lngSheetSize_Row Then GcSp.RowCount = lngSheetSize_Row

        Try
            ' These two dictionaries are filled by MakeKaiso below and passed on to
            ' G2_GetAtaiData_Tanhyou; they stay empty if no template item matches.
            Dim dicKaiso As New Dictionary(Of Decimal, String)
            Dim dicHyo As New Dictionary(Of Decimal, String)
            Dim dicCom As New SkClasses.Common.Dictionary
            ' Both branches end in Exit For, so only the first item on this sheet with table ID
            ' 240 builds the keys.
            For Each recTemplateKomoku As TemplateKomokuProperty In lstTemplateKomokuProperty
                If recTemplateKomoku.エクセルシート番号 = intSheetNo AndAlso
                    recTemplateKomoku.テーブルID = 240 Then
                    Dim sekkeisyo As New H2Classes.ViewModel.SeKeisyo
                    ' The per-group path runs only when the constants hold a "dicItiran" entry and
                    ' the template kind is 1. Because the operator is And rather than AndAlso,
                    ' both conditions are always evaluated.
                    If dic定数.ContainsKey("dicItiran") And recTemplateProperty.帳票種類 = 1 Then

                        Dim dicHyouWk As New Dictionary(Of String, Object)
                        Dim dicKaisoWk As New Dictionary(Of String, Object)
                        ' MakeKaiso reads dicItiran, so each group's list is copied into that
                        ' shared ByRef dictionary before its keys are built.
                        For Each KeyValue As Object In dic定数("dicItiran")
                            dicCom.dicCopy(dicItiran, KeyValue.value)
                            Dim dicKaisoG1 As New Dictionary(Of Decimal, String)
                            Dim dicHyouG1 As New Dictionary(Of Decimal, String)
                            ' A failed build only shows a message. The group's possibly empty
                            ' dictionaries are still stored under its key.
                            If Not sekkeisyo.MakeKaiso(False, dicKaisoG1, dicHyouG1, dicItiran, lstU000_U040_Kijyun, 0, recTemplateProperty.帳票種類, dic定数) Then
                                MessageBox.Show("出力用キーの作成に失敗しました")
                            End If
                            dicHyouWk.Add(KeyValue.key, dicHyouG1)
                            dicKaisoWk.Add(KeyValue.key, dicKaisoG1)
                        Next
                        ' Add-or-replace means a later call overwrites the "dicHyo" result of an
                        ' earlier one instead of raising a duplicate-key error.
                        If Not dic定数.ContainsKey("dicHyo") Then
                            dic定数.Add("dicHyo", dicHyouWk)
                        Else
                            dic定数("dicHyo") = dicHyouWk
                        End If

                        ' In this path the per-group results reach later code only through dic定数;
                        ' the local dicKaiso and dicHyo passed on below stay empty.
                        If Not dic定数.ContainsKey("dicKaiso") Then
                            dic定数.Add("dicKaiso", dicKaisoWk)
                        Else
                            dic定数("dicKaiso") = dicKaisoWk
                        End If

                        Exit For

                    Else
                        ' Single-group path: the keys are built straight into the local
                        ' dictionaries from the current dicItiran.
                        If sekkeisyo.MakeKaiso(False, dicKaiso, dicHyo, dicItiran, lstU000_U040_Kijyun, 0, recTemplateProperty.帳票種類, dic定数) = False Then
                            Call MessageBox.Show("出力用キーの作成に失敗しました")
                        End If
                        Exit For

                    End If
                End If
            Next

            ' An empty DataTable whose columns are set up by DecleretblU000_U040 is handed to the
            ' layout routines.
            Dim Tbl_U000_U040 As New Tbl_U000_U040
            Dim TblU000_U040 As DataTable = New DataTable
            Tbl_U000_U040.DecleretblU000_U040(TblU000_U040)

            Dim lngSsSinkouRow As Integer = 0
            Dim lngSsSinkouCol As Integer = 0
            Dim strSsSinkouColKana As String = ""
            ' strTemplateID lands in the Integer parameter intRuisekiPageNo through the implicit
            ' conversion Option Strict Off allows. A string that cannot be converted raises an
            ' exception, which the Catch below logs and rethrows.
            If Not Me.G2_GetAtaiData_Tanhyou(strTemplateID, intSheetNo, GcSpTemplate, GcSp, recTemplateProperty, lstTemplateKomokuProperty, lstU000_U040_Kijyun, lstU000_U040_Taisyo, TblU000_U040, dicKaiso, dicHyo, dicL002_L003, intRecCntPageGyo, dicItiran, dicPageKomoku, dicL005, DsSekkeisyo, DsSagyo) Then
                Throw New Exception("SSへのシート複写に失敗しました")
            End If

            Return True

        Catch ex As Exception
            ' The error is logged and then rethrown. When G2_GetAtaiData_Tanhyou returns False,
            ' the exception thrown above is itself logged here before it reaches the caller.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Throw
        End Try
    End Function


    ''' <summary>
    ''' シート複写(ref Gcsp As GcSpradGrid)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function G2_GetAtaiData_Tanhyou(ByVal intRuisekiPageNo As Integer, ByVal intSheetNo As Integer, ByVal GcSpTemplate As GcSpreadGrid, ByRef GcSp As GcSpreadGrid,
                                            ByVal recTemplateProperty As TemplateProperty, ByVal lstTemplateKomokuProperty As List(Of TemplateKomokuProperty),
                                           ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040), ByVal lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                            ByVal TblU000_U040 As DataTable, ByVal dicKaiso As Dictionary(Of Decimal, String), ByVal dicHyo As Dictionary(Of Decimal, String),
                                            ByVal dicL002_L003 As Dictionary(Of Integer, Integer), ByRef intRecCntPageGyo As Integer,
                                            ByRef dicItiran As Dictionary(Of Decimal, String),
                                           ByRef dicPageKomoku As Dictionary(Of Integer, String), ByVal dicL005 As Dictionary(Of Integer, String),
                                            ByRef DsSekkeisyo As DataSet_Sekkeisyo, ByRef DsSagyo As DataSet_Sagyo) As Boolean

        ' Unlike G2_GetAtaiData_GI, exceptions here are logged and turned into a False result
        ' rather than rethrown.
        Try
            Dim sttSS As New SkClasses.Common.SkStringMath.SkStringData
            Dim sttCommon As New SkClasses.Common.SkStringMath.SkStringMath
            Dim cmmDic As New SkClasses.Common.Dictionary
            Dim i001 As New Innsatu_ViewModel
            Dim recGI_U0_00U040_Kijyun_Heder As Row_U000_U040
            Dim recGI_U0_00U040_Taisyo_Heder As Row_U000_U040
            ' These offsets start fresh on every call (rows and columns at 0, the old page offset
            ' at 1) and are passed ByRef into the kind-specific routines.
            Dim intRowOfsetOld As Integer = 0
            Dim intColOfsetOld As Integer = 0
            Dim intPageOffsetOld As Integer = 1
            Dim intPageOffset As Integer = 0
            Dim dicA004 As New Dictionary(Of String, String)
            Dim CodeTukekae As New H2_Insatu_ViewModelCodeTukekae
            Dim dicNameCode As New Dictionary(Of Integer, String)
            ' dicNameCode is built from the reference rows and the hierarchy keys. The list-form
            ' routine uses it to decide which keys to print, and a failure only shows a message.
            If CodeTukekae.Code一覧(lstU000_U040_Kijyun, dicKaiso, dicNameCode) = False Then
                MessageBox.Show("Code一覧の作成に失敗しました。")
            End If
            ' The kind routines take their arguments by position, not by name. For list form this
            ' means intRowOfsetOld fills the callee's intPageOffset, intColOfsetOld fills
            ' intKojiPageOffset, intPageOffsetOld (starting at 1) fills intSekkeiNoOld, and
            ' intPageOffset (starting at 0) fills intPageOffsetOld.
            If recTemplateProperty.帳票種類 = 3 Then
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                '一覧表形式単表
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                If Not G2_GetAtaiData_Tanhyou_一覧表形式(intRuisekiPageNo, intSheetNo, GcSpTemplate, GcSp, recTemplateProperty, lstTemplateKomokuProperty, lstU000_U040_Kijyun, lstU000_U040_Taisyo, recGI_U0_00U040_Kijyun_Heder, recGI_U0_00U040_Taisyo_Heder, TblU000_U040, dicKaiso, dicItiran, dicL002_L003, intRecCntPageGyo, intRowOfsetOld, intColOfsetOld, dicPageKomoku, intPageOffsetOld, dicA004, dicHyo, dicNameCode, intPageOffset, DsSekkeisyo, DsSagyo) Then Return False

            ElseIf recTemplateProperty.帳票種類 = 2 Then
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                '内訳単価単表
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                If Not G2_GetAtaiData_Tanhyou_内訳表単価表(intRuisekiPageNo, intSheetNo, GcSpTemplate, GcSp, recTemplateProperty, lstTemplateKomokuProperty, lstU000_U040_Kijyun, lstU000_U040_Taisyo, recGI_U0_00U040_Kijyun_Heder, recGI_U0_00U040_Taisyo_Heder, TblU000_U040, dicKaiso, dicItiran, dicL002_L003, intRecCntPageGyo, intRowOfsetOld, intColOfsetOld, dicPageKomoku, intPageOffsetOld, dicA004, dicHyo, dicNameCode, intPageOffset, dicL005, DsSekkeisyo, DsSagyo) Then Return False

            ElseIf (1 = recTemplateProperty.帳票種類) Then
                '工種ごとの内訳単表
                If Not G2_GetAtaiData_Tanhyou_工種別内訳(intRuisekiPageNo, intSheetNo, GcSpTemplate, GcSp, recTemplateProperty, lstTemplateKomokuProperty, lstU000_U040_Kijyun, lstU000_U040_Taisyo, recGI_U0_00U040_Kijyun_Heder, recGI_U0_00U040_Taisyo_Heder, TblU000_U040, dicKaiso, dicItiran, dicL002_L003, intRecCntPageGyo, intRowOfsetOld, intColOfsetOld, dicPageKomoku, intPageOffsetOld, dicA004, DsSekkeisyo, DsSagyo) Then Return False

            ElseIf recTemplateProperty.帳票種類 = 0 Then
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                '表紙
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Dim lstHyomatuPropety As New List(Of HyomatuProperty)
                ' The cover passes two blank HyomatuProperty entries as its footer settings.
                Dim HpMemoL As New HyomatuProperty
                Dim HpMemo As New HyomatuProperty
                lstHyomatuPropety.Add(HpMemoL)
                lstHyomatuPropety.Add(HpMemo)
                ' The header records are the first row of each list, or Nothing when that list is
                ' empty, so Hyodai must cope with a missing header.
                If lstU000_U040_Kijyun.Count > 0 Then
                    recGI_U0_00U040_Kijyun_Heder = lstU000_U040_Kijyun(0)
                Else
                    recGI_U0_00U040_Kijyun_Heder = Nothing
                End If
                If lstU000_U040_Taisyo.Count > 0 Then
                    recGI_U0_00U040_Taisyo_Heder = lstU000_U040_Taisyo(0)
                Else
                    recGI_U0_00U040_Taisyo_Heder = Nothing
                End If
                Dim strMsg As String = ""
                ' The cover is always laid out as page 1, with the fixed condition string for
                ' depth 0 and no cover detail type. strMsg returns the page item text.
                If Not G2_GetAtaiData_Tanhyou_Hyodai(intSheetNo, GcSp, recTemplateProperty, lstTemplateKomokuProperty, lstHyomatuPropety, recGI_U0_00U040_Kijyun_Heder, recGI_U0_00U040_Taisyo_Heder, lstU000_U040_Kijyun, lstU000_U040_Taisyo, TblU000_U040, 1, "階層の深さ=0;明細種別=表紙に付設定なし", 0, strMsg) Then
                    MessageBox.Show("表紙のプレビューに失敗しました")
                End If
                ' The page item is added under the next consecutive key; with an empty dictionary
                ' it becomes key 1. A key already in use would throw, and that turns into a False
                ' result.
                dicPageKomoku.Add(dicPageKomoku.Count + 1, strMsg)
                intRowOfsetOld = 1
            End If

            ' Any other 帳票種類 value matches no branch and still returns True with nothing written.
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 一覧表形式単表
    ''' </summary>
    ''' <param name="intSheetNo"></param>
    ''' <param name="GcSp"></param>
    ''' <param name="recTemplateProperty"></param>
    ''' <param name="lstTemplateKomokuProperty"></param>
    ''' <param name="lstU000_U040_Kijyun"></param>
    ''' <param name="lstU000_U040_Taisyo"></param>
    ''' <param name="recGI_U0_00U040_Kijyun_Heder"></param>
    ''' <param name="recGI_U0_00U040_Taisyo_Heder"></param>
    ''' <param name="TblU000_U040"></param>
    ''' <param name="dicKaiso"></param>
    ''' <param name="dicL002_L003"></param>
    ''' <param name="intRecCntPageGyo"></param>
    ''' <param name="intPageOffset"></param>
    ''' <param name="intKojiPageOffset"></param>
    ''' <param name="intPageOffsetOld"></param>
    ''' <param name="intSekkeiNoOld"></param>
    ''' <param name="dicA004"></param>
    ''' <param name="dicCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function G2_GetAtaiData_Tanhyou_一覧表形式(ByVal intRuisekiPageNo As Integer, ByVal intSheetNo As Integer, ByVal GcSpTemplate As GcSpreadGrid, ByRef GcSp As GcSpreadGrid, ByVal recTemplateProperty As TemplateProperty,
                                               ByVal lstTemplateKomokuProperty As List(Of TemplateKomokuProperty),
                                               ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040), ByVal lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                               ByVal recGI_U0_00U040_Kijyun_Heder As Row_U000_U040, ByVal recGI_U0_00U040_Taisyo_Heder As Row_U000_U040,
                                               ByVal TblU000_U040 As DataTable, ByVal dicKaiso As Dictionary(Of Decimal, String), ByRef dicitiran As Dictionary(Of Decimal, String),
                                               ByVal dicL002_L003 As Dictionary(Of Integer, Integer), ByRef intRecCntPageGyo As Integer,
                                               ByRef intPageOffset As Integer, ByRef intKojiPageOffset As Integer, ByRef DicPageKomoku As Dictionary(Of Integer, String),
                                           ByRef intSekkeiNoOld As Integer, ByRef dicA004 As Dictionary(Of String, String), ByRef dicHyo As Dictionary(Of Decimal, String),
                                               ByRef dicCode As Dictionary(Of Integer, String), ByRef intPageOffsetOld As Integer,
                                               ByRef DsSekkeisyo As DataSet_Sekkeisyo, ByRef DsSagyo As DataSet_Sagyo) As Boolean

        ' Exceptions are logged and reported as False. A failure inside the sub routine, by
        ' contrast, only shows a message and still returns True.
        Try
            Dim sttSS As New SkClasses.Common.SkStringMath.SkStringData
            Dim sttCommon As New SkClasses.Common.Dictionary
            Dim DicSheetNoLine As New Dictionary(Of Integer, String)
            Dim DicSheetNoCol As New Dictionary(Of Integer, String)
            Dim DicSekkeisyoSheetNo As New Dictionary(Of Integer, Integer)
            ' ValueSort holds the list entries in print order. Dictionary enumeration follows
            ' insertion order here, so the order of the Add calls is the print order.
            Dim ValueSort As New Dictionary(Of Decimal, String)
            ' When the template's 出力順 setting contains コード順, that marker is removed and the rest
            ' of the setting is passed to CodeSort as the sort specification. Otherwise dicitiran
            ' is copied in its own order.
            If sttSS.PrmGet(recTemplateProperty.定義情報, "出力順").Contains("コード順") Then
                Dim strcode順 As String = Replace(sttSS.PrmGet(recTemplateProperty.定義情報, "出力順"), "コード順", "")
                sttCommon.CodeSort(strcode順, ValueSort, dicitiran)

            Else
                For Each recdic As KeyValuePair(Of Decimal, String) In dicitiran
                    ValueSort.Add(recdic.Key, recdic.Value)
                Next
            End If
            ' dickaisoWk keeps only the keys of 0 or more that also appear in dicCode, in
            ' ValueSort order. A kept key that is missing from dicKaiso raises
            ' KeyNotFoundException.
            Dim dickaisoWk As New Dictionary(Of Decimal, String)
            For Each rec As KeyValuePair(Of Decimal, String) In ValueSort
                If rec.Key >= 0 Then
                    ' The Decimal key is narrowed to Integer for the dicCode lookup, as Option
                    ' Strict Off permits. dicKaiso, however, is indexed with the Decimal key
                    ' unchanged.
                    If dicCode.ContainsKey(rec.Key) Then
                        dickaisoWk.Add(rec.Key, dicKaiso(rec.Key))
                    End If
                End If

            Next

            ' Paging resumes from the caller's saved offset, and the advanced value is written
            ' back to intPageOffsetOld at the end.
            intPageOffset = intPageOffsetOld
            ' With no keys left after filtering, nothing is laid out and the page offset is
            ' returned unchanged.
            If dickaisoWk.Count > 0 Then
                Dim intNewSekkeiNo As Integer
                ' The design number is read from the first sorted entry's parameter string and
                ' converted to Integer.
                intNewSekkeiNo = sttSS.PrmGet(ValueSort.Values(0), "設計番号")

                Dim lstHyomatuPropety As New List(Of HyomatuProperty)
                ' Both headers are cleared, so list form is laid out without header records; the
                ' footer list is passed empty.
                recGI_U0_00U040_Kijyun_Heder = Nothing
                recGI_U0_00U040_Taisyo_Heder = Nothing
                ' The filtered hierarchy drives the rows, while the full sorted list supplies the
                ' values. Both page offsets and the previous design number are updated by
                ' reference.
                If Not Me.G2_GetAtaiData_Tanhyou_sub(intRuisekiPageNo, intSheetNo, GcSpTemplate, GcSp, recTemplateProperty, lstTemplateKomokuProperty, lstU000_U040_Kijyun, lstU000_U040_Taisyo, recGI_U0_00U040_Kijyun_Heder, recGI_U0_00U040_Taisyo_Heder, TblU000_U040, dickaisoWk, ValueSort, dicL002_L003, intRecCntPageGyo, intPageOffset, intKojiPageOffset, lstHyomatuPropety, 0, DicPageKomoku, intNewSekkeiNo, intSekkeiNoOld, dicA004, dicCode, 0) Then
                    Call MessageBox.Show("単表の作成に失敗しました。")

                End If
            End If

            ' Storing the advanced offset lets the next sheet or call continue the page numbering.
            intPageOffsetOld = intPageOffset

            Return True

        Catch ex As Exception
            ' The log entry records only the exception message, not its stack trace.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function

End Class

' Derives and edits the per-cost-item output settings for the Hiroshima breakdown print.
' AutoCreat_Hiroshima_工事費計出力設定 scans either the T031 rows of _dsSekkeisyo or the U031 rows of
' _dsSagyo. It groups the cost rows into numbered slots and writes a dictionary of "工事費計出力_n" and
' "工事費合計出力_n" values, plus a mode, into the breakdown object it is given. Show_Hiroshima_工事費計出力設定
' passes the stored mode and dictionary of _HirosimaUtiwakeData to a dialog, stores what the user
' confirms, and reports whether it differs. Both methods use the same key names, with n counted
' from 1.
Imports System.Windows.Forms
Imports H2.Innsatu.H2Consts
Imports SkClasses.Common
Imports SkClasses.Common.SkString
Imports SkClasses.Protection
Imports H2Classes.Win.SKPDFViewer
Imports SkClasses.Common.GrapeCity.SkSerialize
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Collections.Generic
Imports H2.Innsatu.DrawHelper
Imports H2.Innsatu.DrawHelper.LabelBubble
Imports H2.Innsatu.DrawHelper.LabelLine
Imports System.Linq
Imports H2Classes.Model

Imports SkClasses.Common.SkCommon
Imports FarPoint.Win.Spread

Imports H2Classes
Imports H2Classes.WPF.Design
Imports H2Classes.ViewModel
Imports System.ComponentModel.DataAnnotations
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Resources
Imports GrapeCity.Windows.SpreadGrid.Converters
Imports SkClasses.WPF
Imports SkClasses.WPF.Design
Imports SkClasses.Common.FileSystem
Imports GrapeCity.Windows.Themes.Themes.office2016colorful
Imports SkClasses.FarPoint.FpSpread

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

#Region "メンバー"


#End Region


    ''' <summary>
    ''' Returns True only when the row whose 積算No equals L001 has 按分情報 2 and the settings have been
    ''' written into HiroshimaUtiwake. It returns False otherwise, and on any exception. L000 is not
    ''' read.
    ''' </summary>
    Private Function AutoCreat_Hiroshima_工事費計出力設定(bln_Global_Variable_Sekkeisyo_Data As Boolean, L000 As Integer, L001 As Integer, HiroshimaUtiwake As H2_HiroshimaUtiwake) As Boolean

        Try

            ' Holds the 按分情報 of the L001 row and stays unassigned if the loop never meets that
            ' row.
            Dim e As Object
            ' Maps slot index 0..29 to the row's A030 text; only the first row seen for each slot
            ' is kept.
            Dim dic工事費情報 As Dictionary(Of Integer, String) = Nothing

            Dim flg_ALL As Boolean = False

            '同じ工事費か判定する為

            Dim maxnoU As Integer = 0
            Dim lastKoujiHi10Str As String
            ' Value of the current group; it is updated only when a slot starts a new group, so
            ' every slot in a run of equal values is compared with the run's first value.
            Dim lastKoujiHi10Str_LastVal As String

            ' Both branches do the same work; they differ only in the table they read.
            If (bln_Global_Variable_Sekkeisyo_Data) Then
                For Each row As DataSet_Sekkeisyo.T031Row In _dsSekkeisyo.T031

                    Select Case row.L001_積算No
                        Case L001
                            e = If(Not row.IsI005_経費合算_按分情報Null, row.I005_経費合算_按分情報, 0)

                            ' The scan stops at the L001 row unless its value is 2, so cost rows
                            ' after it are collected only under allocation 2. Rows before it have
                            ' already been collected.
                            If Not e = 2 Then
                                Exit For

                            End If

                        Case Else
                            If row.L001_積算No >= 130000 AndAlso row.L001_積算No < 140000 Then

                                ' Slot index: for example, L001 = 20 and 積算No 130050 give (130050
                                ' - 130000 - 20) / 10 = 3. CInt rounds a fractional result to the
                                ' nearest integer, with halves going to even.
                                Dim wkl002 = CInt((row.L001_積算No - 130000 - L001) / 10)

                                ' Rows outside slots 0..29 are ignored, including those numbered
                                ' below 130000 + L001.
                                If wkl002 >= 0 AndAlso wkl002 < 30 Then

                                    Dim val011F As String
                                    If row.IsA030_機械運転_明細数量端数処理1_損料Null Then
                                        val011F = ""
                                    Else
                                        val011F = row.A030_機械運転_明細数量端数処理1_損料

                                    End If

                                    If dic工事費情報 Is Nothing Then
                                        dic工事費情報 = New Dictionary(Of Integer, String)()
                                        dic工事費情報.Clear()
                                    End If

                                    If dic工事費情報.ContainsKey(wkl002) = False Then
                                        dic工事費情報.Add(wkl002, val011F)

                                    End If

                                    ' maxnoU is the highest slot seen, so the output loop runs
                                    ' maxnoU + 1 times; with no slots it still runs once, for slot
                                    ' 0.
                                    If maxnoU < wkl002 Then
                                        maxnoU = wkl002

                                    End If
                                End If
                            End If

                    End Select
                Next

            Else
                For Each row As DataSet_Sagyo.U031Row In _dsSagyo.U031

                    Select Case row.L001_積算No
                        Case L001
                            e = If(Not row.IsI005_経費合算_按分情報Null, row.I005_経費合算_按分情報, 0)

                            If Not e = 2 Then
                                Exit For

                            End If

                        Case Else
                            If row.L001_積算No >= 130000 AndAlso row.L001_積算No < 140000 Then

                                Dim wkl002 = CInt((row.L001_積算No - 130000 - L001) / 10)

                                If wkl002 >= 0 AndAlso wkl002 < 30 Then

                                    Dim val011F As String
                                    If row.IsA030_機械運転_明細数量端数処理1_損料Null Then
                                        val011F = ""
                                    Else
                                        val011F = row.A030_機械運転_明細数量端数処理1_損料

                                    End If

                                    If dic工事費情報 Is Nothing Then
                                        dic工事費情報 = New Dictionary(Of Integer, String)()
                                        dic工事費情報.Clear()
                                    End If

                                    If dic工事費情報.ContainsKey(wkl002) = False Then
                                        dic工事費情報.Add(wkl002, val011F)

                                    End If

                                    If maxnoU < wkl002 Then
                                        maxnoU = wkl002

                                    End If
                                End If
                            End If

                    End Select
                Next

            End If

            ' Settings are built only for allocation 2; otherwise flg_ALL stays False and
            ' HiroshimaUtiwake is left untouched.
            If e = 2 Then

                Dim dic工事費別出力設定 As New Dictionary(Of String, Object)

                dic工事費別出力設定.Clear()

                For i = 0 To maxnoU
                    If dic工事費情報 IsNot Nothing AndAlso dic工事費情報.ContainsKey(i) Then
                        lastKoujiHi10Str = dic工事費情報.Item(i)
                    Else
                        ' A slot with no row gets the string "0", which is not blank, so two
                        ' adjacent empty slots compare as equal and are grouped.
                        lastKoujiHi10Str = 0
                    End If


                    ' A blank first slot switches the mode to 1; because the next check reads that
                    ' property, every later slot then also takes the mode 1 branch.
                    If i = 0 AndAlso String.IsNullOrWhiteSpace(lastKoujiHi10Str) Then
                        HiroshimaUtiwake.工事費計出力項目Mode = 1
                    End If


                    ' In mode 1, including when the object arrived already in mode 1, each slot
                    ' prints its grand total but not its subtotal.
                    If HiroshimaUtiwake.工事費計出力項目Mode = 1 Then

                        'この場合は、工事費にかかわらず設定を一本化


                        Dim key1 As String = "工事費計出力_" & (i + 1)
                        dic工事費別出力設定.Add(key1, "出力しない")

                        key1 = "工事費合計出力_" & (i + 1)
                        dic工事費別出力設定.Add(key1, "出力する")

                    ElseIf i > 0 AndAlso String.IsNullOrWhiteSpace(lastKoujiHi10Str) = False AndAlso lastKoujiHi10Str = lastKoujiHi10Str_LastVal Then

                        ' Same value as the current group: both this slot and the previous one
                        ' print the subtotal, and the previous slot's grand total is switched off,
                        ' so only the last slot of a run prints it. Example A, A, B: slot 1 gets 計
                        ' 出力する / 合計 出力しない, slot 2 gets 出力する / 出力する, slot 3 gets 出力しない / 出力する.
                        Dim key1 As String = "工事費計出力_" & (i + 1)
                        dic工事費別出力設定.Add(key1, "出力する")

                        key1 = "工事費合計出力_" & (i + 1)
                        dic工事費別出力設定.Add(key1, "出力する")


                        key1 = "工事費計出力_" & (i + 1 - 1)
                        dic工事費別出力設定(key1) = "出力する"

                        key1 = "工事費合計出力_" & (i + 1 - 1)
                        dic工事費別出力設定(key1) = "出力しない"

                        ' Any grouped pair sets mode 2, which stays set for the rest of the loop.
                        HiroshimaUtiwake.工事費計出力項目Mode = 2

                    Else
                        ' A new value or a non-blank first slot: subtotal off, grand total on, and
                        ' this value becomes the one that later slots are compared with.
                        Dim key1 As String = "工事費計出力_" & (i + 1)
                        dic工事費別出力設定.Add(key1, "出力しない")

                        key1 = "工事費合計出力_" & (i + 1)
                        dic工事費別出力設定.Add(key1, "出力する")

                        lastKoujiHi10Str_LastVal = lastKoujiHi10Str

                    End If

                Next

                ' A value of -1 here means no slot set a mode, and it is stored as mode 1.
                If HiroshimaUtiwake.工事費計出力項目Mode = -1 Then
                    HiroshimaUtiwake.工事費計出力項目Mode = 1
                End If

                ' The whole dictionary is replaced, so keys left over from an earlier run for
                ' higher slots do not survive.
                HiroshimaUtiwake.Dic工事費別出力設定 = dic工事費別出力設定
                flg_ALL = True


            End If
            Return flg_ALL

        Catch ex As Exception
            ' The error is logged only when the file log exists; the caller just sees False.
            If myFilelog IsNot Nothing Then
                myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Opens the cost settings dialog for _HirosimaUtiwakeData. Returns True only when the
    ''' confirmed result differs from what was stored: either the mode changed, or in mode 2 a key
    ''' in 1..工事費件数 is missing or has a different value. False covers cancel, no difference, an
    ''' empty base list and exceptions alike.
    ''' </summary>
    Private Function Show_Hiroshima_工事費計出力設定() As Boolean

        Dim view_HiroshimaKojihiSettei As Innsatu_View_HiroshimaKojihiSettei

        Dim bln計出力項目Mode_Error As Boolean

        Try
            Dim i_工事費件数 As Integer

            Dim ary_U000_U040_kihon As Row_U000_U040()
            If _lstU000_U040_Kijyun IsNot Nothing AndAlso _lstU000_U040_Kijyun.Count > 0 Then

                ' Cost items are the base rows whose 階層カウントNo is 10 to 19, sorted by that number;
                ' their count sets how many keys are compared below.
                ary_U000_U040_kihon = _lstU000_U040_Kijyun.Where(Function(a)
                                                                     If a.U000_L002_設計書階層カウントNo.HasValue Then
                                                                         Return a.U000_L002_設計書階層カウントNo.Value >= 10 AndAlso a.U000_L002_設計書階層カウントNo.Value < 20
                                                                     Else
                                                                         Return False
                                                                     End If
                                                                 End Function _
    ).OrderBy(Function(a) a.U000_L002_設計書階層カウントNo).ToArray
                i_工事費件数 = ary_U000_U040_kihon.Length
            Else
                ' With no base rows, the dialog is never shown.
                Return False

            End If

            view_HiroshimaKojihiSettei = New Innsatu_View_HiroshimaKojihiSettei()
            view_HiroshimaKojihiSettei.Icon = Me.Icon

            view_HiroshimaKojihiSettei.工事費計出力項目Mode = _HirosimaUtiwakeData.工事費計出力項目Mode

            view_HiroshimaKojihiSettei.工事費CountMax = i_工事費件数

            ' The dialog receives the current dictionary, which is Nothing if settings were never
            ' created.
            view_HiroshimaKojihiSettei.SetDictionary工事費別設定(ary_U000_U040_kihon, _HirosimaUtiwakeData.Dic工事費別出力設定)

            ' A cancelled dialog leaves the stored mode and dictionary unchanged.
            If view_HiroshimaKojihiSettei.ShowDialog Then

                If _HirosimaUtiwakeData.工事費計出力項目Mode <> view_HiroshimaKojihiSettei.工事費計出力項目Mode Then
                    bln計出力項目Mode_Error = True
                End If

                ' The new mode is always stored, but the dictionary is replaced only in mode 2.
                _HirosimaUtiwakeData.工事費計出力項目Mode = view_HiroshimaKojihiSettei.工事費計出力項目Mode

                If _HirosimaUtiwakeData.工事費計出力項目Mode = 2 Then

                    Dim dic工事費別出力設定加工 = view_HiroshimaKojihiSettei.GetDictionary工事費別設定

                    ' A mode change already counts as a difference, so the per-key comparison is
                    ' skipped.
                    If bln計出力項目Mode_Error = False Then
                        If _HirosimaUtiwakeData.Dic工事費別出力設定 Is Nothing OrElse dic工事費別出力設定加工 Is Nothing Then
                            bln計出力項目Mode_Error = True
                        Else

                            ' Only keys 1..工事費件数 are compared; any extra keys in either dictionary
                            ' are ignored.
                            For wk_index1 As Integer = 1 To i_工事費件数

                                Dim e As String = "工事費計出力_" & wk_index1

                                If _HirosimaUtiwakeData.Dic工事費別出力設定.ContainsKey(e) AndAlso dic工事費別出力設定加工.ContainsKey(e) Then
                                    '工事費計出力_1

                                    If _HirosimaUtiwakeData.Dic工事費別出力設定(e) <> dic工事費別出力設定加工(e) Then
                                        bln計出力項目Mode_Error = True
                                        Exit For

                                    End If
                                Else
                                    bln計出力項目Mode_Error = True
                                    Exit For

                                End If
                                e = "工事費合計出力_" & wk_index1
                                If _HirosimaUtiwakeData.Dic工事費別出力設定.ContainsKey(e) AndAlso dic工事費別出力設定加工.ContainsKey(e) Then
                                    '工事費合計出力_1


                                    If _HirosimaUtiwakeData.Dic工事費別出力設定(e) <> dic工事費別出力設定加工(e) Then
                                        bln計出力項目Mode_Error = True
                                        Exit For

                                    End If

                                Else
                                    bln計出力項目Mode_Error = True
                                    Exit For

                                End If

                            Next

                        End If

                    End If

                    ' Any difference replaces the stored dictionary with the dialog's copy. If the
                    ' dialog returned Nothing, the flag is still True but the old dictionary
                    ' stays.
                    If bln計出力項目Mode_Error AndAlso dic工事費別出力設定加工 IsNot Nothing Then
                        _HirosimaUtiwakeData.Dic工事費別出力設定 = dic工事費別出力設定加工

                    End If
                End If

            Else
                Return False
            End If


        Catch ex As Exception
            ' Exceptions here are shown to the user rather than logged.
            System.Windows.MessageBox.Show(Me, ex.Message)
            Return False
        Finally
            ' Runs on every exit, including the early Return before the dialog exists, hence the
            ' Nothing check.
            If view_HiroshimaKojihiSettei IsNot Nothing Then
                view_HiroshimaKojihiSettei.Dispose()
                view_HiroshimaKojihiSettei = Nothing
            End If
        End Try

        Return bln計出力項目Mode_Error

    End Function

End Class

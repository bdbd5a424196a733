' Two overloads read rows from one of two datasets, chosen by Global_Variable.Sekkeisyo_Data: when
' it is False they use table U042 of DataSet_Sagyo through DataManager_Sagyo, and when it is True
' they use table T042 of DataSet_Sekkeisyo through DataManager_Sekkeisyo. Each call fills the
' chosen table by L000 only when the table is empty, so the dataset passed in acts as a cache
' shared across calls. A table that already holds rows is not refilled, even for a different L000.
' The first overload serializes matching rows into a dictionary keyed by L002. The second copies
' the non-null columns of one row into ByRef outputs.
Option Explicit On
Option Strict On

Imports System.Diagnostics
Imports System.Windows
Imports Microsoft.VisualBasic.FileIO

Imports SkClasses
Imports SkClasses.FileTool
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF
Imports SkClasses.WPF.Common

Imports H2Classes
Imports H2Classes.BL
Imports H2Classes.Model
Imports H2Classes.WPF.Design
Imports SkClasses.WPF.Design
Imports H2.Innsatu.Innsatu_Define

Imports GrapeCity.Windows.Layout

Partial Public Class Innsatu_ViewModel

    ''' <summary>
    ''' Builds one string per L002 group from the rows matching L000, L001 and I000, and adds it to
    ''' dicT042 under CStr(L002). The ByRef string, decimal and short parameters are not written by
    ''' this overload. Grouping only compares each row with the previous row, so rows with the same
    ''' L002 must be consecutive in the list. A repeated group shows a message box and is dropped,
    ''' and the dictionary keeps its first value.
    ''' </summary>
    Public Function Get_Rec042(intL000 As Integer, intL001 As Integer, shtI000 As Short,
                                        ByRef strA010 As String, ByRef strA011 As String, ByRef strA012 As String, ByRef strA013 As String,
                                        ByRef decC010 As Decimal,
                                        ByRef shtI010 As Short, ByRef strM010 As String, ByRef strM011 As String,
                                        ByRef dsSekkeisyo As DataSet_Sekkeisyo, ByRef dsSagyo As DataSet_Sagyo, ByRef dicT042 As Dictionary(Of String, String)) As Boolean

        Try
            Dim objCommon As New SkStringData
            ' Selects the source: False reads the Sagyo data (U042) and True reads the Sekkeisyo
            ' data (T042).
            Dim bTemp As Boolean = Global_Variable.Sekkeisyo_Data
            If bTemp = False Then
                Dim i設計書DataManager As New H2Classes.Model.DataManager_Sagyo(Global_Variable.CS_Sagyo)
                '施工MODE
                If dsSagyo.U042.Count = 0 Then
                    ' Fills only an empty table. Rows already loaded by an earlier call are reused
                    ' as they are.
                    i設計書DataManager.U042_FillBy_L000(dsSagyo, intL000)
                End If

                Dim lstU042 As List(Of DataSet_Sagyo.U042Row) = Nothing
                ' When the lookup returns False, control falls through to Return False after the
                ' If blocks.
                If i設計書DataManager.Getlst_U042_L000_L001_I000(dsSagyo, lstU042, intL000, intL001, shtI000) Then
                    If dsSagyo.U042.Count > 0 Then
                        ' Seeding with the first row's L002 means the first row does not trigger a
                        ' flush of the still-empty string.
                        Dim intL002_PRE As Integer = lstU042(0).L002_階層ID
                        Dim strResult As String = ""
                        For Each rec As DataSet_Sagyo.U042Row In lstU042
                            ' A change of L002 closes the previous group. Its accumulated text is
                            ' stored under the previous ID before this row starts a new group.
                            If rec.L002_階層ID <> intL002_PRE Then
                                If dicT042.ContainsKey(CStr(intL002_PRE)) = True Then
                                    ' On a duplicate key the group's text is discarded after the
                                    ' message, and processing continues with the next group.
                                    MessageBox.Show("rec.L002_階層ID が重複しています。->" & CStr(intL002_PRE))
                                Else
                                    dicT042.Add(CStr(intL002_PRE), strResult)
                                End If
                                intL002_PRE = rec.L002_階層ID
                                strResult = ""
                            End If
                            ' Each row becomes
                            ' "A001=..;A010=..;A011=..;A012=..;A013=..;C010=..[改行]". A001 is
                            ' passed through skReplace with vbTab and "_". For example, a row with
                            ' A001 "x", A010 "1", null A011 to A013 and C010 12.5 yields
                            ' "A001=x;A010=1;A011=;A012=;A013=;C010=12.5[改行]".
                            strResult = strResult & "A001=" & objCommon.skReplace(rec.A001_Key_変数名_一覧名_規格順序_選択順, vbTab, "_")
                            If rec.IsA010_データ_変数値_ID_規格値_選択順Null = True Then
                                strResult = strResult & ";A010="
                            Else
                                strResult = strResult & ";A010=" & rec.A010_データ_変数値_ID_規格値_選択順
                            End If
                            If rec.IsA011_データ_条件IDNull = True Then
                                strResult = strResult & ";A011="
                            Else
                                strResult = strResult & ";A011=" & rec.A011_データ_条件ID
                            End If
                            If rec.IsA012_データ_ユーザー歩掛Null = True Then
                                strResult = strResult & ";A012="
                            Else
                                strResult = strResult & ";A012=" & rec.A012_データ_ユーザー歩掛
                            End If
                            If rec.IsA013_データ_出力順位Null = True Then
                                strResult = strResult & ";A013="
                            Else
                                strResult = strResult & ";A013=" & rec.A013_データ_出力順位
                            End If
                            If rec.IsC010_金額Null = True Then
                                ' A null amount is written as "0", while the null text columns
                                ' above are written as empty values.
                                strResult = strResult & ";C010=0"
                            Else
                                strResult = strResult & ";C010=" & CStr(rec.C010_金額)
                            End If
                            ' The literal marker "[改行]" separates rows inside one group's string.
                            ' It is not an actual line break.
                            strResult = strResult & "[改行]"
                        Next
                        ' Flushes the last group, which the loop itself never stores because no
                        ' further L002 change follows it.
                        If Not String.IsNullOrWhiteSpace(strResult) Then
                            If dicT042.ContainsKey(CStr(intL002_PRE)) = True Then
                                MessageBox.Show("dsSekkeisyo.T042(intCnt).L002_階層ID が重複しています。->" & CStr(intL002_PRE))
                            Else
                                dicT042.Add(CStr(intL002_PRE), strResult)
                            End If
                        End If
                    End If
                    ' Returns True whenever the lookup succeeded, even if no entry was added to
                    ' dicT042.
                    Return True
                End If
            ElseIf bTemp = True Then
                Dim i設計書DataManager As New H2Classes.Model.DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)
                '設計書MODE
                If dsSekkeisyo.T042.Count = 0 Then
                    i設計書DataManager.T042_FillBy_L000(dsSekkeisyo, intL000)
                End If
                Dim lstT042 As List(Of DataSet_Sekkeisyo.T042Row) = Nothing
                If i設計書DataManager.Getlst_T042_L000_L001_I000(dsSekkeisyo, lstT042, intL000, intL001, shtI000) Then
                    If dsSekkeisyo.T042.Count > 0 Then
                        ' -1 is the starting value here. The first row therefore differs from it
                        ' and triggers the flush branch, but the empty-string guard below stops
                        ' anything from being added.
                        Dim intL002_PRE As Integer = -1
                        Dim strResult As String = ""
                        For Each rec As DataSet_Sekkeisyo.T042Row In lstT042
                            If rec.L002_階層ID <> intL002_PRE Then
                                ' The duplicate check runs before the empty-string guard, so an
                                ' existing "-1" key would also produce the message on the first
                                ' row.
                                If dicT042.ContainsKey(CStr(intL002_PRE)) = True Then
                                    MessageBox.Show("rec.L002_階層ID が重複しています。->" & CStr(intL002_PRE))
                                Else
                                    ' Only non-blank text is stored, which skips the initial empty
                                    ' group created by the -1 start value.
                                    If Not String.IsNullOrWhiteSpace(strResult) Then dicT042.Add(CStr(intL002_PRE), strResult)
                                End If
                                intL002_PRE = rec.L002_階層ID
                                strResult = ""
                            End If
                            strResult = strResult & "A001=" & objCommon.skReplace(rec.A001_Key_変数名_一覧名_規格順序_選択順, vbTab, "_")
                            If rec.IsA010_データ_変数値_ID_規格値_選択順Null = True Then
                                strResult = strResult & ";A010="
                            Else
                                strResult = strResult & ";A010=" & rec.A010_データ_変数値_ID_規格値_選択順
                            End If
                            If rec.IsA011_データ_条件IDNull = True Then
                                strResult = strResult & ";A011="
                            Else
                                strResult = strResult & ";A011=" & rec.A011_データ_条件ID
                            End If
                            If rec.IsA012_データ_ユーザー歩掛Null = True Then
                                strResult = strResult & ";A012="
                            Else
                                strResult = strResult & ";A012=" & rec.A012_データ_ユーザー歩掛
                            End If
                            If rec.IsA013_データ_出力順位Null = True Then
                                strResult = strResult & ";A013="
                            Else
                                strResult = strResult & ";A013=" & rec.A013_データ_出力順位
                            End If
                            If rec.IsC010_金額Null = True Then
                                strResult = strResult & ";C010=0"
                            Else
                                strResult = strResult & ";C010=" & CStr(rec.C010_金額)
                            End If
                            strResult = strResult & "[改行]"
                        Next
                        ' Stores the final group under the last L002 seen. The same duplicate rule
                        ' applies as inside the loop.
                        If Not String.IsNullOrWhiteSpace(strResult) Then
                            If dicT042.ContainsKey(CStr(intL002_PRE)) = True Then
                                MessageBox.Show("rec.L002_階層ID が重複しています。->" & CStr(intL002_PRE))
                            Else
                                dicT042.Add(CStr(intL002_PRE), strResult)
                            End If
                        End If
                    End If
                    Return True
                End If
            End If

            ' Reached when the lookup for the active mode returns False.
            Return False
        Catch ex As Exception
            ' Any exception is written to both the event log and the file log as a warning with id
            ' 1, and the caller receives False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Looks up one row by L000, L001, L002, I000 and A001, and copies each non-null column into
    ''' the matching ByRef parameter. A null column leaves the caller's variable unchanged, so the
    ''' values passed in act as defaults. Only the dataset of the active mode is read or filled.
    ''' </summary>
    Public Function Get_Rec042(intL000 As Integer, intL001 As Integer, intL002 As Integer, shtI000 As Short, strA001 As String,
                                        ByRef strA010 As String, ByRef strA011 As String, ByRef strA012 As String, ByRef strA013 As String,
                                        ByRef decC010 As Decimal,
                                        ByRef shtI010 As Short, ByRef strM010 As String, ByRef strM011 As String,
                                        ByRef dsSekkeisyo As DataSet_Sekkeisyo, ByRef dsSagyo As DataSet_Sagyo) As Boolean

        Try
            Dim bTemp As Boolean = Global_Variable.Sekkeisyo_Data
            If bTemp = False Then
                ' Same fill-if-empty rule as the first overload. A table filled for another L000
                ' is searched as it is.
                Dim i設計書DataManager As New H2Classes.Model.DataManager_Sagyo(Global_Variable.CS_Sagyo)
                '施工MODE
                If dsSagyo.U042.Count = 0 Then
                    i設計書DataManager.U042_FillBy_L000(dsSagyo, intL000)
                End If

                Dim rec042 As DataSet_Sagyo.U042Row = Nothing
                ' A False result skips all assignments and ends at Return False, leaving every
                ' ByRef output as the caller passed it.
                If i設計書DataManager.GetRow_U042_L000_L001_L002_I000_A001(dsSagyo, rec042, intL000, intL001, intL002, shtI000, strA001) = True Then
                    If rec042.IsA010_データ_変数値_ID_規格値_選択順Null = False Then strA010 = rec042.A010_データ_変数値_ID_規格値_選択順

                    If rec042.IsA011_データ_条件IDNull = False Then strA011 = rec042.A011_データ_条件ID
                    If rec042.IsA012_データ_ユーザー歩掛Null = False Then strA012 = rec042.A012_データ_ユーザー歩掛
                    If rec042.IsA013_データ_出力順位Null = False Then strA013 = rec042.A013_データ_出力順位
                    ' The amount is copied as a Decimal here, while the first overload writes it
                    ' as text with null shown as 0.
                    If rec042.IsC010_金額Null = False Then decC010 = rec042.C010_金額
                    ' I010 is the only column copied into a Short output. M010 and M011 are copied
                    ' only by this overload.
                    If rec042.IsI010_0_数値型_1_文字型Null = False Then shtI010 = rec042.I010_0_数値型_1_文字型
                    If rec042.IsM010_0_定数変数_端数処理_エイリアス関数Null = False Then strM010 = rec042.M010_0_定数変数_端数処理_エイリアス関数
                    If rec042.IsM011_0_定数変数_設定PlusMinus用_経費_手修正Null = False Then strM011 = rec042.M011_0_定数変数_設定PlusMinus用_経費_手修正
                    ' True means the row was found, even when every optional column was null and
                    ' nothing was assigned.
                    Return True
                End If
            ElseIf bTemp = True Then
                Dim i設計書DataManager As New H2Classes.Model.DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)
                '設計書MODE
                If dsSekkeisyo.T042.Count = 0 Then
                    i設計書DataManager.T042_FillBy_L000(dsSekkeisyo, intL000)
                End If
                Dim rec042 As DataSet_Sekkeisyo.T042Row = Nothing
                ' Sekkeisyo mode repeats the same per-column copying from a T042 row.
                If i設計書DataManager.GetRow_T042_L000_L001_L002_I000_A001(dsSekkeisyo, rec042, intL000, intL001, intL002, shtI000, strA001) = True Then
                    If rec042.IsA010_データ_変数値_ID_規格値_選択順Null = False Then strA010 = rec042.A010_データ_変数値_ID_規格値_選択順
                    If rec042.IsA011_データ_条件IDNull = False Then strA011 = rec042.A011_データ_条件ID
                    If rec042.IsA012_データ_ユーザー歩掛Null = False Then strA012 = rec042.A012_データ_ユーザー歩掛
                    If rec042.IsA013_データ_出力順位Null = False Then strA013 = rec042.A013_データ_出力順位
                    If rec042.IsC010_金額Null = False Then decC010 = rec042.C010_金額
                    If rec042.IsI010_0_数値型_1_文字型Null = False Then shtI010 = rec042.I010_0_数値型_1_文字型
                    If rec042.IsM010_0_定数変数_端数処理_エイリアス関数Null = False Then strM010 = rec042.M010_0_定数変数_端数処理_エイリアス関数
                    If rec042.IsM011_0_定数変数_設定PlusMinus用_経費_手修正Null = False Then strM011 = rec042.M011_0_定数変数_設定PlusMinus用_経費_手修正
                    Return True
                End If

            End If

            ' Reached when the lookup for the active mode returns False.
            Return False
        Catch ex As Exception
            ' Exceptions are logged to the event log and the file log, then reported to the caller
            ' only as False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


End Class

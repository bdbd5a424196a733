' Writes edited design-document rows back into the print data sets before saving, and provides
' small lookups used by the print code. Save_Sekeisyo chooses the reference or target row list and
' its 積算 number. It then passes the list to Save_Sekeisyo_Sub, which undoes the hierarchy-number
' shift made by Load_Sekeisyo_Sub. Next it calls Save_Sekeisyo_Jikou, which indexes data-set rows
' by 階層ID and copies user-editable values into them. Global_Variable.Sekkeisyo_Data decides
' whether the target is the 設計書 set's T040 table or the 作業 set's U040 table. The two M015 helpers
' and the DicPrmSave overload are independent of that path.
Imports System.Windows
Imports System.ComponentModel
Imports System.Xml
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Innsatu.AppConst
Imports H2.Innsatu.TokushoConst
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Common.Extensions
Imports SkClasses.Common.SkDataSet
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF
Imports SkClasses.WPF.Extensions
Imports System.Windows.Controls
Imports System.Runtime.InteropServices
Imports H2Classes.Win.SKPDFViewer

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged, IDisposable

#Region "　印刷処理 "

    ''' <summary>
    ''' 設計書保存
    ''' </summary>
    ''' <param name="intSekisanNo"></param>
    ''' <param name="dsSekkeisyo"></param>
    ''' <param name="dsSagyo"></param>
    ''' <returns></returns>
    Public Function Save_Sekeisyo(
                      ByVal intSekisanNo() As Integer,
                      ByVal int基準枠 As Integer,
                      ByVal int基準積算 As Integer,
                      ByRef dsSekkeisyo As H2Classes.Model.DataSet_Sekkeisyo,
                      ByRef dsSagyo As H2Classes.Model.DataSet_Sagyo,
                      ByVal lstU000_U040_Kijyun As List(Of H2Classes.Model.Row_U000_U040),
                      ByVal lstU000_U040_Taisyo As List(Of H2Classes.Model.Row_U000_U040)
                      ) As Boolean
        Try

            Dim lstU000_U040_基準 As New List(Of H2Classes.Model.Row_U000_U040)
            Dim lstU000_U040_対象 As New List(Of H2Classes.Model.Row_U000_U040)

            ' A 基準枠 of 1 keeps the Kijyun list as the reference and the Taisyo list as the target;
            ' any other value swaps the two.
            If int基準枠 = 1 Then
                lstU000_U040_基準 = lstU000_U040_Kijyun
                lstU000_U040_対象 = lstU000_U040_Taisyo
            Else
                lstU000_U040_対象 = lstU000_U040_Kijyun
                lstU000_U040_基準 = lstU000_U040_Taisyo
            End If

            Dim Start_Time = DateTime.Now
            ' Both values of Sekkeisyo_Data lead to the same list and 積算 number choice here; the
            ' flag only changes behaviour inside Save_Sekeisyo_Jikou, which picks T040 or U040
            ' from it.
            If Global_Variable.Sekkeisyo_Data = True Then

                '積算№と基準数が同じなら　2 3 9

                If (intSekisanNo(0) > -1) And (intSekisanNo(0) = int基準積算) Then

                    ' The reference list is used only when slot 0 holds a number above -1 that
                    ' equals int基準積算; otherwise slot 1 and the target list are used, so
                    ' intSekisanNo = {-1, 4} always takes the target branch with 4.
                    Save_Sekeisyo_Sub(lstU000_U040_基準)
                    ' Runs after Save_Sekeisyo_Sub because Jikou uses each row's count No as a
                    ' dictionary key, and the Sub has already turned shifted values such as 33
                    ' back into 30.
                    If Save_Sekeisyo_Jikou(intSekisanNo(0), dsSekkeisyo, dsSagyo, lstU000_U040_基準) = False Then
                        MessageBox.Show("設計書の保存データ作成に失敗しました")
                        Return False
                    End If
                Else
                    Save_Sekeisyo_Sub(lstU000_U040_対象)
                    If Save_Sekeisyo_Jikou(intSekisanNo(1), dsSekkeisyo, dsSagyo, lstU000_U040_対象) = False Then
                        MessageBox.Show("設計書の保存データ作成に失敗しました")
                        Return False
                    End If
                End If

            Else
                '帳票の基準数が２
                If (intSekisanNo(0) > -1) And (intSekisanNo(0) = int基準積算) Then

                    Save_Sekeisyo_Sub(lstU000_U040_基準)
                    If Save_Sekeisyo_Jikou(intSekisanNo(0), dsSekkeisyo, dsSagyo, lstU000_U040_基準) = False Then
                        MessageBox.Show("設計書の保存データ作成に失敗しました")
                        Return False
                    End If
                Else
                    Save_Sekeisyo_Sub(lstU000_U040_対象)
                    If Save_Sekeisyo_Jikou(intSekisanNo(1), dsSekkeisyo, dsSagyo, lstU000_U040_対象) = False Then
                        MessageBox.Show("設計書の保存データ作成に失敗しました")
                        Return False
                    End If
                End If
            End If

            ' A failed save shows a message and returns False. An exception is only logged and
            ' also returns False.
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        Finally

        End Try

    End Function

    ''' <summary>
    ''' 設計書階層カウントNo/設計書階層親No補正
    ''' </summary>
    ''' <param name="lstU000_U040"></param>
    ''' <returns></returns>
    Private Function Load_Sekeisyo_Sub(ByRef lstU000_U040 As List(Of H2Classes.Model.Row_U000_U040)) As Boolean
        Try
            Dim int積算 As Integer = 0

            ' Any row with 積算No of 100000 or more sets int積算 for the second pass, but only numbers
            ' strictly above 100000 are shifted here.
            For Each r In lstU000_U040
                If r.U000_L001_設計書階層積算No >= 100000 Then int積算 = 1
                If r.U000_L001_設計書階層積算No > 100000 Then
                    '「高度化」などの設計書階層積算No
                    Dim Addint As Integer = r.U000_L001_設計書階層積算No Mod 100 / 10
                    ' In VB, / binds tighter than Mod, so Addint is 積算No Mod 10, the last digit.
                    ' For example, 積算No 100023 gives Addint 3, and a count No or parent No of 30
                    ' becomes 33.
                    If r.U000_L002_設計書階層カウントNo = 30 Then
                        r.U000_L002_設計書階層カウントNo += Addint
                    End If
                    If r.U000_L004_設計書階層親No = 30 Then
                        r.U000_L004_設計書階層親No += Addint
                    End If
                End If
            Next

            If int積算 > 0 Then
                For Each r In lstU000_U040
                    ' When any extended 積算 row exists, ordinary rows below 100000 whose parent is
                    ' 30 get parent 50; Save_Sekeisyo_Sub maps 50 back to 30.
                    If r.U000_L001_設計書階層積算No < 100000 Then
                        If r.U000_L004_設計書階層親No = 30 Then
                            r.U000_L004_設計書階層親No = 50
                        End If
                    End If
                Next

            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        Finally

        End Try

    End Function


    ''' <summary>
    ''' Reverses Load_Sekeisyo_Sub in place on the caller's row objects. With 積算No 100023, a count
    ''' or parent of 33 returns to 30, while a 34 in that same row stays, because only 30 plus its
    ''' own digit matches.
    ''' </summary>
    Private Function Save_Sekeisyo_Sub(ByRef lstU000_U040 As List(Of H2Classes.Model.Row_U000_U040)) As Boolean
        Try
            Dim int積算 As Integer = 0

            For Each r In lstU000_U040
                If r.U000_L001_設計書階層積算No >= 100000 Then int積算 = 1
                If r.U000_L001_設計書階層積算No > 100000 Then
                    '「高度化」などの設計書階層積算No
                    Dim Addint As Integer = r.U000_L001_設計書階層積算No Mod 100 / 10
                    ' When the last digit is 0, as in 100010, 30 + 0 is 30 and nothing changes.
                    If r.U000_L002_設計書階層カウントNo = (30 + Addint) Then
                        r.U000_L002_設計書階層カウントNo = 30
                    End If
                    If r.U000_L004_設計書階層親No = (30 + Addint) Then
                        r.U000_L004_設計書階層親No = 30
                    End If
                End If
            Next

            '内部数量の帳票は50を30に置き換えてしまう！！！
            If int積算 = 1 Then
                ' Runs only when some row reached 100000, the same condition Load_Sekeisyo_Sub
                ' uses for its 30-to-50 step.
                For Each r In lstU000_U040
                    If r.U000_L001_設計書階層積算No < 100000 Then
                        If r.U000_L004_設計書階層親No = 50 Then
                            r.U000_L004_設計書階層親No = 30
                        End If
                    End If
                Next
            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        Finally

        End Try

    End Function

    ''' <summary>
    ''' 設計書印刷データ保存（共通）
    ''' </summary>
    ''' <param name="intSekisanNo"></param>
    ''' <param name="dsSekkeisyo"></param>
    ''' <param name="dsSagyo"></param>
    ''' <returns></returns>
    Private Function Save_Sekeisyo_Jikou(
                      ByVal intSekisanNo As Integer,
                      ByRef dsSekkeisyo As H2Classes.Model.DataSet_Sekkeisyo,
                      ByRef dsSagyo As H2Classes.Model.DataSet_Sagyo,
                      ByVal lstU000_U040_Waku As List(Of H2Classes.Model.Row_U000_U040)
                      ) As Boolean
        Try
            ' SkStringData is used only in the T040 branch, to merge the remark into a parameter
            ' string.
            Dim sc As New SkStringData
            If Global_Variable.Sekkeisyo_Data Then

                ' Maps each 階層ID to the index of its first matching T040 row; later rows with the
                ' same ID are skipped by the ContainsKey test.
                Dim dic設計書_L002_Row As New Dictionary(Of Integer, Integer)

                For i = 0 To dsSekkeisyo.T040.Count - 1
                    ' A row matches when its 積算No equals intSekisanNo or its integer quotient by
                    ' 100000 equals intSekisanNo + 1. For intSekisanNo 0, that selects 積算No 0 and
                    ' 100000 through 199999.
                    If (dsSekkeisyo.T040(i).L001_積算No = intSekisanNo Or (dsSekkeisyo.T040(i).L001_積算No \ 100000 = intSekisanNo + 1)) AndAlso
                        Not dic設計書_L002_Row.ContainsKey(dsSekkeisyo.T040(i).L002_階層ID) Then
                        dic設計書_L002_Row.Add(dsSekkeisyo.T040(i).L002_階層ID, i)
                    End If

                    ' Progress is raised at i = 0 and every 3000 rows; with 9001 rows, i = 3000
                    ' gives 3000 / 9000 * 100 = 33. Max(..., 1) keeps a one-row table from
                    ' dividing by zero.
                    If i Mod 3000 = 0 Then RaiseEvent Update_ProgressChanged(CInt(i / Math.Max(dsSekkeisyo.T040.Count - 1, 1) * 100))

                Next

                For Each row In lstU000_U040_Waku

                    ' Only rows whose 制御 is above 0 are written back. A count No with no
                    ' dictionary entry throws KeyNotFoundException, which the catch below shows,
                    ' logs and turns into False.
                    If row.U000_B000_制御 > 0 Then
                        dsSekkeisyo.T040(dic設計書_L002_Row(row.U000_L002_設計書階層カウントNo)).M900_M_予備2 = row.U040_M900_M_予備2
                        dsSekkeisyo.T040(dic設計書_L002_Row(row.U000_L002_設計書階層カウントNo)).A004_ユーザーID = row.U040_A004_ユーザーID
                        dsSekkeisyo.T040(dic設計書_L002_Row(row.U000_L002_設計書階層カウントNo)).A001_明細ID = row.U040_A001_明細ID
                        ' The remark has no column of its own in T040. It is passed to sc.PrmSet
                        ' as an "A016=" entry together with the current M032_M_予備1 text, and the
                        ' result replaces that text.
                        Dim m032_M_予備1 As String = dsSekkeisyo.T040(dic設計書_L002_Row(row.U000_L002_設計書階層カウントNo)).M032_M_予備1
                        m032_M_予備1 = sc.PrmSet(m032_M_予備1, "A016=" & row.U040_A016_明細備考)
                        dsSekkeisyo.T040(dic設計書_L002_Row(row.U000_L002_設計書階層カウントNo)).M032_M_予備1 = m032_M_予備1
                    End If
                Next

            Else

                ' Same indexing as the T040 branch, applied to the 作業 data set's U040 rows with
                ' the same 積算No match and first-row-wins rule.
                Dim dic作業_L002_Row As New Dictionary(Of Integer, Integer)

                For i = 0 To dsSagyo.U040.Count - 1
                    If (dsSagyo.U040(i).L001_積算No = intSekisanNo Or (dsSagyo.U040(i).L001_積算No \ 100000 = intSekisanNo + 1)) AndAlso
                        Not dic作業_L002_Row.ContainsKey(dsSagyo.U040(i).L002_階層ID) Then
                        dic作業_L002_Row.Add(dsSagyo.U040(i).L002_階層ID, i)
                    End If

                    If i Mod 3000 = 0 Then RaiseEvent Update_ProgressChanged(CInt(i / Math.Max(dsSagyo.U040.Count - 1, 1) * 100))

                Next

                Dim Start_Time = DateTime.Now
                ' Trace lines around the write-back loop record its start and end with millisecond
                ' timestamps.
                Trace.WriteLine(Start_Time.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":Save_Sekeisyo_Jikou_開始２")

                For Each row In lstU000_U040_Waku

                    ' Here the remark has its own A016_明細備考 column, so it is copied directly
                    ' instead of through PrmSet.
                    If row.U000_B000_制御 > 0 Then
                        dsSagyo.U040(dic作業_L002_Row(row.U000_L002_設計書階層カウントNo)).M900_M_予備2 = row.U040_M900_M_予備2
                        dsSagyo.U040(dic作業_L002_Row(row.U000_L002_設計書階層カウントNo)).A004_ユーザーID = row.U040_A004_ユーザーID
                        dsSagyo.U040(dic作業_L002_Row(row.U000_L002_設計書階層カウントNo)).A001_明細ID = row.U040_A001_明細ID
                        dsSagyo.U040(dic作業_L002_Row(row.U000_L002_設計書階層カウントNo)).A016_明細備考 = row.U040_A016_明細備考
                    End If
                Next


                Start_Time = DateTime.Now
                Trace.WriteLine(Start_Time.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":Save_Sekeisyo_Jikou_終了")
            End If

            Return True

        Catch ex As Exception
            ' Unlike the other catches in this file, this one also shows the exception text to the
            ' user before logging.
            MessageBox.Show(ex.Message)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        Finally

        End Try

    End Function


    ''' <summary>
    ''' 表紙.例）「名称」：新設管工事   の　新設管工事を取り出す
    ''' </summary>
    ''' <param name="L000"></param>
    ''' <returns></returns>
    Private Function Hyoujyun_T130_M015(ByVal L000 As Integer, ByVal dsHyoujyun As H2Classes.Model.DataSet_Hyoujyun) As String
        ' Only the first T130 row with the given 設計書No is read; no row or a null M015 gives an
        ' empty string.
        Dim Row = From T130 In dsHyoujyun.T130 Where T130.L000_設計書No = L000

        If Row.Count > 0 AndAlso Not Row(0).IsM015_M_予備1Null Then
            Return Row(0).M015_M_予備1
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' 表紙.例）「名称」：新設管工事   の　新設管工事を取り出す
    ''' </summary>
    ''' <param name="L000"></param>
    ''' <returns></returns>
    Friend Function User_T230_M015(ByVal L000 As Integer, ByVal dsUser As H2Classes.Model.DataSet_User) As String
        ' Same lookup as Hyoujyun_T130_M015, run against the user data set's T230 table.
        Dim Row = From T230 In dsUser.T230 Where T230.L000_設計書No = L000

        If Row.Count > 0 AndAlso Not Row(0).IsM015_M_予備1Null Then
            Return Row(0).M015_M_予備1
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    '''設定：sekei_data_save.xml,生成：主に設定パラメータ保存
    ''' </summary>
    ''' <param name="dic帳票"></param>
    ''' <param name="dicコード付替"></param>
    ''' <param name="dic設定値"></param>
    ''' <param name="dic定数"></param>
    ''' <returns></returns>
    Public Function DicPrmSave(
                    strMode As String,
                    ByVal dic帳票 As Dictionary(Of String, Object),
                    ByVal dicコード付替 As Dictionary(Of String, Object),
                    ByVal dic設定値 As Dictionary(Of String, Object),
                    ByVal dic定数 As Dictionary(Of String, Object),
                    ByVal L000 As Integer,
                    ByVal SekisanNo As Integer,
                    ByRef dsSekkeisyo As H2Classes.Model.DataSet_Sekkeisyo,
                    ByRef dsSagyo As H2Classes.Model.DataSet_Sagyo,
                    ByRef dsHyoujyun As H2Classes.Model.DataSet_Hyoujyun,
                    ByRef dsUser As H2Classes.Model.DataSet_User,
                    ByRef blnSekkeisyo_Data As Boolean
                     ) As Boolean
        ' Forwards every argument unchanged to the longer overload, passing Nothing for its extra
        ' parameter between dic定数 and L000.
        Return DicPrmSave(strMode, dic帳票, dicコード付替, dic設定値, dic定数, Nothing, L000, SekisanNo, dsSekkeisyo, dsSagyo, dsHyoujyun, dsUser, blnSekkeisyo_Data)
    End Function

#End Region

End Class

' Dispatches print-related work on the "モード" entry of a parameter dictionary, and checks one
' in-memory detail line against detail entries decoded from a PDF-derived string. Show_InnsatuSub
' converts the caller's dictionary with convert_InnsatuDic and then takes one of four paths: a
' modal H2_Insatu dialog, a hidden text run, a code reassignment, or the comparison window held in
' the shared _H2_insatu_Hikaku1 field, which is created once and reused. kaishi_条件及び登録単価チェック
' parses the memory line into a Row_U000_U040 and scans the PDF entries until one matches. It then
' writes the condition, reference price and registered-price text back into the caller's
' dictionary. Both methods report through a Boolean and catch their own exceptions.
Imports System.Text
Imports H2.Sekisan
Imports H2.Innsatu
Imports H2.Select
Imports SkClasses.Common
Imports H2.Innsatu.H2_insatu_Hikaku
Imports SkClasses
Imports H2Classes.Model

Namespace H2.Sekisan

Partial Public Class VB6_Innsatu

    ''' <summary>
    ''' Returns True only when the chosen path reports success: a modal dialog closed with True, the
    ''' comparison window shown, or a hidden run that returns True. gdicPrm is ByRef and can be
    ''' written to, for example with "errormessage" on failure. A mode outside the four handled
    ''' values shows a message and returns False.
    ''' </summary>
    Private Function Show_InnsatuSub(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
        Dim wSkFile As New SkClasses.Common.SkFile.SkFile

        Try


            Show_InnsatuSub = False
            ' A missing "モード" key throws. The Catch block then shows the message and stores it in
            ' gdicPrm.
            If gdicPrm("モード") = "印刷" Then
                Dim dicPrm As New Dictionary(Of String, Object)

                ' Read_InsatuDatat runs on gdicPrm before the conversion, so anything it loads
                ' goes into the dictionary the window is built from.
                If gdicPrm.ContainsKey("デバッグ") Then
                    Call Read_InsatuDatat(gdicPrm)
                    gdicPrm.Add("デバッグ", "True")
                End If

                ' convert_InnsatuDic fills the new dicPrm, and H2_Insatu is built from that copy,
                ' not from gdicPrm.
                Call convert_InnsatuDic(gdicPrm, dicPrm)

                Dim W_H2_insatshData As New H2_Insatu(dicPrm)

                ' Memory is logged before the dialog, after it, and after Dispose. Dividing bytes
                ' by 1024 and then 1000 gives a rough megabyte figure: 524,288,000 bytes becomes
                ' 512,000 and then 512.
                Dim proc = System.Diagnostics.Process.GetCurrentProcess
                proc.Refresh()
                Trace.WriteLine("開始－物理メモリ使用量:" & CStr(Int(proc.WorkingSet64 / 1024 / 1000)))
                Console.WriteLine("仮想メモリ使用量: {0}MB", Int(CDbl(proc.VirtualMemorySize64 / 1024 / 1000)))


                ' The form configuration is initialised before ShowDialog, so the controls are
                ' ready when the dialog first appears.
                W_H2_insatshData.ControlConfigIntializeForm()

                ' ShowDialog returns a nullable Boolean. Both Nothing and False leave the return
                ' value at False.
                Dim dialogRes = W_H2_insatshData.ShowDialog

                If dialogRes Is Nothing Then
                Else
                    If dialogRes = True Then
                        Show_InnsatuSub = True
                    End If
                End If

                proc.Refresh()
                Trace.WriteLine("終了－物理メモリ使用量:" & CStr(Int(proc.WorkingSet64 / 1024 / 1000)))

                ' Dispose comes after the second log, so the third figure shows memory after the
                ' window's release.
                W_H2_insatshData.Dispose()
                proc.Refresh()
                Trace.WriteLine("Dispose－物理メモリ使用量:" & CStr(Int(proc.WorkingSet64 / 1024 / 1000)))

            ElseIf gdicPrm("モード") = "設計書比較" Then


                Dim dicprm As New Dictionary(Of String, Object)
                ' Two input shapes are accepted. Without key "1", Read_HikakuData builds dicprm
                ' from gdicPrm. With keys "1" and "2", each side is a nested dictionary that is
                ' converted on its own and stored under the same key.
                If gdicPrm.ContainsKey("1") = False Then
                    Call Read_HikakuData(gdicPrm, dicprm)
                Else
                    Dim dicPrm1 As New Dictionary(Of String, Object)
                    Dim dicPrm2 As New Dictionary(Of String, Object)
                    Call convert_InnsatuDic(gdicPrm("1"), dicPrm1)
                    Call convert_InnsatuDic(gdicPrm("2"), dicPrm2)
                    dicprm.Add("1", dicPrm1)
                    dicprm.Add("2", dicPrm2)
                End If
                ' Database provider, workgroup, password and program-mode settings are added as
                ' flat string keys, so the comparison window can read them from its _dicPrm.
                dicprm.Add("Global_Const.CT_MDB_PROVIDER", "Microsoft.ACE.OLEDB.12.0")
                dicprm.Add("Global_Variable.Workgroup_FilePath", Global_Variable.Workgroup_FilePath)
                dicprm.Add("Global_Const.CT_SEKKEISYO_TBL.PASSWORD", Global_Const.CT_SEKKEISYO_TBL.PASSWORD)
                dicprm.Add("Global_Const.CT_SAGYO_TBL.PASSWORD", Global_Const.CT_SAGYO_TBL.PASSWORD)
                dicprm.Add("Global_Const.CT_MDB_USERID", "CTﾕｰｻﾞｰ")
                dicprm.Add("Global_Const.CT_MDB_PASSWORD", "<MDB_PASSWORD>")
                dicprm.Add("Global_Variable.Sekkeisyo_Data", Global_Variable.Sekkeisyo_Data)
                dicprm.Add("Global_Variable.Program_Mode", Global_Variable.Program_Mode)


                ' The window is created only once and kept in the field. The Closed handler is
                ' attached only at creation, so repeated calls do not stack handlers.
                If _H2_insatu_Hikaku1 Is Nothing Then
                    _H2_insatu_Hikaku1 = New H2_insatu_Hikaku
                    AddHandler _H2_insatu_Hikaku1.検索_Closed, AddressOf 検索_終了
                End If
                _H2_insatu_Hikaku1.ShowInTaskbar = True
                ' The owner arrives as a native window handle, not a WPF Window, so it is set
                ' through WindowInteropHelper. If "Owner" is missing or not an integer, the window
                ' gets no owner.
                Dim helper As New System.Windows.Interop.WindowInteropHelper(_H2_insatu_Hikaku1)
                Dim owner As Integer
                If gdicPrm.ContainsKey("Owner") Then
                    If Integer.TryParse(gdicPrm("Owner"), owner) Then ' 600679
                        Dim ptr As New IntPtr(owner)
                        helper.Owner = ptr
                    End If
                End If
                ' The parameters are replaced on every call, before Kaishi or Show, so the window
                ' always works on the newest set.
                _H2_insatu_Hikaku1._dicPrm = dicprm

                ' A window that is already loaded is restarted through Kaishi instead of being
                ' shown again. The first call loads it through Show.
                If _H2_insatu_Hikaku1.IsLoaded Then
                    _H2_insatu_Hikaku1.Kaishi("")
                Else
                    _H2_insatu_Hikaku1.Show()
                End If

                ' Show does not wait, so True here means only that the comparison window was
                ' opened or restarted.
                Show_InnsatuSub = True

            ElseIf gdicPrm("モード") = "IK_設計書テキスト" Then

                Dim dicPrm As New Dictionary(Of String, Object)

                If gdicPrm.ContainsKey("デバッグ") Then
                    Call Read_InsatuDatat(gdicPrm)
                    gdicPrm.Add("デバッグ", "True")
                End If

                Call convert_InnsatuDic(gdicPrm, dicPrm)

                Dim W_H2_insatshData As New H2_Insatu(dicPrm)

                Dim proc = System.Diagnostics.Process.GetCurrentProcess
                proc.Refresh()
                Trace.WriteLine("開始－物理メモリ使用量:" & CStr(Int(proc.WorkingSet64 / 1024 / 1000)))
                Console.WriteLine("仮想メモリ使用量: {0}MB", Int(CDbl(proc.VirtualMemorySize64 / 1024 / 1000)))

                ' The window stays hidden. kaishi_IK_設計書テキスト runs directly, and its result becomes
                ' the return value.
                W_H2_insatshData.Visibility = System.Windows.Visibility.Hidden
                If W_H2_insatshData.kaishi_IK_設計書テキスト() = True Then
                    Show_InnsatuSub = True
                End If


                proc.Refresh()
                Trace.WriteLine("終了－物理メモリ使用量:" & CStr(Int(proc.WorkingSet64 / 1024 / 1000)))

                W_H2_insatshData.Dispose()
                proc.Refresh()
                Trace.WriteLine("Dispose－物理メモリ使用量:" & CStr(Int(proc.WorkingSet64 / 1024 / 1000)))


            ElseIf gdicPrm("モード") = "コードの付替" Then

                Dim dicPrm As New Dictionary(Of String, Object)

                Call convert_InnsatuDic(gdicPrm, dicPrm)

                Dim W_H2_insatshData As New H2_Insatu(dicPrm)
                ' The "コードの付替" entry picks the path. "表示" shows a modal dialog and "非表示" runs
                ' Kaishi_Ikatusyori without a window. Any other value shows a message and returns
                ' False.
                If gdicPrm("コードの付替") = "表示" Then
                    Dim dialogRes = W_H2_insatshData.ShowDialog
                    If dialogRes Is Nothing Then
                    Else
                        If dialogRes = True Then
                            Show_InnsatuSub = True
                        End If
                    End If
                ElseIf gdicPrm("コードの付替") = "非表示" Then

                    If W_H2_insatshData.Kaishi_Ikatusyori = True Then
                        Show_InnsatuSub = True
                    End If

                Else

                    System.Windows.MessageBox.Show("コードの付替モードが不正です" & gdicPrm("コードの付替"))

                End If
                ' The window is disposed and closed in all three sub-branches, including the
                ' invalid one.
                W_H2_insatshData.Dispose()
                W_H2_insatshData.Close()
                W_H2_insatshData = Nothing

            Else
                System.Windows.MessageBox.Show("モードが不正です" & gdicPrm("モード"))
            End If

        Catch ex As Exception
            ' The message and the stack trace are both shown. The message is also copied to
            ' gdicPrm("errormessage"), so the caller can read the cause after getting False.
            System.Windows.MessageBox.Show(ex.Message)
            System.Windows.MessageBox.Show(ex.StackTrace)
            skDic.ValueSet(gdicPrm, "errormessage", ex.Message)
            Show_InnsatuSub = False
        Finally
        End Try


    End Function
    ''' <summary>
    ''' Needs non-blank "Pdf明細" and "明細" entries, otherwise returns False at once. Returns True only
    ''' when a PDF entry matches and that entry has a non-blank condition, reference price or detail
    ''' list. Results are written into dicPrm as the method goes.
    ''' </summary>
    Public Function kaishi_条件及び登録単価チェック(ByRef dicPrm As Dictionary(Of String, Object)) As Boolean
        ' Innsatu_ViewModel reads the Application's properties when made: one is made on a host's first call.
        ApplicationSub.VB6_Application_Create()
        Dim ret As Boolean = False
        Dim strPdf明細 As String
        Dim strメモリ明細 As String
        Dim dic明細pdf As Dictionary(Of String, Object)
        Dim dic明細 As Dictionary(Of String, Object)

        Dim w_Innsatshu As New Innsatu_ViewModel
        Dim rowメモリ As Row_U000_U040 = Nothing

        Dim strSplit() As String
        Dim strPdf条件_ As String = ""
        Dim strPdf参照単価_ As String = ""
        Dim strPdf明細一覧_ As String = ""

        Dim intSplit As Integer
        Dim MojiSb_insatu As StringBuilder = Nothing

        Dim sdat As New SkClasses.Common.SkStringMath.SkStringData
        Dim dictNew As New SkClasses.Common.Dictionary
        Try

            If dicPrm.ContainsKey("Pdf明細") = True Then
                strPdf明細 = dicPrm("Pdf明細")
            Else
                strPdf明細 = ""
            End If
            If dicPrm.ContainsKey("明細") = True Then
                strメモリ明細 = dicPrm("明細")
            Else
                strメモリ明細 = ""
            End If

            If String.IsNullOrWhiteSpace(strPdf明細) = True OrElse String.IsNullOrWhiteSpace(strメモリ明細) = True Then
                Return False
            End If

            Dim New_H2_insatshData As New H2_Insatu_ViewModel

            dic明細pdf = New Dictionary(Of String, Object)

            rowメモリ = New Row_U000_U040()
            ' The memory line is split on the three-character separator "[,]" and read by
            ' position: 0 count number (also used as the hierarchy ID), 1 parent number, 2 row, 3
            ' unit, 4 quantity, 5 category, 6 spare text, 7 second spare, 8 detail ID, 9 user ID.
            ' Missing positions keep their defaults, and extra positions are ignored. For example,
            ' "12[,]3[,]x" gives count 12, parent 3 and row 0, because "x" is not an integer.
            strSplit = Split(strメモリ明細, "[,]")

            For idcs As Integer = 0 To strSplit.Length - 1
                Select Case idcs
                    Case 0
                        If Integer.TryParse(strSplit(idcs), intSplit) = True Then
                            rowメモリ.U000_L002_設計書階層カウントNo = CInt(strSplit(idcs))
                            rowメモリ.U040_L002_階層ID = CInt(strSplit(idcs))
                        Else
                            rowメモリ.U000_L002_設計書階層カウントNo = 0
                            rowメモリ.U040_L002_階層ID = 0
                        End If
                    Case 1
                        If Integer.TryParse(strSplit(idcs), intSplit) = True Then
                            rowメモリ.U000_L004_設計書階層親No = CInt(strSplit(idcs))
                        Else
                            rowメモリ.U000_L004_設計書階層親No = 0
                        End If
                    Case 2
                        If Integer.TryParse(strSplit(idcs), intSplit) = True Then
                            rowメモリ.U000_L003_設計書階層行 = CInt(strSplit(idcs))
                        Else
                            rowメモリ.U000_L003_設計書階層行 = 0
                        End If
                    Case 3
                        rowメモリ.U040_A014_単位 = strSplit(idcs)

                    Case 4
                        If IsNumeric(strSplit(idcs)) = True Then
                            rowメモリ.U040_C010_数量 = CDec(strSplit(idcs))
                        Else
                            ' A non-numeric quantity is set to Nothing instead of raising through
                            ' CDec.
                            rowメモリ.U040_C010_数量 = Nothing
                        End If
                    Case 5
                        rowメモリ.U040_A006_区分 = strSplit(idcs)
                    Case 6
                        rowメモリ.U040_M032_M_予備1 = strSplit(idcs)
                        ' Name and spec are pulled out of the field-6 text by PrmGet with keys
                        ' "A011" and "A012". The whole text is also kept in the spare field.
                        rowメモリ.U040_A011_名称 = sdat.PrmGet(strSplit(idcs), "A011")
                        rowメモリ.U040_A012_規格 = sdat.PrmGet(strSplit(idcs), "A012")
                    Case 7
                        rowメモリ.U040_M900_M_予備2 = strSplit(idcs)
                    Case 8
                        rowメモリ.U040_A001_明細ID = strSplit(idcs)

                    Case 9
                        rowメモリ.U040_A004_ユーザーID = strSplit(idcs)

                End Select
            Next

            ' dicserializeReverce decodes the PDF string into dic明細pdf. Only values that are
            ' nested dictionaries are taken as detail entries.
            dictNew.dicserializeReverce(0, dic明細pdf, strPdf明細)

            Dim s_row_inn As Row_U000_U040 = Nothing
            MojiSb_insatu = New StringBuilder("")
            Dim MojiSb_kekka As New StringBuilder("")
            MojiSb_insatu.Clear()
            MojiSb_kekka.Clear()
            For Each kvp In dic明細pdf
                If kvp.Value Is Nothing = False AndAlso TypeOf (kvp.Value) Is Dictionary(Of String, Object) = True Then
                    dic明細 = kvp.Value
                End If

                Dim row_pdf As New Row_U000_U040
                ' The spare field collects "key=value;" pairs for condition, reference price and
                ' detail list. These and the per-entry strings are reset so each entry starts
                ' empty.
                row_pdf.U000_M900_M_予備1 = ""
                strPdf条件_ = ""
                strPdf参照単価_ = ""
                strPdf明細一覧_ = ""
                If dic明細 Is Nothing = False Then
                    For Each kvp2 In dic明細
                        Select Case kvp2.Key
                            Case "条件"
                                If String.IsNullOrWhiteSpace(kvp2.Value) = False Then
                                    strPdf条件_ = kvp2.Value
                                    row_pdf.U000_M900_M_予備1 &= "pdf条件=" & strPdf条件_ & ";"
                                End If
                            Case "参照単価"
                                If String.IsNullOrWhiteSpace(kvp2.Value) = False Then
                                    strPdf参照単価_ = kvp2.Value
                                    row_pdf.U000_M900_M_予備1 &= "pdf参照単価=" & strPdf参照単価_ & ";"
                                End If
                            Case "標準コード"
                                row_pdf.U040_A001_明細ID = kvp2.Value
                            ' "コード" and "置換コード" both set the user ID. If both are present, the one
                            ' read last wins.
                            Case "コード", "置換コード"
                                row_pdf.U040_A004_ユーザーID = kvp2.Value

                            Case "名称"
                                If kvp2.Value Is Nothing OrElse String.IsNullOrEmpty(kvp2.Value) = True Then
                                    row_pdf.U040_A011_名称 = ""
                                Else
                                    row_pdf.U040_A011_名称 = kvp2.Value
                                End If

                            Case "規格"
                                If kvp2.Value Is Nothing OrElse String.IsNullOrEmpty(kvp2.Value) = True Then
                                    row_pdf.U040_A012_規格 = ""
                                Else
                                    row_pdf.U040_A012_規格 = kvp2.Value
                                End If

                            Case "数量"
                                If IsNumeric(kvp2.Value) = False Then
                                    row_pdf.U040_C010_数量 = Nothing
                                Else
                                    row_pdf.U040_C010_数量 = CDec(kvp2.Value)
                                End If

                            Case "明細区分"
                                If kvp2.Value Is Nothing OrElse String.IsNullOrEmpty(kvp2.Value) = True Then
                                    row_pdf.U040_A006_区分 = ""
                                Else
                                    row_pdf.U040_A006_区分 = kvp2.Value
                                End If

                            Case "単位"
                                row_pdf.U040_A014_単位 = kvp2.Value

                            Case "明細一覧"
                                If kvp2.Value Is Nothing = False AndAlso TypeOf (kvp2.Value) Is Dictionary(Of String, Object) = True Then
                                    Dim strPdf明細一覧_c As Dictionary(Of String, Object) = kvp2.Value
                                    ' The nested detail list is turned back into a string with
                                    ' dicserialize. It is recorded only when that succeeds.
                                    If dictNew.dicserialize(0, strPdf明細一覧_c, strPdf明細一覧_) = True Then
                                        row_pdf.U000_M900_M_予備1 &= "pdf明細一覧=" & strPdf明細一覧_ & ";"
                                    End If
                                End If

                            Case "備考"
                                row_pdf.U040_A013_備考 = kvp2.Value
                        End Select

                    Next


                End If

                ' Matching goes in order. First the PDF code is compared with the memory line's
                ' user ID or detail ID, then the PDF standard code with the same two. Only then is
                ' the full content comparison tried.
                If String.IsNullOrWhiteSpace(row_pdf.U040_A004_ユーザーID) = False Then
                    If row_pdf.U040_A004_ユーザーID = rowメモリ.U040_A004_ユーザーID _
                        OrElse row_pdf.U040_A004_ユーザーID = rowメモリ.U040_A001_明細ID Then
                        s_row_inn = row_pdf
                        GoTo 検索終了
                    End If
                End If
                If String.IsNullOrWhiteSpace(row_pdf.U040_A001_明細ID) = False Then
                    If row_pdf.U040_A001_明細ID = rowメモリ.U040_A004_ユーザーID _
                        OrElse row_pdf.U040_A001_明細ID = rowメモリ.U040_A001_明細ID Then
                        s_row_inn = row_pdf
                        GoTo 検索終了
                    End If
                End If

                ' The list of items to compare is stored in the shared H2_insatu_Hikaku.gdicPrm,
                ' which is passed to 比較_発注図書_積算_明細 in the next step.
                dictNew.ValueSet(H2_insatu_Hikaku.gdicPrm, "チェック_比較項目", "名規,数量,単位,単価,金額,明細数,明細の内訳数")

                If New_H2_insatshData.比較_発注図書_積算_明細(row_pdf, rowメモリ, H2_insatu_Hikaku.gdicPrm) Then
                    s_row_inn = row_pdf
                    GoTo 検索終了
                End If

検索終了:
                ' The label is reached both after a match and after a miss. The registered-price
                ' list grows for every entry with a reference price, while the match result text
                ' grows only once an entry has matched.
                If String.IsNullOrWhiteSpace(strPdf参照単価_) = False Then

                    '登録単価チェックー１
                    '参照単価を見ている。コード,表示名用

                    Dim lst As List(Of String)
                    lst = Get登録単価一覧情報(strPdf参照単価_)

                    If lst Is Nothing = False AndAlso lst.Count > 0 Then

                        ' Blocks are separated by vbCr. Each block is the entry name followed by
                        ' its prices, each indented by two spaces: name "X" with prices "A" and
                        ' "B" gives "X", vbCr, "  A", vbCr, "  B".
                        If MojiSb_insatu.Length > 0 Then
                            MojiSb_insatu.Append(vbCr)
                        End If
                        MojiSb_insatu.Append(row_pdf.U040_A011_名称)
                        For Each wstr In lst
                            MojiSb_insatu.Append(vbCr & "  " & wstr)

                            If Not s_row_inn Is Nothing Then
                                With MojiSb_kekka
                                    If Not MojiSb_kekka Is Nothing AndAlso MojiSb_kekka.Length > 0 Then
                                        .Append(vbCr)
                                    End If
                                    .Append("  " & wstr)
                                End With
                            End If

                        Next
                        lst.Clear()
                    End If
                    lst = Nothing

                End If


                ' The scan stops at the first match, so the strPdf variables hold that entry's
                ' values for the writes below.
                If s_row_inn Is Nothing = False Then
                    Exit For
                End If

            Next

            If Not MojiSb_insatu Is Nothing AndAlso MojiSb_insatu.Length <> 0 Then
                dictNew.ValueSet(dicPrm, "登録単価一覧", MojiSb_insatu.ToString)
                MojiSb_insatu.Clear()
            End If

            If Not MojiSb_kekka Is Nothing AndAlso MojiSb_kekka.Length <> 0 Then
                dictNew.ValueSet(dicPrm, "登録単価照合結果", MojiSb_kekka.ToString)
                MojiSb_kekka.Clear()
            End If

            ' With no match the method returns False, but the registered-price text already
            ' written to dicPrm stays there.
            If s_row_inn Is Nothing = True Then
                Return False
            End If

            ' ret becomes True if any of the three values is non-blank. A match with all three
            ' blank still writes "pdf名称" but returns False.
            If String.IsNullOrWhiteSpace(strPdf参照単価_) = False Then
                dictNew.ValueSet(dicPrm, "pdf参照単価", strPdf参照単価_)
                ret = True
            End If
            If String.IsNullOrWhiteSpace(strPdf条件_) = False Then
                dictNew.ValueSet(dicPrm, "pdf条件", strPdf条件_)
                ret = True
            End If

            If String.IsNullOrWhiteSpace(strPdf明細一覧_) = False Then
                dictNew.ValueSet(dicPrm, "pdf明細一覧", strPdf明細一覧_)
                ret = True
            End If

            dictNew.ValueSet(dicPrm, "pdf名称", s_row_inn.U040_A011_名称)

            Return ret

        Catch ex As Exception
            ' Any exception returns False. Values already written to dicPrm before the failure
            ' remain.
            Return False
        Finally
            ' The row reference and the string builder are cleared on every exit path, including
            ' early returns.
            If rowメモリ Is Nothing = False Then
                rowメモリ = Nothing
            End If

            If Not MojiSb_insatu Is Nothing Then
                MojiSb_insatu.Clear()
            End If
        End Try
    End Function


End Class


End Namespace

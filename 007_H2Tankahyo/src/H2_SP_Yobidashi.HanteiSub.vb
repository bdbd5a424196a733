' Each routine narrows the candidate list lst to the one entry that suits the ordering party, the
' condition title, the night-premium carry-over value and the labour bulk-premium rate, returning
' True unless an exception occurs. The Hiroshima routine runs several rules in turn, each picking
' from a snapshot of the original list, so a later matching rule replaces an earlier choice; it
' also reports narrowing through intLstCnt. Hiroshima and Osaka also consume strpdf条件, a
' "[改行]"-separated list of remaining PDF conditions, by dropping its first segment or setting it
' to "完了". The Yokohama and Kanagawa routines move the single 賃料補正/鉄筋工 line of the shared
' gstrPDF条件_Work to the front.
Option Strict Off

Imports System.Linq

Imports H2.Tankahyo.SpreadExtensions

Imports SkClasses.Common
Imports SkClasses.Common.SkNum
Imports SkClasses.Common.SkLog
Imports SkClasses.WPF.Calculator
Imports SkClasses.Common.SkStringMath

Imports H2Classes.ViewModel
Imports H2Classes.WPF.Design

Imports WPFDesignShape = H2Classes.WPF.Design.ShapeExtensions

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable

#Region "自動積上"
    ''' <summary>
    ''' 自動積上_積上単価表_判定_広島_sub ;20220225
    ''' </summary>
    Private Function 自動積上_積上単価表_判定_広島_sub(ByRef intLstCnt As Integer,
                         ByVal str発注者_条件 As String, ByRef lst As List(Of ListClass),
                         ByVal str条件タイトル As String, ByVal str夜間割増引継 As String, ByVal str労務一括割増 As String,
                         ByRef strpdf条件 As String,
                         ByVal strM900_表題 As String, ByVal dicNet As Dictionary(Of String, Object), ByVal dicPdf明細一覧 As Dictionary(Of String, Object)) As Boolean

        Try
            ' Used only for ValueGet reads of the "単位" entry in the PDF detail dictionaries
            ' further down.
            Dim dic As New SkClasses.Common.Dictionary

            ' Snapshot of the incoming candidates: every rule iterates lstWk and picks from the
            ' original entries, so lst can be cleared and refilled inside the loops without
            ' disturbing the iteration, and a later rule can override an earlier choice.
            Dim lstWk = lst.ToList

            Dim vmK As New H2Classes.ViewModel.ViewModel_Kensaku
            Dim v_err As String = ""
            ' Rules for the city run in order and are not exclusive; when more than one matches,
            ' the last one to match decides the single entry left in lst.
            If str発注者_条件 = "広島市" Then
                If str条件タイトル = "鉄筋工補正" OrElse str条件タイトル.Contains("賃料補正") Then
                    Select Case str夜間割増引継.Trim
                        Case "", "昼1", "昼2", "なし"
                            For Each itm As ListClass In lstWk
                                If itm.Disp.Contains("標準") Then
                                    ' Set to 2 each time lst is cut down to one entry; the caller
                                    ' receives this through the ByRef parameter.
                                    intLstCnt = 2
                                    lst.Clear()
                                    lst.Add(itm)
                                    Exit For
                                End If
                            Next
                    End Select
                End If
                ' Plain substring tests, so "4" and "7" may appear anywhere in the title; a title
                ' containing "14" and "7" also passes.
                If str条件タイトル.Contains("時間的制約") AndAlso str条件タイトル.Contains("4") AndAlso str条件タイトル.Contains("7") Then
                    If lstWk.Count = 2 OrElse lstWk.Count = 1 Then
                        Dim strYO As String = ""
                        ' Only "昼1" and "夜1" select the "あり" entry; every other carry-over value,
                        ' including blank, selects "なし".
                        Select Case str夜間割増引継.Trim
                            Case "昼1", "夜1"
                                strYO = "あり"
                            Case Else
                                strYO = "なし"
                        End Select
                        If Not String.IsNullOrWhiteSpace(strYO) Then
                            For Each item In lstWk
                                If item.Disp.Contains(strYO) Then
                                    intLstCnt = 2
                                    lst.Clear()
                                    lst.Add(item)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If

                ' Applies only when exactly three candidates exist; the rate string is matched
                ' literally after Trim, so "0.060" maps to nothing.
                If str条件タイトル.Contains("時間的制約の有無") AndAlso lstWk.Count = 3 Then
                    Dim str労務有無 As String = ""
                    Select Case str労務一括割増.Trim
                        Case "0"
                            str労務有無 = "無し"
                        Case "0.06"
                            str労務有無 = "有り"
                        Case "0.14"
                            str労務有無 = "著しく有り"
                    End Select
                    For Each item In lstWk
                        ' Exact equality rather than Contains, so the entry's Disp must be exactly
                        ' one of the three mapped words.
                        If str労務有無 = item.Disp Then
                            intLstCnt = 2
                            lst.Clear()
                            lst.Add(item)
                            Exit For
                        End If
                    Next
                End If


                If str条件タイトル.Contains("夜間作業") AndAlso str条件タイトル.Contains("20") AndAlso str条件タイトル.Contains("6") AndAlso lstWk.Count = 2 Then
                    Dim str夜間作業有無 As String = ""
                    ' Any of "夜", "夜1" or "夜2" means night work is present; all other values
                    ' select the "なし" entry.
                    Select Case str夜間割増引継.Trim
                        '作業有	20分の6以下	20分の6超14分の 4未満	14分の4以上20分の14未満	20分の14以上20分の17未満	20分の17以上
                        Case "夜", "夜1", "夜2"
                            str夜間作業有無 = "あり"
                        Case Else
                            str夜間作業有無 = "なし"
                    End Select
                    If Not String.IsNullOrWhiteSpace(str夜間作業有無) Then
                        For Each item In lstWk
                            ' Disp goes through skData.skReplace with "有"→"あり" and then "無"→"なし"
                            ' before the Contains test, so entries written with either form are
                            ' compared against the hiragana target.
                            Dim str補正 = skData.skReplace(item.Disp, "有", "あり")
                            str補正 = skData.skReplace(str補正, "無", "なし")
                            If str補正.Contains(str夜間作業有無) Then
                                intLstCnt = 2
                                lst.Clear()
                                lst.Add(item)
                                Exit For
                            End If
                        Next
                    End If
                End If

            End If
            If str発注者_条件 = "広島県" Then
                ' Only the first "[改行]" segment of the pending PDF conditions is looked up here;
                ' the remaining segments are handled by the consumption logic below.
                Dim strPDF条件_Part = Split(strpdf条件, "[改行]")(0)
                ' The returned condition text is reused later by both the "-" check in the
                ' night/time-restriction rule and the unit-price-code rule.
                Dim str発注書_条件 = vmK.get発注書_条件リスト(str発注者_条件, strPDF条件_Part, str条件タイトル, "", gdic設定, v_err)
                ' AndAlso binds tighter than OrElse, so the last group reads: the first segment
                ' mentions neither 賃料補正 nor 鉄筋工, or the looked-up condition is exactly "標準". The
                ' whole rule also needs rate "0" and a condition other than "標準以外".
                If (str条件タイトル.Contains("鉄筋工") OrElse str条件タイトル.Contains("賃料補正")) AndAlso
                   str労務一括割増 = "0" AndAlso Not str発注書_条件 = "標準以外" AndAlso
                   (Not strPDF条件_Part.Contains("賃料補正") AndAlso Not strPDF条件_Part.Contains("鉄筋工") OrElse str発注書_条件 = "標準") Then
                    Dim boo人 As Boolean = False
                    ' The 標準 entry is chosen only when at least one PDF detail row has the unit
                    ' "人"; rows whose value is not a nested dictionary are skipped.
                    For Each kvp As KeyValuePair(Of String, Object) In dicPdf明細一覧
                        If TypeOf (kvp.Value) Is Dictionary(Of String, Object) Then
                            If dic.ValueGet(kvp.Value, "単位", "") = "人" Then
                                boo人 = True
                                Exit For
                            End If
                        End If
                    Next
                    If boo人 Then
                        For Each itm As ListClass In lstWk
                            If itm.Disp.Contains("標準") Then
                                intLstCnt = 2
                                lst.Clear()
                                lst.Add(itm)
                                Exit For
                            End If
                        Next
                    End If
                End If
                Dim strHcName = vmK.GetHacyuJyokenValue_MojiSeiri(str条件タイトル)
                ' Crane rule: applies when the normalized title mentions 規格の選択 or 機種の選択 and its
                ' full-width form contains the normalized "クレーン".
                If strHcName.Contains("規格の選択") OrElse strHcName.Contains("機種の選択") Then
                    If StrConv(strHcName, VbStrConv.Wide, 0).Contains(vmK.GetHacyuJyokenValue_MojiSeiri("クレーン")) Then
                        Dim boo排ガス As Boolean = False
                        Dim itmSel As New ListClass
                        For Each kvp As KeyValuePair(Of String, Object) In dicPdf明細一覧
                            If TypeOf (kvp.Value) Is Dictionary(Of String, Object) Then
                                Dim name As String = ""
                                ' Keys are read by late binding in enumeration order; "名称" must
                                ' come before "規格" within a row, otherwise name is still empty
                                ' when the crane check on the specification runs.
                                For Each itm In kvp.Value
                                    If itm.key = "名称" Then
                                        name = vmK.GetHacyuJyokenValue_MojiSeiri(itm.value)
                                    ElseIf itm.key = "規格" Then
                                        If TypeOf (itm.value) Is String Then
                                            If StrConv(name, VbStrConv.Wide, 0).Contains(vmK.GetHacyuJyokenValue_MojiSeiri("クレーン")) Then
                                                If itm.value.IndexOf("排") > -1 Then
                                                    Dim srTW As String = itm.value.substring(itm.value.IndexOf("排"))    '抽出対象
                                                    ' Scans lst, not the snapshot, for names starting
                                                    ' with "*" and containing "次" that 排ガス判定 accepts for
                                                    ' the row's specification; a later match overwrites
                                                    ' itmSel, so the last accepted entry across all rows
                                                    ' wins.
                                                    For Each itmSub In lst
                                                        If itmSub.Name.StartsWith("*") Then
                                                            If itmSub.Name.Contains("次") Then
                                                                If New H2_SP_JyokenJIdo().排ガス判定(itm.value, itmSub.Name) Then '列挙文字を含む
                                                                    boo排ガス = True
                                                                    itmSel = itmSub
                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next
                        If boo排ガス Then
                            intLstCnt = 2
                            lst.Clear()
                            lst.Add(itmSel)
                            ' Returning here skips the remaining prefecture rules and the final
                            ' 材料計上 rule.
                            Return True
                        End If

                    End If
                End If
                ' AndAlso binds tighter than OrElse, so this is (rate "0" and a 夜間作業/20/6 title)
                ' or (rate "0" and a 時間的制約/4/7 title).
                If str労務一括割増.Trim = "0" AndAlso
                    str条件タイトル.Contains("夜間作業") AndAlso str条件タイトル.Contains("20") AndAlso str条件タイトル.Contains("6") OrElse
                    str労務一括割増.Trim = "0" AndAlso
                    str条件タイトル.Contains("時間的制約") AndAlso str条件タイトル.Contains("4") AndAlso str条件タイトル.Contains("7") Then

                    If lstWk.Count = 2 Then
                        ' When no PDF conditions remain, or they are already marked "完了", the "なし"
                        ' entry is chosen and the text is set to "完了" so later steps see the
                        ' conditions as consumed.
                        If strpdf条件.Trim = "完了" OrElse String.IsNullOrWhiteSpace(strpdf条件) Then
                            For Each item In lstWk
                                Dim str補正 = skData.skReplace(item.Disp, "無", "なし")
                                If str補正.Contains("なし") Then
                                    intLstCnt = 2
                                    lst.Clear()
                                    lst.Add(item)
                                    Exit For
                                End If
                            Next
                            strpdf条件 = "完了"
                        Else
                            '現場閉所12på以下の場合も標準なのか、その他でPDFに残っていれば標準現場閉所かそれ以外であれば、標準そのままが使われる．	
                            vmK.get発注書_条件リスト(str発注者_条件, strPDF条件_Part, str条件タイトル, "", gdic設定, v_err)
                            ' str発注書_条件 is the value looked up at the top of this block; a "-" in
                            ' its narrow form leads to the "なし" entry being chosen and the first
                            ' PDF segment being consumed.
                            If StrConv(str発注書_条件, VbStrConv.Narrow, 0).Contains("-") Then
                                For Each item In lstWk
                                    Dim str補正 = skData.skReplace(item.Disp, "無", "なし")
                                    If str補正.Contains("なし") Then
                                        intLstCnt = 2
                                        lst.Clear()
                                        lst.Add(item)
                                        Exit For
                                    End If
                                Next

                                Dim str = ""
                                ' Rebuilds strpdf条件 without its first segment, e.g. "A[改行]B[改行]C"
                                ' becomes "B[改行]C"; a single segment "A" yields an empty string,
                                ' which is stored as "完了".
                                For iii As Integer = 1 To Split(strpdf条件, "[改行]").Count - 1
                                    If Not String.IsNullOrWhiteSpace(str) Then
                                        str &= "[改行]"
                                    End If
                                    str &= Split(strpdf条件, "[改行]")(iii)
                                Next
                                If String.IsNullOrWhiteSpace(str) Then
                                    strpdf条件 = "完了"
                                Else
                                    strpdf条件 = str
                                End If
                            End If
                        End If
                    End If
                End If


                'B0K00231-812240-00
                'B0K00231-812140-00
                If gstr単価表コード.Substring(4) = "B0K00231-812240-00".Substring(4) OrElse
                    gstr単価表コード.Substring(4) = "B0K00231-812140-00".Substring(4) Then
                    If StrConv(str発注書_条件, VbStrConv.Narrow, 0).Contains("-") Then
                        ' Iterates lst itself; the Return right after Clear leaves the loop before
                        ' the enumerator advances over the modified list.
                        For Each itmLst In lst
                            If itmLst.Disp.Contains("なし") Then
                                intLstCnt = 2
                                lst.Clear()
                                lst.Add(itmLst)
                                Return True
                            End If
                        Next
                    End If
                End If
            End If
            ' Applies to every party once the PDF conditions are consumed and more than one
            ' candidate is still left.
            If strpdf条件 = "完了" AndAlso lst.Count > 1 Then
                ' Splitting "材料計上" on "," yields that single word, so the loop body runs once.
                For Each str条件タイトル_Part In Split("材料計上", ",")
                    If str条件タイトル.Contains(str条件タイトル_Part) Then
                        If lstWk.Count = 2 Then
                            ' The second entry is chosen only when the snapshot is exactly the
                            ' pair "有"/"無", "有り"/"無し" or "あり"/"なし" in that order.
                            If (lstWk(0).Disp = "有" AndAlso lstWk(1).Disp = "無") OrElse
                               (lstWk(0).Disp = "有り" AndAlso lstWk(1).Disp = "無し") OrElse
                               (lstWk(0).Disp = "あり" AndAlso lstWk(1).Disp = "なし") Then
                                intLstCnt = 2
                                lst.Clear()
                                lst.Add(lstWk(1))
                                Return True
                            End If
                        End If
                    End If
                Next
            End If


            Return True
        Catch ex As Exception
            ' Failures are written to the event log and the file log and shown to the user with
            ' the stack trace; the caller sees only False.
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            System.Windows.Forms.MessageBox.Show("自動積上_積上単価表_判定_広島 に失敗しました。" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' 自動積上_積上単価表_判定_大阪_sub ;20220225
    ''' </summary>
    Private Function 自動積上_積上単価表_判定_大阪_sub(ByVal str発注者_条件 As String, ByRef lst As List(Of ListClass),
                         ByVal str条件タイトル As String, ByVal str夜間割増引継 As String, ByVal str労務一括割増 As String,
                         ByRef strpdf条件 As String,
                         ByVal strM900_表題 As String, ByVal dicNet As Dictionary(Of String, Object), ByVal dicPdf明細一覧 As Dictionary(Of String, Object)) As Boolean

        Try
            Dim dic As New SkClasses.Common.Dictionary

            ' Snapshot of the candidates so each rule can clear and refill lst while iterating the
            ' original entries.
            Dim lstWk = lst.ToList

            Dim vmK As New H2Classes.ViewModel.ViewModel_Kensaku
            Dim v_err As String = ""

            If True Then
                Dim strPDF条件_Part = Split(strpdf条件, "[改行]")(0)
                Dim str発注書_条件 = vmK.get発注書_条件リスト(str発注者_条件, strPDF条件_Part, str条件タイトル, "", gdic設定, v_err)
                ' This rule runs only when v_err, as left by the lookup above, is not numeric.
                If str条件タイトル.Contains("賃料補正") AndAlso
                   Not IsNumeric(v_err) Then
                    For Each itmLst In lstWk
                        ' Rate "0" selects the 標準 entry and rate "0.5" the 夜間補正 entry; these
                        ' comparisons use the rate without Trim, unlike the rule below.
                        If str労務一括割増 = "0" AndAlso itmLst.Disp.Contains("標準") Then
                            lst.Clear()
                            lst.Add(itmLst)
                            Exit For
                        ElseIf str労務一括割増 = "0.5" AndAlso itmLst.Disp.Contains("夜間補正") Then
                            lst.Clear()
                            lst.Add(itmLst)
                            Exit For
                        End If
                    Next
                End If
                ' Same grouping as the Hiroshima rule: (rate "0" and a 夜間作業/20/6 title) or (rate
                ' "0" and a 時間的制約/4/7 title); unlike Hiroshima, no count is reported back to the
                ' caller.
                If str労務一括割増.Trim = "0" AndAlso
                    str条件タイトル.Contains("夜間作業") AndAlso str条件タイトル.Contains("20") AndAlso str条件タイトル.Contains("6") OrElse
                    str労務一括割増.Trim = "0" AndAlso
                    str条件タイトル.Contains("時間的制約") AndAlso str条件タイトル.Contains("4") AndAlso str条件タイトル.Contains("7") Then
                    If lstWk.Count = 2 Then
                        ' With no remaining PDF conditions, or with them marked "完了", the "なし"
                        ' entry is chosen and the text is set to "完了".
                        If strpdf条件.Trim = "完了" OrElse String.IsNullOrWhiteSpace(strpdf条件) Then
                            For Each item In lstWk
                                Dim str補正 = skData.skReplace(item.Disp, "無", "なし")
                                If str補正.Contains("なし") Then
                                    lst.Clear()
                                    lst.Add(item)
                                    Exit For
                                End If
                            Next
                            strpdf条件 = "完了"
                        Else
                            '現場閉所12på以下の場合も標準なのか、その他でPDFに残っていれば標準現場閉所かそれ以外であれば、標準そのままが使われる．	
                            vmK.get発注書_条件リスト(str発注者_条件, strPDF条件_Part, str条件タイトル, "", gdic設定, v_err)
                            ' A "-" in the narrow form of the looked-up condition selects the "なし"
                            ' entry and drops the first PDF segment.
                            If StrConv(str発注書_条件, VbStrConv.Narrow, 0).Contains("-") Then
                                For Each item In lstWk
                                    Dim str補正 = skData.skReplace(item.Disp, "無", "なし")
                                    If str補正.Contains("なし") Then
                                        lst.Clear()
                                        lst.Add(item)
                                        Exit For
                                    End If
                                Next

                                Dim str = ""
                                ' Rejoins segments 1 onward with "[改行]", e.g. "A[改行]B" becomes
                                ' "B"; nothing left means "完了".
                                For iii As Integer = 1 To Split(strpdf条件, "[改行]").Count - 1
                                    If Not String.IsNullOrWhiteSpace(str) Then
                                        str &= "[改行]"
                                    End If
                                    str &= Split(strpdf条件, "[改行]")(iii)
                                Next
                                If String.IsNullOrWhiteSpace(str) Then
                                    strpdf条件 = "完了"
                                Else
                                    strpdf条件 = str
                                End If
                            End If
                        End If
                    End If
                End If

            End If


            Return True
        Catch ex As Exception
            ' Logs to the event log and the file log, shows the message with the stack trace, and
            ' returns False.
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            System.Windows.Forms.MessageBox.Show("自動積上_積上単価表_判定_大阪 に失敗しました。" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 自動積上_積上単価表_判定_横浜_sub ;20220225
    ''' </summary>
    Private Function 自動積上_積上単価表_判定_横浜_sub(ByVal str発注者_条件 As String, ByRef lst As List(Of ListClass),
                         ByVal str条件タイトル As String, ByVal str夜間割増引継 As String, ByVal str労務一括割増 As String,
                         ByRef strPDF条件 As String,
                         ByVal strM900_表題 As String, ByVal dicNet As Dictionary(Of String, Object), ByVal dicPdf明細一覧 As Dictionary(Of String, Object)) As Boolean

        Try
            Dim dic As New SkClasses.Common.Dictionary

            Dim lstWk = lst.ToList

            Dim vm = New H2Classes.ViewModel.ViewModel_Kensaku
            Dim v_err As String = ""
            Dim strPDF条件_Part = Split(strPDF条件, "[改行]")(0)
            vm.get発注書_条件リスト(str発注者_条件, strPDF条件_Part, str条件タイトル, "", gdic設定, v_err)

            ' Reorders the shared gstrPDF条件_Work, not the strPDF条件 parameter, and leaves lst
            ' unchanged; it acts only when the rate is exactly "0".
            If str条件タイトル.Contains("鉄筋工") OrElse str条件タイトル.Contains("賃料補正") Then
                If str労務一括割増 = "0" Then
                    '賃料補正　鉄筋工　併存の場合　賃料補正を先頭と定義
                    Dim intRecord_1 As Integer = -1
                    Dim str積み上_PDF条件除外 As String = ""
                    ' Collects the index of the one line mentioning 賃料補正 or 鉄筋工 and joins all
                    ' other lines in their original order.
                    For ii As Integer = 0 To Split(gstrPDF条件_Work, "[改行]").Count - 1
                        Dim str = Split(gstrPDF条件_Work, "[改行]")(ii)
                        If str.Contains("賃料補正") OrElse str.Contains("鉄筋工") Then
                            If intRecord_1 > -1 Then
                                'error 1つのみ
                                intRecord_1 = -2
                                ' A second matching line ends the routine with False and leaves
                                ' gstrPDF条件_Work unchanged.
                                Return False
                            Else
                                intRecord_1 = ii
                            End If
                        Else
                            If Not String.IsNullOrWhiteSpace(str積み上_PDF条件除外) Then
                                str積み上_PDF条件除外 &= "[改行]"
                            End If
                            str積み上_PDF条件除外 &= str
                        End If
                    Next
                    If intRecord_1 > -1 Then
                        If Not String.IsNullOrWhiteSpace(str積み上_PDF条件除外) Then
                            ' Example: "X[改行]鉄筋工Y[改行]Z" becomes "鉄筋工Y[改行]X[改行]Z". When the
                            ' matching line is the only one, the other lines are empty and the
                            ' text stays as it was.
                            gstrPDF条件_Work = Split(gstrPDF条件_Work, "[改行]")(intRecord_1) & "[改行]" & str積み上_PDF条件除外
                        End If
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            ' Logs to the event log and the file log, shows the message with the stack trace, and
            ' returns False.
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            System.Windows.Forms.MessageBox.Show("自動積上_積上単価表_判定_神奈川 に失敗しました。" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' 自動積上_積上単価表_判定_神奈川_sub ;20220225
    ''' </summary>
    Private Function 自動積上_積上単価表_判定_神奈川_sub(ByVal str発注者_条件 As String, ByRef lst As List(Of ListClass),
                         ByVal str条件タイトル As String, ByVal str夜間割増引継 As String, ByVal str労務一括割増 As String,
                         ByRef strPDF条件 As String,
                         ByVal strM900_表題 As String, ByVal dicNet As Dictionary(Of String, Object), ByVal dicPdf明細一覧 As Dictionary(Of String, Object)) As Boolean

        Try
            Dim dic As New SkClasses.Common.Dictionary

            Dim lstWk = lst.ToList

            Dim vm = New H2Classes.ViewModel.ViewModel_Kensaku
            Dim v_err As String = ""
            Dim strPDF条件_Part = Split(strPDF条件, "[改行]")(0)
            vm.get発注書_条件リスト(str発注者_条件, strPDF条件_Part, str条件タイトル, "", gdic設定, v_err)

            ' Same reordering of gstrPDF条件_Work as the Yokohama routine: with rate "0", the single
            ' 賃料補正/鉄筋工 line is moved to the front.
            If str条件タイトル.Contains("鉄筋工") OrElse str条件タイトル.Contains("賃料補正") Then
                If str労務一括割増 = "0" Then
                    '賃料補正　鉄筋工　併存の場合　賃料補正を先頭と定義
                    Dim intRecord_1 As Integer = -1
                    Dim str積み上_PDF条件除外 As String = ""
                    ' Records the matching line's index and joins the others in order; a second
                    ' match ends the routine with False before anything is rewritten.
                    For ii As Integer = 0 To Split(gstrPDF条件_Work, "[改行]").Count - 1
                        Dim str = Split(gstrPDF条件_Work, "[改行]")(ii)
                        If str.Contains("賃料補正") OrElse str.Contains("鉄筋工") Then
                            If intRecord_1 > -1 Then
                                'error 1つのみ
                                intRecord_1 = -2
                                Return False
                            Else
                                intRecord_1 = ii
                            End If
                        Else
                            If Not String.IsNullOrWhiteSpace(str積み上_PDF条件除外) Then
                                str積み上_PDF条件除外 &= "[改行]"
                            End If
                            str積み上_PDF条件除外 &= str
                        End If
                    Next
                    If intRecord_1 > -1 Then
                        If Not String.IsNullOrWhiteSpace(str積み上_PDF条件除外) Then
                            ' The matching line followed by the other lines, e.g. "A[改行]賃料補正B"
                            ' becomes "賃料補正B[改行]A".
                            gstrPDF条件_Work = Split(gstrPDF条件_Work, "[改行]")(intRecord_1) & "[改行]" & str積み上_PDF条件除外
                        End If
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            ' Logs to the event log and the file log, shows the message with the stack trace, and
            ' returns False.
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            System.Windows.Forms.MessageBox.Show("自動積上_積上単価表_判定_神奈川 に失敗しました。" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
            Return False
        End Try

    End Function
#End Region

End Class

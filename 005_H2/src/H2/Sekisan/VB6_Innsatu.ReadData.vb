' Turns text exported for printing into data this printing class can use. Get登録単価一覧情報 rewrites
' "|"-separated registered unit-price records, whose fields are marked by bracketed tags, into one
' display line per record. Read_HikakuData and Read_InsatuDatat read text files from a sys folder
' with SkFile.Textfile_Input and hand the text to line parsers, which split each line at its first
' space into a key and a value. The comparison reader adds its two results to the caller's
' dictionary under "1" and "2", while the print reader replaces the caller's dictionary outright.
' The readers report exceptions in a message box, but the price-list formatter discards them.
Imports System.Windows
Imports H2Classes.Model
Imports H2Classes.View
Imports H2Classes.ViewModel
Imports H2.Kiniri.ViewModel
Imports H2.Kiniri
Imports SkClasses.Common
Imports SkClasses.Common.SkFile
Imports SkClasses.Common.SkStringMath
Imports H2.PDFConv
Imports H2Classes.View.Common
Imports SkClasses.WPF


Namespace H2.Sekisan

    Partial Public Class VB6_Innsatu

#Region "_intF"

        ''' <summary>
        ''' Builds one display string per "|"-separated record. For example, "[コード]A01[名称]Pipe[単位]m"
        ''' gives "【ｺｰﾄﾞ】A01【名称】Pipe【規格】  【単位】m". Empty entries between pipes are dropped by
        ''' RemoveEmptyEntries.
        ''' </summary>
        Private Function Get登録単価一覧情報(strData As String) As List(Of String)
            Dim strData_dsp() As String
            ' Every tag in strKomoku_all ends the value before it, but only the strKomoku_dsp tags
            ' are extracted and shown.
            Dim strKomoku_all() As String = {"[コード]", "[名称]", "[規格]", "[備考]",
                                    "[単価]", "[単位]", "[管理費区分]", "[処分費他]", "[共通仮設費]", "[一般管理費]", "[現場管理費]"}
            Dim strKomoku_dsp() As String = {"[コード]", "[名称]", "[規格]", "[単位]", "[単価]"}
            Try
                ' Declared outside the record loop and never reset, so once any record carries
                ' [単価], every later record also gets a 【単価】 section.
                Dim blnIsTanka As Boolean = False
                ' Created before anything that can throw, so the Return below always has a list,
                ' even if it is only partly filled.
                Get登録単価一覧情報 = New List(Of String)
                '１レコード＝１項目
                strData_dsp = strData.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)

                If strData_dsp.Length > 0 Then
                    '行情報を格納
                    Dim dic_data As New Dictionary(Of String, String)
                    dic_data.Clear()
                    'コード、名称、規格、単位　抽出用
                    Dim dic_item As New Dictionary(Of String, String)
                    Dim sbData As New System.Text.StringBuilder("")
                    Dim intIndex As Integer = 0
                    'strData_dspを1件ずつ格納する。
                    For Each itm As String In strData_dsp
                        intIndex += 1
                        dic_data.Add(intIndex.ToString, itm)
                        dic_item.Clear()
                        'strKomoku_dspから項目を抽出して、情報があれば設定・なければそのまま、
                        For Each komoku In strKomoku_dsp
                            Dim txt1 As String = komoku
                            ' Binary compare matches the tag exactly. The result has two parts
                            ' only when the tag occurs exactly once in the record, so a missing or
                            ' repeated tag leaves the field out of dic_item.
                            Dim sp() As String = Split(itm, txt1, , vbBinaryCompare)
                            If sp.Length = 2 Then
                                If komoku = "[単価]" Then
                                    blnIsTanka = True

                                End If
                                Dim intS As Integer = 0
                                Dim strData_w As String = sp(1)
                                Dim intL As Integer
                                Dim intR As Integer
                                Dim strIn As String
                                Dim strTitle As String

                                Dim strDel As String = ""
                                If String.IsNullOrWhiteSpace(strData_w) Then
                                    strDel = ""
                                Else
                                    ' Scans the text after the tag for the next bracketed name
                                    ' found in strKomoku_all and keeps only the text before it.
                                    ' With "A01[名称]Pipe", intL=3 and intR=6, so "[名称]" matches and
                                    ' the value is "A01".
                                    Do
                                        '項目名なのかを判定。
                                        intL = strData_w.IndexOf("[", intS)
                                        intR = strData_w.IndexOf("]", intS)
                                        ' With no "[" left, the whole remainder after the tag is
                                        ' the value.
                                        If intL < 0 Then
                                            strIn = strData_w
                                            strDel = strData_w
                                            Exit Do
                                        End If
                                        ' A "[" in the second-to-last position cannot start a
                                        ' complete tag, so the remainder is taken whole.
                                        If intL = strData_w.Length - 2 Then
                                            strIn = strData_w
                                            strDel = strData_w
                                            Exit Do
                                        End If
                                        ' Recomputed from intL so that a "]" appearing before the
                                        ' "[" is not paired with it.
                                        intR = strData_w.IndexOf("]", intL)
                                        If intR < 0 Then
                                            strIn = strData_w
                                            strDel = strData_w
                                            Exit Do
                                        End If
                                        strIn = strData_w.Substring(intL, intR - intL + 1)
                                        ' Bracketed text that is not a known tag counts as part of
                                        ' the value, and the search resumes after its "]".
                                        If strKomoku_all.Contains(strIn) = True Then
                                            strDel = strData_w.Substring(0, intL)
                                            Exit Do
                                        End If
                                        intS = intR + 1
                                        If intS >= strData_w.Length Then
                                            strDel = strData_w
                                            Exit Do
                                        End If
                                    Loop While True
                                End If

                                '項目名の値取得
                                dic_data.Add(intIndex.ToString & "_" & komoku, strDel)
                                dic_item.Add(komoku, strDel)
                            End If
                        Next

                        'テキスト作成
                        With sbData
                            .Clear()
                            .Append("【ｺｰﾄﾞ】")
                            If dic_item.ContainsKey("[コード]") Then
                                .Append(dic_item("[コード]"))
                            Else
                                ' An absent field is shown as two spaces, so every label stays in
                                ' the same order.
                                .Append("  ")
                            End If
                            .Append("【名称】")
                            If dic_item.ContainsKey("[名称]") Then
                                .Append(dic_item("[名称]"))
                            Else
                                .Append("  ")
                            End If
                            .Append("【規格】")
                            If dic_item.ContainsKey("[規格]") Then
                                .Append(dic_item("[規格]"))
                            Else
                                .Append("  ")
                            End If
                            .Append("【単位】")
                            If dic_item.ContainsKey("[単位]") Then
                                .Append(dic_item("[単位]"))
                            Else
                                .Append("  ")
                            End If
                            If blnIsTanka = True Then
                                .Append("【単価】")
                                If dic_item.ContainsKey("[単価]") Then
                                    .Append(dic_item("[単価]"))
                                Else
                                    .Append("  ")
                                End If
                            End If

                        End With
                        ' One line is added for each non-empty record, even when none of its tags
                        ' matched.
                        Get登録単価一覧情報.Add(sbData.ToString)


                    Next


                Else
                    '登録単価情報なし

                End If
            Catch ex As Exception

            End Try
            ' After an exception, the lines built so far are returned without any notice.
            Return Get登録単価一覧情報
        End Function
        Private Sub 検索_終了(valuePercent As Integer, ValueText As String)
            ' Ignores both arguments and only sets _intF to 1.
            _intF = 1
        End Sub

#End Region
        Private Function Ango(strAngo_org As String) As String
            Dim SS As New SkClasses.Common.SkSecurity.SkSecurity

            Dim strAngo As String = ""
            Dim btAngo() As Byte = Nothing

            ' Passes the input with SecurityKey0 and SecurityIV0 to Angoka and returns only the
            ' string it fills; the byte output is discarded.
            SS.Angoka(strAngo_org, strAngo, btAngo, SkClasses.Common.SkSecurity.SkSecurity.SecurityKey0, SkClasses.Common.SkSecurity.SkSecurity.SecurityIV0)
            Return strAngo
        End Function
        Private Sub Read_HikakuData(dicPrm_w As Dictionary(Of String, Object), ByRef dicPrm As Dictionary(Of String, Object))
            Try
                Dim dicHikakuData1 As New Dictionary(Of String, Object)
                Dim dicHikakuData2 As New Dictionary(Of String, Object)
                Dim strData1 As String = ""

                Dim SkFile As New SkClasses.Common.SkFile.SkFile
                Dim SSD As New SkStringData
                ' The file path is derived from dicPrm_w("標準mdb") with skReplace, swapping the
                ' 標準\ct標準.mdb part for sys\h2innsatu_VB6toWPF1.txt. The second file below is found
                ' the same way.
                SkFile.Textfile_Input(SSD.skReplace(dicPrm_w("標準mdb"), "標準\ct標準.mdb", "sys\h2innsatu_VB6toWPF1.txt"), strData1)
                dicHikakuData1 = Read_HikakuData_sub2(strData1)

                strData1 = ""
                SkFile.Textfile_Input(SSD.skReplace(dicPrm_w("標準mdb"), "標準\ct標準.mdb", "sys\h2innsatu_VB6toWPF2.txt"), strData1)
                dicHikakuData2 = Read_HikakuData_sub2(strData1)

                ' Each parsed dictionary is passed to convert_InnsatuDic as both its source and
                ' its target.
                convert_InnsatuDic(dicHikakuData1, dicHikakuData1)
                convert_InnsatuDic(dicHikakuData2, dicHikakuData2)
                ' Add throws if dicPrm already holds "1" or "2". The catch then shows the message,
                ' and dicPrm may keep "1" without "2".
                dicPrm.Add("1", dicHikakuData1)
                dicPrm.Add("2", dicHikakuData2)
            Catch ex As Exception
                MessageBox.Show("err" & ex.Message)
            End Try
        End Sub

        Private Function Read_HikakuData_sub2(strData As String) As Dictionary(Of String, Object)
            Try
                Dim strBuff() As String
                ' Only CRLF separates lines, so a file using bare LF arrives as a single line.
                strBuff = Split(strData, vbCrLf)

                Dim dic As New Dictionary(Of String, Object)
                For Each strLine As String In strBuff
                    ' The double-space replace makes one pass, so three spaces become two. The key
                    ' is the text before the first space and the value is the trimmed rest; a line
                    ' without a space gets an empty value.
                    If Not String.IsNullOrWhiteSpace(strLine) Then
                        '全角スペースが入っているとややこしいので、事前に半角スペースに置換する
                        strLine = Replace(strLine, "　", " ")
                        '半角スペースも複数あるとややこしいので、2つ以上あるところは１つに編集する
                        strLine = Replace(strLine, "  ", " ")
                        '先頭の【番号】部分をカットする
                        Dim linetemp As String = strLine.Substring(Split(strLine, " ")(0).Length).Trim()
                        '残りを連結する

                        dic.Add(Split(strLine, " ")(0).Trim(), linetemp)
                    End If
                Next
                ' A repeated key makes Add throw, so the whole result becomes Nothing after the
                ' message box.
                Return dic
            Catch ex As Exception
                MessageBox.Show("err" & ex.Message)
                Return Nothing
            End Try

        End Function
        Private Sub Read_InsatuDatat(ByRef dicPrm As Dictionary(Of String, Object))
            Try
                Dim dicInsatuData1 As New Dictionary(Of String, Object)
                Dim strData1 As String = ""
                Dim SkFile As New SkClasses.Common.SkFile.SkFile
                ' The path is plain concatenation, so dicPrm("Path") must end with a backslash.
                SkFile.Textfile_Input(dicPrm("Path") & "sys\h2innsatu_VB6toWPF.txt", strData1)
                ' Because dicPrm is ByRef, the caller's dictionary, including its Path entry, is
                ' replaced by the parsed one. It becomes Nothing if parsing fails.
                dicPrm = Read_InsatuData_sub2(strData1)
            Catch ex As Exception
                MessageBox.Show("err" & ex.Message)
            End Try

        End Sub

        Private Function Read_InsatuData_sub2(strData As String) As Dictionary(Of String, Object)
            Try
                Dim strBuff() As String
                Dim strLine As String

                strBuff = Split(strData, vbCrLf)
                Dim dic As New Dictionary(Of String, Object)
                Dim strKeyName As String = ""
                For Each strLine In strBuff
                    If Not String.IsNullOrWhiteSpace(strLine) Then
                        '全角スペースが入っているとややこしいので、事前に半角スペースに置換する
                        strLine = Replace(strLine, "　", " ")
                        '半角スペースも複数あるとややこしいので、2つ以上あるところは１つに編集する
                        strLine = Replace(strLine, "  ", " ")
                        ' A line with a space starts a new entry. A line without one continues the
                        ' value of the last stored key.
                        If strLine.Contains(" ") Then
                            Dim strvalue As String = strLine.Substring(strLine.IndexOf(" ")).Trim()
                            '該当する内容を格納する
                            If strLine.Contains("Buka") = False And strLine.Contains("Kiso") = False Then

                                ' The first occurrence of a key wins. A duplicate leaves
                                ' strKeyName unchanged, so its continuation lines join the earlier
                                ' key's value.
                                If Not dic.ContainsKey(Split(strLine, " ")(0)) Then
                                    '最新キー部分をカットする
                                    strKeyName = Split(strLine, " ")(0).Trim()
                                    dic.Add(strKeyName, strvalue)
                                End If
                            End If
                        Else
                            If dic.ContainsKey(strKeyName) Then
                                ' Continuation lines are appended with CRLF, which keeps
                                ' multi-line values as they were in the file.
                                dic(strKeyName) &= vbCrLf & strLine
                            End If

                        End If
                    End If
                Next
                Return dic
            Catch ex As Exception
                MessageBox.Show("err" & ex.Message)
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Parses exactly like Read_HikakuData_sub2. Each non-blank line becomes first token →
        ''' trimmed rest, and a duplicate key ends in a message box and Nothing.
        ''' </summary>
        Private Function Read_TextData_sub2(strData As String) As Dictionary(Of String, Object)
            Try
                Dim strBuff() As String
                strBuff = Split(strData, vbCrLf)

                Dim dic As New Dictionary(Of String, Object)
                For Each strLine As String In strBuff
                    If Not String.IsNullOrWhiteSpace(strLine) Then
                        '全角スペースが入っているとややこしいので、事前に半角スペースに置換する
                        strLine = Replace(strLine, "　", " ")
                        '半角スペースも複数あるとややこしいので、2つ以上あるところは１つに編集する
                        strLine = Replace(strLine, "  ", " ")
                        '先頭の【番号】部分をカットする
                        Dim linetemp As String = strLine.Substring(Split(strLine, " ")(0).Length).Trim()
                        '残りを連結する

                        dic.Add(Split(strLine, " ")(0).Trim(), linetemp)
                    End If
                Next
                Return dic
            Catch ex As Exception
                MessageBox.Show("err" & ex.Message)
                Return Nothing
            End Try

        End Function
    End Class

End Namespace

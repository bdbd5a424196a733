' Supports a window that compares two design documents. It matches one line item against rows
' taken from a PDF, turns registered unit price text into display lines, and starts code
' reassignment through the _H2_Insatu1 print component. It also colours the two header grids,
' splits a shared constant dictionary into one per document, and loads design data once while
' progress events are wired. kaishi_条件及び登録単価チェック is the main path: it parses the "明細" string,
' deserializes "Pdf明細", walks the PDF rows until one matches, calls Get登録単価一覧情報 for reference
' price text, and writes its results back into dicPrm. SekeisyoYomikomi treats already filled
' Kijyun or Taisyo lists as loaded and skips the reload.
Option Explicit On

Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media

Imports H2.Innsatu.H2_Insatu_ViewModel
Imports H2Classes.Model
Imports H2.Kihon.Common.roujinsaiMain
Imports SkClasses.Protection

Partial Public Class H2_insatu_Hikaku
    Inherits Window


    ''' <summary>
    ''' コード付け替え処理
    ''' </summary>
    ''' <param name="dic定数">定数情報</param>
    ''' <param name="dicL005">労災情報</param>
    ''' <param name="recU030_Kijyun">設計書情報</param>
    ''' <param name="lstU000_U040_Kijyun">基準設計書明細情報</param>
    ''' <param name="dsSagyo">DataSet</param>
    ''' <param name="dsSekkeisyo">DataSet</param>
    ''' <returns></returns>
    Private Function コード付替(ByVal dic定数 As System.Collections.Generic.Dictionary(Of String, Object), ByRef dicL005 As System.Collections.Generic.Dictionary(Of Integer, String),
                              ByRef recU030_Kijyun As Object, ByRef lstU000_U040_Kijyun As System.Collections.Generic.List(Of Row_U000_U040), ByRef dsSagyo As H2Classes.Model.DataSet_Sagyo,
                              ByRef dsSekkeisyo As H2Classes.Model.DataSet_Sekkeisyo) As Boolean
        ' The pattern ID is fixed at 標準0000005, and kaishi fills the local dic帳票_ with the
        ' registered patterns. Any exception inside the Try returns False with no message.
        Try

            Dim clsDic As New SkClasses.Common.Dictionary
            Dim SSD As New SkClasses.Common.SkStringMath.SkStringData
            Dim dic帳票_ As New Dictionary(Of String, Object)

            Dim パターンID As String = "標準0000005" '帳票ファイル

            ' The pattern ID is stored in dic定数 before kaishi and again after it, so the key holds
            ' 標準0000005 whatever kaishi, which receives the same dictionary, leaves there.
            clsDic.ValueSet(dic定数, "コード付替パターンID", "標準0000005")

            _H2_Insatu1.kaishi("比較", dic帳票_, パターンID, dic定数, recU030_Kijyun, lstU000_U040_Kijyun, dsSagyo, dsSekkeisyo)

            clsDic.ValueSet(dic定数, "コード付替パターンID", "標準0000005")

            ' The guards run in order: no patterns at all, then an empty ID, then an ID that is
            ' not among the loaded patterns. Each one shows its own message and returns False
            ' before any tab switching happens.
            If dic帳票_.Count = 0 Then
                System.Windows.MessageBox.Show("コード付け替えパターンが登録されていません。メニュー「実行」-「コードの付替え」を選択して、対象のコード付替パターンを読み込んでから実行してください。")
                Return False
            End If
            If パターンID = "" Then
                System.Windows.MessageBox.Show("帳票パターンが指定されていないか、指定の帳票パターンにコード付替パターンが登録されていません。メニュー「印刷」を選択して、帳票の指定と、対象のコード付替パターンを確認してください。")
                Return False
            End If
            If dic帳票_.ContainsKey(パターンID) = False Then
                System.Windows.MessageBox.Show("指定の帳票パターンに登録されたコード付替パターンが有りません。メニュー「実行」-「コードの付替え」を選択して、対象のコード付替パターンを読み込んでから実行してください。⇒" & パターンID)
                Return False
            End If

            ' This reads the field pair _パターンID and _dic帳票, not the locals above. It copies the
            ' 規格表示 setting from that pattern's 定義情報 into dic定数. When _パターンID is blank, the
            ' existing setting stays as it is.
            If String.IsNullOrWhiteSpace(_パターンID) = False Then
                clsDic.ValueSet(dic定数, "明細プロパティ設定の規格表示",
                                SSD.PrmGet(_dic帳票(_パターンID)("定義情報"), "明細プロパティ設定の規格表示"))
            End If

            ' Selects index 1 on both the ribbon and the tab control, then collapses the component
            ' window so the reassignment runs without being shown.
            _H2_Insatu1.Ribbon.SelectedIndex = 1 '帳票タブに切り替え
            _H2_Insatu1.TabControl0.SelectedIndex = 1
            _H2_Insatu1.Visibility = Visibility.Collapsed '表示切り替え不要のため、非表示にする

            ' Adds 前回積算 with -1 only when it is absent, so a value that is already there is kept.
            If dic定数.ContainsKey("前回積算") = False Then
                dic定数.Add("前回積算", -1)
            End If

            ' Passes the field _dicL005 and a leading 0, together with the base detail list given
            ' by the caller.
            _H2_Insatu1.Code_Tukekae(0, _dicL005, lstU000_U040_Kijyun)

            clsDic = Nothing
            dic帳票_.Clear()

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Gives the first document's name grid a light green background and the second a light sky
    ''' blue one, so the two documents can be told apart.
    ''' </summary>
    Private Sub 設計書色指定()

        Me.Grid_工事名_1.Background = New SolidColorBrush(Colors.LightGreen)
        Me.Grid_工事名_2.Background = New SolidColorBrush(Colors.LightSkyBlue)

    End Sub

    ''' <summary>
    ''' 開始処理
    ''' </summary>
    ''' <param name="dicPrm">dicPrm</param>
    Public Function kaishi_条件及び登録単価チェック(ByRef dicPrm As Dictionary(Of String, Object)) As Boolean

        ' Declared outside the Try so that Finally can reach it.
        Dim reg明細 As Row_U000_U040 = Nothing
        Dim sb_str As System.Text.StringBuilder = Nothing

        Try


            Dim INS_ViewModel As New Innsatu_ViewModel

            ' Check items are prepared from the field _dicPrm, not from the dicPrm parameter.
            INS_ViewModel.チェック項目準備(Me._dicPrm)

            Dim SSD As New SkClasses.Common.SkStringMath.SkStringData

            Dim pgdata = ""
            ' Both "Pdf明細" and "明細" must be present and non-blank, or the method returns False
            ' before any parsing.
            If dicPrm.ContainsKey("Pdf明細") Then
                pgdata = dicPrm.Item("Pdf明細")
            Else
                pgdata = ""
            End If

            Dim 明細str As String = ""
            If dicPrm.ContainsKey("明細") Then
                明細str = dicPrm.Item("明細")
            Else
                明細str = ""
            End If
            If String.IsNullOrWhiteSpace(pgdata) = True OrElse
                String.IsNullOrWhiteSpace(明細str) = True Then
                Return False
            End If

            Dim dicPDF明細 As New Dictionary(Of String, Object)
            reg明細 = New Row_U000_U040
            ' The item string is split on the literal "[,]". Positions 0–9 map in order to count
            ' no (also used as 階層ID), parent no, row, unit, quantity, category, spare 1, spare 2,
            ' detail ID and user ID. Extra fields are ignored and missing ones keep their
            ' defaults. For example, "12[,]3[,]5" gives count no 12, 階層ID 12, parent 3 and row 5.
            Dim data() As String = Split(明細str, "[,]")
            For intno = 0 To data.Length - 1
                Dim intd As Integer = 0
                Select Case intno
                    Case 0
                        ' A non-integer in position 0, 1 or 2 marks a detail row, so the hierarchy
                        ' number is set to 0.
                        If Integer.TryParse(data(intno), intd) = True Then
                            reg明細.U000_L002_設計書階層カウントNo = CInt(data(intno))
                            reg明細.U040_L002_階層ID = CInt(data(intno))
                        Else
                            '明細行となるため

                            reg明細.U000_L002_設計書階層カウントNo = 0
                            reg明細.U040_L002_階層ID = 0
                        End If
                    Case 1
                        If Integer.TryParse(data(intno), intd) = True Then
                            reg明細.U000_L004_設計書階層親No = CInt(data(intno))
                        Else
                            '明細行となるため

                            reg明細.U000_L004_設計書階層親No = 0
                        End If

                    Case 2
                        If Integer.TryParse(data(intno), intd) = True Then
                            reg明細.U000_L003_設計書階層行 = CInt(data(intno))
                        Else
                            '明細行となるため
                            reg明細.U000_L003_設計書階層行 = 0

                        End If

                    Case 3 '単位
                        reg明細.U040_A014_単位 = data(intno)

                    Case 4
                        ' Quantity is converted with CDec only when IsNumeric accepts it;
                        ' otherwise it is set to Nothing.
                        If IsNumeric(data(intno)) = True Then
                            reg明細.U040_C010_数量 = CDec(data(intno))
                        Else
                            reg明細.U040_C010_数量 = Nothing

                        End If

                    Case 5
                        reg明細.U040_A006_区分 = data(intno)

                    Case 6
                        reg明細.U040_M032_M_予備1 = data(intno)
                        ' Position 6 is kept whole in 予備1, and the name and spec are taken from it
                        ' through the keys A011 and A012.
                        reg明細.U040_A011_名称 = SSD.PrmGet(data(intno), "A011")
                        reg明細.U040_A012_規格 = SSD.PrmGet(data(intno), "A012")
                    Case 7
                        reg明細.U040_M900_M_予備2 = data(intno)

                    Case 8
                        reg明細.U040_A001_明細ID = data(intno)

                    Case 9
                        reg明細.U040_A004_ユーザーID = data(intno)

                End Select
            Next

            Dim clsDic As New SkClasses.Common.Dictionary
            ' Turns the serialized PDF data back into a dictionary whose values are expected to be
            ' per-row dictionaries.
            clsDic.dicserializeReverce(0, dicPDF明細, pgdata)


            Dim 明細 As Row_U000_U040 = Nothing


            Dim dicPDF行 As Dictionary(Of String, Object)
            sb_str = New System.Text.StringBuilder("")
            sb_str.Clear()
            Dim sb_disp As New System.Text.StringBuilder("")
            sb_disp.Clear()

            ' These are declared outside the loop, so after it they hold the values of the last
            ' row processed. Because the loop exits on a match, that row is the matched one
            ' whenever a match exists.
            Dim condition_str As String = ""
            Dim 参照単価_str As String = ""
            Dim 明細一覧_str As String = ""

            For Each kvp As KeyValuePair(Of String, Object) In dicPDF明細
                If kvp.Value IsNot Nothing AndAlso
                    TypeOf kvp.Value Is Dictionary(Of String, Object) Then
                    dicPDF行 = DirectCast(kvp.Value, Dictionary(Of String, Object))

                End If

                ' A new row is built for each PDF entry. Its 予備1 collects "pdf条件=…;", "pdf参照単価=…;"
                ' and "pdf明細一覧=…;" segments.
                Dim reg_ As New Row_U000_U040
                reg_.U000_M900_M_予備1 = ""

                ' Reset for each row so a row without these keys does not inherit the previous
                ' row's text.
                condition_str = ""
                参照単価_str = ""
                明細一覧_str = ""

                For Each kvp_ As KeyValuePair(Of String, Object) In dicPDF行
                    Select Case kvp_.Key
                        ' A blank 条件 or 参照単価 is skipped, so no empty segment is added.
                        Case "条件"
                            If String.IsNullOrWhiteSpace(kvp_.Value) = True Then
                                Continue For
                            End If
                            condition_str = kvp_.Value
                            reg_.U000_M900_M_予備1 += "pdf条件=" & condition_str & ";"
                        Case "参照単価"
                            If String.IsNullOrWhiteSpace(kvp_.Value) = True Then
                                Continue For
                            End If

                            参照単価_str = kvp_.Value
                            reg_.U000_M900_M_予備1 += "pdf参照単価=" & 参照単価_str & ";"
                        Case "標準コード"
                            reg_.U040_A001_明細ID = kvp_.Value

                        ' Both keys write the user ID, so when a row has both, the one enumerated
                        ' later wins.
                        Case "コード", "置換コード"
                            reg_.U040_A004_ユーザーID = kvp_.Value

                        Case "名称"
                            If kvp_.Value Is Nothing = True Then
                                reg_.U040_A011_名称 = ""

                            Else

                                reg_.U040_A011_名称 = kvp_.Value
                            End If

                        Case "規格"
                            If kvp_.Value Is Nothing = True Then
                                reg_.U040_A012_規格 = ""

                            Else

                                reg_.U040_A012_規格 = kvp_.Value
                            End If

                        Case "数量"
                            If IsNumeric(kvp_.Value) = False Then
                                reg_.U040_C010_数量 = Nothing

                            Else
                                reg_.U040_C010_数量 = CDec(kvp_.Value)
                            End If

                        Case "明細区分"

                            If kvp_.Value Is Nothing = True Then
                                reg_.U040_A006_区分 = ""
                            Else

                                reg_.U040_A006_区分 = kvp_.Value
                            End If

                        Case "単位"
                            reg_.U040_A014_単位 = kvp_.Value

                        Case "明細一覧"
                            ' The nested 明細一覧 dictionary is serialized back to a string and
                            ' recorded only when serialization reports success.
                            If TypeOf kvp_.Value Is Dictionary(Of String, Object) AndAlso
                               clsDic.dicserialize(0, kvp_.Value, 明細一覧_str) = True Then
                                reg_.U000_M900_M_予備1 += "pdf明細一覧=" & 明細一覧_str & ";"
                            End If


                        Case "備考"
                            reg_.U040_A013_備考 = kvp_.Value

                    End Select
                Next


                '照合
                If String.IsNullOrWhiteSpace(reg_.U040_A004_ユーザーID) = False Then

                    ' Matching runs in order. First the PDF code is compared with the target's
                    ' user ID and detail ID, then the PDF standard code is compared with the same
                    ' two. The first hit jumps past the field comparison. For example, PDF コード
                    ' "A100" against a target 明細ID "A100" matches at this step.
                    If reg_.U040_A004_ユーザーID = reg明細.U040_A004_ユーザーID OrElse
                        reg_.U040_A004_ユーザーID = reg明細.U040_A001_明細ID Then
                        明細 = reg_
                        GoTo 照合終了
                    End If
                End If

                If String.IsNullOrWhiteSpace(reg_.U040_A001_明細ID) = False Then
                    If reg_.U040_A001_明細ID = reg明細.U040_A004_ユーザーID OrElse
                        reg_.U040_A001_明細ID = reg明細.U040_A001_明細ID Then
                        明細 = reg_
                        GoTo 照合終了
                    End If

                End If
                ' This is the fallback when no code matched. It sets the list of items to compare
                ' in gdicPrm, then lets the ViewModel compare name/spec, quantity, unit, price,
                ' amount and counts, and adopts the row when that returns True.
                clsDic.ValueSet(gdicPrm, "チェック_比較項目", "名規,数量,単位,単価,金額,明細数,明細の内訳数")
                '明細をチェック
                If _H2_Insatu_ViewModel1.比較_発注図書_積算_明細(reg_, reg明細, gdicPrm) Then
                    明細 = reg_
                End If

照合終了:
                ' Reference price text is gathered for every row that has it, matched or not.
                ' sb_str gets the row name followed by each entry, indented on its own
                ' CR-separated line.
                If String.IsNullOrWhiteSpace(参照単価_str) = False Then

                    Dim dic参照単価 = Get登録単価一覧情報(参照単価_str)

                    If dic参照単価 Is Nothing = False AndAlso
                        dic参照単価.Count > 0 Then
                        If sb_str.Length > 0 Then
                            sb_str.Append(ControlChars.Cr)
                        End If
                        sb_str.Append(reg_.U040_A011_名称)
                        For Each strL In dic参照単価
                            sb_str.Append(ControlChars.Cr)
                            sb_str.Append("  ")
                            sb_str.Append(strL)
                            ' 明細 is set only in the iteration that matches, and the loop then
                            ' exits, so sb_disp ends up holding just the matched row's entries.
                            If 明細 Is Nothing = False Then

                                If sb_disp Is Nothing = False Then
                                    If sb_disp.Length > 0 Then
                                        sb_disp.Append(ControlChars.Cr)
                                    End If
                                End If

                                sb_disp.Append("  ")
                                sb_disp.Append(strL)
                            End If

                        Next
                        dic参照単価.Clear()
                    End If
                    dic参照単価 = Nothing

                End If

                ' Stops at the first matching PDF row. Later rows are never examined.
                If 明細 IsNot Nothing Then
                    Exit For
                End If
            Next

            ' 登録単価一覧 is written only when some text was collected. It is written even if no row
            ' matched.
            If sb_str Is Nothing = False AndAlso
                sb_str.Length <> 0 Then
                clsDic.ValueSet(dicPrm, "登録単価一覧", sb_str.ToString)
                sb_str.Clear()
            End If

            If sb_disp Is Nothing = False AndAlso
                sb_disp.Length <> 0 Then

                clsDic.ValueSet(dicPrm, "登録単価照合結果", sb_disp.ToString)
                sb_disp.Clear()

            End If

            ' With no match the method returns False, although the price text may already be in
            ' dicPrm.
            If 明細 Is Nothing Then

                Return False
            End If

            ' The result is True only when the matched row had a reference price, a condition or a
            ' detail list. pdf名称 is written for every match, even when the result is False.
            Dim 更新 As Boolean = False
            If String.IsNullOrWhiteSpace(参照単価_str) = False Then
                clsDic.ValueSet(dicPrm, "pdf参照単価", 参照単価_str)
                更新 = True
            End If

            If String.IsNullOrWhiteSpace(condition_str) = False Then

                clsDic.ValueSet(dicPrm, "pdf条件", condition_str)
                更新 = True

            End If
            If String.IsNullOrWhiteSpace(明細一覧_str) = False Then

                clsDic.ValueSet(dicPrm, "pdf明細一覧", 明細一覧_str)
                更新 = True

            End If
            clsDic.ValueSet(dicPrm, "pdf名称", 明細.U040_A011_名称)

            Return 更新

        Catch ex As Exception
            ' Exceptions are logged to the event log when one exists, always logged to the file
            ' log, and turned into False.
            If myEventlog IsNot Nothing Then
                myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning)
            End If
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        Finally
            ' Releases the parsed row and empties the builder whether the method succeeded or
            ' failed.
            If reg明細 IsNot Nothing Then
                reg明細 = Nothing
            End If
            If sb_str IsNot Nothing Then
                sb_str.Clear()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Each "|"-separated entry becomes one display line. Empty input gives an empty list, and an
    ''' exception partway through returns the lines built so far.
    ''' </summary>
    Private Function Get登録単価一覧情報(ByVal strData As String) As List(Of String)

        Dim strDatas() As String = Nothing
        Dim lst_str As List(Of String) = Nothing
        ' attributekoumoku lists every known tag and is used to find where a value ends. 単価情報確認
        ' lists the tags whose values are extracted.
        Dim attributekoumoku() As String =
                                {"[コード]", "[名称]", "[規格]", "[備考]", "[単価]",
                                "[単位]", "[管理費区分]", "[処分費他]", "[共通仮設費]",
                                "[一般管理費]", "[現場管理費]"} '属性の設定　追加する場合この配列に要素を追加すればよい。
        Dim 単価情報確認 As String() =
                                {"[コード]", "[名称]", "[規格]", "[単位]", "[単価]"} '属性の設定　追加する場合この配列に要素を追加すればよい。

        Try
            Dim strkoumoku As String
            Dim valstring() As String
            Dim findstring As String
            Dim strval As String
            Dim lenstr As Integer
            Dim intEnd As Integer
            Dim msg_ As Integer
            Dim work_str As String
            Dim work_Str_ As String
            Dim intIndex As Integer
            Dim dic As Dictionary(Of String, String)
            Dim rdic As Dictionary(Of String, String)
            Dim sb As System.Text.StringBuilder
            Dim blnTanka As Boolean = False

            lst_str = New List(Of String)
            ' RemoveEmptyEntries makes "||" or a trailing "|" produce no blank entries.
            strDatas = strData.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
            If strDatas.Length > 0 Then
                dic = New Dictionary(Of String, String)

                dic.Clear()

                rdic = New Dictionary(Of String, String)

                sb = New System.Text.StringBuilder("")

                '取得情報を属性、情報ペアでDictionaryに格納

                intIndex = 0
                ' dic keeps the raw entries under "1", "2", … and the extracted values under keys
                ' like "1_[名称]". rdic holds only the current entry's values.
                For Each data As String In strDatas
                    intIndex += 1
                    dic.Add(intIndex.ToString, data)
                    rdic.Clear()
                    For Each name As String In 単価情報確認

                        strkoumoku = name
                        ' Exactly two parts means the tag appears once. A missing or repeated tag
                        ' leaves that value out of the line.
                        valstring = Split(data, strkoumoku)

                        If valstring.Length = 2 Then

                            ' blnTanka is never reset, so once any entry has [単価], every later
                            ' line gets a 【単価】 label, padded when the value is absent.
                            If name = "[単価]" Then
                                blnTanka = True
                            End If

                            msg_ = 0
                            work_str = valstring(1)

                            work_Str_ = ""

                            If String.IsNullOrWhiteSpace(work_str) Then
                                work_Str_ = ""
                            Else

                                work_Str_ = work_str
                                ' Scans the text after the tag for the next bracketed token that
                                ' is a known tag; the value is the text before it. For
                                ' "[名称]ボルト[規格]M12", the part after [名称] is "ボルト[規格]M12"; "[規格]" is
                                ' found at 3–6, so the value is "ボルト". Unknown tokens are stepped
                                ' over, and if no known tag is found, the whole remainder is kept.
                                Do
                                    lenstr = work_str.IndexOf("[", msg_)
                                    intEnd = work_str.IndexOf("]", msg_)
                                    If lenstr < 0 Then
                                        findstring = work_str
                                        Exit Do
                                    End If
                                    ' A "[" in the second-to-last position cannot begin a complete
                                    ' tag, so the whole text is taken as the value.
                                    If lenstr = work_str.Length - 2 Then
                                        findstring = work_str
                                        Exit Do
                                    End If

                                    '属性の先頭に達する場合

                                    intEnd = work_str.IndexOf("]", lenstr)
                                    ' An opening bracket without a closing one also keeps the
                                    ' whole text.
                                    If intEnd < 0 Then
                                        findstring = work_str
                                        Exit Do
                                    End If

                                    findstring = work_str.Substring(lenstr, intEnd - lenstr + 1)

                                    If attributekoumoku.Contains(findstring) = True Then
                                        work_Str_ = work_str.Substring(0, lenstr)
                                        Exit Do
                                    End If
                                    msg_ = intEnd + 1
                                Loop Until msg_ >= work_str.Length

                            End If

                            strval = work_Str_

                            dic.Add(intIndex.ToString & "_" & name, strval)
                            rdic.Add(name, strval)
                        End If

                    Next

                    ' Fields always appear in the order code, name, spec, unit, then price, and an
                    ' absent value shows as two spaces, e.g. "【ｺｰﾄﾞ】C1【名称】ボルト【規格】  【単位】本".
                    With sb
                        .Clear()
                        .Append("【ｺｰﾄﾞ】")
                        If rdic.ContainsKey("[コード]") Then
                            .Append(rdic.Item("[コード]"))
                        Else
                            .Append("  ")

                        End If

                        .Append("【名称】")
                        If rdic.ContainsKey("[名称]") Then
                            .Append(rdic.Item("[名称]"))
                        Else
                            .Append("  ")

                        End If

                        .Append("【規格】")
                        If rdic.ContainsKey("[規格]") Then
                            .Append(rdic.Item("[規格]"))
                        Else
                            .Append("  ")

                        End If

                        .Append("【単位】")
                        If rdic.ContainsKey("[単位]") Then
                            .Append(rdic.Item("[単位]"))
                        Else
                            .Append("  ")

                        End If
                        If blnTanka = True Then
                            .Append("【単価】")
                            If rdic.ContainsKey("[単価]") Then
                                .Append(rdic.Item("[単価]"))
                            Else
                                .Append("  ")

                            End If
                        End If
                    End With

                    lst_str.Add(sb.ToString)
                Next
            End If

        Catch ex As Exception
            If myEventlog IsNot Nothing Then
                myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning)
            End If
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
        End Try

        ' Returned after an exception as well, so callers check Count rather than catching errors.
        Return lst_str

    End Function

    ''' <summary>
    ''' dic定数 must hold dictionaries under "1" and "2", each with 積算No. A missing key is caught,
    ''' logged, shown in a message box and returns False.
    ''' </summary>
    Private Function set_DicPrm(ByRef dic定数 As Dictionary(Of String, Object),
                               ByRef dic定数_1 As Dictionary(Of String, Object),
                               ByRef dic定数_2 As Dictionary(Of String, Object),
                               ByRef intSekeisyoNo_1 As Integer,
                               ByRef intSekeisyoNo_2 As Integer,
                               ByRef strOutputPath As String) As Boolean
        Try
            Dim clsDic As New SkClasses.Common.Dictionary

            dic定数_1 = dic定数.Item("1")
            dic定数_2 = dic定数.Item("2")

            ' Both documents are put in 設計モード "1", and each 表示モード is copied from that document's
            ' own 積算No.
            clsDic.ValueSet(dic定数_1, "設計モード", "1")
            clsDic.ValueSet(dic定数_2, "設計モード", "1")
            clsDic.ValueSet(dic定数_1, "表示モード", dic定数_1("積算No"))
            clsDic.ValueSet(dic定数_2, "表示モード", dic定数_2("積算No"))


            ' A missing 設計書No becomes 0.
            intSekeisyoNo_1 = clsDic.ValueGet(dic定数.Item("1"), "設計書No", 0)
            intSekeisyoNo_2 = clsDic.ValueGet(dic定数.Item("2"), "設計書No", 0)

            ' The same key is read twice, so strOutputPath always equals the first read, which
            ' defaults to "".
            Dim predirSaveFiolder As String = clsDic.ValueGet(dic定数, "出力先パス", "")
            strOutputPath = clsDic.ValueGet(dic定数, "出力先パス", predirSaveFiolder)

            Return True
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            System.Windows.MessageBox.Show(ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 設計書をListにより読み込みする
    ''' </summary>
    ''' <param name="intSekeisyoNo">設計書No</param>
    ''' <param name="intSekisanNo">[積算No、元積算No]　
    ''' [0] -> 帳票用　[1] -> 参照比較用</param>
    ''' <param name="recU030_Kijyun">基準[工事設計書階層]レコードデータ</param>
    ''' <param name="lstU000_U040_Kijyun">基準[工事設計書階層]レコードデータ</param>
    ''' <param name="lstU000_U040_Taisyo">対象[工事設計書階層]レコードデータ</param>
    ''' <param name="dsSekkeisyo">設計書データセット</param>
    ''' <param name="dsSagyo">作業区分デーダセット</param>
    Public Function SekeisyoYomikomi(ByVal intSekeisyoNo As System.Int32, ByVal intSekisanNo() As System.Int32,
                                    ByRef recU030_Kijyun As Object, ByRef lstU000_U040_Kijyun As System.Collections.Generic.List(Of Row_U000_U040),
                                    ByRef lstU000_U040_Taisyo As System.Collections.Generic.List(Of Row_U000_U040),
                                    ByRef dsSekkeisyo As H2Classes.Model.DataSet_Sekkeisyo,
                                    ByRef dsSagyo As H2Classes.Model.DataSet_Sagyo,
                                    ByRef dic定数 As System.Collections.Generic.Dictionary(Of String, Object),
                                    ByRef dic帳票 As System.Collections.Generic.Dictionary(Of String, Object),
                                    ByRef strパターンID As String,
                                    ByVal str_Global_Variable_CS_Sekkeisyo As String,
                                    ByVal str_Global_Variable_CS_Sagyo As String,
                                    ByVal bln_Global_Variable_Sekkeisyo_Data As Boolean) As Boolean
        ' Either list already having rows counts as loaded, so the method returns True without
        ' touching the database.
        Try
            If lstU000_U040_Kijyun.Count <> 0 Or
                lstU000_U040_Taisyo.Count <> 0 Then
                Return True
            End If

            ' The progress handler is attached only for the duration of the load and detached
            ' before returning.
            AddHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Progress_Change
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":1設計書データ読み込み(List)開始")
            ' Target accumulation numbers start at -1. intSekisanNo(1) is reset to -1 before
            ' loading, and because arrays are reference types, the caller sees any value
            ' Load_Sekeisyo writes into it.
            Dim dicTaisyoSekisanNo As Integer() = New Integer() {-1, -1}
            intSekisanNo(1) = -1
            Dim clsDic As New SkClasses.Common.Dictionary
            Dim blnRet As Boolean = True
            ' The load uses the 基準枠 entry of dic定数 and passes False as its final argument.
            If _H2_Insatu_ViewModel1.Load_Sekeisyo(intSekeisyoNo, dic定数("基準枠"),
                                                    intSekisanNo, dicTaisyoSekisanNo,
                                                  recU030_Kijyun, lstU000_U040_Kijyun,
                                                  lstU000_U040_Taisyo, dsSekkeisyo,
                                                  dsSagyo, dic定数, _dicL005,
                                                  str_Global_Variable_CS_Sekkeisyo,
                                                  str_Global_Variable_CS_Sagyo,
                                                  bln_Global_Variable_Sekkeisyo_Data, False) = False Then
                ' A failed load shows a message and returns False.
                System.Windows.MessageBox.Show("設計書データの読み込みに失敗しました⇒" & intSekeisyoNo)
                blnRet = False
            End If
            RemoveHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Progress_Change
            Return blnRet

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

End Class

' Builds the printed condition-list text for a unit-price work row. 項目計算_条件一覧 reads the condition
' records for one 設計書 position, taking the T042 rows of the 設計書 dataset or the U042 rows of the 作業
' dataset depending on Global_Variable.Sekkeisyo_Data, and joins one entry per condition into
' strAtai with strDelimiter. Tables are loaded into the class's datasets only while empty, and on
' first use three lookup dictionaries in Innsatu_Global_Data are built that map standard-table
' keys to row positions; later calls reuse them. 明細IDs beginning with "B3" print the condition ID
' and 歩掛 text directly, while other IDs walk a chain of condition rows and pass each step to the
' title and selected-item helper functions. Flags in strParam, one per CR-separated line, switch
' alignment, padding, truncation and bracket removal, and any exception is logged and replaced by
' the caller's fallback strValue with a False result.
Imports System.Text

Imports FarPoint.Excel
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports GrapeCity.Spreadsheet.Data
Imports GrapeCity.Spreadsheet.Api

Imports FenleTra
Imports H2.Kihon.KihonKansu

Imports System.Drawing.Printing
Imports H2Classes.Model
Imports H2.Innsatu.Global_Variable
Imports FenleTra.Win.SpreadKansu

Partial Public Class H2_Insatu_Kansu
    Implements IDisposable
    ''' <summary>
    ''' 単価表項目計算関数 Ver3
    ''' </summary>
    ''' <param name="strAtai">    As String   = 計算値が返される。</param>
    ''' <param name="strParam">   As String   = コマンドシフトのパラメータが渡される。</param>
    ''' <param name="strDelimiter">   As String   = 項目間の区切り文字が渡される。</param>
    ''' <param name="rec">        As Row_U000_U040   = 単価表レコードが渡される。</param>
    ''' <param name="strValue">   As String   = エラー時、返される計算値。</param>
    ''' <param name="intByteCount"> As Integer  = タイトルの桁数。</param>
    ''' <param name="等間隔の間のスペース数">等間隔のとき、タイトルの桁数に加えるスペース数。</param>
    ''' <returns>Boolean = （True=計算成功、False=計算失敗 )</returns>
    Public Function 項目計算_条件一覧(ByRef strAtai As String, ByVal strParam As String, ByVal strDelimiter As String, ByVal rec As H2Classes.Model.Row_U000_U040, ByVal strValue As String, Optional ByRef intByteCount As Integer = 0, Optional ByVal 等間隔の間のスペース数 As Integer = 3) As Boolean
        ' Everything below runs inside one Try, so a failure at any depth, including a lookup
        ' helper or a hex parse, ends the whole call in the Catch at the bottom.
        Try
            ' strAtai is cleared first, so every early Return True below hands back an empty
            ' string rather than the caller's old value.
            strAtai = ""
            '1)条件一覧のとき
            Dim iparam() As String = strParam.Split(CChar(vbCr))
            ' This check comes before the record is read, so for detail kind 3 the call succeeds
            ' with an empty result.
            If Me.印刷変数_明細種別() = 3 Then Return True '3:行
            ' Only 区分 "B" does any work; every other value skips to the final Return True with
            ' strAtai still empty.
            Select Case rec.U040_A006_区分
                Case "B"    'B:単価作業行
                    '●Managerを生成
                    Dim daoM2Sagyo As DataManager_Sagyo = New DataManager_Sagyo(Global_Variable.CS_Sagyo)
                    Dim daoM2Sekkei As DataManager_Sekkeisyo = New DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)

                    '●レコードからキーを取得
                    Dim int1 As Integer
                    ' int1, int2 and int3 together with shtJyoutai form the lookup key for every
                    ' condition row read below; int1 alone selects which rows are loaded into the
                    ' cached tables.
                    int1 = rec.U000_L000_設計書No
                    Dim int2 As Integer
                    int2 = rec.U000_L001_設計書階層積算No
                    Dim int3 As Integer
                    int3 = rec.U000_L002_設計書階層カウントNo
                    Dim dte1 As Date
                    dte1 = rec.U040_D000_対象年月日
                    Dim strA001 As String
                    strA001 = rec.U040_A001_明細ID
                    Dim strUser As String
                    strUser = rec.U040_A007_標準ユーザー
                    '●作業行Recordの抽出
                    If Global_Variable.Sekkeisyo_Data = False Then
                        '(1)作業区分が選択されている行の場合
                        'set U042Row by '作業区分：工事
                        If _dsSagyo.U042.Count = 0 Then
                            ' This loads the U042 rows for int1 into the class's _dsSagyo, which
                            ' the later GetList and GetRow calls read from.
                            daoM2Sagyo.U042_FillBy_L000(_dsSagyo, int1)
                        End If

                    Else
                        '(2)作業区分が選択されていない行の場合
                        If _dsSekkeisyo.T042.Count = 0 Then
                            '設計書情報
                            daoM2Sekkei.T042_FillBy_L000(_dsSekkeisyo, int1)
                        End If
                    End If

                    ' The three dictionaries are built together and only while all three are
                    ' empty, so once any of them holds an entry none is rebuilt. Because And
                    ' rather than AndAlso is used, all three Count properties are read every time.
                    If (Innsatu_Global_Data._dicH151.Count = 0 And Innsatu_Global_Data._dicH152.Count = 0 And Innsatu_Global_Data._dicH153.Count = 0) Then
                        ' The key passed to every fill below is "B0 " followed by twenty "0"
                        ' characters, 23 characters in all, always paired with -1 for L000.
                        Dim U000_Str As String = "B0 " & New String("0"c, 20)
                        Dim daoM2Hyou0 As DataManager_Hyoujyun = New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
                        ' The T154 fill's return value is not checked; only the T151, T152 and
                        ' T153 fills decide whether their dictionary is populated.
                        daoM2Hyou0.T154_Fill_L000_A000(_dsHyoujyun, -1, U000_Str)
                        ' The dictionary stays empty when this fill returns False, and the
                        ' negative-ID lookups further down then see an empty _dicH151.
                        If daoM2Hyou0.T151_FillBy_L000_A000_L003_I000_I001(_dsHyoujyun, -1, U000_Str, 0, 11, 0) Then
                            Dim i As Integer = 0
                            For Each row As H2Classes.Model.DataSet_Hyoujyun.T151Row In _dsHyoujyun.T151
                                ' The first row wins for a repeated A001_Key1, but i still
                                ' advances for skipped rows, so each stored value is the row's
                                ' position in _dsHyoujyun.T151. For example, keys "a", "a", "b"
                                ' store a→0 and b→2.
                                If Innsatu_Global_Data._dicH151.ContainsKey(row.A001_Key1) = False Then
                                    Innsatu_Global_Data._dicH151.Add(row.A001_Key1, i)
                                End If
                                ' Incrementing outside the If keeps i equal to the row index even
                                ' when a duplicate key was skipped.
                                i += 1
                            Next
                        End If
                        If daoM2Hyou0.T152_Fill_L000_A000(_dsHyoujyun, -1, U000_Str) Then
                            Dim i As Integer = 0
                            For Each row As H2Classes.Model.DataSet_Hyoujyun.T152Row In _dsHyoujyun.T152
                                ' No ContainsKey guard here, so a repeated 条件表カウントID makes Add
                                ' throw ArgumentException. The call then ends in the Catch with
                                ' the dictionary partly filled, and because it is no longer empty
                                ' the build at the top is not repeated on later calls.
                                Innsatu_Global_Data._dicH152.Add(CStr(row.L003_条件表カウントID), i)
                                i += 1
                            Next
                        End If
                        If daoM2Hyou0.T153_Fill_L000_A000(_dsHyoujyun, -1, U000_Str) Then
                            Dim i As Integer = 0
                            For Each row As H2Classes.Model.DataSet_Hyoujyun.T153Row In _dsHyoujyun.T153
                                ' The key joins four fields with vbCr in this order: the 区分 value,
                                ' 親ID, 行 and 子ID. For example, values 1, 12, 3 and 15 give "1" &
                                ' vbCr & "12" & vbCr & "3" & vbCr & "15". A repeated combination
                                ' throws, as for _dicH152.
                                Innsatu_Global_Data._dicH153.Add(
                                row.I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位.ToString &
                                vbCr & row.L010_親ID.ToString &
                                vbCr & row.L003_行.ToString &
                                vbCr & row.L011_子ID.ToString, i)
                                ' The value stored is the row's position in _dsHyoujyun.T153,
                                ' counted from 0.
                                i += 1
                            Next
                        End If
                    End If

                    '標準or作業区分データ ユーザー(次の条件は取得しない) 
                    If Me.Get_Tankahyou(strUser, strA001, dte1) = False Then
                        ' A False from Get_Tankahyou is not treated as an error; the call reports
                        ' success with an empty strAtai.
                        Return True
                    End If

                    ' A 明細ID beginning "B3" prints a flat, A001-ordered list of condition IDs with
                    ' their 歩掛 text. Every other ID walks condition rows by generated keys and
                    ' uses the helper functions.
                    If strA001.StartsWith("B3") Then
                        If Global_Variable.Sekkeisyo_Data Then
                            Dim list As New List(Of DataSet_Sekkeisyo.T042Row)
                            Dim shtJyoutai As Short = 3
                            ' GetList fills list with the T042 rows matching int1, int2, int3 and
                            ' shtJyoutai, ordered by A001; when it returns False nothing is
                            ' appended and the call still succeeds.
                            If daoM2Sekkei.GetList_T042_L000_L001_L002_I000_ORDERBY_A001(_dsSekkeisyo, list,
                                                               int1, int2, int3, shtJyoutai) Then
                                ' The width pass measures every non-empty condition ID, whether or
                                ' not it has 歩掛 text, so that the output pass can pad all IDs to
                                ' one column width.
                                If iparam.Contains("等間隔") Then
                                    For Each row As DataSet_Sekkeisyo.T042Row In list
                                        ' A Nothing check is needed here because .Length on the
                                        ' next test would throw on a null ID.
                                        If row.A011_データ_条件ID Is Nothing Then
                                            Continue For
                                        End If
                                        Dim str1 As String
                                        str1 = row.A011_データ_条件ID

                                        If str1.Length = 0 Then Continue For
                                        ' Text from "(実数入力" onward is cut but the opening
                                        ' parenthesis is kept, because the Substring length is the
                                        ' index plus one. For example, "J12(実数入力)" has the marker
                                        ' at index 3, so Substring(0, 4) gives "J12(".
                                        If str1.IndexOf("(実数入力") >= 0 Then
                                            str1 = str1.Substring(0, str1.IndexOf("(実数入力") + 1)
                                        End If

                                        ' IDs not starting with "J" get four leading spaces, and
                                        ' the width pass applies the same rule as the output pass
                                        ' so that the measured widths match what is printed.
                                        If iparam.Contains("先頭がＪでない場合スペース") Then
                                            If str1.StartsWith("J") = False Then
                                                str1 = Space(4) & str1
                                            End If
                                        End If
                                        ' Width is measured in Shift_JIS bytes, where full-width
                                        ' characters count 2 and ASCII counts 1. With the space
                                        ' flag, "あい" becomes "    あい", which is 4 + 4 = 8 bytes.
                                        ' intByteCount is ByRef and starts at the caller's value,
                                        ' so it only ever grows here.
                                        If intByteCount < Encoding.GetEncoding("Shift_JIS").GetByteCount(str1) Then
                                            intByteCount = Encoding.GetEncoding("Shift_JIS").GetByteCount(str1)
                                        End If
                                    Next
                                    ' The gap is added once, after the widest ID is found. For
                                    ' example, a widest width of 8 with the default gap of 3 gives
                                    ' 11.
                                    intByteCount += 等間隔の間のスペース数
                                End If
                                ' The output pass walks the same ordered list again and uses the
                                ' width fixed above, or the caller's intByteCount when "等間隔" is
                                ' absent; with both at 0 no padding happens.
                                For Each row As DataSet_Sekkeisyo.T042Row In list
                                    Dim str1 As String
                                    str1 = row.A011_データ_条件ID
                                    ' Only rows whose 歩掛 field is not DBNull and where both
                                    ' strings are non-empty produce an entry; other rows are
                                    ' skipped without adding a delimiter.
                                    If row.IsA012_データ_ユーザー歩掛Null = False Then
                                        Dim str2 As String = row.A012_データ_ユーザー歩掛
                                        If String.IsNullOrEmpty(str1) = False And String.IsNullOrEmpty(str2) = False Then
                                            If str1.IndexOf("(実数入力") >= 0 Then
                                                str1 = str1.Substring(0, str1.IndexOf("(実数入力") + 1)
                                            End If

                                            If iparam.Contains("先頭がＪでない場合スペース") Then
                                                If str1.StartsWith("J") = False Then
                                                    str1 = Space(4) & str1
                                                End If
                                            End If
                                            ' "指定間隔" drops characters one at a time until the byte
                                            ' count no longer exceeds intByteCount. For example,
                                            ' with a width of 5, "あいう" (6 bytes) becomes "あい" (4
                                            ' bytes), and the padding loop then adds one space to
                                            ' reach 5.
                                            If iparam.Contains("指定間隔") Then
                                                Do While Encoding.GetEncoding("Shift_JIS").GetByteCount(str1) > intByteCount
                                                    str1 = str1.Substring(0, str1.Length - 1)
                                                Loop
                                            End If
                                            ' Padding with single spaces up to intByteCount lines
                                            ' the 歩掛 text up in one column; an ID already wider
                                            ' than the width, without "指定間隔", is left as it is.
                                            Do While Encoding.GetEncoding("Shift_JIS").GetByteCount(str1) < intByteCount
                                                str1 = str1 & Space(1)
                                            Loop
                                            ' A leading "×" is removed from the 歩掛 text before it
                                            ' is bracketed.
                                            If str2.StartsWith("×") Then
                                                str2 = str2.Substring(1)
                                            End If
                                            ' Everything after "[,]" is cut, but the "[" is kept,
                                            ' because the Substring length is the index plus one.
                                            ' For example, "1.5[,]2" becomes "1.5[".
                                            If str2.IndexOf("[,]") >= 0 Then
                                                str2 = str2.Substring(0, str2.IndexOf("[,]") + 1)
                                            End If
                                            ' Unless "[]取る" is given, the value is wrapped, so an
                                            ' ID padded to "J12(   " with 歩掛 "×1.5" prints as
                                            ' "J12(   [1.5]".
                                            If Not iparam.Contains("[]取る") Then
                                                str2 = "[" & str2 & "]"
                                            End If
                                            ' The delimiter goes only between entries, never
                                            ' before the first one.
                                            If strAtai.Length = 0 Then
                                                strAtai = str1 & str2
                                            Else
                                                strAtai = strAtai & strDelimiter
                                                strAtai = strAtai & str1 & str2
                                            End If
                                        End If

                                    End If
                                Next
                            End If

                        Else
                            ' This repeats the T042 list branch step for step against the U042
                            ' rows of _dsSagyo; any change to one branch's formatting has to be
                            ' repeated in the other to keep both outputs alike.
                            Dim list As New List(Of DataSet_Sagyo.U042Row)
                            Dim shtJyoutai As Short = 3
                            If daoM2Sagyo.GetList_U042_L000_L001_L002_I000_ORDERBY_A001(_dsSagyo, list,
                                                               int1, int2, int3, shtJyoutai) Then
                                ' The same width pass as above: it covers every non-empty
                                ' condition ID, strips from "(実数入力", applies the J-prefix spacing
                                ' and adds the gap once at the end.
                                If iparam.Contains("等間隔") Then
                                    For Each row As DataSet_Sagyo.U042Row In list
                                        If row.A011_データ_条件ID Is Nothing Then
                                            Continue For
                                        End If
                                        Dim str1 As String
                                        str1 = row.A011_データ_条件ID

                                        If str1.Length = 0 Then Continue For
                                        If str1.IndexOf("(実数入力") >= 0 Then
                                            str1 = str1.Substring(0, str1.IndexOf("(実数入力") + 1)
                                        End If

                                        If iparam.Contains("先頭がＪでない場合スペース") Then
                                            If str1.StartsWith("J") = False Then
                                                str1 = Space(4) & str1
                                            End If
                                        End If
                                        ' The same Shift_JIS byte measure as the T042 branch, so
                                        ' full-width characters count double.
                                        If intByteCount < Encoding.GetEncoding("Shift_JIS").GetByteCount(str1) Then
                                            intByteCount = Encoding.GetEncoding("Shift_JIS").GetByteCount(str1)
                                        End If
                                    Next
                                    intByteCount += 等間隔の間のスペース数
                                End If
                                For Each row As DataSet_Sagyo.U042Row In list
                                    Dim str1 As String
                                    str1 = row.A011_データ_条件ID
                                    ' As in the T042 branch, only rows with non-empty condition ID
                                    ' and 歩掛 text produce output.
                                    If row.IsA012_データ_ユーザー歩掛Null = False Then
                                        Dim str2 As String = row.A012_データ_ユーザー歩掛
                                        If String.IsNullOrEmpty(str1) = False And String.IsNullOrEmpty(str2) = False Then
                                            If str1.IndexOf("(実数入力") >= 0 Then
                                                str1 = str1.Substring(0, str1.IndexOf("(実数入力") + 1)
                                            End If

                                            If iparam.Contains("先頭がＪでない場合スペース") Then
                                                If str1.StartsWith("J") = False Then
                                                    str1 = Space(4) & str1
                                                End If
                                            End If
                                            ' The same truncate-then-pad rule as above keeps the
                                            ' 歩掛 column aligned at intByteCount bytes.
                                            If iparam.Contains("指定間隔") Then
                                                Do While Encoding.GetEncoding("Shift_JIS").GetByteCount(str1) > intByteCount
                                                    str1 = str1.Substring(0, str1.Length - 1)
                                                Loop
                                            End If
                                            Do While Encoding.GetEncoding("Shift_JIS").GetByteCount(str1) < intByteCount
                                                str1 = str1 & Space(1)
                                            Loop
                                            If str2.StartsWith("×") Then
                                                str2 = str2.Substring(1)
                                            End If
                                            If str2.IndexOf("[,]") >= 0 Then
                                                str2 = str2.Substring(0, str2.IndexOf("[,]") + 1)
                                            End If
                                            ' The same bracket handling as above: the value is
                                            ' wrapped in [ ] unless "[]取る" is given.
                                            If Not iparam.Contains("[]取る") Then
                                                str2 = "[" & str2 & "]"
                                            End If
                                            ' The delimiter is added only when strAtai already
                                            ' holds an entry.
                                            If strAtai.Length = 0 Then
                                                strAtai = str1 & str2
                                            Else
                                                strAtai = strAtai & strDelimiter
                                                strAtai = strAtai & str1 & str2
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If

                    Else
                        ' For non-B3 IDs the condition rows form a chain: top-level rows are found
                        ' by generated A001 keys, and each one's follow-up rows are found by keys
                        ' built from condition IDs.
                        If Global_Variable.Sekkeisyo_Data = False Then
                            Dim row As DataSet_Sagyo.U042Row = Nothing
                            Dim i As Integer
                            Dim C As Integer
                            Dim shtJyoutai As Short = 3
                            ' When "等間隔" is present, a first pass runs the title helpers over all
                            ' top-level rows with a "間隔取得" parameter before any text is built.
                            If iparam.Contains("等間隔") Then
                                ' The width pass passes only "間隔取得", plus the J-spacing flag when
                                ' present, instead of the caller's full parameter.
                                Dim strPrint As String = "間隔取得"
                                If iparam.Contains("先頭がＪでない場合スペース") Then
                                    strPrint = strPrint & vbCr & "先頭がＪでない場合スペース"
                                End If
                                ' strKankaku is cleared before each call and never read
                                ' afterwards; of this pass only intByteCount, which every title
                                ' call receives, and the gap added after the loop carry forward.
                                Dim strKankaku As String = ""
                                C = 1
                                ' The key is the counter in hex padded with "_" to eight
                                ' characters. For example, C = 1 gives "1_______", C = 10 gives
                                ' "A_______" and C = 16 gives "10______".
                                strA001 = (Hex(C) & New String("_", 8)).Substring(0, 8)
                                ' The walk stops at the first counter with no matching row, so
                                ' top-level keys must run without gaps from 1 upward; a missing
                                ' row at 1 means this pass does nothing.
                                Do While daoM2Sagyo.GetRow_U042_L000_L001_L002_I000_A001(_dsSagyo, row, int1, int2, int3, shtJyoutai, strA001)
                                    Dim Lstr As String = row.A011_データ_条件ID
                                    ' The condition ID is parsed as hex after trailing spaces are
                                    ' trimmed, and h keeps the signed value. An eight-digit value
                                    ' with the high bit set comes out negative, so "FFFFFFFD"
                                    ' gives -3. Text that is not hex throws and ends in the Catch.
                                    i = Convert.ToInt32(Lstr.TrimEnd(), 16) : Dim h As Integer = i
                                    ' A value of 0 matches neither case, so no helper is called
                                    ' for that row.
                                    Select Case i
                                        Case Is > 0
                                            ' strUser "0" selects the standard tables, "Z" selects
                                            ' the user tables, and any other value calls no helper
                                            ' at all.
                                            If strUser <> "0" Then
                                                If strUser = "Z" Then
                                                    strKankaku = ""
                                                    If 項目計算_条件一覧_タイトル_ユーザー(strKankaku, strPrint, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsUser, Innsatu_Global_Data._dicT251, Innsatu_Global_Data._dicT252, Innsatu_Global_Data._dicT253, int1, int2, int3, i, intByteCount) = False Then
                                                    End If
                                                End If
                                            Else
                                                strKankaku = ""
                                                If 項目計算_条件一覧_タイトル_標準(strKankaku, strPrint, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsHyoujyun, Innsatu_Global_Data._dicT151, Innsatu_Global_Data._dicT152, Innsatu_Global_Data._dicT153, int1, int2, int3, i, intByteCount) = False Then
                                                End If
                                            End If
                                        Case Is < 0
                                            ' Negative IDs are looked up by magnitude in the
                                            ' class's own _dsHyoujyun with the _dicH15x
                                            ' dictionaries built above, so "FFFFFFFD" is looked up
                                            ' as 3. Math.Abs throws OverflowException for
                                            ' "80000000", which ends in the Catch.
                                            i = Math.Abs(i)
                                            strKankaku = ""
                                            項目計算_条件一覧_タイトル_標準(strKankaku, strPrint, strDelimiter, daoM2Sagyo, daoM2Sekkei, _dsHyoujyun, Innsatu_Global_Data._dicH151, Innsatu_Global_Data._dicH152, Innsatu_Global_Data._dicH153, int1, int2, int3, i, intByteCount)
                                    End Select
                                    ' The next top-level key is generated and the loop runs until
                                    ' no row matches it.
                                    C += 1
                                    strA001 = (Hex(C) & New String("_", 8)).Substring(0, 8)
                                Loop
                                ' As in the B3 branch, the gap is added once after all title
                                ' calls.
                                intByteCount += 等間隔の間のスペース数
                            End If

                            ' The output pass restarts the counter at 1 and walks the same
                            ' top-level keys again.
                            C = 1
                            strA001 = (Hex(C) & New String("_", 8)).Substring(0, 8)
                            Do While daoM2Sagyo.GetRow_U042_L000_L001_L002_I000_A001(_dsSagyo, row, int1, int2, int3, shtJyoutai, strA001)
                                ' strAtai2 gets the title text for this top-level row only; it is
                                ' reset for each row.
                                Dim strAtai2 As String = ""
                                Dim Lstr As String = row.A011_データ_条件ID
                                i = Convert.ToInt32(Lstr.TrimEnd(), 16) : Dim h As Integer = i
                                Select Case i
                                    Case Is > 0
                                        If strUser <> "0" Then
                                            If strUser = "Z" Then
                                                ' The output pass hands the title helpers the
                                                ' caller's full strParam and the intByteCount fixed
                                                ' by the width pass.
                                                If 項目計算_条件一覧_タイトル_ユーザー(strAtai2, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsUser, Innsatu_Global_Data._dicT251, Innsatu_Global_Data._dicT252, Innsatu_Global_Data._dicT253, int1, int2, int3, i, intByteCount) = False Then
                                                End If
                                            End If
                                        Else
                                            ' The standard tables come from Innsatu_Global_Data
                                            ' with the _dicT15x lookups, while negative IDs below
                                            ' use _dicH15x.
                                            If 項目計算_条件一覧_タイトル_標準(strAtai2, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsHyoujyun, Innsatu_Global_Data._dicT151, Innsatu_Global_Data._dicT152, Innsatu_Global_Data._dicT153, int1, int2, int3, i, intByteCount) = False Then

                                            End If
                                        End If
                                    ' Negative top-level IDs always go to the standard title
                                    ' helper, whatever strUser holds.
                                    Case Is < 0
                                        i = Math.Abs(i)
                                        項目計算_条件一覧_タイトル_標準(strAtai2, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, _dsHyoujyun, Innsatu_Global_Data._dicH151, Innsatu_Global_Data._dicH152, Innsatu_Global_Data._dicH153, int1, int2, int3, i, intByteCount)
                                End Select
                                ' ItemUser starts as this row's ID, already made positive for
                                ' negative IDs, and is passed as the preceding item to the "すべて"
                                ' helpers.
                                Dim ItemUser As Integer = i
                                Dim strY As String = ""
                                ' Follow-up rows are keyed by condition IDs, not by the counter.
                                ' The first lookup uses the untrimmed ID text of the top-level
                                ' row, and each row found appends its own ID. For example,
                                ' top-level ID "5" looks up "5", and a match with ID "C" makes the
                                ' next key "5C".
                                Dim Key1 As String = Lstr
                                Do While daoM2Sagyo.GetRow_U042_L000_L001_L002_I000_A001(_dsSagyo, row, int1, int2, int3, shtJyoutai, Key1)
                                    Lstr = row.A011_データ_条件ID : i = Convert.ToInt32(Lstr.TrimEnd(), 16)
                                    ' Select Case True takes the first flag present, so "すべて" wins
                                    ' over "選択のみ". With neither flag no text is added, but the key
                                    ' still grows and the walk continues.
                                    Select Case True
                                        Case iparam.Contains("すべて")
                                            ' The branch is chosen by h, the sign of the top-level
                                            ' ID, not by the sign of the current follow-up row, so
                                            ' a whole chain uses one table set.
                                            Select Case h
                                                Case Is > 0
                                                    If strUser <> "0" Then
                                                        If strUser = "Z" Then
                                                            ' The "すべて" helpers receive both the preceding item
                                                            ' (ItemUser) and the current ID, whereas the "選択のみ"
                                                            ' helpers get only the current ID.
                                                            If 項目計算_条件一覧_選択項目_すべて_ユーザー(strY, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsUser, Innsatu_Global_Data._dicT251, Innsatu_Global_Data._dicT252, Innsatu_Global_Data._dicT253, int1, int2, int3, ItemUser, i) = False Then

                                                            End If
                                                        End If
                                                    Else
                                                        If 項目計算_条件一覧_選択項目_すべて_標準(strY, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsHyoujyun, Innsatu_Global_Data._dicT151, Innsatu_Global_Data._dicT152, Innsatu_Global_Data._dicT153, int1, int2, int3, ItemUser, i) = False Then

                                                        End If
                                                    End If
                                                Case Is < 0
                                                    ' The current ID is made positive before the call,
                                                    ' and that positive value becomes ItemUser for the
                                                    ' next step.
                                                    i = Math.Abs(i)
                                                    If 項目計算_条件一覧_選択項目_すべて_標準(strY, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, _dsHyoujyun, Innsatu_Global_Data._dicH151, Innsatu_Global_Data._dicH152, Innsatu_Global_Data._dicH153, int1, int2, int3, ItemUser, i) = False Then

                                                    End If
                                            End Select
                                        Case iparam.Contains("選択のみ")
                                            Select Case h
                                                Case Is > 0
                                                    If strUser <> "0" Then
                                                        If strUser = "Z" Then
                                                            If 項目計算_条件一覧_選択項目_選択のみ_ユーザー(strY, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsUser, Innsatu_Global_Data._dicT251, Innsatu_Global_Data._dicT252, Innsatu_Global_Data._dicT253, int1, int2, int3, i) = False Then

                                                            End If
                                                        End If
                                                    Else
                                                        ' The standard "選択のみ" helper uses the global dataset
                                                        ' with _dicT15x, as in the title call.
                                                        If 項目計算_条件一覧_選択項目_選択のみ_標準(strY, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsHyoujyun, Innsatu_Global_Data._dicT151, Innsatu_Global_Data._dicT152, Innsatu_Global_Data._dicT153, int1, int2, int3, i) = False Then

                                                        End If
                                                    End If
                                                ' Negative chains always use the standard helper
                                                ' with _dicH15x, even when strUser is "Z".
                                                Case Is < 0
                                                    i = Math.Abs(i)
                                                    項目計算_条件一覧_選択項目_選択のみ_標準(strY, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, _dsHyoujyun, Innsatu_Global_Data._dicH151, Innsatu_Global_Data._dicH152, Innsatu_Global_Data._dicH153, int1, int2, int3, i)
                                            End Select
                                    End Select
                                    ' The current ID becomes the preceding item for the next row
                                    ' in the chain.
                                    ItemUser = i

                                    ' Appending the raw ID extends the key by one step; the loop
                                    ' ends when no row matches the longer key.
                                    Key1 &= Lstr
                                Loop

                                ' All selections of one chain go inside a single pair of brackets
                                ' unless "[]取る" is given.
                                If iparam.Contains("[]取る") = False Then
                                    strY = "[" & strY & "]"
                                End If
                                ' Each entry is the title followed by its bracketed selections,
                                ' for example title "T" and selections "a" give "T[a]". Entries
                                ' are joined with strDelimiter.
                                If strAtai.Length = 0 Then
                                    strAtai = strAtai2 & strY
                                Else
                                    strAtai = strAtai & strDelimiter
                                    strAtai = strAtai & strAtai2 & strY
                                End If
                                ' Moving to the next top-level key; the loop ends at the first
                                ' counter without a row.
                                C += 1
                                strA001 = (Hex(C) & New String("_", 8)).Substring(0, 8)
                            Loop
                        Else
                            ' This repeats the U042 chain walk step for step against the T042 rows
                            ' of _dsSekkeisyo through daoM2Sekkei; changes to the key scheme or
                            ' formatting must be made in both branches.
                            Dim row As DataSet_Sekkeisyo.T042Row = Nothing
                            Dim i As Integer
                            Dim C As Integer
                            Dim shtJyoutai As Short = 3
                            ' The same width pass as the U042 branch: title helpers run with
                            ' "間隔取得" and their text is discarded.
                            If iparam.Contains("等間隔") Then
                                Dim strPrint As String = "間隔取得"
                                If iparam.Contains("先頭がＪでない場合スペース") Then
                                    strPrint = strPrint & vbCr & "先頭がＪでない場合スペース"
                                End If
                                Dim strKankaku As String = ""
                                C = 1
                                ' Same eight-character key: the counter in hex padded with "_".
                                strA001 = (Hex(C) & New String("_", 8)).Substring(0, 8)
                                Do While daoM2Sekkei.GetRow_T042_L000_L001_L002_I000_A001(_dsSekkeisyo, row, int1, int2, int3, shtJyoutai, strA001)
                                    Dim Lstr As String = row.A011_データ_条件ID
                                    ' Same signed hex parse: h keeps the sign and 0 calls no
                                    ' helper.
                                    i = Convert.ToInt32(Lstr.TrimEnd(), 16) : Dim h As Integer = i
                                    Select Case i
                                        Case Is > 0
                                            If strUser <> "0" Then
                                                If strUser = "Z" Then
                                                    strKankaku = ""
                                                    If 項目計算_条件一覧_タイトル_ユーザー(strKankaku, strPrint, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsUser, Innsatu_Global_Data._dicT251, Innsatu_Global_Data._dicT252, Innsatu_Global_Data._dicT253, int1, int2, int3, i, intByteCount) = False Then
                                                    End If
                                                End If
                                            Else
                                                strKankaku = ""
                                                If 項目計算_条件一覧_タイトル_標準(strKankaku, strPrint, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsHyoujyun, Innsatu_Global_Data._dicT151, Innsatu_Global_Data._dicT152, Innsatu_Global_Data._dicT153, int1, int2, int3, i, intByteCount) = False Then
                                                End If
                                            End If
                                        Case Is < 0
                                            ' Same magnitude lookup against _dsHyoujyun and
                                            ' _dicH15x for negative IDs.
                                            i = Math.Abs(i)
                                            strKankaku = ""
                                            項目計算_条件一覧_タイトル_標準(strKankaku, strPrint, strDelimiter, daoM2Sagyo, daoM2Sekkei, _dsHyoujyun, Innsatu_Global_Data._dicH151, Innsatu_Global_Data._dicH152, Innsatu_Global_Data._dicH153, int1, int2, int3, i, intByteCount)
                                    End Select
                                    C += 1
                                    strA001 = (Hex(C) & New String("_", 8)).Substring(0, 8)
                                Loop
                                ' The gap is added once after the title pass.
                                intByteCount += 等間隔の間のスペース数
                            End If

                            ' The output pass starts the counter again at 1.
                            C = 1
                            strA001 = (Hex(C) & New String("_", 8)).Substring(0, 8)
                            Do While daoM2Sekkei.GetRow_T042_L000_L001_L002_I000_A001(_dsSekkeisyo, row, int1, int2, int3, shtJyoutai, strA001)
                                Dim strAtai2 As String = ""
                                Dim Lstr As String = row.A011_データ_条件ID
                                ' The top-level ID decides the table set for this whole chain
                                ' through h.
                                i = Convert.ToInt32(Lstr.TrimEnd(), 16) : Dim h As Integer = i
                                Select Case i
                                    Case Is > 0
                                        If strUser <> "0" Then
                                            If strUser = "Z" Then
                                                If 項目計算_条件一覧_タイトル_ユーザー(strAtai2, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsUser, Innsatu_Global_Data._dicT251, Innsatu_Global_Data._dicT252, Innsatu_Global_Data._dicT253, int1, int2, int3, i, intByteCount) = False Then
                                                End If
                                            End If
                                        Else
                                            If 項目計算_条件一覧_タイトル_標準(strAtai2, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsHyoujyun, Innsatu_Global_Data._dicT151, Innsatu_Global_Data._dicT152, Innsatu_Global_Data._dicT153, int1, int2, int3, i, intByteCount) = False Then

                                            End If
                                        End If
                                    Case Is < 0
                                        i = Math.Abs(i)
                                        項目計算_条件一覧_タイトル_標準(strAtai2, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, _dsHyoujyun, Innsatu_Global_Data._dicH151, Innsatu_Global_Data._dicH152, Innsatu_Global_Data._dicH153, int1, int2, int3, i, intByteCount)
                                End Select
                                ' The preceding item for the first follow-up row is this top-level
                                ' ID, made positive if it was negative.
                                Dim ItemUser As Integer = i
                                Dim strY As String = ""
                                ' Follow-up keys start from the top-level ID text and grow by each
                                ' found row's ID.
                                Dim Key1 As String = Lstr

                                Do While daoM2Sekkei.GetRow_T042_L000_L001_L002_I000_A001(_dsSekkeisyo, row, int1, int2, int3, shtJyoutai, Key1)
                                    Lstr = row.A011_データ_条件ID : i = Convert.ToInt32(Lstr.TrimEnd(), 16)
                                    ' The first matching flag wins; with neither flag the chain is
                                    ' walked but nothing is added to strY.
                                    Select Case True
                                        Case iparam.Contains("すべて")
                                            Select Case h
                                                Case Is > 0
                                                    If strUser <> "0" Then
                                                        If strUser = "Z" Then
                                                            If 項目計算_条件一覧_選択項目_すべて_ユーザー(strY, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsUser, Innsatu_Global_Data._dicT251, Innsatu_Global_Data._dicT252, Innsatu_Global_Data._dicT253, int1, int2, int3, ItemUser, i) = False Then

                                                            End If
                                                        End If
                                                    Else
                                                        If 項目計算_条件一覧_選択項目_すべて_標準(strY, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsHyoujyun, Innsatu_Global_Data._dicT151, Innsatu_Global_Data._dicT152, Innsatu_Global_Data._dicT153, int1, int2, int3, ItemUser, i) = False Then

                                                        End If
                                                    End If
                                                Case Is < 0
                                                    i = Math.Abs(i)
                                                    If 項目計算_条件一覧_選択項目_すべて_標準(strY, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, _dsHyoujyun, Innsatu_Global_Data._dicH151, Innsatu_Global_Data._dicH152, Innsatu_Global_Data._dicH153, int1, int2, int3, ItemUser, i) = False Then

                                                    End If
                                            End Select
                                        Case iparam.Contains("選択のみ")
                                            Select Case h
                                                Case Is > 0
                                                    If strUser <> "0" Then
                                                        If strUser = "Z" Then
                                                            If 項目計算_条件一覧_選択項目_選択のみ_ユーザー(strY, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsUser, Innsatu_Global_Data._dicT251, Innsatu_Global_Data._dicT252, Innsatu_Global_Data._dicT253, int1, int2, int3, i) = False Then

                                                            End If
                                                        End If
                                                    Else
                                                        If 項目計算_条件一覧_選択項目_選択のみ_標準(strY, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, Innsatu_Global_Data._dsHyoujyun, Innsatu_Global_Data._dicT151, Innsatu_Global_Data._dicT152, Innsatu_Global_Data._dicT153, int1, int2, int3, i) = False Then

                                                        End If
                                                    End If
                                                Case Is < 0
                                                    i = Math.Abs(i)
                                                    項目計算_条件一覧_選択項目_選択のみ_標準(strY, strParam, strDelimiter, daoM2Sagyo, daoM2Sekkei, _dsHyoujyun, Innsatu_Global_Data._dicH151, Innsatu_Global_Data._dicH152, Innsatu_Global_Data._dicH153, int1, int2, int3, i)
                                            End Select
                                    End Select
                                    ' The current ID becomes the preceding item for the next step.
                                    ItemUser = i

                                    ' Each found row's ID is appended to form the next follow-up
                                    ' key.
                                    Key1 &= Lstr
                                Loop

                                ' The brackets wrap the whole selection text of the chain, and are
                                ' left out when "[]取る" is given.
                                If iparam.Contains("[]取る") = False Then
                                    strY = "[" & strY & "]"
                                End If
                                ' As in the other branch, the delimiter goes only between entries.
                                If strAtai.Length = 0 Then
                                    strAtai = strAtai2 & strY
                                Else
                                    strAtai = strAtai & strDelimiter
                                    strAtai = strAtai & strAtai2 & strY
                                End If
                                ' Advancing to the next top-level key until GetRow finds no row.
                                C += 1
                                strA001 = (Hex(C) & New String("_", 8)).Substring(0, 8)
                            Loop
                        End If

                    End If
            End Select
            ' Every path without an exception ends here as success, including ones that built no
            ' text.
            Return True
        Catch ex As Exception
            ' The exception message is written as a Warning with event ID 1 to both the event log
            ' and the file log; the stack trace is not recorded.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            ' Whatever partial text had been built is replaced by the caller's fallback strValue,
            ' so the caller sees that value together with False.
            strAtai = strValue
            Return False
        End Try
    End Function


End Class

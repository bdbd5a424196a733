' Computes print-item values for standard building work and Kanagawa expense lines. Each function
' hands its text back through the ByRef strAtai and returns True; on an exception it logs the
' message as a warning to both the event log and the file log and returns False. The 標準 functions
' derive one string from the frame-1 row rec and one from the frame-2 row rec_2, then let
' 基準枠による分岐_文字 or 基準枠による分岐_数値 decide which is printed. The 神奈川 functions add named values from
' 経費_値の取得 and pass the sum through SkStringMath.HasuSyori in 切り捨て mode; the 掛け係数, 現場 and 等
' variants first call the matching 枠 function, then reparse its string before applying a
' coefficient. Member totals come from the T042 or U042 table of shared datasets that are filled
' once and then reused.
Imports H2.Innsatu.Report
Imports H2Classes
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.Extensions
Imports H2Classes.Model
Imports H2Classes.ViewModel

Partial Public Class H2_Insatu_Kansu
    Implements IDisposable

#Region "Global変数"

#End Region

#Region "DataSet"

#End Region

#Region "Property"


#End Region
#Region "項目計算"

#Region "建築工事"

#Region "神奈川県"
#Region "共通仮設費積上分 数式計算"

#End Region

#End Region

#End Region

#Region "標準建築工事"

    ''' <summary>
    ''' Reads the 基準 and 対象 strings for 規格 labour adjustment from the shared dictionary, whose keys
    ''' are the word, a carriage return and the hierarchy ID, e.g. "基準" &amp; vbCr &amp; "12". When
    ''' 印刷定数_基準枠() returns 1, both values come from rec under their own keys. Otherwise both come
    ''' from rec_2 with the keys swapped. A missing key leaves that side as an empty string.
    ''' </summary>
    Private Function 項目計算_標準_労務費一括割増_昼1夜1_枠(ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim strKizyun As String = ""
            Dim strTaisyou As String = ""
            If (印刷定数_基準枠() = 1) Then
                '基準
                If Innsatu_Global_Data._dic規格_労務補正.ContainsKey("基準" & vbCr & rec.U040_L002_階層ID.ToString) Then
                    ' TrimEnd drops every trailing colon, so a stored "1.2::" becomes "1.2".
                    strKizyun = Innsatu_Global_Data._dic規格_労務補正("基準" & vbCr & rec.U040_L002_階層ID.ToString).TrimEnd(":")
                End If
                '対象
                If Innsatu_Global_Data._dic規格_労務補正.ContainsKey("対象" & vbCr & rec.U040_L002_階層ID.ToString) Then
                    strTaisyou = Innsatu_Global_Data._dic規格_労務補正("対象" & vbCr & rec.U040_L002_階層ID.ToString).TrimEnd(":")
                End If
            Else
                '基準
                If Innsatu_Global_Data._dic規格_労務補正.ContainsKey("対象" & vbCr & rec_2.U040_L002_階層ID.ToString) Then
                    ' Here the 対象 key fills strKizyun and, below, the 基準 key fills strTaisyou, so
                    ' frame 2's roles are reversed when the base frame is not 1.
                    strKizyun = Innsatu_Global_Data._dic規格_労務補正("対象" & vbCr & rec_2.U040_L002_階層ID.ToString).TrimEnd(":")
                End If
                '対象
                If Innsatu_Global_Data._dic規格_労務補正.ContainsKey("基準" & vbCr & rec_2.U040_L002_階層ID.ToString) Then
                    strTaisyou = Innsatu_Global_Data._dic規格_労務補正("基準" & vbCr & rec_2.U040_L002_階層ID.ToString).TrimEnd(":")
                End If
            End If
            ' The branch helper receives the two strings in 基準, 対象 order, and its result is the
            ' printed value.
            strAtai = 基準枠による分岐_文字(strKizyun, strTaisyou)

            Return True
        Catch ex As Exception
            ' On any exception, the caller's incoming strValue is handed back together with False.
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same key scheme and frame swap as the 昼1夜1 variant above, but reads the bulk labour
    ''' surcharge dictionary _dic労務一括割増.
    ''' </summary>
    Private Function 項目計算_標準_労務費一括割増_枠(ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim strKizyun As String = ""
            Dim strTaisyou As String = ""
            If (印刷定数_基準枠() = 1) Then
                '基準
                If Innsatu_Global_Data._dic労務一括割増.ContainsKey("基準" & vbCr & rec.U040_L002_階層ID.ToString) Then
                    strKizyun = Innsatu_Global_Data._dic労務一括割増("基準" & vbCr & rec.U040_L002_階層ID.ToString).TrimEnd(":")
                End If
                '対象
                If Innsatu_Global_Data._dic労務一括割増.ContainsKey("対象" & vbCr & rec.U040_L002_階層ID.ToString) Then
                    strTaisyou = Innsatu_Global_Data._dic労務一括割増("対象" & vbCr & rec.U040_L002_階層ID.ToString).TrimEnd(":")
                End If
            Else
                '基準
                If Innsatu_Global_Data._dic労務一括割増.ContainsKey("対象" & vbCr & rec_2.U040_L002_階層ID.ToString) Then
                    strKizyun = Innsatu_Global_Data._dic労務一括割増("対象" & vbCr & rec_2.U040_L002_階層ID.ToString).TrimEnd(":")
                End If
                '対象
                If Innsatu_Global_Data._dic労務一括割増.ContainsKey("基準" & vbCr & rec_2.U040_L002_階層ID.ToString) Then
                    strTaisyou = Innsatu_Global_Data._dic労務一括割増("基準" & vbCr & rec_2.U040_L002_階層ID.ToString).TrimEnd(":")
                End If
            End If
            strAtai = 基準枠による分岐_文字(strKizyun, strTaisyou)

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Chooses between the two rows' I021 special-product field values, then turns the chosen code
    ''' into a label.
    ''' </summary>
    Private Function 項目計算_標準_明細管材費(ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim strKizyun As String = DBフィールドから値の取り出し(rec, rec.U040_I021_特殊製品_標準_特殊製品)
            Dim strTaisyou As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_I021_特殊製品_標準_特殊製品)
            strAtai = 基準枠による分岐_文字(strKizyun, strTaisyou)
            ' The Case values are numbers, so the trimmed text is compared numerically: "0" prints
            ' 標準, "1" prints 管材費, and any other number prints nothing.
            Select Case strAtai.Trim
                Case 0
                    strAtai = "標準"
                Case 1
                    strAtai = "管材費"
                Case Else
                    strAtai = ""
            End Select
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Picks between the two rows' M033 bulk labour surcharge values with no further mapping, so
    ''' whatever the branch helper returns is printed as is.
    ''' </summary>
    Private Function 項目計算_標準_明細労務費一括割増(ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean
        Try

            Dim strKizyun As String = DBフィールドから値の取り出し(rec, rec.U040_M033_労務費一括割増)
            Dim strTaisyou As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_M033_労務費一括割増)
            strAtai = 基準枠による分岐_文字(strKizyun, strTaisyou)
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same pattern on the A040 user aggregation category field of each row.
    ''' </summary>
    Private Function 項目計算_標準_明細処分費他(ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean
        Try

            Dim strKizyun As String = DBフィールドから値の取り出し(rec, rec.U040_A040_明細ユーザー集計区分)
            Dim strTaisyou As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_A040_明細ユーザー集計区分)
            strAtai = 基準枠による分岐_文字(strKizyun, strTaisyou)
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Looks up a member total for each frame by variable name, lets the numeric branch helper
    ''' choose between them, and formats the result with the template's decimal setting.
    ''' </summary>
    Private Function 項目計算_標準_部材集計(
                                        ByVal rec As Row_U000_U040,
                                        ByVal rec_2 As Row_U000_U040,
                                        ByVal RecTemplateKomokuProperty As TemplateKomokuProperty,
                                        ByVal 変数名 As String,
                                        ByRef strAtai As String,
                                        ByVal 単価or金額 As String, ByVal 表題or明細 As String,
                                        ByVal bln枠1と枠2が異なる時のみ出力する As Boolean) As Boolean
        Try
            strAtai = ""
            ' Without a design number there is nothing to look up, so an empty value counts as a
            ' successful result.
            If rec.U000_L000_設計書No Is Nothing Then
                strAtai = ""
                Return True
            End If
            ' Missing IDs and quantities default to 0, so the lookup key and the later
            ' multiplication always receive a value.
            Dim Int枠1_積算ID As Integer = 0
            If rec.U040_L001_積算No IsNot Nothing Then
                Int枠1_積算ID = rec.U040_L001_積算No
            End If
            Dim Int枠2_積算ID As Integer = 0
            If rec_2.U040_L001_積算No IsNot Nothing Then
                Int枠2_積算ID = rec_2.U040_L001_積算No
            End If

            Dim Int枠1_階層ID As Integer = 0
            If rec.U040_L002_階層ID IsNot Nothing Then
                Int枠1_階層ID = rec.U040_L002_階層ID
            End If
            Dim Int枠2_階層ID As Integer = 0
            If rec_2.U040_L002_階層ID IsNot Nothing Then
                Int枠2_階層ID = rec_2.U040_L002_階層ID
            End If

            Dim Int枠1_階層親ID As Integer = Nothing
            If rec.U000_L004_設計書階層親No IsNot Nothing Then
                Int枠1_階層親ID = rec.U000_L004_設計書階層親No
            End If
            Dim Int枠2_階層親ID As Integer = Nothing
            If rec_2.U000_L004_設計書階層親No IsNot Nothing Then
                Int枠2_階層親ID = rec_2.U000_L004_設計書階層親No
            End If

            Dim 枠1_数量 As Decimal = 0D
            Dim 枠2_数量 As Decimal = 0D
            ' 表題 rows take the quantity from the C013 field; every other value of 表題or明細 reads
            ' C010.
            Select Case 表題or明細
                Case "表題"
                    If rec.U040_C013_表題数量_経費明細_最低制限価格_調整率 IsNot Nothing Then
                        枠1_数量 = rec.U040_C013_表題数量_経費明細_最低制限価格_調整率
                    End If
                    If rec_2.U040_C013_表題数量_経費明細_最低制限価格_調整率 IsNot Nothing Then
                        枠2_数量 = rec_2.U040_C013_表題数量_経費明細_最低制限価格_調整率
                    End If
                Case Else
                    If rec.U040_C010_数量 IsNot Nothing Then
                        枠1_数量 = rec.U040_C010_数量
                    End If
                    If rec_2.U040_C010_数量 IsNot Nothing Then
                        枠2_数量 = rec_2.U040_C010_数量
                    End If
            End Select

            ' A parent number of 30 is a special case: only its first line (階層行 1) is printed, and
            ' it is looked up under hierarchy ID 10. Any other line of that parent returns an
            ' empty string at once, before frame 2 is checked.
            Select Case rec.U000_L004_設計書階層親No
                Case 3 * 10
                    If rec.U000_L003_設計書階層行 = 1 Then
                        Int枠1_階層ID = 10
                    Else
                        strAtai = ""
                        Return True
                    End If
                Case Else

            End Select
            ' The same rule is applied to frame 2, so a non-first line there blanks the whole item
            ' even when frame 1 qualified.
            Select Case rec_2.U000_L004_設計書階層親No
                Case 3 * 10
                    If rec_2.U000_L003_設計書階層行 = 1 Then
                        Int枠2_階層ID = 10
                    Else
                        strAtai = ""
                        Return True
                    End If
                Case Else
            End Select

            ' Both lookups use frame 1's design number. If no member row matches, str枠1 or str枠2
            ' stays empty.
            Dim str枠1 As String = ""
            項目計算_標準_部材集計_sub(rec.U000_L000_設計書No, 変数名, str枠1, 単価or金額, 表題or明細, rec.U040_A006_区分, 枠1_数量, Int枠1_積算ID, Int枠1_階層ID)
            Dim str枠2 As String = ""
            項目計算_標準_部材集計_sub(rec.U000_L000_設計書No, 変数名, str枠2, 単価or金額, 表題or明細, rec_2.U040_A006_区分, 枠2_数量, Int枠2_積算ID, Int枠2_階層ID)

            ' The numeric branch helper also receives both rows and the flag for printing only
            ' when the frames differ.
            strAtai = 基準枠による分岐_数値(str枠1, str枠2, rec, rec_2, bln枠1と枠2が異なる時のみ出力する)
            If IsNumeric(strAtai) Then
                ' Amounts are truncated at digit 0 before the template's decimal formatting; unit
                ' prices go straight to formatting.
                If 単価or金額 = "金額" Then
                    Dim ssm = New SkClasses.Common.SkStringMath.SkStringMath
                    strAtai = ssm.HasuSyori("切り捨て", 0, strAtai)
                End If
                strAtai = 数値項目_小数桁合わせ(単価or金額, strAtai, RecTemplateKomokuProperty)
            Else
                ' A non-numeric choice, including an empty one, prints blank.
                strAtai = ""
            End If
            Return True
        Catch ex As Exception
            ' Unlike the other 標準 functions, failure here returns an empty string rather than
            ' strValue.
            strAtai = ""
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Finds the member row for one frame and writes its price or amount into strAtai, leaving
    ''' strAtai untouched when no row matches. It has no Try, so a load or lookup error surfaces in
    ''' the caller's Catch; otherwise it returns True.
    ''' </summary>
    Private Function 項目計算_標準_部材集計_sub(
                                        ByVal int設計書No As Integer,
                                        ByVal 変数名 As String,
                                        ByRef strAtai As String,
                                        ByVal 単価or金額 As String, ByVal 表題or明細 As String, ByVal str区分 As String,
                                        ByVal dec数量 As Decimal,
                                        ByVal int積算ID As Integer,
                                        ByVal int階層ID As Integer) As Boolean
        ' The key carries the design number, variable name, 積算ID and 階層ID, and its selector is
        ' applied to each table row.
        Dim keySet As New 設計書と変数で部材取得キー()
        keySet.設計書No = int設計書No
        keySet.変数名 = 変数名
        keySet.積算ID = int積算ID
        keySet.階層ID = int階層ID
        '----DB から読み出し
        If Global_Variable.Sekkeisyo_Data Then
            Dim mDataManagerSekkeisyo = New DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)
            ' The table is filled only when it is empty, so the rows loaded by the first call are
            ' reused by every later call, whatever design number that call passes.
            If _dsSekkeisyo.T042.Count = 0 Then
                mDataManagerSekkeisyo.T042_FillBy_L000(_dsSekkeisyo, keySet.設計書No)
            End If

            ' FirstOrDefault takes the first matching row and ignores any later duplicates.
            Dim rec = _dsSekkeisyo.T042.Where(AddressOf keySet.キー_設計書と変数名で部材_積算ID_階層ID_Selector).FirstOrDefault
            If rec IsNot Nothing Then
                ' For a unit price, a blank 区分 prints nothing and any other 区分 prints the row's
                ' C010 value. For an amount, a blank 区分 prints C010 as stored and any other 区分
                ' prints C010 × quantity, e.g. 1,200 × 2.5 = 3,000.
                Select Case 単価or金額
                    Case "単価"
                        If String.IsNullOrWhiteSpace(str区分) Then
                            strAtai = ""
                        Else
                            strAtai = CStr(rec.C010_金額)
                        End If
                    Case Else
                        If String.IsNullOrWhiteSpace(str区分) Then
                            strAtai = CStr(rec.C010_金額)
                        Else
                            strAtai = CStr(rec.C010_金額 * dec数量)
                        End If
                End Select
            End If
        Else
            ' Same fill-once and first-match rules as the branch above, applied to U042 of
            ' _dsSagyo.
            Dim mDataManagerSagyo = New DataManager_Sagyo(Global_Variable.CS_Sagyo)
            If _dsSagyo.U042.Count = 0 Then
                mDataManagerSagyo.U042_FillBy_L000(_dsSagyo, keySet.設計書No)
            End If
            Dim rec = _dsSagyo.U042.Where(AddressOf keySet.キー_設計書と変数名で部材_積算ID_階層ID_Selector).FirstOrDefault
            If rec IsNot Nothing Then
                Select Case 単価or金額
                    Case "単価"
                        If String.IsNullOrWhiteSpace(str区分) Then
                            strAtai = ""
                        Else
                            strAtai = CStr(rec.C010_金額)
                        End If
                    Case Else
                        If String.IsNullOrWhiteSpace(str区分) Then
                            strAtai = CStr(rec.C010_金額)
                        Else
                            strAtai = CStr(rec.C010_金額 * dec数量)
                        End If
                End Select
            End If
        End If
        Return True

    End Function


#End Region

#Region "項目計算_神奈川_直接工事費_掛け係数"
    ''' <summary>
    ''' Adds 直接工事費, 時間的制約額 and 諸経費対象外積上, multiplies by 係数 and truncates at digit 0, e.g. (1,000,000
    ''' + 50,000 + 0) × 0.95 = 997,500. On exception, strAtai keeps whatever it held before.
    ''' </summary>
    Friend Function 項目計算_神奈川_直接工事費_掛け係数(ByRef strAtai As String,
                                        ByVal recTemplateKomokuProperty As TemplateKomokuProperty,
                                        ByVal lst As List(Of Row_U000_U040),
                                        ByVal 係数 As Decimal) As Boolean
        Try

            Dim dec As Decimal = 経費_値の取得("直接工事費") + 経費_値の取得("時間的制約額") + 経費_値の取得("諸経費対象外積上")
            dec *= 係数
            Dim ssm = New SkClasses.Common.SkStringMath.SkStringMath
            strAtai = ssm.HasuSyori("切り捨て", 0, dec)

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try

    End Function
#End Region

    ''' <summary>
    ''' Returns the sum of the 共通仮設費積上合計 and ｲﾒｰｼﾞｱｯﾌﾟ費率額 expense values, truncated at digit 0.
    ''' </summary>
    Private Function 項目計算_神奈川_共通仮設費積上分_枠(ByRef strAtai As String,
                                        ByVal recTemplateKomokuProperty As TemplateKomokuProperty,
                                        ByVal lst As List(Of Row_U000_U040)) As Boolean
        Try
            Dim dec As Decimal = 経費_値の取得("共通仮設費積上合計") + 経費_値の取得("ｲﾒｰｼﾞｱｯﾌﾟ費率額")
            Dim ssm = New SkClasses.Common.SkStringMath.SkStringMath
            strAtai = ssm.HasuSyori("切り捨て", 0, dec)

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' For 建築, the sum gains その他工事共通率分 and is truncated at digit 0. Every other product type omits
    ''' that term and truncates at digit -3.
    ''' </summary>
    Private Function 項目計算_神奈川_共通仮設費率分_枠(ByRef strAtai As String,
                                        ByVal recTemplateKomokuProperty As TemplateKomokuProperty,
                                        ByVal lst As List(Of Row_U000_U040), ByVal 製品種類 As String) As Boolean
        Try
            Dim dec As Decimal = 経費_値の取得("共通仮設費率額") + 経費_値の取得("工場製作_間接労務費")
            Dim i As Integer

            Select Case 製品種類
                Case "建築" : dec += 経費_値の取得("その他工事共通率分")
                Case Else
            End Select
            Select Case 製品種類
                Case "建築"
                    i = 0
                Case Else
                    i = -3
            End Select
            Dim ssm = New SkClasses.Common.SkStringMath.SkStringMath
            strAtai = ssm.HasuSyori("切り捨て", i, dec)

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try
    End Function
#Region "項目計算_神奈川_共通仮設費率分_掛け係数"
    ''' <summary>
    ''' Uses the 率分 frame total as its base. The frame function's Boolean result is not checked, so
    ''' the parse below alone decides whether the coefficient is applied.
    ''' </summary>
    Private Function 項目計算_神奈川_共通仮設費率分_掛け係数(ByRef strAtai As String,
                                        ByVal recTemplateKomokuProperty As TemplateKomokuProperty,
                                        ByVal lst As List(Of Row_U000_U040),
                                        ByVal 係数 As Decimal, ByVal 製品種類 As String) As Boolean
        Try
            項目計算_神奈川_共通仮設費率分_枠(strAtai, recTemplateKomokuProperty, lst, 製品種類)

            Dim dec As Decimal
            ' For example, a base of 123,000 with 係数 0.9 gives 110,700; text that does not parse
            ' prints blank.
            If Decimal.TryParse(strAtai, dec) Then
                Dim ssm = New SkClasses.Common.SkStringMath.SkStringMath
                strAtai = ssm.HasuSyori("切り捨て", 0, dec * 係数)
            Else
                strAtai = ""
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try

    End Function
#End Region

    ''' <summary>
    ''' Sums the three management-cost values, with a truncation digit of -4 for 建築 and -3
    ''' otherwise.
    ''' </summary>
    Private Function 項目計算_神奈川_現場管理費_枠(ByRef strAtai As String,
                                        ByVal recTemplateKomokuProperty As TemplateKomokuProperty,
                                        ByVal lst As List(Of Row_U000_U040), 製品種類 As String) As Boolean
        Try
            Dim dec As Decimal = 経費_値の取得("現場管理費積上") + 経費_値の取得("現場管理費") + 経費_値の取得("工場製作_工場管理費")
            Dim i As Integer
            Select Case 製品種類
                Case "建築"
                    i = -4
                Case Else
                    i = -3
            End Select
            Dim ssm = New SkClasses.Common.SkStringMath.SkStringMath
            strAtai = ssm.HasuSyori("切り捨て", i, dec)


            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try
    End Function


    ''' <summary>
    ''' Multiplies the 現場管理費 frame total by β and truncates at digit 0.
    ''' </summary>
    Private Function 項目計算_神奈川_現場_枠(ByRef strAtai As String, ByVal recTemplateKomokuProperty As TemplateKomokuProperty,
                                        ByVal lst As List(Of Row_U000_U040), ByVal 係数 As Decimal, ByVal 製品種類 As String) As Boolean
        '現場管理費[枠]　＝　( 現場管理費積上 + 現場管理費 + 工場管理費 )
        '　　　　　　　　　　　　　　　　　・　係数α　＋　係数β 　

        '現場管理費係数α＝建築は現場管理費に係る補正係数α　建築以外は現場管理費係数α
        '現場管理費係数β＝現場管理費係数β
        Try
            項目計算_神奈川_現場管理費_枠(strAtai, recTemplateKomokuProperty, lst, 製品種類)
            Dim dec As Decimal
            ' If the frame total does not parse, strAtai keeps the 枠 function's text unchanged.
            If Decimal.TryParse(strAtai, dec) Then

                Dim α As Decimal
                Select Case 製品種類
                    Case "建築"
                        α = 経費_値の取得("現場管理費に係る補正係数α")
                    Case Else
                        α = 経費_値の取得("現場管理費係数α")
                End Select
                Dim β As Decimal = (係数 * α) + 経費_値の取得("現場管理費係数β")

                ' The cap to 1 applies only when 係数 converts to the Double 0.8. For example, α 0.5
                ' and 係数β 0.7 give β = 0.8 × 0.5 + 0.7 = 1.1, which is cut to 1; with 係数 1.0 the
                ' same inputs give 1.2 and no cap.
                If System.Convert.ToDouble(係数) = 0.8 AndAlso β > 1 Then
                    β = 1
                End If
                Dim ssm = New SkClasses.Common.SkStringMath.SkStringMath
                strAtai = ssm.HasuSyori("切り捨て", 0, dec * β)
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try
    End Function
#Region "項目計算_神奈川_一般管理費_枠_0.2"

    ''' <summary>
    ''' Returns 一般管理費積上 plus 一般管理費, truncated at digit 0; this text is the base of the 等 variant
    ''' below.
    ''' </summary>
    Private Function 項目計算_神奈川_一般管理費_枠(ByRef strAtai As String, ByVal recTemplateKomokuProperty As TemplateKomokuProperty,
                                        ByVal lst As List(Of Row_U000_U040)) As Boolean
        Try

            Dim dec As Decimal = 経費_値の取得("一般管理費積上") + 経費_値の取得("一般管理費")

            Dim ssm = New SkClasses.Common.SkStringMath.SkStringMath
            strAtai = ssm.HasuSyori("切り捨て", 0, dec)


            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try
    End Function

    Private Function 項目計算_神奈川_一般管理費等_枠(ByRef strAtai As String, ByVal recTemplateKomokuProperty As TemplateKomokuProperty,
                                        ByVal lst As List(Of Row_U000_U040), ByVal arg係数 As Decimal) As Boolean
        Try

            項目計算_神奈川_一般管理費_枠(strAtai, recTemplateKomokuProperty, lst)
            ' CType throws on text that is not a number, which ends in the Catch and returns
            ' False.
            Dim 基準 As Decimal = CType(strAtai, Decimal)
            Dim 対象 As Decimal = 経費_値の取得("一般管理費係数")
            Dim f_Kayake As Decimal
            ' A stored 一般管理費係数 of zero falls back to arg係数, so a base of 500,000 with arg 1.05
            ' gives 525,000. A nonzero stored value such as 1.1 takes precedence and gives
            ' 550,000.
            If 対象 = Decimal.Zero Then
                f_Kayake = arg係数
            Else
                f_Kayake = 対象
            End If
            Dim ssm = New SkClasses.Common.SkStringMath.SkStringMath
            strAtai = ssm.HasuSyori("切り捨て", 0, 基準 * f_Kayake)

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try
    End Function
#End Region

#End Region
End Class

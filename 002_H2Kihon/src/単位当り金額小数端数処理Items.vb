''' <summary>
''' Builds fixed option lists for rounding settings. Each list class fills itself in its constructor
''' with entries that pair a display label (名称, which ToString returns where it is overridden) with
''' numeric codes, so a list is ready to bind or search as soon as it is created. Place positions
''' use small integers, but the label for a given code differs between lists. Most significant-digit
''' codes are 10000 plus the digit count, while 端数処理有効桁数Items uses the count minus one.
''' 端数処理to端数処理Parameter変換Items expands 金額端数処理桁数Items into a dictionary of 端数処理Parameter keyed by
''' name, and the two 桁数 lists map a code back to its label through Get丸め桁String. Labels marked with
''' ※ carry an extra flag, and which flag it is depends on the list.
''' </summary>
Public Class 単位当り金額小数端数処理Items
    Inherits List(Of 端数処理方法Parameter)

    ''' <summary>
    ''' Adds sixteen entries whose Value codes are not in list order: the first entry carries 3, the
    ''' next three carry 0 to 2, and the rest carry 4 to 15, so callers must select by Value rather
    ''' than by index. Value is a String property, so each integer is stored as its text, e.g. 13
    ''' becomes "13".
    ''' </summary>
    Sub New()

        ' Format "F" renders the enum member's name rather than its number, so 名称 holds the member
        ' name text; a value that combines members would render as comma-separated names.
        Add(New 端数処理方法Parameter With {.名称 = 端数処理.処理しない.ToString("F"), .Value = 3})
        Add(New 端数処理方法Parameter With {.名称 = "小数第１位" &
                                                   端数処理.四捨五入.ToString("F"), .Value = 0})
        Add(New 端数処理方法Parameter With {.名称 = "小数第１位" & 端数処理.切り上げ.ToString("F"), .Value = 1})
        Add(New 端数処理方法Parameter With {.名称 = "小数第１位" & 端数処理.切り捨て.ToString("F"), .Value = 2})


        Add(New 端数処理方法Parameter With {.名称 = "有効４桁" & 端数処理.四捨五入.ToString("F"), .Value = 4})
        Add(New 端数処理方法Parameter With {.名称 = "有効４桁" & 端数処理.切り上げ.ToString("F"), .Value = 5})
        Add(New 端数処理方法Parameter With {.名称 = "有効４桁" & 端数処理.切り捨て.ToString("F"), .Value = 6})

        ' The ※ suffix is the only difference in 名称 between codes 7 to 9 and codes 4 to 6, which
        ' use the same prefix and method names.
        Add(New 端数処理方法Parameter With {.名称 = "有効４桁" & 端数処理.四捨五入.ToString("F") & "※", .Value = 7})
        Add(New 端数処理方法Parameter With {.名称 = "有効４桁" & 端数処理.切り上げ.ToString("F") & "※", .Value = 8})
        Add(New 端数処理方法Parameter With {.名称 = "有効４桁" & 端数処理.切り捨て.ToString("F") & "※", .Value = 9})

        Add(New 端数処理方法Parameter With {.名称 = "有効３桁" & 端数処理.四捨五入.ToString("F"), .Value = 10})
        Add(New 端数処理方法Parameter With {.名称 = "有効３桁" & 端数処理.切り上げ.ToString("F"), .Value = 11})
        Add(New 端数処理方法Parameter With {.名称 = "有効３桁" & 端数処理.切り捨て.ToString("F"), .Value = 12})

        Add(New 端数処理方法Parameter With {.名称 = "率あり・率なし", .Value = 13})

        Add(New 端数処理方法Parameter With {.名称 = "有効４桁切り上げ▼", .Value = 14})

        Add(New 端数処理方法Parameter With {.名称 = "算定単位当りの処理", .Value = 15})

    End Sub

End Class

''' <summary>
''' ToString returns 名称, so list controls and string conversions show the label instead of the code.
''' </summary>
Public Structure 端数処理方法Parameter
    Public Property 名称 As String
    Public Property Value As String
    Public Overrides Function ToString() As String
        Return 名称
    End Function
End Structure

''' <summary>
''' Holds 59 端数処理Parameter entries: one 設定しない entry, 27 place-based entries, 12 significant-digit
''' entries, 12 ※ variants of those, and 7 composite rules.
''' </summary>
Public Class 端数処理ItemsWith有効桁

    Inherits List(Of 端数処理Parameter)

    Sub New()

        ' 設定しない comes first and sets neither 自動位下げ nor 端数処理有効桁.
        Add(New 端数処理Parameter With {.名称 = "設定しない", .端数処理方法 = "設定しない", .端数処理丸め桁 = 0})

        ' Each position below is combined with every method name, and the index order 0 to 2 fixes
        ' the order of the three entries for each position.
        Dim items() As String = New String() {"切り上げ", "切り捨て", "四捨五入"}

        ' The code is one less than the decimal place in the label, so 小数第１位 is 0; negative -k is
        ' used for 10^k yen positions, e.g. 百円未満 is -2.
        Dim dicItems As New Dictionary(Of String, Integer)
        dicItems.Add("小数第５位", 4)
        dicItems.Add("小数第４位", 3)
        dicItems.Add("小数第３位", 2)
        dicItems.Add("小数第２位", 1)
        dicItems.Add("小数第１位", 0)
        dicItems.Add("十円未満", -1)
        dicItems.Add("百円未満", -2)
        dicItems.Add("千円未満", -3)
        dicItems.Add("万円未満", -4)


        For Each item As KeyValuePair(Of String, Integer) In dicItems
            For i = 0 To 2
                Dim itemParam As New 端数処理Parameter
                With itemParam
                    ' Example: key 十円未満 with i = 2 yields 名称 十円未満四捨五入, 端数処理方法 四捨五入 and 丸め桁 -1.
                    .名称 = item.Key & items(i)
                    .端数処理方法 = items(i)
                    .端数処理丸め桁 = item.Value
                    .端数処理有効桁 = 0
                    .自動位下げ = True
                    'For 通常の数量
                End With
                Me.Add(itemParam)
            Next
        Next

        ' Codes above 10000 encode a significant-digit count as the code minus 10000.
        Dim dic有効桁 = New Dictionary(Of String, Integer) From {
            {"有効４桁", 10004},
            {"有効３桁", 10003},
            {"有効２桁", 10002},
            {"有効１桁", 10001}
            }

        For Each item As KeyValuePair(Of String, Integer) In dic有効桁

            For i = 0 To 2
                Dim itemParam As New 端数処理Parameter
                With itemParam
                    .名称 = item.Key & items(i)
                    .端数処理方法 = items(i)
                    ' 丸め桁 keeps the full 10000-based code while 端数処理有効桁 receives the extracted
                    ' count, e.g. 有効３桁 gives 丸め桁 10003 and 端数処理有効桁 3.
                    .端数処理丸め桁 = item.Value
                    If item.Value > 10000 Then
                        .端数処理有効桁 = item.Value - 10000
                    Else
                        .端数処理有効桁 = 0
                    End If
                    .自動位下げ = True
                    ' False separates these entries from the ※ group below, which is otherwise
                    ' built in the same way.
                    .有効桁処理後に小数第３位四捨五入 = False
                    'For 通常の数量
                    Me.Add(itemParam)
                End With
            Next
        Next
        For Each item As KeyValuePair(Of String, Integer) In dic有効桁
            'For 金額の場合の特殊処理
            For i = 0 To 2
                Dim itemParam As New 端数処理Parameter
                With itemParam
                    ' The ※ suffix keeps 名称 distinct from the previous loop's entries, which have
                    ' the same key and method.
                    .名称 = item.Key & items(i) & "※"
                    .端数処理方法 = items(i)
                    .端数処理丸め桁 = item.Value
                    If item.Value > 10000 Then
                        .端数処理有効桁 = item.Value - 10000
                    Else
                        .端数処理有効桁 = 0
                    End If
                    .自動位下げ = True
                    .有効桁処理後に小数第３位四捨五入 = True
                End With
                Me.Add(itemParam)
            Next
        Next

        ' Composite rules are stored as whole strings in both 名称 and 端数処理方法, with 丸め桁 0 and 特殊端数処理
        ' True, so whatever reads them must match the exact text.
        Dim item3 = New String() {
            "10000円以上は100円止め,10000円未満は10円止め",
            "100万円以上1万円止め,10万円以上1,000円止め",
            "10万円以上1,000円止め,1万円以上100円止め",
            "100万円以上は1000円未満切り上げ,10万円以上は100円未満切り上げ,1万円以上は10円未満切り上げ",
            "10万円以上有効３桁四捨五入,1万円以上は100円未満四捨五入",
            "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,100円以上は10円未満切り捨て",
            "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,10円以上は10円未満切り捨て"
            }

        Try
            For Each item As String In item3
                Dim itemParam As New 端数処理Parameter
                With itemParam

                    .名称 = item
                    .端数処理方法 = item
                    .端数処理丸め桁 = 0
                    .特殊端数処理 = True
                End With
                Me.Add(itemParam)
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class


''' <summary>
''' Place codes run from 4 (小数第４位) down to -5 (１０００００円), with 0 labeled １円; significant-digit codes
''' are 10000 plus the count, from 10001 to 10010.
''' </summary>
Public Class 金額端数処理桁数Items
    Inherits List(Of 端数処理桁数Parameter)

    Public Sub New()

        MyBase.New()
        Me.Add(New 端数処理桁数Parameter With {.名称 = "小数第４位", .Value = 4})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "小数第３位", .Value = 3})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "小数第２位", .Value = 2})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "小数第１位", .Value = 1})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "１円", .Value = 0})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "１０円", .Value = -1})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "１００円", .Value = -2})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "１０００円", .Value = -3})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "１００００円", .Value = -4})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "１０００００円", .Value = -5})
        '#7738 有効桁での丸め桁対応
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効１桁", .Value = 10001})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効２桁", .Value = 10002})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効３桁", .Value = 10003})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効４桁", .Value = 10004})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効５桁", .Value = 10005})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効６桁", .Value = 10006})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効７桁", .Value = 10007})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効８桁", .Value = 10008})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効９桁", .Value = 10009})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効１０桁", .Value = 10010})

    End Sub

    ''' <summary>
    ''' Returns the 名称 of the first entry whose Value equals int桁, or an empty string when none
    ''' matches; e.g. 10003 gives 有効３桁, and -6 gives an empty string because this list stops at -5.
    ''' </summary>
    Public Function Get丸め桁String(int桁 As Integer) As String

        Dim item = (From q In Me
                    Where q.Value = int桁).FirstOrDefault

        Dim items = From q In Me
                    Where q.Value = int桁

        ' The query is not materialized, so it runs once for Count and again for items(0).
        If items.Count = 0 Then
            Return ""
        Else
            Return items(0).名称
        End If

    End Function


End Class

''' <summary>
''' Builds 80 entries: 10 positions times 4 methods, first plain and then with a leading ※ and 自動位下げ
''' True. Unlike 端数処理ItemsWith有効桁, it has no 設定しない entry, and every entry carries a 説明 text.
''' </summary>
Public Class 明細金額端数処理ItemsList
    Inherits List(Of 端数処理Parameter)

    Sub New()

        Dim items() As String = New String() {"切り上げ", "切り捨て", "四捨五入", "五捨五入"}

        Dim dicItems As New Dictionary(Of String, Integer)
        dicItems.Add("小数第５位", 4)
        dicItems.Add("小数第４位", 3)
        dicItems.Add("小数第３位", 2)
        dicItems.Add("小数第２位", 1)
        dicItems.Add("小数第１位", 0)
        dicItems.Add("十円未満", -1)
        dicItems.Add("百円未満", -2)
        dicItems.Add("千円未満", -3)
        dicItems.Add("万円未満", -4)
        ' 十万円未満 (-5) goes one position further than the positions in 端数処理ItemsWith有効桁.
        dicItems.Add("十万円未満", -5)

        For Each item As KeyValuePair(Of String, Integer) In dicItems
            For i = 0 To 3
                Dim itemParam As New 端数処理Parameter
                With itemParam
                    .名称 = item.Key & items(i)
                    .端数処理方法 = items(i)
                    .端数処理丸め桁 = item.Value
                    ' 説明 is built from the 名称 just assigned, so 名称 must be set first; e.g.
                    ' 百円未満切り上げ gives the name, a colon, a line break, a tab, then 百円未満を切り上げします。
                    .説明 = .名称 & ":" & vbCrLf & vbTab & item.Key & "を" & items(i) & "します。"

                    'For 通常の数量
                    Me.Add(itemParam)
                End With

            Next
        Next

        For Each item As KeyValuePair(Of String, Integer) In dicItems

            For i = 0 To 3

                Dim itemParam As New 端数処理Parameter
                With itemParam
                    .名称 = "※" & item.Key & items(i)
                    .端数処理方法 = items(i)
                    .端数処理丸め桁 = item.Value
                    .自動位下げ = True
                    ' Only the ※ entries get the extra sentence about the 自動位下げ case.
                    .説明 = .名称 & ":" & vbCrLf & vbTab & item.Key & "を" & items(i) & "します。対象が0の場合、位を下げて端数処理します。"

                    'For 通常の数量
                    Me.Add(itemParam)
                End With
            Next
        Next

    End Sub

    ''' <summary>
    ''' Returns a multi-line description for a composite rule name, matched as an exact string in
    ''' Select Case. Each line starts with a tab and ends with the newline from AppendLine, while an
    ''' unmatched key yields a single placeholder line with no trailing newline.
    ''' </summary>
    Private Function Get説明(キー名称 As String) As String
        Dim sb As New System.Text.StringBuilder

        Select Case キー名称
            Case "10000円以上は100円止め,10000円未満は10円止め"

                sb.Clear()
                sb.AppendLine(vbTab & "1万円以上　　　　　　　100円未満切り捨て")
                sb.AppendLine(vbTab & "1万円未満　　　　　　　10円未満切り捨て")

            Case "100万円以上は1000円未満切り上げ,10万円以上は100円未満切り上げ,1万円以上は10円未満切り上げ"

                sb.Clear()
                sb.Append(vbTab)
                sb.AppendLine("100万円以上　　　　　　1000円未満切り上げ")
                sb.Append(vbTab)
                sb.AppendLine("100万円未満10万円以上　100円未満切り上げ")
                sb.Append(vbTab)
                sb.AppendLine("10万円未満1万円以上　　10円未満切り上げ")
                sb.Append(vbTab)
                sb.AppendLine("1万円未満        　　　1円未満切り捨て")
            Case "100万円以上1万円止め,1万円以上有効3桁"

                sb.Clear()
                sb.AppendLine(vbTab & "100万円以上　　　　　　1万円未満切り捨て")
                sb.AppendLine(vbTab & "100万円未満10万円以上　1,000円未満切り捨て")
                sb.AppendLine(vbTab & "10万円未満1万円以上　　100円未満切り捨て")
                sb.AppendLine(vbTab & "1万円未満10円以上　　　10円未満切り捨て")
                sb.AppendLine(vbTab & "10円未満　　　　　　　 1円未満切り捨て")

            Case "100万円以上1万円止め,10万円以上1,000円止め"

                sb.Clear()
                sb.AppendLine(vbTab & "100万円以上　　　　　　1万円未満切り捨て")
                sb.AppendLine(vbTab & "100万円未満10万円以上　1,000円未満切り捨て")
                sb.AppendLine(vbTab & "10万円未満1万円以上　　100円未満切り捨て")
                sb.AppendLine(vbTab & "1万円未満10円以上　　　10円未満切り捨て")
                sb.AppendLine(vbTab & "10円未満　　　　　　　 1円未満切り捨て")

            Case "10万円以上1000円止め,1万円以上有効3桁"

                sb.Clear()
                sb.AppendLine(vbTab & "10万円以上　　　　　　 1,000円未満切り捨て")
                sb.AppendLine(vbTab & "10万円未満1万円以上　　100円未満切り捨て")
                sb.AppendLine(vbTab & "1万円未満10円以上　　　10円未満切り捨て")
                sb.AppendLine(vbTab & "10円未満　　　　　　　 1円未満切り捨て")

            Case "10万円以上1000円止め,1万円以上100円止め"

                sb.Clear()
                sb.AppendLine(vbTab & "10万円以上　　　　　　 1,000円未満切り捨て")
                sb.AppendLine(vbTab & "10万円未満1万円以上　　100円未満切り捨て")
                sb.AppendLine(vbTab & "1万円未満10円以上　　　10円未満切り捨て")
                sb.AppendLine(vbTab & "10円未満　　　　　　　 1円未満切り捨て")

            Case "10万円以上有効３桁四捨五入,1万円以上は100円未満四捨五入"

                sb.Clear()
                sb.Append(vbTab)
                sb.AppendLine("10万円以上　　　　　　 有効３桁四捨五入")
                sb.Append(vbTab)
                sb.AppendLine("10万円未満1万円以上　　100円未満四捨五入")
                sb.Append(vbTab)
                sb.AppendLine("1万円未満10円以上　　　10円未満四捨五入")
                sb.Append(vbTab)
                sb.AppendLine("10円未満1円以上　　　　1円未満四捨五入")
                sb.Append(vbTab)
                sb.AppendLine("1円未満　　　　　　　　小数第３位四捨五入")

            Case "10万円以上有効３桁四捨五入,1万円以上は100円未満四捨五入,100円以上は10円未満四捨五入,1円以上は1円未満四捨五入,1円未満は小数第３位四捨五入"

                sb.Clear()
                sb.Append(vbTab)
                sb.AppendLine("10万円以上　　　　　　 有効３桁四捨五入")
                sb.Append(vbTab)
                sb.AppendLine("10万円未満1万円以上　　100円未満四捨五入")
                sb.Append(vbTab)
                sb.AppendLine("1万円未満10円以上　　　10円未満四捨五入")
                sb.Append(vbTab)
                sb.AppendLine("10円未満1円以上　　　　1円未満四捨五入")
                sb.Append(vbTab)
                sb.AppendLine("1円未満　　　　　　　　小数第３位四捨五入")

            ' Any key not listed lands here, including near matches that differ only in a comma or
            ' in digit width.
            Case Else
                sb.Append(vbTab & "説明を作成中・・・")

        End Select

        Return sb.ToString


    End Function

End Class

''' <summary>
''' Same layout as 金額端数処理桁数Items but shifted by one place: here 0 is 小数第１位 and 4 is 小数第５位, yen
''' positions go down to -6 (百万円未満), and the 10000-based codes are the same.
''' </summary>
Public Class 明細金額端数処理桁数Items
    Inherits List(Of 端数処理桁数Parameter)

    Sub New()

        Me.Add(New 端数処理桁数Parameter With {.名称 = "小数第５位", .Value = 4})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "小数第４位", .Value = 3})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "小数第３位", .Value = 2})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "小数第２位", .Value = 1})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "小数第１位", .Value = 0})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "十円未満", .Value = -1})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "百円未満", .Value = -2})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "千円未満", .Value = -3})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "一万円未満", .Value = -4})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "十万円未満", .Value = -5})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "百万円未満", .Value = -6})

        '#7738 有効桁での丸め桁対応
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効１桁", .Value = 10001})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効２桁", .Value = 10002})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効３桁", .Value = 10003})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効４桁", .Value = 10004})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効５桁", .Value = 10005})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効６桁", .Value = 10006})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効７桁", .Value = 10007})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効８桁", .Value = 10008})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効９桁", .Value = 10009})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効１０桁", .Value = 10010})

    End Sub
    ''' <summary>
    ''' Same lookup as in 金額端数処理桁数Items but over this list's labels, so the same code can return a
    ''' different label, e.g. 0 gives 小数第１位 here and １円 there.
    ''' </summary>
    Public Function Get丸め桁String(int桁 As Integer) As String

        Dim item = (From q In Me
                    Where q.Value = int桁).FirstOrDefault

        Dim items = From q In Me
                    Where q.Value = int桁

        If items.Count = 0 Then
            Return ""
        Else
            Return items(0).名称
        End If

    End Function
End Class


''' <summary>
''' Maps a rounding setting name to a prepared 端数処理Parameter; the dictionary is filled once in the
''' constructor and only read afterwards.
''' </summary>
Public Class 端数処理to端数処理Parameter変換Items

    Private _lstItems As List(Of 端数処理Parameter)
    Private _dicItems As Dictionary(Of String, 端数処理Parameter)

    Public Sub New()
        _dicItems = New Dictionary(Of String, 端数処理Parameter)
        _lstItems = New List(Of 端数処理Parameter)
        CreatNewItems()
    End Sub

    ''' <summary>
    ''' Creates two entries for each combination of the 3 methods and the 20 codes of 金額端数処理桁数Items
    ''' (120 in total), then adds three fixed keys. Keys are the 名称 strings, so a duplicate name
    ''' would make Dictionary.Add throw and abort construction.
    ''' </summary>
    Private Sub CreatNewItems()

        Dim items() As String = New String() {"四捨五入", "切り捨て", "切り上げ"}

        Dim amt丸め桁 = New 金額端数処理桁数Items

        Try

            'For 金額変換

            For Each item As String In items
                For Each amt丸め桁Item In amt丸め桁

                    Dim param1 = New 端数処理Parameter
                    Dim param2 = New 端数処理Parameter

                    With param1
                        .名称 = amt丸め桁Item.名称 & item
                        .端数処理方法 = item

                        ' Codes above 10000 become a significant-digit count with 丸め桁 0, e.g. 有効３桁
                        ' gives 端数処理有効桁 3. Place codes keep their value in 丸め桁 and set 端数処理有効桁 to
                        ' -1, e.g. １０円 gives 丸め桁 -1.
                        If amt丸め桁Item.Value > 10000 Then
                            .端数処理有効桁 = amt丸め桁Item.Value - 10000
                            .端数処理丸め桁 = 0
                        Else
                            .端数処理有効桁 = -1
                            .端数処理丸め桁 = amt丸め桁Item.Value
                        End If

                        .自動位下げ = False

                    End With


                    With param2
                        ' The ※ prefix is the only difference in key from param1, and 自動位下げ True
                        ' is the only difference in value.
                        .名称 = "※" & amt丸め桁Item.名称 & item
                        .端数処理方法 = item

                        If amt丸め桁Item.Value > 10000 Then
                            .端数処理有効桁 = amt丸め桁Item.Value - 10000
                            .端数処理丸め桁 = 0
                        Else
                            .端数処理有効桁 = -1
                            .端数処理丸め桁 = amt丸め桁Item.Value
                        End If

                        .自動位下げ = True

                    End With

                    _dicItems.Add(param1.名称, param1)
                    _dicItems.Add(param2.名称, param2)
                Next
            Next

            ' All three fixed keys use 端数処理方法 処理しない, including 設定しない, whose 端数処理方法 is 設定しない in the
            ' list classes.
            _dicItems.Add("処理しない", New 端数処理Parameter With {.名称 = "処理しない", .端数処理方法 = "処理しない"})

            _dicItems.Add("設定しない", New 端数処理Parameter With {.名称 = "設定しない", .端数処理方法 = "処理しない"})

            ' An empty key is accepted and maps to an entry named 未入力, so a blank setting resolves
            ' instead of throwing.
            _dicItems.Add("", New 端数処理Parameter With {.名称 = "未入力", .端数処理方法 = "処理しない"})

        Catch ex As Exception
            Throw
        End Try


    End Sub

    ''' <summary>
    ''' Returns the entry for an exact key, or throws ArgumentException with the key in its message;
    ''' a Nothing key makes ContainsKey throw ArgumentNullException instead.
    ''' </summary>
    Public Function Get端数処理Paremeter(ByVal 端数処理Key As String) As 端数処理Parameter

        If _dicItems.ContainsKey(端数処理Key) Then

            Return _dicItems(端数処理Key)
        Else
            Throw New ArgumentException("端数処理設定: " & 端数処理Key & " に対応していません。")
        End If
    End Function

End Class

''' <summary>
''' Value is the significant-digit count minus one, e.g. 有効３桁 is 2, unlike the 10000-based lists; -1
''' and -2 are the codes for the two 算定数量 entries.
''' </summary>
Public Class 端数処理有効桁数Items
    Inherits List(Of 端数処理桁数Parameter)

    Sub New()

        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効１桁", .Value = 0})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効２桁", .Value = 1})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効３桁", .Value = 2})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効４桁", .Value = 3})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効５桁", .Value = 4})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効６桁", .Value = 5})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効７桁", .Value = 6})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効８桁", .Value = 7})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効９桁", .Value = 8})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "有効１０桁", .Value = 9})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "算定数量", .Value = -1})
        Me.Add(New 端数処理桁数Parameter With {.名称 = "算定数量※", .Value = -2})

    End Sub


End Class

''' <summary>
''' Because this is a Structure, an element read from a List is a copy, and changing its properties
''' leaves the list entry unchanged.
''' </summary>
Public Structure 端数処理桁数Parameter

    Public Property 名称 As String
    Public Property Value As Integer

    Public Property ValueToString As String
        Get
            ' -99 is shown as 設定しない, and every other value is shown as its decimal text.
            If Me.Value = -99 Then
                Return "設定しない"
            Else
                Return Me.Value.ToString
            End If
        End Get
        Set(valueText As String)

            ' Passing the property ByRef makes VB copy it to a temporary and write it back after
            ' TryParse; a failed parse ends as 0, e.g. "abc" gives 0, while "-99" gives the 設定しない
            ' display.
            If Integer.TryParse(valueText, Me.Value) = False Then
                Me.Value = 0
            End If
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return 名称
    End Function

End Structure


''' <summary>
''' Builds 31 entries: 設定しない, then 15 decimal-place entries (小数第５位 to 小数第１位, codes 4 to 0, each with
''' 切り上げ, 切り捨て and 四捨五入) with 自動位下げ False, then the same 15 with a ※ prefix and 自動位下げ True.
''' </summary>
Public Class 明細数量端数処理ItemsList
    Inherits List(Of 端数処理Parameter)

    Sub New()

        Me.Add(New 端数処理Parameter With {.名称 = "設定しない", .端数処理方法 = "設定しない", .端数処理丸め桁 = 0})

        Dim items() As String = New String() {"切り上げ", "切り捨て", "四捨五入", "五捨五入"}

        Dim dicItems As New Dictionary(Of String, Integer)
        dicItems.Add("小数第５位", 4)
        dicItems.Add("小数第４位", 3)
        dicItems.Add("小数第３位", 2)
        dicItems.Add("小数第２位", 1)
        dicItems.Add("小数第１位", 0)

        For Each item As KeyValuePair(Of String, Integer) In dicItems
            For i = 0 To 2
                Dim itemParam As New 端数処理Parameter
                With itemParam
                    .名称 = item.Key & items(i)
                    .端数処理方法 = items(i)
                    .端数処理丸め桁 = item.Value
                    .自動位下げ = False
                    'For 通常の数量
                    Me.Add(itemParam)
                End With

            Next
        Next

        For Each item As KeyValuePair(Of String, Integer) In dicItems

            For i = 0 To 2

                Dim itemParam As New 端数処理Parameter
                With itemParam
                    .名称 = "※" & item.Key & items(i)
                    .端数処理方法 = items(i)
                    .端数処理丸め桁 = item.Value
                    ' 自動位下げ True is the only value that differs from the first loop's entry for
                    ' the same position and method.
                    .自動位下げ = True

                    'For 通常の数量
                    Me.Add(itemParam)
                End With
            Next
        Next


    End Sub

End Class

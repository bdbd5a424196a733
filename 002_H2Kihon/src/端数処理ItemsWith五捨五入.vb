Option Explicit On

''' <summary>
''' 端数処理設定項目（選択辞書）５捨５入指定有り
''' </summary>
Public Class 端数処理ItemsWith五捨五入
    Inherits Dictionary(Of String, 端数処理Parameter)
    ''' <summary>
    ''' Builds 33 entries: one 設定しない entry, then four per position label (切り上げ, 切り捨て and 四捨五入 with
    ''' 自動位下げ True, plus a 五捨五入 entry). Each key equals the entry's 名称, and Dictionary.Add throws
    ''' ArgumentException if a key is added twice.
    ''' </summary>
    Sub New()
        Dim 設定しないキー As String = "設定しない"

#Region "端数処理しない項目"
        ' The not-set entry stores the string 設定しない as its 端数処理方法 too, with 丸め桁 0; 自動位下げ is left
        ' at the type's default.
        Me.Add(設定しないキー, New 端数処理Parameter With {.名称 = 設定しないキー, .端数処理方法 = 設定しないキー, .端数処理丸め桁 = 0})

#End Region
#Region "固定小数項目"
        Dim 基本端数処理方法() As String = {"切り上げ", "切り捨て", "四捨五入", "五捨五入"}
        ' Maps each position label to the 端数処理丸め桁 it stores: 小数第４位 is 3, and each label to the
        ' right is one less, down to 万円未満 at -4.
        Dim 基本端数処理桁 As New Dictionary(Of String, Integer) From {
            {"小数第４位", 3}, {"小数第３位", 2}, {"小数第２位", 1}, {"小数第１位", 0},
            {"十円未満", -1}, {"百円未満", -2}, {"千円未満", -3}, {"万円未満", -4}
        }

        For Each kv In 基本端数処理桁
            ' Indexes 0 to 2 cover only 切り上げ, 切り捨て and 四捨五入; index 3 (五捨五入) is added after this
            ' loop with its own settings.
            For i = 0 To 2
                Dim 追加端数Param As New 端数処理Parameter
                With 追加端数Param
                    .名称 = kv.Key & 基本端数処理方法(i)
                    If 基本端数処理方法(i) = "五捨五入" Then
                        .端数処理方法 = "JIS四捨五入"
                    Else
                        .端数処理方法 = 基本端数処理方法(i)
                    End If
                    .端数処理丸め桁 = kv.Value
                    .自動位下げ = True
                End With
                ' Example: kv = ("十円未満", -1) with i = 1 adds key 十円未満切り捨て with method 切り捨て, 丸め桁 -1
                ' and 自動位下げ True.
                Me.Add(kv.Key & 基本端数処理方法(i), 追加端数Param)    'キー重複を気にしない
            Next
            '五捨五入の時
            Dim 特殊四捨五入Param As New 端数処理Parameter
            ' The 五捨五入 entry differs from the other three only in its method and in having 自動位下げ
            ' False.
            With 特殊四捨五入Param
                .名称 = kv.Key & 基本端数処理方法(3)
                ' The method is stored as JIS四捨五入 and not as the key word 五捨五入; Get説明("五捨五入") in
                ' 端数処理Items説明 describes it as rounding a 5 toward the even upper digit.
                .端数処理方法 = "JIS四捨五入"
                .端数処理丸め桁 = kv.Value
                .自動位下げ = False
            End With
            Me.Add(kv.Key & 基本端数処理方法(3), 特殊四捨五入Param)    'キー重複を気にしない
        Next
#End Region
    End Sub
End Class

''' <summary>
''' 単位当り金額の端数処理設定項目（選択辞書）
''' </summary>
Public Class 単位当り金額端数処理Items
    Inherits Dictionary(Of String, 端数処理Parameter)

    ''' <summary>
    ''' Builds 73 entries: 設定しない, then 12 labels × 3 methods in a plain pass, then the same 36 again
    ''' with a trailing ※ on the key.
    ''' </summary>
    Sub New()
        Dim 設定しないキー As String = "設定しない"

#Region "端数処理しない項目"
        Me.Add(設定しないキー, New 端数処理Parameter With {.名称 = 設定しないキー, .端数処理方法 = 設定しないキー, .端数処理丸め桁 = 0})

#End Region
#Region "固定小数項目"
        Dim 基本端数処理方法() As String = {"切り上げ", "切り捨て", "四捨五入"}
        Dim 基本端数処理桁 As New Dictionary(Of String, Integer) From {
            {"小数第４位", 3}, {"小数第３位", 2}, {"小数第２位", 1}, {"小数第１位", 0},
            {"十円未満", -1}, {"百円未満", -2}, {"千円未満", -3}, {"万円未満", -4},
            {"有効４桁", 10004}, {"有効３桁", 10003}, {"有効２桁", 10002}, {"有効１桁", 10001}
        }

        For Each kv In 基本端数処理桁
            For i = 0 To 2
                Dim 追加端数Param As New 端数処理Parameter
                With 追加端数Param
                    .名称 = kv.Key & 基本端数処理方法(i)
                    .端数処理方法 = 基本端数処理方法(i)
                    ' Values above 10000 encode a 有効 label. Example: 有効３桁 is 10003, giving 端数処理有効桁
                    ' 3 and a fixed 丸め桁 of 4. Position labels instead keep their value as 丸め桁 and
                    ' leave 有効桁 unset.
                    If kv.Value > 10000 Then
                        .端数処理有効桁 = kv.Value - 10000
                        .端数処理丸め桁 = 4
                    Else
                        .端数処理丸め桁 = kv.Value
                    End If
                    .自動位下げ = True
                End With
                Me.Add(追加端数Param.名称, 追加端数Param)    'キー重複を気にしない
            Next
        Next

        ' The ※ pass repeats the first pass exactly for position labels. For 有効 labels only 丸め桁
        ' changes, from 4 to 2. 端数処理Items説明 words this suffix as rounding at 小数第3位 after the 有効桁
        ' step.
        For Each kv In 基本端数処理桁
            For i = 0 To 2
                Dim 追加端数Param As New 端数処理Parameter
                With 追加端数Param
                    .名称 = kv.Key & 基本端数処理方法(i) & "※"
                    .端数処理方法 = 基本端数処理方法(i)
                    If kv.Value > 10000 Then
                        .端数処理有効桁 = kv.Value - 10000
                        .端数処理丸め桁 = 2
                    Else
                        .端数処理丸め桁 = kv.Value
                    End If
                    .自動位下げ = True
                End With
                Me.Add(追加端数Param.名称, 追加端数Param)    'キー重複を気にしない
            Next
        Next
#End Region
    End Sub
End Class


''' <summary>
''' 明細数量及び重量の端数処理設定項目（選択辞書）
''' </summary>
Public Class 明細数量端数処理Items
    Inherits Dictionary(Of String, 端数処理Parameter)

    ''' <summary>
    ''' Builds 25 entries: 設定しない plus 4 decimal positions × 3 methods, twice. The plain names carry
    ''' 自動位下げ False and the ※-prefixed names carry True.
    ''' </summary>
    Sub New()
        Dim 設定しないキー As String = "設定しない"

#Region "端数処理しない項目"
        Me.Add(設定しないキー, New 端数処理Parameter With {.名称 = 設定しないキー, .端数処理方法 = 設定しないキー, .端数処理丸め桁 = 0})
#End Region

#Region "固定小数項目"
        Dim 基本端数処理方法() As String = {"切り上げ", "切り捨て", "四捨五入"}
        Dim 基本端数処理桁 As New Dictionary(Of String, Integer) From {
            {"小数第４位", 3}, {"小数第３位", 2}, {"小数第２位", 1}, {"小数第１位", 0}
        }

        For Each kv In 基本端数処理桁
            For i = 0 To 2
                Dim 追加端数Param As New 端数処理Parameter
                With 追加端数Param
                    .名称 = kv.Key & 基本端数処理方法(i)
                    .端数処理方法 = 基本端数処理方法(i)
                    .端数処理丸め桁 = kv.Value
                    .自動位下げ = False
                End With
                Me.Add(追加端数Param.名称, 追加端数Param)    'キー重複を気にしない
            Next
        Next
        ' The leading ※ marks the 自動位下げ variant. 端数処理Items説明 describes these ※-prefixed names as
        ' lowering the rounding position when the result would be 0.
        For Each kv In 基本端数処理桁
            For i = 0 To 2
                Dim 追加端数Param As New 端数処理Parameter
                With 追加端数Param
                    .名称 = "※" & kv.Key & 基本端数処理方法(i)
                    .端数処理方法 = 基本端数処理方法(i)
                    .端数処理丸め桁 = kv.Value
                    .自動位下げ = True
                End With
                Me.Add(追加端数Param.名称, 追加端数Param)    'キー重複を気にしない
            Next
        Next
#End Region
    End Sub
End Class

''' <summary>
''' 端数処理設定項目（選択辞書）
''' </summary>
Public Class 端数処理Items説明
    Inherits Dictionary(Of String, String)

    ''' <summary>
    ''' Maps a 端数処理 setting name to the explanation text shown for it. It covers the names the Items
    ''' dictionaries build and many more, including the special compound rules. Several entries
    ''' append text from Get説明, which must therefore hold a matching Case for those keys.
    ''' </summary>
    Sub New()
        Me.Add("設定しない", "端数処理が設定されていません。")
        Me.Add("", "端数処理が設定されていません。")
        Me.Add("処理しない", "端数処理をしません。")

#Region "桁指定一般項目"
        Dim 基本端数処理方法() As String = {"切り上げ", "切り捨て", "四捨五入", "五捨五入"}
        ' Only the keys are used in this region. 一万円未満 and 万円未満 share -4, but their keys differ,
        ' so both are added.
        Dim 基本端数処理桁 As New Dictionary(Of String, Integer) From {
            {"小数第５位", 4}, {"小数第４位", 3}, {"小数第３位", 2}, {"小数第２位", 1}, {"小数第１位", 0},
            {"十円未満", -1}, {"百円未満", -2}, {"千円未満", -3}, {"万円未満", -4},
            {"一万円未満", -4}, {"十万円未満", -5}, {"百万円未満", -6}
        }
        Dim 説明 As String = ""
        For Each kv In 基本端数処理桁
            説明 = "{0}を{1}します。"
            For i = 0 To 2
                Me.Add(kv.Key & 基本端数処理方法(i), String.Format(説明, kv.Key, 基本端数処理方法(i)))    'キー重複を気にしない
            Next
            ' Example: kv.Key 百円未満 gives key 百円未満五捨五入 with text 百円未満を五捨五入します。, followed by a CRLF
            ' and the five-rounding explanation from Get説明.
            Me.Add(kv.Key & 基本端数処理方法(3), String.Format(説明, kv.Key, 基本端数処理方法(3)) & vbCrLf & Get説明("五捨五入"))    'キー重複を気にしない
        Next

        ' Second pass builds the ※-prefixed names for the same 12 labels × 4 methods, each adding
        ' the note about lowering the position when the result is 0.
        For Each kv In 基本端数処理桁
            説明 = "{0}を{1}します。"
            For i = 0 To 2
                Me.Add("※" & kv.Key & 基本端数処理方法(i), String.Format(説明, kv.Key, 基本端数処理方法(i)) & vbCrLf & "0になる場合、端数処理の位を下げる処理をします。")    'キー重複を気にしない
            Next
            Me.Add("※" & kv.Key & 基本端数処理方法(3), String.Format(説明, kv.Key, 基本端数処理方法(3)) & vbCrLf & "0になる場合、端数処理の位を下げる処理をします。" & vbCrLf & Get説明("五捨五入"))    'キー重複を気にしない
        Next
#End Region
#Region "有効桁基本項目"
        ' As above, only the keys are read. The ten 有効 labels are listed out of numeric order,
        ' which affects only the Dictionary's enumeration order.
        Dim 基本端数処理有効桁 As New Dictionary(Of String, Integer) From {
            {"有効４桁", 10004}, {"有効３桁", 10003}, {"有効２桁", 10002}, {"有効１桁", 10001},
            {"有効５桁", 10005}, {"有効６桁", 10006}, {"有効７桁", 10007}, {"有効８桁", 10008}, {"有効９桁", 10009}, {"有効１０桁", 10010}       '合計金額が2位止めで計算した単位取扱い金額よりも小さかった場合、自動位下げ発動
        }

        For Each kv In 基本端数処理有効桁
            説明 = "{0}で{1}します。"
            ' Each 有効 label and method yields six keys: plain, suffix ※, ▲ or ▼, prefix ※, and
            ' both ※. Each key carries its own added sentence after a CRLF.
            For i = 0 To 2
                Me.Add(kv.Key & 基本端数処理方法(i), String.Format(説明, kv.Key, 基本端数処理方法(i)))    'キー重複を気にしない
                Me.Add(kv.Key & 基本端数処理方法(i) & "※", String.Format(説明, kv.Key, 基本端数処理方法(i)) & vbCrLf & "有効桁端数処理後に小数第3位を四捨五入します。")    'キー重複を気にしない
                Me.Add(kv.Key & 基本端数処理方法(i) & "▲", String.Format(説明, kv.Key, 基本端数処理方法(i)) & vbCrLf & "合計金額が1000円未満の時、小数点以下も有効桁処理に含まれます。")    'キー重複を気にしない
                Me.Add(kv.Key & 基本端数処理方法(i) & "▼", String.Format(説明, kv.Key, 基本端数処理方法(i)) & vbCrLf & "端数処理する桁がゼロの場合は切り捨てされます。")    'キー重複を気にしない　★★
                '↓↓合計金額が2位止めで計算した単位取扱い金額よりも小さかった場合、自動位下げ発動★★
                Me.Add("※" & kv.Key & 基本端数処理方法(i), String.Format(説明, kv.Key, 基本端数処理方法(i)) & vbCrLf & "端数処理する桁が0の場合、端数処理の位を下げる処理をします。")    'キー重複を気にしない
                Me.Add("※" & kv.Key & 基本端数処理方法(i) & "※", String.Format(説明, kv.Key, 基本端数処理方法(i)) & vbCrLf & "端数処理する桁が0の場合、端数処理の位を下げる処理をします。かつ、有効桁端数処理後に小数第3位を四捨五入します。")    'キー重複を気にしない
            Next
            ' 五捨五入 gets only the plain and suffix-※ forms for 有効 labels, each ending with the
            ' Get説明 explanation.
            Me.Add(kv.Key & 基本端数処理方法(3), String.Format(説明, kv.Key, 基本端数処理方法(3)) & vbCrLf & Get説明("五捨五入"))    'キー重複を気にしない
            Me.Add(kv.Key & 基本端数処理方法(3) & "※", String.Format(説明, kv.Key, 基本端数処理方法(3)) & vbCrLf & "有効桁端数処理後に小数第3位を四捨五入します。" & vbCrLf & Get説明("五捨五入"))    'キー重複を気にしない
        Next

#End Region
#Region "特殊処理"
        With Me
            .Add("10000円以上は100円止め,10000円未満は10円止め", Get説明("10000円以上は100円止め,10000円未満は10円止め"))
            .Add("100万円以上1万円止め,1万円以上有効3桁", Get説明("100万円以上1万円止め,1万円以上有効3桁"))
            .Add("10万円以上1000円止め,1万円以上有効3桁", Get説明("10万円以上1000円止め,1万円以上有効3桁"))
            .Add("100万円以上1万円止め,10万円以上1,000円止め", Get説明("100万円以上1万円止め,1万円以上有効3桁"))
            .Add("10万円以上1,000円止め,1万円以上100円止め", Get説明("10万円以上1000円止め,1万円以上有効3桁"))
            .Add("百円以上小数第１位切り捨て・百円未満小数第２位切り捨て", Get説明("百円以上小数第１位切り捨て・百円未満小数第２位切り捨て"))
            .Add("百円以上小数第１位切り捨て・百円未満小数第２位切り捨て・十円未満小数第３位切り捨て", Get説明("百円以上小数第１位切り捨て・百円未満小数第２位切り捨て・十円未満小数第３位切り捨て"))
            .Add("港湾_数量", Get説明("港湾_数量"))
            .Add("率あり・率なし", Get説明("率あり・率なし"))
            .Add("算定単位当りの処理", Get説明("算定単位当りの処理"))
            .Add("万円以上有効４桁四捨五入・万円未満有効３桁四捨五入", Get説明("万円以上有効４桁四捨五入・万円未満有効３桁四捨五入"))
            .Add("万円以上有効４桁切り捨て・万円未満有効３桁切り捨て", Get説明("万円以上有効４桁切り捨て・万円未満有効３桁切り捨て"))
            .Add("100万円以上は1000円未満切り上げ,10万円以上は100円未満切り上げ,1万円以上は10円未満切り上げ", Get説明("100万円以上は1000円未満切り上げ,10万円以上は100円未満切り上げ,1万円以上は10円未満切り上げ"))
            .Add("10万円以上有効３桁四捨五入,1万円以上は100円未満四捨五入", Get説明("10万円以上有効３桁四捨五入,1万円以上は100円未満四捨五入"))

            .Add("100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,10円以上は10円未満切り捨て", Get説明("100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,10円以上は10円未満切り捨て"))
            .Add("100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,100円以上は10円未満切り捨て", Get説明("100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,100円以上は10円未満切り捨て"))
            .Add("100万円以上1,000円止め,100万円未満100円止め,100円未満1円止め", Get説明("100万円以上1,000円止め,100万円未満100円止め,100円未満1円止め"))
            .Add("100万円以上1,000円止め,100万円未満100円止め", Get説明("100万円以上1,000円止め,100万円未満100円止め"))
        End With
#End Region
#Region "小数点以下切り捨て"
        ' The digits here are half-width (有効3桁), so these keys never equal the full-width 有効３桁
        ' keys added earlier.
        Dim 端数処理小数切り捨て() As String = {"有効3桁", "有効4桁"}  'ex. 100円以上10000円未満３桁有効
        Dim 端数処理小数切り捨て方法() As String = {"四捨五入", "切り上げ", "切り捨て"}
        Dim 基本端数処理方法KEY As String
        Dim 基本端数処理方法終止位 As String
        Dim 基本端数処理方法説明 As String
        For Each 基本端数処理方法終止位 In 端数処理小数切り捨て
            For Each TANI As String In 端数処理小数切り捨て方法
                基本端数処理方法KEY = 基本端数処理方法終止位 & TANI & "小数切り捨て"
                説明 = "{0}で{1}した後、小数桁を切り捨てします。"
                基本端数処理方法説明 = String.Format(説明, 基本端数処理方法終止位, TANI)
                ' Example: 有効3桁 with 四捨五入 adds key 有効3桁四捨五入小数切り捨て with text
                ' 有効3桁で四捨五入した後、小数桁を切り捨てします。
                Me.Add(基本端数処理方法KEY, 基本端数処理方法説明)
            Next
        Next

        'ex. "小数第２位", "小数第３位"の形式に変換
        For Each 止位 As Integer In {1, 2, 3, 4}
            基本端数処理方法終止位 = String.Format("小数第{0}位", StrConv(CStr(止位 + 1), VbStrConv.Wide))
            ' Example: 止位 = 1 gives label 小数第２位 (digit widened by StrConv). With 四捨五入 the text
            ' reads 小数2位を四捨五入して小数1位止めにした後、小数桁を切り捨てします。
            For Each TANI As String In 端数処理小数切り捨て方法
                基本端数処理方法KEY = 基本端数処理方法終止位 & TANI & "小数切り捨て"
                説明 = "小数{0}位を{1}して小数{2}位止めにした後、小数桁を切り捨てします。"
                基本端数処理方法説明 = String.Format(説明, 止位 + 1, TANI, 止位)
                Me.Add(基本端数処理方法KEY, 基本端数処理方法説明)
            Next
        Next
#End Region

    End Sub
    ''' <summary>
    ''' Returns a multi-line explanation for a rule name. Case labels must match the caller's key
    ''' exactly, including full- or half-width digits and commas. AppendLine leaves a trailing
    ''' newline on most texts, while those ending in Append do not.
    ''' </summary>
    Private Function Get説明(ByVal キー名称 As String) As String
        Dim 戻り説明 As String
        Dim sb As New Text.StringBuilder
        Select Case キー名称
            Case "10000円以上は100円止め,10000円未満は10円止め"
                sb.Clear()
                sb.AppendLine("1万円以上は100円未満切り捨て")
                sb.Append("1万円未満は10円未満切り捨て")
            Case "100万円以上は1000円未満切り上げ,10万円以上は100円未満切り上げ,1万円以上は10円未満切り上げ"
                sb.Clear()
                sb.AppendLine("100万円以上は1000円未満切り上げ")
                sb.AppendLine("100万円未満10万円以上は100円未満切り上げ")
                sb.AppendLine("10万円未満1万円以上は10円未満切り上げ")
                sb.AppendLine("1万円未満は端数処理しない")
            Case "100万円以上1万円止め,1万円以上有効3桁"
                sb.Clear()
                sb.AppendLine("100万円以上は1万円未満切り捨て")
                sb.AppendLine("100万円未満10万円以上は1,000円未満切り捨て")
                sb.AppendLine("10万円未満1万円以上は100円未満切り捨て")
                sb.AppendLine("1万円未満10円以上は10円未満切り捨て")
                sb.Append("10円未満は1円未満切り捨て")
            Case "10万円以上1000円止め,1万円以上有効3桁"
                sb.Clear()
                sb.AppendLine("10万円以上は1,000円未満切り捨て")
                sb.AppendLine("10万円未満1万円以上は100円未満切り捨て")
                sb.AppendLine("1万円未満10円以上は10円未満切り捨て")
                sb.Append("10円未満は1円未満切り捨て")
            Case "百円以上小数第１位切り捨て・百円未満小数第２位切り捨て"
                sb.Clear()
                sb.AppendLine("100円以上は小数第１位切り捨て")
                sb.AppendLine("100円未満は小数第２位切り捨て")
            Case "百円以上小数第１位切り捨て・百円未満小数第２位切り捨て・十円未満小数第３位切り捨て"
                sb.Clear()
                sb.AppendLine("100円以上は小数第１位切り捨て")
                sb.AppendLine("100円未満は小数第２位切り捨て")
                sb.AppendLine("10円未満は小数第３位切り捨て")
            ' Either key, the short form or the long five-tier form, yields the same five lines of
            ' text.
            Case "10万円以上有効３桁四捨五入,1万円以上は100円未満四捨五入" _
              , "10万円以上有効３桁四捨五入,1万円以上は100円未満四捨五入,100円以上は10円未満四捨五入,1円以上は1円未満四捨五入,1円未満は小数第３位四捨五入"
                sb.Clear()
                sb.AppendLine("10万円以上は有効３桁四捨五入")
                sb.AppendLine("10万円未満1万円以上は100円未満四捨五入")
                sb.AppendLine("1万円未満10円以上は10円未満四捨五入")
                sb.AppendLine("10円未満1円以上は1円未満四捨五入")
                sb.AppendLine("1円未満は小数第３位四捨五入")
            Case "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,100円以上は10円未満切り捨て" _
              , "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,100円以上は10円未満切り捨て,1円以上は1円未満切り捨て,1円未満は小数第３位切り捨て"
                sb.Clear()
                sb.AppendLine("100万円以上は1000円未満切り捨て")
                sb.AppendLine("100万円未満1000円以上は有効３桁切り捨て")
                sb.AppendLine("1000円未満100円以上は10円未満切り捨て")
                sb.AppendLine("100円未満1円以上は1円未満切り捨て")
                sb.AppendLine("1円未満は小数第３位切り捨て")
            Case "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,10円以上は10円未満切り捨て" _
              , "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,10円以上は10円未満切り捨て,1円以上は1円未満切り捨て,1円未満は小数第３位切り捨て"
                sb.Clear()
                sb.AppendLine("100万円以上は1000円未満切り捨て")
                sb.AppendLine("100万円未満1000円以上は有効３桁切り捨て")
                sb.AppendLine("1000円未満10円以上は10円未満切り捨て")
                sb.AppendLine("10円未満1円以上は1円未満切り捨て")
                sb.AppendLine("1円未満は小数第３位切り捨て")
            Case "港湾_数量"
                sb.Clear()
                sb.AppendLine("ｴｲﾘｱｽ関数の港湾_数量に従います。")
                sb.AppendLine("通常は小数第３位を四捨五入します。")
            Case "率あり・率なし"
                sb.Clear()
                sb.AppendLine("諸雑費行に率指定がある場合は、率で計算したのち、")
                sb.AppendLine("合計金額を有効桁で端数処理します。")
                sb.AppendLine("率指定がない場合は、端数処理を行いません。")
            Case "五捨五入"
                sb.Clear()
                sb.AppendLine("五捨五入・・・")
                sb.AppendLine(" 丸める数値が5の時、")
                sb.AppendLine(" 上位桁の数値が偶数の場合切り捨て、")
                sb.AppendLine(" 奇数の場合切り上げします。")
                sb.AppendLine(" 例） 小数第２位五捨五入")
                sb.AppendLine(" 　　 12.335　⇒　12.34")
                sb.AppendLine(" 　　 12.345　⇒　12.34")
                sb.AppendLine("　　　12.355　⇒　12.36")
            Case "算定単位当りの処理"
                sb.Clear()
                sb.AppendLine("諸雑費行に率指定がある場合は、率で計算したのち、")
                sb.Append("単位当り金額を諸雑費有効桁で切り捨てします。")
                sb.AppendLine("率指定がない場合は、小数部切り捨てして、諸雑費有効桁で切り上げします。")
                sb.AppendLine(" 例） 諸雑費有効桁=有効４桁、率指定なしの場合")
                sb.AppendLine(" 　　 1234.56　⇒　1234")
                sb.AppendLine(" 　　 12345.6　⇒ 12350")
            Case "万円以上有効４桁四捨五入・万円未満有効３桁四捨五入"
                sb.Clear()
                sb.AppendLine("1万円以上は有効４桁四捨五入")
                sb.AppendLine("1万円未満は有効３桁四捨五入")
                sb.AppendLine(" 例） ")
                sb.AppendLine(" 　　 1234.56　⇒  1230")
                sb.AppendLine(" 　　 12345.6　⇒ 12350")
                sb.AppendLine(" 　　 123456.　⇒123500")
            Case "万円以上有効４桁切り捨て・万円未満有効３桁切り捨て"
                sb.Clear()
                sb.AppendLine("1万円以上は有効４桁切り捨て")
                sb.AppendLine("1万円未満は有効３桁切り捨て")
                sb.AppendLine(" 例） ")
                sb.AppendLine(" 　　 1234.56　⇒  1230")
                sb.AppendLine(" 　　 12345.6　⇒ 12340")
                sb.AppendLine(" 　　 123456.　⇒123400")
            Case "有効４桁切り上げ"
                sb.Clear()
                sb.AppendLine("有効４桁で切り上げします。")
            Case "100万円以上1,000円止め,100万円未満100円止め,100円未満1円止め"
                sb.Clear()
                sb.AppendLine("100万円以上は1000円未満切り捨て")
                sb.AppendLine("100万円未満100円以上は100円未満切り捨て")
                sb.AppendLine("100円未満は1円未満切り捨て")
            Case "100万円以上1,000円止め,100万円未満100円止め,100円未満切り捨て" _
              , "100万円以上1,000円止め,100万円未満100円止め"
                sb.Clear()
                sb.AppendLine("100万円以上は1000円未満切り捨て")
                sb.AppendLine("100万円未満は100円未満切り捨て")

            ' Any name without a Case returns an empty string, so the constructor stores "" as
            ' that key's description.
            Case Else
                sb.Append(vbTab & "説明を作成中・・・")
                Return ""
        End Select

        戻り説明 = sb.ToString
        Return 戻り説明
    End Function
End Class


''' <summary>
''' 端数処理方法項目（選択辞書）
''' </summary>
Public Class 端数処理方法Items
    Inherits List(Of 端数処理方法Parameter)

    ''' <summary>
    ''' The list order is the display order, so 処理しない comes first even though its Value is 3. Values
    ''' 0 to 3 match the 端数処理 enum, and names come from the enum via ToString("F").
    ''' </summary>
    Sub New()
        Me.Add(New 端数処理方法Parameter With {.名称 = 端数処理.処理しない.ToString("F"), .Value = 3})
        Me.Add(New 端数処理方法Parameter With {.名称 = 端数処理.四捨五入.ToString("F"), .Value = 0})
        Me.Add(New 端数処理方法Parameter With {.名称 = 端数処理.切り上げ.ToString("F"), .Value = 1})
        Me.Add(New 端数処理方法Parameter With {.名称 = 端数処理.切り捨て.ToString("F"), .Value = 2})
        ' Each ※ variant's Value is 10 plus the plain method's value: ※四捨五入 is 10 + 0 = 10, and
        ' ※切り捨て is 10 + 2 = 12.
        Me.Add(New 端数処理方法Parameter With {.名称 = "※" & 端数処理.四捨五入.ToString("F"), .Value = 10})
        Me.Add(New 端数処理方法Parameter With {.名称 = "※" & 端数処理.切り上げ.ToString("F"), .Value = 11})
        Me.Add(New 端数処理方法Parameter With {.名称 = "※" & 端数処理.切り捨て.ToString("F"), .Value = 12})
    End Sub

End Class

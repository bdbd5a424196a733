' Builds the catalogues of rounding settings the program offers. One value structure carries a
' setting's name, method, digit position, significant-digit count and flags, and several
' collection classes fill themselves with preset instances in their constructors. 端数処理ItemsList
' and its two subclasses are ordered lists: each subclass constructor appends its own entries
' after the entries the base constructor added. 端数処理Items and 端数処理ItemsWith有効桁And五捨五入 are
' dictionaries keyed by setting name. Nothing is shared between instances, so each New builds a
' fresh set, and significant-digit settings are encoded as 10000 plus the digit count.
Option Strict On
Imports System.ComponentModel
Imports System.Text
Imports SkClasses.Extensions.Numericals

''' <summary>
''' Being a Structure, an entry is copied on Add and again when read back from a list or dictionary,
''' so changing a field on a retrieved item does not alter the stored entry; the constructors below
''' set every field before calling Add.
''' </summary>
Public Structure 端数処理Parameter

    Public Property 名称 As String

    ''' <summary>
    ''' Digit position: the catalogues use 4 for 小数第５位 stepping down to -4 for 万円未満 and -5 for
    ''' 十万円未満, or 10000 plus a count for significant-digit presets.
    ''' </summary>
    Public Property 端数処理丸め桁 As Integer

    ''' <summary>
    ''' Holds 切り上げ, 切り捨て, 四捨五入, JIS四捨五入, 設定しない or an empty string; for 特殊端数処理 entries it holds the
    ''' whole rule name.
    ''' </summary>
    Public Property 端数処理方法 As String

    ''' <summary>
    ''' 位下げを自動でする
    ''' </summary>
    Public Property 自動位下げ As Boolean

    ''' <summary>
    ''' 端数処理後ゼロ自動位下げ
    ''' </summary>
    Public Property 端数処理後ゼロ自動位下げ As Boolean


    ''' <summary>
    ''' Significant-digit count; 0 or below means the setting relies on 端数処理丸め桁 instead, as 丸め有効桁
    ''' shows.
    ''' </summary>
    Public Property 端数処理有効桁 As Integer

    Public Property 有効桁処理後に小数第３位四捨五入 As Boolean

    ''' <summary>
    ''' Folds the two digit fields into one value: a positive significant-digit count comes back as
    ''' 10000 plus the count, e.g. 有効桁 3 gives 10003, otherwise 端数処理丸め桁 is returned unchanged, e.g.
    ''' 2 for the 小数第３位 presets.
    ''' </summary>
    Public ReadOnly Property 丸め有効桁 As Integer
        Get
            If 端数処理有効桁 <= 0 Then
                Return 端数処理丸め桁
            Else
                Return 端数処理有効桁 + 10000
            End If
        End Get
    End Property

    ''' <summary>
    ''' Display form of the method that marks automatic lowering with a leading ※, e.g. 自動位下げ True
    ''' with 切り捨て gives ※切り捨て; without the flag the method is returned as is.
    ''' </summary>
    Public ReadOnly Property 端数処理方法自動位下げ As String
        Get
            If 自動位下げ Then
                '端数処理方法・・・空白、"設定しない"
                If (String.IsNullOrWhiteSpace(端数処理方法) OrElse 端数処理方法 = "設定しない") Then
                    Return 端数処理方法
                End If
                Return $"※{端数処理方法}"
            Else
                Return 端数処理方法
            End If
        End Get
    End Property

    ''' <summary>
    ''' Set True only for the rule-text presets in 端数処理ItemsList.
    ''' </summary>
    Public Property 特殊端数処理 As Boolean

    Public Property 説明 As String

    Public Property 有効桁処理後端数処理 As Boolean

    ''' <summary>
    ''' Returns the name, so anything that shows an entry through ToString displays 名称.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return 名称
    End Function

End Structure

#Region "stes"

''' <summary>
''' Detail unit-price list: the base constructor runs first, so this list holds the 31 base entries
''' followed by the significant-digit presets and one banded rule added here, 36 in all.
''' </summary>
Public Class 明細単価端数処理ItemsList
    Inherits 端数処理ItemsList

    Public Sub New()
        Dim 方法() As String = {"切り上げ", "切り捨て", "四捨五入"}

        Dim 桁S As New Dictionary(Of String, Integer)
        ' Any exception while adding is caught and discarded, leaving the list with whatever
        ' entries were already added.
        Try

            桁S.Add("有効４桁", 4)
            桁S.Add("有効３桁", 3)

            Dim sp As New 端数処理Parameter
            ' Only 切り上げ is offered at four significant digits; three digits get all three methods
            ' in the loop below.
            sp = New 端数処理Parameter With {
                .名称 = "有効４桁切り上げ",
                .端数処理方法 = "切り上げ",
                .端数処理有効桁 = 4,
                .説明 = $"有効４桁切り上げ:
	有効４桁で切り上げします。"
            }
            Add(sp)

            For i As Integer = 0 To 2
                Dim p As New 端数処理Parameter With {
                    .名称 = $"有効３桁{方法(i)}",
                    .端数処理方法 = 方法(i),
                    .端数処理有効桁 = 3,
                    .説明 = $"有効３桁{方法(i)}:
	有効３桁で{方法(i)}します。"
                }
                Add(p)
            Next

            ' Banded rule with an empty method and no digit fields set, so 丸め有効桁 returns 0 and
            ' 特殊端数処理 stays False; its bands are written only in 説明.
            sp = New 端数処理Parameter With {
                .名称 = $"10万円以上有効３桁四捨五入,1万円以上は100円未満四捨五入",
                .端数処理方法 = "",
                .説明 = "10万円以上　　　　　　 有効３桁四捨五入
10万円未満1万円以上　　100円未満四捨五入
1万円未満10円以上　　　10円未満四捨五入
10円未満1円以上　　　　1円未満四捨五入
1円未満　　　　　　　　小数第３位四捨五入"
            }
            Add(sp)

        Catch ex As Exception
        End Try
    End Sub

End Class

''' <summary>
''' Base list of 1 設定しない entry, 27 digit-position entries and 3 rule-text entries, 31 in the order
''' added.
''' </summary>
Public Class 端数処理ItemsList
    Inherits List(Of 端数処理Parameter)

    Public Sub New()

        '設定しない
        Dim p As New 端数処理Parameter With {
            .名称 = "設定しない",
            .端数処理方法 = "設定しない",
            .端数処理丸め桁 = 0,
            .説明 = $"設定しない
端数処理をしない。"
        }
        Me.Add(p)

        Dim 方法() As String = {"切り上げ", "切り捨て", "四捨五入"}

        ' Pairs each place name with its 端数処理丸め桁 value; 9 keys times 3 methods give 27 entries
        ' named key plus method, e.g. 十円未満切り捨て with 丸め桁 -1.
        Dim 桁D As New Dictionary(Of String, Integer) From {
            {"小数第５位", 4},
            {"小数第４位", 3},
            {"小数第３位", 2},
            {"小数第２位", 1},
            {"小数第１位", 0},
            {"十円未満", -1},
            {"百円未満", -2},
            {"千円未満", -3},
            {"万円未満", -4}
        }

        For Each it In 桁D
            For i As Integer = 0 To 2
                Dim p2 As New 端数処理Parameter With {
                    .名称 = $"{it.Key}{方法(i)}",
                    .端数処理方法 = 方法(i),
                    .端数処理丸め桁 = it.Value,
                    .説明 = $"{it.Key}{方法(i)}:
	{it.Key}を{方法(i)}します。"
                }

                Me.Add(p2)
            Next
        Next

        ' Rule-text presets: each name doubles as its 端数処理方法 and gets its description text from
        ' Get説明.
        Dim eL As String() = {
            "10000円以上は100円止め,10000円未満は10円止め",
            "100万円以上1万円止め,10万円以上1,000円止め",
            "10万円以上1,000円止め,1万円以上100円止め"
        }
        ' Unlike the subclass constructors, this one rethrows, so a failure while adding reaches
        ' the caller of New.
        Try
            For Each a In eL
                Dim p3 = New 端数処理Parameter With {
                    .名称 = a,
                    .端数処理方法 = a,
                    .端数処理丸め桁 = 0,
                    .特殊端数処理 = True,
                    .説明 = $"{a}:
{Get説明(a)}"
                }
                Me.Add(p3)

            Next
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Finds the band description for a rule name by exact string match. Each band line ends with a
    ''' line break, while an unmatched name gets a single placeholder line with no break. Of the
    ''' three names in eL, the first matches the first case, the second matches the 100万円以上 case and
    ''' the third matches the 10万円以上 case, because those Case lists include the comma-written
    ''' variants.
    ''' </summary>
    Private Function Get説明(キー名称 As String) As String
        Dim sb As New StringBuilder

        Select Case キー名称
            Case("10000円以上は100円止め,10000円未満は10円止め")
                sb.Clear()
                sb.AppendLine("	1万円以上　　　　　　　100円未満切り捨て")
                sb.AppendLine("	1万円未満　　　　　　　10円未満切り捨て")
            Case("100万円以上は1000円未満切り上げ,10万円以上は100円未満切り上げ,1万円以上は10円未満切り上げ")
                sb.Clear()
                sb.AppendLine("	100万円以上　　　　　　1000円未満切り上げ")
                sb.AppendLine("	100万円未満10万円以上　100円未満切り上げ")
                sb.AppendLine("	10万円未満1万円以上　　10円未満切り上げ")
                sb.AppendLine("	1万円未満        　　　1円未満切り捨て")
            Case "100万円以上1万円止め,1万円以上有効3桁", "100万円以上1万円止め,10万円以上1,000円止め"
                sb.Clear()
                sb.AppendLine("	100万円以上　　　　　　1万円未満切り捨て")
                sb.AppendLine("	100万円未満10万円以上　1,000円未満切り捨て")
                sb.AppendLine("	10万円未満1万円以上　　100円未満切り捨て")
                sb.AppendLine("	1万円未満10円以上　　　10円未満切り捨て")
                sb.AppendLine("	10円未満　　　　　　　 1円未満切り捨て")
            Case "10万円以上1000円止め,1万円以上有効3桁", "10万円以上1000円止め,1万円以上100円止め", "10万円以上1,000円止め,1万円以上100円止め"
                sb.Clear()
                sb.AppendLine("	10万円以上　　　　　　 1,000円未満切り捨て")
                sb.AppendLine("	10万円未満1万円以上　　100円未満切り捨て")
                sb.AppendLine("	1万円未満10円以上　　　10円未満切り捨て")
                sb.AppendLine("	10円未満　　　　　　　 1円未満切り捨て")
            Case "万円以上有効４桁四捨五入・万円未満有効３桁四捨五入"
                sb.Clear()
                sb.AppendLine("	万円以上　　　　　　   有効４桁四捨五入")
                sb.AppendLine("	万円未満           　　有効３桁四捨五入")
            Case "万円以上有効４桁切り捨て・万円未満有効３桁切り捨て"
                sb.Clear()
                sb.AppendLine("	万円以上　　　　　　   有効４桁切り捨て")
                sb.AppendLine("	万円未満           　　有効３桁切り捨て")
            Case Else
                sb.Append("	説明を作成中・・・")
        End Select
        Return sb.ToString
    End Function

End Class

''' <summary>
''' Title, total and detail price list: appends the four- and three-significant-digit presets and
''' five banded rules to the base entries. The banded rules carry only a name and an empty method,
''' so their flags and digit fields stay at default and 丸め有効桁 is 0.
''' </summary>
Public Class 表題合計金額明細単価端数処理ItemsList
    Inherits 端数処理ItemsList

    Public Sub New()
        Dim 方法() As String = {"切り上げ", "切り捨て", "四捨五入"}
        Try

            Dim sp As 端数処理Parameter
            sp = New 端数処理Parameter With {
                .名称 = "有効４桁切り上げ",
                 .端数処理方法 = "切り上げ",
                .端数処理有効桁 = 4,
               .説明 = $"有効４桁切り上げ:
	有効４桁で切り上げします。"
            }
            Add(sp)

            For i As Integer = 0 To 2
                Dim p As New 端数処理Parameter With {
                    .名称 = $"有効３桁{方法(i)}",
                    .端数処理方法 = 方法(i),
                    .端数処理有効桁 = 3,
                     .説明 = $"有効３桁{方法(i)}:
	有効３桁で{方法(i)}します。"
                  }
                Add(p)
            Next

            sp = New 端数処理Parameter With {
                .名称 = $"10万円以上有効３桁四捨五入,1万円以上は100円未満四捨五入",
                .端数処理方法 = ""
            }
            Add(sp)

            sp = New 端数処理Parameter With {
                .名称 = $"100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,100円以上は10円未満切り捨て",
                .端数処理方法 = ""
            }
            Add(sp)
            sp = New 端数処理Parameter With {
                .名称 = $"100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,10円以上は10円未満切り捨て",
                .端数処理方法 = ""
              }
            Add(sp)
            sp = New 端数処理Parameter With {
                .名称 = $"100万円以上1,000円止め,100万円未満100円止め,100円未満1円止め",
                .端数処理方法 = ""
                }
            Add(sp)

            sp = New 端数処理Parameter With {
                .名称 = $"100万円以上1,000円止め,100万円未満100円止め",
                .端数処理方法 = ""
               }
            Add(sp)

        Catch ex As Exception
        End Try
    End Sub

End Class

''' <summary>
''' Name-keyed dictionary of 設定しない plus the 27 digit-position presets; Dictionary.Add throws
''' ArgumentException on a repeated key, so names must stay unique.
''' </summary>
Public Class 端数処理Items
    Inherits Dictionary(Of String, 端数処理Parameter)

    Public Sub New()

        '設定しない
        Add("設定しない", New 端数処理Parameter With {.名称 = "設定しない", .端数処理方法 = "設定しない", .端数処理丸め桁 = 0})

        Dim 方法() As String = {"切り上げ", "切り捨て", "四捨五入"}

        Dim 桁D As New Dictionary(Of String, Integer) From {
            {"小数第５位", 4},
            {"小数第４位", 3},
            {"小数第３位", 2},
            {"小数第２位", 1},
            {"小数第１位", 0},
            {"十円未満", -1},
            {"百円未満", -2},
            {"千円未満", -3},
            {"万円未満", -4}
        }

        For Each it In 桁D
            For i As Integer = 0 To 2
                ' All these entries have 自動位下げ True, so 端数処理方法自動位下げ shows them with a leading ※,
                ' e.g. ※四捨五入.
                Dim p As New 端数処理Parameter With {
                    .名称 = $"{it.Key}{方法(i)}",
                    .端数処理方法 = 方法(i),
                    .端数処理丸め桁 = it.Value,
                    .自動位下げ = True
                    }
                Me.Add($"{it.Key}{方法(i)}", p)
            Next
        Next

    End Sub
End Class

''' <summary>
''' Largest name-keyed catalogue: digit-position presets in plain and ※ forms, significant-digit
''' presets in five marked forms, and method-only presets; 設定しない and 処理しない both store method 設定しない
''' with 丸め桁 0.
''' </summary>
Public Class 端数処理ItemsWith有効桁And五捨五入
    Inherits Dictionary(Of String, 端数処理Parameter)

    Public Sub New()
        '設定しない
        Add("設定しない", New 端数処理Parameter With {.名称 = "設定しない", .端数処理方法 = "設定しない", .端数処理丸め桁 = 0})
        Add("処理しない", New 端数処理Parameter With {.名称 = "処理しない", .端数処理方法 = "設定しない", .端数処理丸め桁 = 0})

        ' 五捨五入 appears only in names and keys, and its stored method is JIS四捨五入; the
        ' significant-digit and method-only loops run 0 To 2, so 五捨五入 entries exist only for the
        ' digit-position keys.
        Dim 方法() As String = {"切り上げ", "切り捨て", "四捨五入", "五捨五入"}

        ' 万円未満 and 一万円未満 map to the same -4 but are separate keys, so both names exist in the
        ' dictionary.
        Dim 桁D As New Dictionary(Of String, Integer) From {
            {"小数第５位", 4},
            {"小数第４位", 3},
            {"小数第３位", 2},
            {"小数第２位", 1},
            {"小数第１位", 0},
            {"十円未満", -1},
            {"百円未満", -2},
            {"千円未満", -3},
            {"万円未満", -4},
            {"一万円未満", -4},
            {"十万円未満", -5}
        }

        For Each it In 桁D
            For i As Integer = 0 To 3
                Dim p As New 端数処理Parameter With {
                    .名称 = $"{it.Key}{方法(i)}",
                    .端数処理方法 = If(方法(i) = "五捨五入", "JIS四捨五入", 方法(i)),
                    .端数処理丸め桁 = it.Value
                    }
                ' 桁D values are at most 4, so this sets 有効桁 0 and 丸め有効桁 falls back to 丸め桁.
                If it.Value > 10000 Then
                    p.端数処理有効桁 = it.Value - 10000
                Else
                    p.端数処理有効桁 = 0
                End If

                ' Plain digit-position entries lower automatically only for 五捨五入.
                If 方法(i) = "五捨五入" Then
                    p.自動位下げ = True
                Else
                    p.自動位下げ = False
                End If
                Me.Add($"{it.Key}{方法(i)}", p)
            Next
        Next

        ' The ※ copies set both automatic-lowering flags for every method, e.g. key ※十円未満切り上げ with
        ' 丸め桁 -1.
        For Each it In 桁D
            For i As Integer = 0 To 3

                Dim p As New 端数処理Parameter With {
                    .名称 = $"※{it.Key}{方法(i)}",
                    .端数処理方法 = If(方法(i) = "五捨五入", "JIS四捨五入", 方法(i)),
                    .端数処理丸め桁 = it.Value
                    }
                If it.Value > 10000 Then
                    p.端数処理有効桁 = it.Value - 10000
                Else
                    p.端数処理有効桁 = 0
                End If

                p.自動位下げ = True
                p.端数処理後ゼロ自動位下げ = True

                Me.Add($"※{it.Key}{方法(i)}", p)
            Next
        Next

        ' Each value encodes a significant-digit count as 10000 plus the count, the same form
        ' 丸め有効桁 returns.
        Dim PL As New Dictionary(Of String, Integer) From {
            {"有効４桁", 10004},
            {"有効３桁", 10003},
            {"有効２桁", 10002},
            {"有効１桁", 10001},
            {"有効５桁", 10005},
            {"有効６桁", 10006},
            {"有効７桁", 10007},
            {"有効８桁", 10008},
            {"有効９桁", 10009},
            {"有効１０桁", 10010}
        }

        ' Each key and method yield five entries. A leading ※ means 自動位下げ True, and a trailing ※
        ' or ▲ means 有効桁処理後に小数第３位四捨五入 True; ▲ and trailing ※ entries carry identical settings.
        For Each it In PL
            For i As Integer = 0 To 2
                Dim p As New 端数処理Parameter With {
                    .名称 = $"{it.Key}{方法(i)}",
                    .端数処理方法 = If(方法(i) = "五捨五入", "JIS四捨五入", 方法(i)),
                    .端数処理丸め桁 = it.Value
                    }
                ' Every PL value exceeds 9000, so 有効桁 becomes the count, e.g. 10004 gives 4, and
                ' 丸め有効桁 rebuilds 10004 from it.
                If it.Value > 9000 Then
                    p.端数処理有効桁 = it.Value - 10000
                Else
                    p.端数処理有効桁 = 0
                End If
                ' The 五捨五入 test below decides the final 自動位下げ, which is False for the three
                ' methods looped here.
                p.自動位下げ = True

                p.自動位下げ = False

                If 方法(i) = "五捨五入" Then
                    p.自動位下げ = True
                Else
                    p.自動位下げ = False
                End If
                p.有効桁処理後に小数第３位四捨五入 = False
                Me.Add($"{it.Key}{方法(i)}", p)

                p = New 端数処理Parameter With {
                    .名称 = $"{it.Key}{方法(i)}※",
                    .端数処理方法 = If(方法(i) = "五捨五入", "JIS四捨五入", 方法(i)),
                    .端数処理丸め桁 = it.Value
                    }
                If it.Value > 9000 Then
                    p.端数処理有効桁 = it.Value - 10000
                Else
                    p.端数処理有効桁 = 0
                End If
                p.自動位下げ = True

                p.自動位下げ = False
                If 方法(i) = "五捨五入" Then
                    p.自動位下げ = True
                Else
                    p.自動位下げ = False
                End If

                p.有効桁処理後に小数第３位四捨五入 = True
                Me.Add($"{it.Key}{方法(i)}※", p)

                ' Automatic lowering on, third-decimal rounding off.
                p = New 端数処理Parameter With {
                    .名称 = $"※{it.Key}{方法(i)}",
                    .端数処理方法 = If(方法(i) = "五捨五入", "JIS四捨五入", 方法(i)),
                    .端数処理丸め桁 = it.Value
                    }
                If it.Value > 9000 Then
                    p.端数処理有効桁 = it.Value - 10000
                Else
                    p.端数処理有効桁 = 0
                End If
                p.自動位下げ = True

                p.有効桁処理後に小数第３位四捨五入 = False
                Me.Add($"※{it.Key}{方法(i)}", p)

                p = New 端数処理Parameter With {
                    .名称 = $"{it.Key}{方法(i)}▲",
                    .端数処理方法 = If(方法(i) = "五捨五入", "JIS四捨五入", 方法(i)),
                    .端数処理丸め桁 = it.Value
                    }
                If it.Value > 9000 Then
                    p.端数処理有効桁 = it.Value - 10000
                Else
                    p.端数処理有効桁 = 0
                End If
                p.自動位下げ = True

                p.自動位下げ = False
                If 方法(i) = "五捨五入" Then
                    p.自動位下げ = True
                Else
                    p.自動位下げ = False
                End If

                p.有効桁処理後に小数第３位四捨五入 = True
                Me.Add($"{it.Key}{方法(i)}▲", p)

                p = New 端数処理Parameter With {
                    .名称 = $"※{it.Key}{方法(i)}※",
                    .端数処理方法 = If(方法(i) = "五捨五入", "JIS四捨五入", 方法(i)),
                    .端数処理丸め桁 = it.Value
                    }
                If it.Value > 9000 Then
                    p.端数処理有効桁 = it.Value - 10000
                Else
                    p.端数処理有効桁 = 0
                End If
                p.自動位下げ = True

                p.有効桁処理後に小数第３位四捨五入 = True
                Me.Add($"※{it.Key}{方法(i)}※", p)

            Next
        Next

        Dim sp As 端数処理Parameter

        ' Four-significant-digit 切り上げ with third-decimal rounding, the same settings as 有効４桁切り上げ※
        ' under a ▼ name.
        sp = New 端数処理Parameter With {
            .名称 = $"有効４桁{方法(0)}▼",
            .端数処理方法 = 方法(0),
            .端数処理丸め桁 = 10004,
            .端数処理有効桁 = 4,
            .自動位下げ = False,
            .有効桁処理後に小数第３位四捨五入 = True
        }
        Add($"有効４桁{方法(0)}▼", sp)

        ' Method-only presets have no digit fields, so 丸め有効桁 is 0. The ※ and ▲ forms here share
        ' the same flags, and ▲ here means automatic lowering without third-decimal rounding,
        ' unlike ▲ in the PL loop.
        For i As Integer = 0 To 2
            sp = New 端数処理Parameter With {
                .名称 = $"※{方法(i)}",
                .端数処理方法 = If(方法(i) = "五捨五入", "JIS四捨五入", 方法(i)),
                .端数処理丸め桁 = 0,
                .端数処理有効桁 = 0,
                .自動位下げ = True,
                .有効桁処理後に小数第３位四捨五入 = False
            }
            Add($"※{方法(i)}", sp)

            sp = New 端数処理Parameter With {
                .名称 = $"{方法(i)}▲",
                .端数処理方法 = If(方法(i) = "五捨五入", "JIS四捨五入", 方法(i)),
                .端数処理丸め桁 = 0,
                .端数処理有効桁 = 0,
                .自動位下げ = True,
                .有効桁処理後に小数第３位四捨五入 = False
            }
            Add($"{方法(i)}▲", sp)
        Next

        ' Bare method names with every flag off, keyed by the method text itself.
        For i As Integer = 0 To 2
            sp = New 端数処理Parameter With {
                .名称 = $"{方法(i)}",
                .端数処理方法 = If(方法(i) = "五捨五入", "JIS四捨五入", 方法(i)),
                .端数処理丸め桁 = 0,
                .端数処理有効桁 = 0,
                .自動位下げ = False,
                .端数処理後ゼロ自動位下げ = False,
                .有効桁処理後に小数第３位四捨五入 = False
            }
            Add(方法(i), sp)
        Next

    End Sub

End Class

#End Region

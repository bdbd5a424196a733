' Builds the lookup tables for rounding detail amounts. One table maps each rounding expression to
' its display name: a call of 切り捨て, 切り上げ, 四捨五入 or 五捨五入 with a digit position, or of 有効桁 with a
' digit count. The alias table maps the same display names back to expressions. The constructor
' fills both tables, and Get端数処理Parameter then turns the display names into the list of choices,
' ending with 計算式. Both tables come from the same loops, so a name in one matches an expression in
' the other.
Imports SkClasses
Imports System.Windows.Documents
Imports System.Windows.Controls

Public Class Kihon_ViewModel_明細種類別小数端数処理
    Inherits Kihon_ViewModel_明細種類別端数処理
    ''' <summary>
    ''' Builds the tables in a fixed order. Creat端数関数 and Creatエイリアス関数 each replace their dictionary
    ''' outright, so calling either again discards the earlier entries.
    ''' </summary>
    Public Sub New()
        Call Creat条件式()
        Call Creat端数関数()
        Call Creat条件別端数処理一覧()
        Call Creatエイリアス関数()
    End Sub

    ''' <summary>
    ''' Fills _dicエイリアス with the display name as key and the expression as value. For i = -3 and
    ''' 切り捨て it adds 千円未満切り捨て → 切り捨て(数値, -3) and ※千円未満切り捨て → 切り捨て(数値, -3, '位下げ処理'). That gives 10
    ''' positions × 4 methods × 2 forms = 80 entries, plus 12 有効桁 entries, 92 in all.
    ''' </summary>
    Protected Overrides Sub Creatエイリアス関数()
        _dicエイリアス = New Dictionary(Of String, String)
        With _dicエイリアス
            ' The loop reaches 5, but for that value Case Else makes Continue For move on to the
            ' next method, so i = 5 adds nothing. Negative i names yen places and 0 to 4 name
            ' decimal places.
            For i As Integer = -5 To 5
                For Each 処理 As String In {"切り捨て", "切り上げ", "四捨五入", "五捨五入"}
                    Dim str関数 As String = String.Format("{0}(数値, {1})", 処理, i)
                    Dim str名称 As String
                    Select Case i
                        Case -5
                            str名称 = "十万円未満" & 処理
                        Case -4
                            str名称 = "一万円未満" & 処理
                        Case -3
                            str名称 = "千円未満" & 処理
                        Case -2
                            str名称 = "百円未満" & 処理
                        Case -1
                            str名称 = "十円未満" & 処理
                        Case 0
                            str名称 = "小数第１位" & 処理
                        Case 1
                            str名称 = "小数第２位" & 処理
                        Case 2
                            str名称 = "小数第３位" & 処理
                        Case 3
                            str名称 = "小数第４位" & 処理
                        Case 4
                            str名称 = "小数第５位" & 処理
                        Case Else
                            Continue For
                    End Select
                    ' Each key is unique per position and method, so Add never meets a duplicate
                    ' here; a repeated key would make Add throw ArgumentException.
                    Call .Add(str名称, str関数)

                    str関数 = String.Format("{0}(数値, {1}, '位下げ処理')", 処理, i)
                    Call .Add("※" & str名称, str関数)

                Next
            Next

            For 桁 As Integer = 1 To 4
                For Each 処理 As String In {"切り捨て", "切り上げ", "四捨五入"}
                    ' The placeholders are in reverse order: {1} takes the digit count and {0} the
                    ' method. So 桁 = 2 with 四捨五入 gives 有効桁(数値, 2, '四捨五入').
                    Dim str関数 As String = String.Format("有効桁(数値, {1}, '{0}')", 処理, 桁)
                    Dim str名称 As String
                    Select Case 桁
                        Case 1
                            str名称 = "有効１桁" & 処理
                        Case 2
                            str名称 = "有効２桁" & 処理
                        Case 3
                            str名称 = "有効３桁" & 処理
                        Case 4
                            str名称 = "有効４桁" & 処理
                        Case Else
                            Continue For
                    End Select
                    Call .Add(str名称, str関数)
                Next
            Next

        End With
    End Sub

    ''' <summary>
    ''' Returns one parameter per display name of _dic端数関数, taken from its values and starting with
    ''' 設定しない. It then adds any alias key not already listed, and finally 計算式 as the last choice.
    ''' </summary>
    Public Overrides Function Get端数処理Parameter() As List(Of 端数処理Parameter)
        Dim r As New List(Of 端数処理Parameter)
        Dim dic As New Dictionary(Of String, 端数処理Parameter)
        Try
            For Each kvp As KeyValuePair(Of String, String) In _dic端数関数
                Dim R1 As New 端数処理Parameter
                With R1
                    .名称 = kvp.Value
                End With
                Call r.Add(R1)
                ' dic indexes the names already listed. A repeated display name would make Add
                ' throw, and the method would then return an empty list.
                Call dic.Add(R1.名称, R1)
            Next

            For Each kvp As KeyValuePair(Of String, String) In _dicエイリアス
                If dic.ContainsKey(kvp.Key) = False Then
                    Dim R1 As New 端数処理Parameter
                    With R1
                        .名称 = kvp.Key
                    End With
                    Call r.Add(R1)
                End If
            Next
            Call r.Add(New 端数処理Parameter With {.名称 = "計算式"})

        Catch ex As Exception
            ' On any failure the caller gets an empty list, never a partly built one.
            Return New List(Of 端数処理Parameter)
        End Try
        Return r
    End Function

    ''' <summary>
    ''' Fills _dic端数関数 in the opposite direction to the alias table, with the expression as key and
    ''' the display name as value. It holds 設定しない first, then 40 plain expressions, then 40 '位下げ処理'
    ''' expressions whose names start with ※, then 12 有効桁 expressions, 93 in all.
    ''' </summary>
    Protected Overrides Sub Creat端数関数()
        _dic端数関数 = New Dictionary(Of String, String)
        ' This entry maps to itself, so the no-rounding choice has the same text as both key and
        ' display name.
        Call _dic端数関数.Add("設定しない", "設定しない")

        With _dic端数関数
            For i As Integer = -5 To 5
                For Each 処理 As String In {"切り捨て", "切り上げ", "四捨五入", "五捨五入"}
                    Dim str関数 As String = String.Format("{0}(数値, {1})", 処理, i)
                    Dim str名称 As String
                    Select Case i
                        Case -5
                            str名称 = "十万円未満" & 処理
                        Case -4
                            str名称 = "一万円未満" & 処理
                        Case -3
                            str名称 = "千円未満" & 処理
                        Case -2
                            str名称 = "百円未満" & 処理
                        Case -1
                            str名称 = "十円未満" & 処理
                        Case 0
                            str名称 = "小数第１位" & 処理
                        Case 1
                            str名称 = "小数第２位" & 処理
                        Case 2
                            str名称 = "小数第３位" & 処理
                        Case 3
                            str名称 = "小数第４位" & 処理
                        Case 4
                            str名称 = "小数第５位" & 処理
                        Case Else
                            Continue For
                    End Select
                    Call .Add(str関数, str名称)
                Next
            Next

            ' Uses the same positions as above, including the skip at i = 5. The third argument
            ' '位下げ処理' and the ※ prefix set these apart from the plain entries, e.g. 四捨五入(数値, 1,
            ' '位下げ処理') → ※小数第２位四捨五入.
            For i As Integer = -5 To 5
                For Each 処理 As String In {"切り捨て", "切り上げ", "四捨五入", "五捨五入"}
                    Dim str関数 As String = String.Format("{0}(数値, {1}, '位下げ処理')", 処理, i)
                    Dim str名称 As String
                    Select Case i
                        Case -5
                            str名称 = "十万円未満" & 処理
                        Case -4
                            str名称 = "一万円未満" & 処理
                        Case -3
                            str名称 = "千円未満" & 処理
                        Case -2
                            str名称 = "百円未満" & 処理
                        Case -1
                            str名称 = "十円未満" & 処理
                        Case 0
                            str名称 = "小数第１位" & 処理
                        Case 1
                            str名称 = "小数第２位" & 処理
                        Case 2
                            str名称 = "小数第３位" & 処理
                        Case 3
                            str名称 = "小数第４位" & 処理
                        Case 4
                            str名称 = "小数第５位" & 処理
                        Case Else
                            Continue For
                    End Select
                    Call .Add(str関数, "※" & str名称)
                Next
            Next

            For 桁 As Integer = 1 To 4
                For Each 処理 As String In {"切り捨て", "切り上げ", "四捨五入"}
                    Dim str関数 As String = String.Format("有効桁(数値, {1}, '{0}')", 処理, 桁)
                    Dim str名称 As String
                    Select Case 桁
                        Case 1
                            str名称 = "有効１桁" & 処理
                        Case 2
                            str名称 = "有効２桁" & 処理
                        Case 3
                            str名称 = "有効３桁" & 処理
                        Case 4
                            str名称 = "有効４桁" & 処理
                        Case Else
                            Continue For
                    End Select
                    Call .Add(str関数, str名称)
                Next
            Next

        End With

    End Sub

End Class

' Builds the list of 歩掛 year entries that the window offers for the selected ordering party, and
' wires up the command that opens the 歩掛 detail view. The list starts from the view model's
' year-only rows and is narrowed by a chain of Where filters chosen from the party's display, year
' and month rules and from the 単価適用日, which is held as a yyyyMM integer. The filters stay deferred
' until the rows are copied out, so any filter object configured along the way must keep its
' settings until then. The result is returned with a default 歩掛年月日, which is set only when the
' party names a 基準_単価名.
Option Explicit On

Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports GrapeCity.Windows.SpreadGrid.Designer
Imports H2.Kihon.H2KihonFunctions
Imports H2.Kihon.SpreadCellstyle
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.WPF.Converters
Imports Microsoft.VisualBasic.ApplicationServices
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkFunc
Imports SkClasses.Common.SkSystem
Imports SkClasses.WPF
Imports SkClasses.WPF.Common.SkCommonWpfFunc
Imports SkClasses.WPF.View
Imports SkClasses.WPF.ViewModel

Partial Public Class Kihon_View
    Inherits Window

    Private Function Create歩掛年度表示リストAnd歩掛年月日(ByVal selected発注者 As row_HaccyuusyaMaster, ByVal selected単価適用日 As Integer, ByVal selected歩掛年月日 As Date, ByVal culinfoseireki As Globalization.CultureInfo) As (List(Of Row_歩掛年月日), Date?)

        ' Stays Nothing unless the 基準_単価名 branch finds a matching row, so callers get a default
        ' date from that branch only.
        Dim wp_selected歩掛年月日 As Date? = Nothing

        ' The Select wraps the source in a lazy query, so every Where added below runs only when
        ' ToList is called after the branches.
        Dim lst歩掛年度 As IEnumerable(Of Row_歩掛年月日) = _Kihon_ViewModel_歩掛年月日.lst歩掛年度のみ.Select(Function(c) c)

        If Not String.IsNullOrWhiteSpace(selected発注者.基準_単価名) Then
            ' A Date compared with Nothing tests for its default value, so a row is looked up only
            ' when the caller passed no date; no other filtering is applied in this branch.
            If selected歩掛年月日 = Nothing Then
                Dim row歩掛年月日 As Row_歩掛年月日 = lst歩掛年度.Where(AddressOf 基準_単価名で抽出).FirstOrDefault()
                If row歩掛年月日 IsNot Nothing Then
                    wp_selected歩掛年月日 = row歩掛年月日.歩掛年月日
                End If
            End If
        ElseIf (Not String.IsNullOrWhiteSpace(selected発注者.表示設定_ルール) AndAlso selected発注者.表示設定_ルール.StartsWith("広島市")) Or
        selected発注者.歩掛年月ルール = "広島県農林" Then
            ' The 単価適用日 is a yyyyMM number, so for example 201508 and 201509 fall in this range
            ' and 201510 does not.
            If 201508 <= selected単価適用日 And selected単価適用日 <= 201509 Then
                lst歩掛年度 = lst歩掛年度.Where(Function(a) a.表示区分 = "広島市")
            ElseIf 201504 <= selected単価適用日 And selected単価適用日 <= 201507 Then
                lst歩掛年度 = lst歩掛年度.Where(Function(a) a.歩掛年度 = "平成26年度 (平成27年4月改訂)" Or a.歩掛年度 = "平成26年度")
            Else
                If selected発注者.歩掛年度ルール = "広島市委託" Or
                    selected発注者.歩掛年月ルール = "広島県農林" Then
                    Dim tmp単価適用日 As Integer = _Kihon_ViewModel.Selected_単価適用日
                    ' The upper bound is 201711 for 広島市委託 and 0 for 広島県農林, so for 広島県農林 only a
                    ' 単価適用日 of 0 takes this branch.
                    If 0 <= tmp単価適用日 _
                        AndAlso tmp単価適用日 <= If(selected発注者.歩掛年度ルール = "広島市委託", 201711, 0) Then

                        lst歩掛年度 = lst歩掛年度.Where(Function(a) a.表示区分.Contains("全て") _
                                                          And a.表示区分 <> "広島市委託" _
                                                          And a.表示区分 <> "広島県農林")

                    Else
                        Dim dateTime単価適用日 As Date
                        ' Builds a yyyy/MM/01 string from the first six digits, for example 201912
                        ' gives 2019/12/01; if parsing fails the whole method returns two Nothing
                        ' values.
                        If Date.TryParse($"{_Kihon_ViewModel.Selected_単価適用日.ToString().Substring(0, 4)}/{_Kihon_ViewModel.Selected_単価適用日.ToString().Substring(4, 2)}/01", culinfoseireki, Globalization.DateTimeStyles.AssumeLocal, dateTime単価適用日) = False Then
                            Return (Nothing, Nothing)
                        End If
                        Dim b_月特定 As Boolean = False
                        If selected発注者.歩掛年度ルール = "広島市委託" Then
                            If dateTime単価適用日.Year = 2019 Then
                                ' In 2019 the window for 広島市委託 runs through July, while in other
                                ' years it stops at June; December counts in both cases.
                                b_月特定 = dateTime単価適用日.Month = 12 Or (1 <= dateTime単価適用日.Month And dateTime単価適用日.Month <= 7)
                            Else
                                b_月特定 = dateTime単価適用日.Month = 12 Or (1 <= dateTime単価適用日.Month And dateTime単価適用日.Month <= 6)
                            End If
                        ElseIf selected発注者.歩掛年月ルール = "広島県農林" Then
                            If (dateTime単価適用日.Year = 2019 And dateTime単価適用日.Month = 10) Then
                                b_月特定 = True
                            End If
                        End If
                        If b_月特定 Then

                            Dim str発注者区分 As String = ""
                            Dim date大小期限 As Date
                            Dim date開始期限 As Date
                            If selected発注者.歩掛年度ルール = "広島市委託" Then
                                Dim year As Integer
                                ' The window opens in October of the year before the 単価適用日 unless
                                ' that date is itself in December: 201912 gives 2019/10/01 to
                                ' 2020/03/31, and 201906 gives 2018/10/01 to 2019/03/31.
                                If dateTime単価適用日.Month = 12 Then
                                    year = dateTime単価適用日.Year
                                Else
                                    year = dateTime単価適用日.Year - 1
                                End If
                                '２０１７年１０月～２０１８年３月末までと　２０１８年１０月～２０１９年３月末まで
                                date大小期限 = New Date(year, 10, 1)
                                date開始期限 = New Date(year + 1, 3, 31)
                                str発注者区分 = "広島市委託"
                                ' Set条件 stores the window on a shared filter object whose 歩掛年月チェック
                                ' is run lazily by the following Where, so these settings must not
                                ' change before the list is enumerated.
                                Instance_歩掛年度_抽出.master_歩掛年度_Hj.Set条件(date大小期限, date開始期限, str発注者区分)
                                lst歩掛年度 = lst歩掛年度.Where(AddressOf Instance_歩掛年度_抽出.master_歩掛年度_Hj.歩掛年月チェック)

                                '◆広島県農林　契約日以降確定　→　２０１９／０３／２２ から ２０１９／１０／１５ （消費増税日）
                            ElseIf selected発注者.歩掛年月ルール = "広島県農林" Then

                                date大小期限 = New Date(2019, 3, 22)
                                date開始期限 = New Date(2019, 10, 15)
                                str発注者区分 = "広島県農林"
                                Instance_歩掛年度_抽出.master_歩掛年度_HK.Set条件(date大小期限, date開始期限, str発注者区分)
                                lst歩掛年度 = lst歩掛年度.Where(AddressOf Instance_歩掛年度_抽出.master_歩掛年度_HK.歩掛年月チェック)

                            End If
                        Else
                            lst歩掛年度 = lst歩掛年度.Where(Function(a) (a.表示区分.Contains("全て") Or a.表示区分 = "広島市委託") _
                                                             And a.表示区分 <> "全て,広島県,広島市")
                        End If

                    End If
                Else
                    ' This path is reached only when 表示設定_ルール starts with 広島市, so the StartsWith
                    ' calls below never see a blank rule.
                    If selected単価適用日 >= 201707 Then
                        If selected発注者.表示設定_ルール.StartsWith("広島市水道") Then
                            lst歩掛年度 = lst歩掛年度.Where(Function(a) a.表示区分.Contains("全て") Or a.表示区分 = "広島市水道")
                        Else
                            lst歩掛年度 = lst歩掛年度.Where(Function(a) a.表示区分.Contains("全て") Or a.表示区分 = "広島市令和04年度 (令和05年5月改訂)")
                        End If
                    Else
                        If selected発注者.表示設定_ルール.StartsWith("広島市水道") Then
                            lst歩掛年度 = lst歩掛年度.Where(Function(a) a.表示区分 = "全て" Or a.表示区分 = "広島市水道" Or a.歩掛年度.Contains("月改訂"))
                        Else
                            lst歩掛年度 = lst歩掛年度.Where(Function(a) a.表示区分 = "全て" Or a.歩掛年度.Contains("月改訂"))
                        End If
                    End If
                End If
            End If
        ElseIf Not String.IsNullOrWhiteSpace(selected発注者.表示設定_ルール) AndAlso (selected発注者.表示設定_ルール.StartsWith("広島県") Or
        selected発注者.表示設定_ルール.StartsWith("岡山")) Then
            lst歩掛年度 = lst歩掛年度.Where(Function(a) a.表示区分.Contains("全て"))
        ElseIf (Not String.IsNullOrWhiteSpace(selected発注者.表示設定_ルール) AndAlso selected発注者.表示設定_ルール = "上水早着版") Or
            selected発注者.表示設定_ルール = "三原市_単価適用日_2016/04以降319パッケージ版" Or
           selected発注者.表示設定_ルール = "福山市_単価適用日_2016/04以降319パッケージ版" Then
            lst歩掛年度 = lst歩掛年度.Where(Function(a) a.表示区分 = "全て" Or a.表示区分 = "上水早着版")
        ElseIf selected発注者.歩掛年度ルール = "国交省" Or
            selected発注者.歩掛年度ルール = "画面指定" Or
            String.IsNullOrEmpty(selected発注者.歩掛年度ルール) Then
            If selected発注者.歩掛年度ルール = "国交省" Then
                lst歩掛年度 = lst歩掛年度.Where(Function(a) a.表示区分.Contains("全て") Or a.表示区分.Contains("国交省"))
            Else
                lst歩掛年度 = lst歩掛年度.Where(Function(a) a.表示区分 = "全て")
            End If

            ' Applies only when the 単価適用日 ends in 03, the March month; for example 202303 is
            ' formatted as 2023/03/01.
            If _Kihon_ViewModel.Selected_単価適用日.ToString.EndsWith("03") Then

                Dim lstDisp = New List(Of String)

                Dim sm As New SkStringMath.SkStringMath
                Dim date単価適用日 As Date = Date.Parse(Format(_Kihon_ViewModel.Selected_単価適用日, "0000/00/'01'"), culinfoseireki)
                ' The four allowed labels are the formatter's year label for this date, that label
                ' with 10月版, the label one year later with 国交省暫定版, and the plain label one year
                ' later. Rows are then matched on DispLabel.
                lstDisp.Add(sm.Date_Time("四月始和暦年度", date単価適用日))
                lstDisp.Add(sm.Date_Time("四月始和暦年度", date単価適用日) & " 10月版")
                lstDisp.Add(sm.Date_Time("四月始和暦年度", date単価適用日.AddYears(1)) & " 国交省暫定版")
                lstDisp.Add(sm.Date_Time("四月始和暦年度", date単価適用日.AddYears(1)))

                lst歩掛年度 = lst歩掛年度.Where(Function(a) lstDisp.Contains(a.DispLabel))

            End If

        Else
            lst歩掛年度 = lst歩掛年度.Where(Function(a) a.表示区分 = "全て")
        End If

        ' Each filtered row goes through Clone into a new list, and the removal and relabeling
        ' below work on that list.
        Dim lst歩掛年度_Clone As List(Of Row_歩掛年月日) = New List(Of Row_歩掛年月日)
        For Each row_Item As Row_歩掛年月日 In lst歩掛年度.ToList()
            lst歩掛年度_Clone.Add(row_Item.Clone)
        Next
        ' For 広島市委託, a 広島市委託 row wins over any other row with the same 歩掛年月日. Rows are collected
        ' first and removed afterward because removing from a list during For Each over it throws;
        ' a row collected twice is simply not found again.
        If selected発注者.歩掛年度ルール = "広島市委託" Then
            Dim lst歩掛年度_Del As New List(Of Row_歩掛年月日)
            For Each row_Base As Row_歩掛年月日 In lst歩掛年度_Clone
                If row_Base.表示区分 = "広島市委託" Then
                    For Each row_歩掛年月日_Each As Row_歩掛年月日 In lst歩掛年度_Clone
                        If row_Base.歩掛年月日 = row_歩掛年月日_Each.歩掛年月日 Then
                            If row_Base.表示区分 <> row_歩掛年月日_Each.表示区分 Then
                                lst歩掛年度_Del.Add(row_歩掛年月日_Each)
                            End If
                        End If
                    Next
                End If
            Next
            For Each row_del In lst歩掛年度_Del
                lst歩掛年度_Clone.Remove(row_del)
            Next
        End If

        Select Case selected発注者.表示設定_ルール
            Case "福山市_単価適用日_2016/04以降319パッケージ版"
                Dim sm As New SkStringMath.SkStringMath
                Dim dte As Date
                ' Appending 01 and formatting the number gives a date string, for example 201604
                ' becomes 20160401 and then 2016/04/01.
                If Date.TryParse(Format(CInt(CStr(selected単価適用日) & "01"), "0000/00/00"), culinfoseireki, Globalization.DateTimeStyles.AssumeLocal, dte) Then
                    Dim disp和暦年度1 As String = sm.Date_Time("四月始和暦年度", dte)
                    Dim disp和暦年度2 As String = sm.Date_Time("四月始和暦年度", dte.AddYears(-1))
                    Dim 年4月度 = disp和暦年度1.Replace("年度", "年4月度")
                    ' The row labeled with the current year gets (年4月度(改訂1)), and the row for the
                    ' year before gets (年4月度), after which the loop stops. A current-year row
                    ' listed after the previous-year row is therefore left unchanged.
                    For Each row In lst歩掛年度_Clone
                        Dim label = row.DispLabel
                        If label = disp和暦年度1 Then
                            row.DispLabel = row.DispLabel & "(" & 年4月度 & "(改訂1))"
                        ElseIf label = disp和暦年度2 Then
                            row.DispLabel = row.DispLabel & "(" & 年4月度 & ")"
                            Exit For
                        End If
                    Next
                End If
        End Select


        Return (lst歩掛年度_Clone, wp_selected歩掛年月日)

    End Function


    ''' <summary>
    ''' Shared across all windows; it must be assigned before BukakariSyosaiInitialize runs, because
    ''' that method builds its binding from this field.
    ''' </summary>
    Public Shared BukakariSyosaiOpenCommand As RoutedCommand
    Private Sub BukakariSyosaiInitialize()
        ' The binding routes the command to the execute handler, and WPF enables or disables
        ' Button_BukaSyosai according to CanBukakariSyosaiOpenExecute.
        Dim BukakariSyosaiOpenBinding As New CommandBinding(BukakariSyosaiOpenCommand, AddressOf BukakariSyosaiOpenCommandExecute, AddressOf CanBukakariSyosaiOpenExecute)
        Me.CommandBindings.Add(BukakariSyosaiOpenBinding)
        Button_BukaSyosai.Command = BukakariSyosaiOpenCommand
    End Sub

End Class

' Builds the selection lists and alias-function records for the calculation-settings view model.
' Most of them come from the T430 and T400 tables already held in _dataset_Sonota, so that dataset
' must be filled before any of these methods is called. T430 rows are picked by category, No and
' Type and ordered by L003_行. T400 rows of the same category carry user data that is matched to
' T430 rows by row number plus name. Per-row visibility goes through リスト表示判定, which reads the
' M900_M_予備1 text. The harbour list instead fills fresh standard and user datasets on every call.
Option Strict Off
Imports System.ComponentModel

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements INotifyPropertyChanged, IDisposable

#Region "Property"

#End Region

#Region "Get_選択リスト"
    Private Function Get_エイリアス関数(strエイリアス関数Data As String) As List(Of Kihon_Model.AliasFunction)

        ' The query is deferred, so the Count check below enumerates T430 again; T400 rows, by
        ' contrast, are copied into a list right away.
        Dim エイリアス関数List As IOrderedEnumerable(Of H2Classes.Model.DataSet_Sonota.T430Row) =
                _dataset_Sonota.T430.Where(Function(a) a.A000_区分 = "ｴｲﾘｱｽ関数").OrderBy(Function(a) a.L003_行)

        Dim listData As List(Of H2Classes.Model.DataSet_Sonota.T400Row) = _dataset_Sonota.T400.
                                                                                Where(Function(a) a.A000_名称_区分 = "ｴｲﾘｱｽ関数").
                                                                                OrderBy(Function(a) a.L003_行).
                                                                                ToList

        ' Both dictionaries are keyed as row number, underscore, name; for example, row 3 with
        ' list data ABC gives "3_ABC". Two T400 rows producing the same key make Add throw, and
        ' the Catch passes that exception on.
        Dim dicUser As New Dictionary(Of String, String)
        Dim dicSetsuMei As New Dictionary(Of String, String)
        Dim Sksd As New SkClasses.Common.SkStringMath.SkStringData

        Dim lstValue As New List(Of Kihon_Model.AliasFunction)

        Try
            ' With no alias rows in T430 the result is empty, even when T400 holds user entries.
            If エイリアス関数List.Count = 0 Then
                Return lstValue
            End If

            ' A Nothing argument is treated as empty so the Contains checks below cannot throw.
            If strエイリアス関数Data Is Nothing Then
                strエイリアス関数Data = ""
            End If

            For Each row As H2Classes.Model.DataSet_Sonota.T400Row In listData
                ' A T400 row lacking either its note or its list data adds no user formula and no
                ' description.
                If row.IsM010_備考Null() = True OrElse row.IsA010_リストデータNull() = True Then
                    Continue For
                End If

                dicUser.Add(row.L003_行 & "_" & row.A010_リストデータ, row.M010_備考)

                ' A description is taken only when the spare text contains "説明=". Its value is
                ' read with PrmGet under the key 説明.
                If row.IsM900_M_予備1Null = False AndAlso row.M900_M_予備1.Contains("説明=") = True Then
                    dicSetsuMei.Add(row.L003_行 & "_" & row.A010_リストデータ, Sksd.PrmGet(row.M900_M_予備1, "説明"))
                End If
            Next

            For Each Row As H2Classes.Model.DataSet_Sonota.T430Row In エイリアス関数List
                ' A T430 row without a function name or a formula yields no record, so row numbers
                ' in the result may have gaps.
                If Row.IsA010_関数Null() = True OrElse Row.IsM010_定数_関数式_エイリアス関数_ユーザー関数Null() = True Then
                    Continue For
                End If

                Dim data As New Kihon_Model.AliasFunction
                With data
                    .L003_Index = Row.L003_行
                    .関数変数名 = Row.A010_関数
                    .計算式 = Row.M010_定数_関数式_エイリアス関数_ユーザー関数

                    ' The lookup builds the key the same way as dicUser, so a T400 row matches
                    ' only when its row number and list data equal this row's number and function
                    ' name.
                    If dicUser.ContainsKey(Row.L003_行 & "_" & Row.A010_関数) = True Then
                        .ユーザー計算式 = dicUser.Item(Row.L003_行 & "_" & Row.A010_関数)
                    Else
                        .ユーザー計算式 = ""
                    End If

                    ' The key prefix is ｴﾘｱｽ関数 followed by the row number; row 5 checks for
                    ' "ｴﾘｱｽ関数5=". The trailing "=" keeps row 1 from matching "ｴﾘｱｽ関数11=". When the
                    ' key is absent, 設計書計算式 keeps its default.
                    If strエイリアス関数Data.Contains("ｴﾘｱｽ関数" & Row.L003_行 & "=") = True Then
                        .設計書計算式 = Sksd.PrmGet(strエイリアス関数Data, "ｴﾘｱｽ関数" & Row.L003_行)
                    End If

                    If strエイリアス関数Data.Contains("ｴﾘｱｽ関数Lock" & Row.L003_行 & "=") = True Then
                        ' Only the exact value "1" locks the row; any other value, or a missing
                        ' key, leaves it unlocked.
                        If Sksd.PrmGet(strエイリアス関数Data, "ｴﾘｱｽ関数Lock" & Row.L003_行) = "1" Then
                            .Locked = True
                        Else
                            .Locked = False
                        End If
                    Else
                        .Locked = False
                    End If

                    ' The description comes from the T400 説明 parameter first, then the row's help
                    ' context, then an empty string.
                    If dicSetsuMei.ContainsKey(Row.L003_行 & "_" & Row.A010_関数) = True Then
                        .説明 = dicSetsuMei.Item(Row.L003_行 & "_" & Row.A010_関数)
                    ElseIf Row.IsM020_ヘルプコンテキストNull() = False Then
                        .説明 = Row.M020_ヘルプコンテキスト
                    Else
                        .説明 = ""
                    End If

                    If Row.IsM900_M_予備1Null = False Then
                        data.Set表示設定(Row.M900_M_予備1)
                    End If
                End With

                lstValue.Add(data)
            Next

            Return lstValue

        Catch ex As Exception
            ' A bare Throw rethrows and keeps the original stack trace.
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Turns T430 rows into combo items. ID列 and Name列 each pick a column by code: L003, A010 or
    ''' A011. A010 and A011 fall back to the row number when null. An unrecognised ID列 skips every
    ''' row and returns an empty list, while an unrecognised Name列 copies the ID.
    ''' </summary>
    Private Function Get_選択リストFromT430(ByVal A000_区分 As String, L000_No As Integer, I000_Type As Short,
                                        L003Min As Integer, L003Max As Integer,
                                        ID列 As String, Name列 As String, Optional 表示P区分 As String = "", Optional リスト区分 As リスト表示区分 = リスト表示区分.すべて) As List(Of combo)

        Dim lstValue As New List(Of combo)
        Dim dmSK As New H2Classes.Model.DataManager_Sonota(Global_Variable.CS_Sonota)

        Dim Dataset_src As IEnumerable(Of H2Classes.Model.DataSet_Sonota.T430Row) =
                _dataset_Sonota.T430.Where(Function(a) a.A000_区分 = A000_区分 AndAlso a.L000_No = L000_No AndAlso a.I000_Type = I000_Type)

        ' A negative bound switches that side of the filter off. For example, L003Min = 1 and
        ' L003Max = 5 keep rows 1 through 5 inclusive.
        If L003Min >= 0 Then
            Dataset_src = Dataset_src.Where(Function(a) a.L003_行 >= L003Min)
        End If
        If L003Max >= 0 Then
            Dataset_src = Dataset_src.Where(Function(a) a.L003_行 <= L003Max)
        End If

        ' Sorting happens after both range filters.
        Dataset_src = Dataset_src.OrderBy(Function(a) a.L003_行)

        For Each Row As H2Classes.Model.DataSet_Sonota.T430Row In Dataset_src
            Dim cc As New combo
            With cc
                Select Case ID列
                    Case "L003"
                        .ID = Row.L003_行
                    Case "A010"
                        If Row.IsA010_関数Null = True Then
                            .ID = Row.L003_行
                        Else
                            .ID = Row.A010_関数
                        End If
                    Case "A011"
                        If Row.IsA011_フォーマットNull = True Then
                            .ID = Row.L003_行
                        Else
                            .ID = Row.A011_フォーマット
                        End If
                    Case Else
                        Continue For
                End Select

                Select Case Name列
                    Case "L003"
                        .Name = Row.L003_行
                    Case "A010"
                        If Row.IsA010_関数Null = True Then
                            .Name = Row.L003_行
                        Else
                            .Name = Row.A010_関数
                        End If
                    Case "A011"
                        If Row.IsA011_フォーマットNull = True Then
                            .Name = Row.L003_行
                        Else
                            .Name = Row.A011_フォーマット
                        End If
                    Case Else
                        .Name = .ID
                End Select
            End With
            ' Rows without spare text are never filtered out. When 表示P区分 is blank, the filter
            ' still runs if リスト区分 is anything other than すべて, and it is passed the blank value.
            If Not String.IsNullOrWhiteSpace(表示P区分) Then
                If Row.IsM900_M_予備1Null = False Then
                    If Not リスト表示判定(Row.M900_M_予備1, 表示P区分, リスト区分) Then
                        Continue For
                    End If
                End If
            Else
                If Not リスト区分 = リスト表示区分.すべて Then
                    If Row.IsM900_M_予備1Null = False Then
                        If Not リスト表示判定(Row.M900_M_予備1, 表示P区分, リスト区分) Then
                            Continue For
                        End If
                    End If
                End If
            End If
            lstValue.Add(cc)
        Next

        Return lstValue

    End Function
    ''' <summary>
    ''' Passes -1 for both bounds, so every row number is kept.
    ''' </summary>
    Private Function Get_選択リストFromT430(ByVal A000_区分 As String, L000_No As Integer, I000_Type As Short,
                                        ID列 As String, Name列 As String, Optional 表示P区分 As String = "", Optional リスト区分 As リスト表示区分 = リスト表示区分.すべて) As List(Of combo)

        Return Get_選択リストFromT430(A000_区分, L000_No, I000_Type,
                                      -1, -1, ID列, Name列, 表示P区分, リスト区分)

    End Function
    ''' <summary>
    ''' Turns T400 rows of one category into combo items, with the same column-code scheme as the
    ''' T430 version but using L003, A010 and M010.
    ''' </summary>
    Private Function Get_選択リストFromT400(strKubun As String,
                                        ID列 As String, Name列 As String, Optional 表示P区分 As String = "", Optional リスト区分 As リスト表示区分 = リスト表示区分.すべて) As List(Of combo)

        Dim lstValue As New List(Of combo)
        Dim dmSK As New H2Classes.Model.DataManager_Sonota(Global_Variable.CS_Sonota)
        Dim Dataset_src As IOrderedEnumerable(Of H2Classes.Model.DataSet_Sonota.T400Row) =
            _dataset_Sonota.T400.Where(Function(a) a.A000_名称_区分 = strKubun).OrderBy(Function(a) a.L003_行)

        For Each Row As H2Classes.Model.DataSet_Sonota.T400Row In Dataset_src
            ' For the 有効桁数 category only rows below 10 are used. Their L003 ID is shifted by 10,
            ' so row 3 becomes ID 13, and an A010 name gets a 有効 prefix, so "3" becomes "有効3".
            If strKubun = "有効桁数" Then
                If Row.L003_行 >= 10 Then
                    Continue For
                End If
            End If
            Dim cc As New combo
            With cc
                Select Case ID列
                    Case "L003"
                        If strKubun = "有効桁数" Then
                            .ID = Row.L003_行 + 10
                        Else
                            .ID = Row.L003_行
                        End If

                    Case "A010"
                        If Row.IsA010_リストデータNull = True Then
                            .ID = Row.L003_行
                        Else
                            .ID = Row.A010_リストデータ
                        End If
                    Case "M010"
                        If Row.IsM010_備考Null = True Then
                            .ID = Row.L003_行
                        Else
                            .ID = Row.M010_備考
                        End If
                    Case Else
                        Continue For
                End Select

                Select Case Name列
                    Case "L003"
                        .Name = Row.L003_行
                    Case "A010"
                        If Row.IsA010_リストデータNull = True Then
                            .Name = Row.L003_行
                        Else
                            If strKubun = "有効桁数" Then
                                .Name = "有効" & Row.A010_リストデータ
                            Else
                                .Name = Row.A010_リストデータ
                            End If

                        End If
                    Case "M010"
                        If Row.IsM010_備考Null = True Then
                            .Name = Row.L003_行
                        Else
                            .Name = Row.M010_備考
                        End If
                    Case Else
                        .Name = .ID

                End Select

            End With
            ' Unlike the T430 version, リスト区分 alone never filters here; the visibility test runs
            ' only when 表示P区分 is given.
            If Not String.IsNullOrWhiteSpace(表示P区分) Then
                If Row.IsM900_M_予備1Null = False Then
                    If Not リスト表示判定(Row.M900_M_予備1, 表示P区分, リスト区分) Then
                        Continue For
                    End If
                End If
            End If

            lstValue.Add(cc)
        Next

        Return lstValue

    End Function

    ''' <summary>
    ''' Builds the rounding choices from alias rows numbered below 100. No sort is applied, so they
    ''' follow table order after two fixed entries: a blank one and 処理しない, both with method 処理しない.
    ''' </summary>
    Public Function Get_端数処理選択リストFromT430(ByVal str設定 As String) As List(Of 端数処理Parameter)

        Dim lstData As New List(Of H2Classes.Model.DataSet_Sonota.T430Row)
        Dim dmSK As New H2Classes.Model.DataManager_Sonota(Global_Variable.CS_Sonota)
        Dim Dataset_src As IEnumerable(Of H2Classes.Model.DataSet_Sonota.T430Row) =
            _dataset_Sonota.T430.Where(Function(a) a.A000_区分 = "ｴｲﾘｱｽ関数" AndAlso
                                       a.L003_行 < 100)

        Dim lstValue As New List(Of 端数処理Parameter)
        lstValue.Add(New 端数処理Parameter With {.名称 = "", .端数処理方法 = "処理しない"})
        lstValue.Add(New 端数処理Parameter With {.名称 = "処理しない", .端数処理方法 = "処理しない"})

        For Each Row As H2Classes.Model.DataSet_Sonota.T430Row In Dataset_src
            If Row.IsA010_関数Null = True Then Continue For
            Dim strTtl別 As String = Row.A010_関数
            If Row.IsM010_定数_関数式_エイリアス関数_ユーザー関数Null Then Continue For
            Dim str設計式 As String = Row.M010_定数_関数式_エイリアス関数_ユーザー関数

            Dim cc As New 端数処理Parameter

            cc.名称 = strTtl別
            ' Select Case True takes the first match, so a formula containing both 四捨五入 and 切り捨て
            ' is treated as 四捨五入.
            Select Case True
                Case str設計式.Contains("四捨五入")
                    cc.端数処理方法 = "四捨五入"
                Case str設計式.Contains("切り上げ")
                    cc.端数処理方法 = "切り上げ"
                Case str設計式.Contains("切り捨て")
                    cc.端数処理方法 = "切り捨て"
                Case Else
                    cc.端数処理方法 = "処理しない"
            End Select

            Dim 桁 As Integer
            ' Appending "," guarantees that index 1 exists after Split. "有効桁,3" gives 有効桁 3 and
            ' 丸め桁 0. A formula with no comma leaves index 1 empty, so parsing fails and the
            ' defaults -1 and 0 apply.
            If str設計式.Trim.StartsWith("有効桁") Then
                If Integer.TryParse(Split(str設計式 & ",", ",")(1), 桁) Then
                    cc.端数処理有効桁 = 桁
                Else
                    cc.端数処理有効桁 = -1
                End If
                cc.端数処理丸め桁 = 0
            Else
                cc.端数処理有効桁 = -1
                If Integer.TryParse(Split(str設計式 & ",", ",")(1), 桁) Then
                    cc.端数処理丸め桁 = 桁
                Else
                    cc.端数処理丸め桁 = 0
                End If
            End If

            ' The match includes the single quotes around 位下げ処理.
            cc.自動位下げ = str設計式.Contains("'位下げ処理'")
            lstValue.Add(cc)

        Next

        Return lstValue

    End Function
    ''' <summary>
    ''' Produces the same list by the same steps as the overload that takes str設定.
    ''' </summary>
    Public Function Get_端数処理選択リストFromT430() As List(Of 端数処理Parameter)

        Dim lstData As New List(Of H2Classes.Model.DataSet_Sonota.T430Row)
        Dim dmSK As New H2Classes.Model.DataManager_Sonota(Global_Variable.CS_Sonota)
        Dim Dataset_src As IEnumerable(Of H2Classes.Model.DataSet_Sonota.T430Row) =
            _dataset_Sonota.T430.Where(Function(a) a.A000_区分 = "ｴｲﾘｱｽ関数" AndAlso
                                       a.L003_行 < 100)

        Dim lstValue As New List(Of 端数処理Parameter)
        lstValue.Add(New 端数処理Parameter With {.名称 = "", .端数処理方法 = "処理しない"})
        lstValue.Add(New 端数処理Parameter With {.名称 = "処理しない", .端数処理方法 = "処理しない"})

        For Each Row As H2Classes.Model.DataSet_Sonota.T430Row In Dataset_src
            If Row.IsA010_関数Null = True Then Continue For
            Dim strTtl別 As String = Row.A010_関数
            If Row.IsM010_定数_関数式_エイリアス関数_ユーザー関数Null Then Continue For
            Dim str設計式 As String = Row.M010_定数_関数式_エイリアス関数_ユーザー関数

            Dim cc As New 端数処理Parameter

            cc.名称 = strTtl別
            Select Case True
                Case str設計式.Contains("四捨五入")
                    cc.端数処理方法 = "四捨五入"
                Case str設計式.Contains("切り上げ")
                    cc.端数処理方法 = "切り上げ"
                Case str設計式.Contains("切り捨て")
                    cc.端数処理方法 = "切り捨て"
                Case Else
                    cc.端数処理方法 = "処理しない"
            End Select

            Dim 桁 As Integer
            If str設計式.Trim.StartsWith("有効桁") Then
                If Integer.TryParse(Split(str設計式 & ",", ",")(1), 桁) Then
                    cc.端数処理有効桁 = 桁
                Else
                    cc.端数処理有効桁 = -1
                End If
                cc.端数処理丸め桁 = 0
            Else
                cc.端数処理有効桁 = -1
                If Integer.TryParse(Split(str設計式 & ",", ",")(1), 桁) Then
                    cc.端数処理丸め桁 = 桁
                Else
                    cc.端数処理丸め桁 = 0
                End If
            End If

            cc.自動位下げ = str設計式.Contains("'位下げ処理'")
            lstValue.Add(cc)

        Next

        Return lstValue
    End Function


#End Region

#Region "Common Function"
    ''' <summary>
    ''' Returns the numeric form of a Visual Basic Boolean, -1 for True. Any text that
    ''' Boolean.TryParse rejects, such as "1" or an empty string, counts as False and gives 0.
    ''' </summary>
    Protected Function vbBoolean数値FromBooleanString変換(strValue As String) As Integer
        Dim bln As Boolean
        If Boolean.TryParse(strValue, bln) = False Then
            bln = False
        End If
        If bln = False Then Return 0
        Return -1
    End Function

    Friend Function Get_港湾供用ランクリスト(ByVal dtm As DateTime) As List(Of combo)
        Dim DM_ご本人_標準 As New H2Classes.Model.DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
        Dim DM_ご本人_User As New H2Classes.Model.DataManager_User(Global_Variable.CS_User)

        Dim DS_ご本人 As H2Classes.Model.DataSet_Hyoujyun
        Dim TA_標準_Hrk As New H2Classes.Model.DataSet_HyoujyunTableAdapters.T122TableAdapter

        ' The text starts with ";" and every name is appended with a trailing ";", so
        ' Contains(";name;") matches whole names only. After A and AB the text is ";A;AB;", which
        ' does not contain ";B;".
        Dim sb_文字列 As New System.Text.StringBuilder(";")

        Dim lstValue As New List(Of combo)

        Dim dt As Date
        ' A date earlier than the threshold, such as an unset DateTime, is replaced by the fixed
        ' fallback date in the code.
        If dtm < CDate("2000/1/1") Then
            dt = CDate("2013/4/1")
        Else
            dt = dtm
        End If

        DS_ご本人 = New H2Classes.Model.DataSet_Hyoujyun
        ' Standard T122 rows are added first. User T222 rows are added only when their harbour
        ' name is not already listed, so standard entries take precedence and duplicates never
        ' appear.
        DM_ご本人_標準.T122_Fill_L000_AND_UNDER_DOOO_AND_OVER_D001(DS_ご本人, 0, dt, dt) '標準
        For Each row__標準 As H2Classes.Model.DataSet_Hyoujyun.T122Row In DS_ご本人.T122
            lstValue.Add(New combo With {.ID = row__標準.A000_港湾名, .Name = row__標準.A000_港湾名})
            sb_文字列.Append(row__標準.A000_港湾名 & ";")
        Next

        Dim DS_User As New H2Classes.Model.DataSet_User
        DM_ご本人_User.T222_Fill_L000_AND_UNDER_D000_AND_ORVER_D001(DS_User, 0, dt, dt)
        For Each row__ユーザー As H2Classes.Model.DataSet_User.T222Row In DS_User.T222
            If sb_文字列.ToString().Contains(";" & row__ユーザー.A000_港湾名 & ";") = False Then
                lstValue.Add(New combo With {.ID = row__ユーザー.A000_港湾名, .Name = row__ユーザー.A000_港湾名})
                sb_文字列.Append(row__ユーザー.A000_港湾名 & ";")
            End If
        Next

        ' When neither source gives any rows, ranks "1" to "9" are supplied so that the list is
        ' never empty.
        If lstValue.Count = 0 Then
            For i As Integer = 1 To 9
                lstValue.Add(New combo With {.ID = i.ToString(), .Name = i.ToString()})
            Next
        End If

        Return lstValue

    End Function

#End Region

End Class

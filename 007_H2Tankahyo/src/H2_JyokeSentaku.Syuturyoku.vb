' Builds a printable sheet from the on-screen detail grid dgrMeisai and shows it in a print
' preview. button_出力_表示 fills GcSpreadGrid_出力 with a heading block, a copy of the grid and
' optional formula and condition rows. button_出力_呼出 then strips headers and grid lines from that
' same spread grid and passes it to an Innsatu_View_Keihi dialog. Both read the first entry of
' _lstTankahyoHyodai, so an empty list throws and ends in the Catch, which logs, shows a message
' and returns False.
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports H2.ColorModel
Imports H2.Kiniri
Imports H2.Sekisan
Imports H2Classes.ColorModel
Imports Microsoft.VisualBasic.FileIO
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF

Imports System.Windows.Controls.Primitives
Imports H2.Innsatu
Imports SkClasses.Protection_Net.SkProtection

Imports SkClasses.WPF.Calculator
Imports SkClasses.WPF.Design
Imports SkClasses.WPF.Converters

Partial Class H2_JyokeSentaku
    Inherits System.Windows.Window

#Region "共通変数/クラス"
    '　ログ設定

#End Region

#Region "変数/クラス"
    'セットされた条件

#End Region

#Region "印刷  　2021/01/29 非表示にしている"

    ''' <summary>
    ''' Fixed layout for N detail rows. Rows 0 to 3 hold the heading and row 4 the column headers.
    ''' Rows 5 to N+4 hold the data, row N+5 is a 10-high spacer, N+6 holds the formula and N+7 the
    ''' conditions. Column 0 and the last column are 10-wide margins.
    ''' </summary>
    Private Function button_出力_表示() As Boolean
        Try
            Dim 表示行 As Integer = 4
            Dim 表示列 As Integer = 1
            Dim 下の空白行 As Integer = 3
            Dim 右の空白列 As Integer = 1
            Dim 左の空白列 As Integer = 1
            Dim DGRレコード数 As Integer = dgrMeisai.Items.Count
            Dim Mj As New SkStringMath

            ' One flag per dgrMeisai column, set to 1 when the column has at least one non-blank
            ' value; columns left at 0 are printed with width 0.
            Dim プラス列対応 As Integer()
            Dim プラス列 As Integer
            ReDim プラス列対応(dgrMeisai.Columns.Count - 1)

            '行数設定
            GcSpreadGrid_出力.RowCount = DGRレコード数 + 表示列 + 表示行 + 下の空白行

            'フォントをゴシックへ
            GcSpreadGrid_出力.FontFamily = New FontFamily("ＭＳ ゴシック")

            'DGRの列数で考慮
            プラス列 = dgrMeisai.Columns.Count
            For col = 0 To dgrMeisai.Columns.Count - 1
                ' Columns with zero width or collapsed visibility are never scanned, so their flag
                ' stays 0 and they stay hidden in the output.
                If CInt(dgrMeisai.Columns(col).Width.DisplayValue) <> 0 AndAlso dgrMeisai.Columns(col).Visibility <> Visibility.Collapsed Then
                    Dim データ As String = ""
                    Dim 記号コード As String = ""
                    Dim 書式 As String = ""
                    Dim 値あり As Boolean = False

                    For row = 0 To dgrMeisai.Items.Count - 1
                        dgrMeisai_get値(データ, 記号コード, 書式, col, row)

                        If String.IsNullOrWhiteSpace(データ) = False Then
                            値あり = True
                            Exit For
                        End If

                    Next

                    If 値あり = True Then
                        プラス列対応(col) = 1
                    End If

                End If

            Next

            ' One output column per grid column, plus a left and right margin column.
            GcSpreadGrid_出力.ColumnCount = プラス列 + 2

            Dim effectRow As Integer

            effectRow = -1

            '列の幅
            GcSpreadGrid_出力.Columns(0).Width = 10
            GcSpreadGrid_出力.Columns(プラス列 + 1).Width = 10
            GcSpreadGrid_出力.Rows(GcSpreadGrid_出力.RowCount - 下の空白行).Height = 10

            'タイトル表示
            Dim cd As String
            Dim meisyou As String
            Dim kikaku As String
            Dim tani As String
            Dim santeisuuryou As String
            Dim gokei As String
            Dim taniatari As String
            Dim subk As String
            Dim keisanshik As String
            Dim cnt As Integer

            cd = _lstTankahyoHyodai(0).コード
            meisyou = _lstTankahyoHyodai(0).名称
            kikaku = _lstTankahyoHyodai(0).規格
            tani = _lstTankahyoHyodai(0).単位
            santeisuuryou = _lstTankahyoHyodai(0).算定数量
            gokei = _lstTankahyoHyodai(0).合計
            taniatari = _lstTankahyoHyodai(0).単位当たり
            subk = ""

            ' The unit-price formula text is read through skData.PrmGet from the header's M900
            ' value under the key 積算地区単価計算式.
            keisanshik = skData.PrmGet(_lstTankahyoHyodai(0).M900, "積算地区単価計算式")

            cnt = 0
            ' cnt becomes the longest title among visible conditions and is used to pad every
            ' title to the same width so the colons line up.
            For Each m In _lstJyokenMeisai
                If m.CbxDisp = "Visible" AndAlso cnt < m.タイトル.Length Then
                    cnt = m.タイトル.Length
                End If
            Next

            Dim space As String = "　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　"

            For Each m In _lstJyokenMeisai
                If m.CbxDisp = "Visible" Then
                    If String.IsNullOrWhiteSpace(subk) = False Then
                        subk = subk & vbCrLf
                    End If
                    '2021/03/28　'1行にまとめないとセルタイプマルチ設定を行方向に設定しても次の行と行(表印刷の行高さ)が重なる

                    Dim selectKeyword = Split(m.選択条件, "[,]")(0)
                    If Split(selectKeyword, "[_]").Count > 1 Then selectKeyword = Split(Split(selectKeyword, "[_]")(1), "[絞込")(0)

                    subk = subk & StrConv(m.タイトル, vbWide) & space.Substring(0, cnt - StrConv(m.タイトル, vbWide).Length) & "　:　" & selectKeyword

                End If
            Next

            Dim MultiRowType As New GrapeCity.Windows.SpreadGrid.TextCellType
            MultiRowType.Multiline = True
            MultiRowType.TextWrapping = TextWrapping.Wrap
            MultiRowType.Multiline = True

            ' Rows N+6 and N+7 span every column between the margins and wrap text, so the formula
            ' and condition blocks can run several lines.
            For li As Integer = 表示行 + 表示列 + DGRレコード数 + 1 To 表示行 + 表示列 + DGRレコード数 + 下の空白行 - 1
                GcSpreadGrid_出力(li, 1).ColumnSpan = (GcSpreadGrid_出力.ColumnCount - 右の空白列 - 左の空白列)
                GcSpreadGrid_出力.Cells(li, 1).CellType = MultiRowType
            Next

            'タイトル
            GcSpreadGrid_出力.Cells(0, 1).Value = "施工パッケージ 明細"
            GcSpreadGrid_出力.Rows(0).Height = 30
            GcSpreadGrid_出力.Cells(0, 1).FontSize = 20

            'コード
            If H2_SP_Yobidashi.gstr単価表コード = cd Then
                GcSpreadGrid_出力.Cells(1, 1).Value = "コード:" & H2_SP_Yobidashi.gstr単価表コード & "    "
            Else
                GcSpreadGrid_出力.Cells(1, 1).Value = "コード:" & H2_SP_Yobidashi.gstr単価表コード & "    付替コード:" & cd
            End If

            '日付表示（和暦)
            Dim ci = New System.Globalization.CultureInfo("ja-JP")
            Dim jC = New System.Globalization.JapaneseCalendar()
            ci.DateTimeFormat.Calendar = jC

            ' The date is written in the last column before the right margin, right-aligned. It
            ' uses the Japanese era calendar, so it shows an era name and era year.
            GcSpreadGrid_出力.Cells(0, GcSpreadGrid_出力.ColumnCount - 右の空白列 - 左の空白列).Value = DateTime.Now.ToString("ggyy年MM月dd日", ci)
            GcSpreadGrid_出力.Cells(0, GcSpreadGrid_出力.ColumnCount - 右の空白列 - 左の空白列).HorizontalAlignment = CellHorizontalAlignment.Right

            GcSpreadGrid_出力.Cells(2, 1).Value = "名称／規格:" & meisyou & "／" & kikaku
            ' The total and per-unit amounts are parsed with CDec, so non-numeric text there
            ' throws. The format prints 1234.5 as "1,234.5円".
            GcSpreadGrid_出力.Cells(3, 1).Value = "算定数量:" & santeisuuryou & "    単位:" & tani & "    合計:" & CDec(gokei).ToString("#,###.#####円") & "    単位当たり:" & CDec(taniatari).ToString("#,###.#####円")

            Dim GenCelltype As New GrapeCity.Windows.SpreadGrid.GeneralCellType
            GenCelltype.TextWrapping = TextWrapping.Wrap

            If CheckBox_計算式出力.IsChecked Then
                GcSpreadGrid_出力.Cells(表示行 + 表示列 + DGRレコード数 + 1, 1).CellType = GenCelltype
                GcSpreadGrid_出力.Cells(表示行 + 表示列 + DGRレコード数 + 1, 1).Value = "[計算式]" & vbCrLf & skData.KeywordHenkanToKey(keisanshik)
                ' Height is 18 per line plus 18 for the heading line, e.g. a three-line formula
                ' gives 72. When the box is unchecked the row height is set to 0 instead.
                GcSpreadGrid_出力.Rows(表示行 + 表示列 + DGRレコード数 + 1).Height = (Split(skData.KeywordHenkanToKey(keisanshik), vbCrLf).Count * 18) + 18
            Else
                GcSpreadGrid_出力.Rows(表示行 + 表示列 + DGRレコード数 + 1).Height = 0
            End If

            If CheckBox_条件出力.IsChecked Then
                GcSpreadGrid_出力.Cells(表示行 + 表示列 + DGRレコード数 + 2, 1).CellType = GenCelltype
                GcSpreadGrid_出力.Cells(表示行 + 表示列 + DGRレコード数 + 2, 1).Value = "[条　件]" & vbLf & subk

                ' subk is joined with vbCrLf, so splitting on vbLf still counts one piece per
                ' condition line.
                GcSpreadGrid_出力.Rows(表示行 + 表示列 + DGRレコード数 + 2).Height = (Split(subk, vbLf).Count * 18) + 18

            Else
                GcSpreadGrid_出力.Rows(表示行 + 表示列 + DGRレコード数 + 2).Height = 0

            End If

            'リスト表示

            For col = 0 To dgrMeisai.Columns.Count - 1
                GcSpreadGrid_出力.Columns(col).Name = "Nmae_" & col.ToString
                ' effectRow follows col, so grid column col lands in output column col+1, just
                ' right of the left margin.
                effectRow += 1

                '項目名
                GcSpreadGrid_出力.Cells(表示行, effectRow + 右の空白列).Value = dgrMeisai.Columns(col).Header
                GcSpreadGrid_出力.Cells(表示行, effectRow + 右の空白列).HorizontalAlignment = CellHorizontalAlignment.Center
                GcSpreadGrid_出力.Cells(表示行, effectRow + 右の空白列).VerticalAlignment = CellVerticalAlignment.Center
                '列の幅
                If プラス列対応(col) = 0 Then
                    GcSpreadGrid_出力.Columns(effectRow + 右の空白列).Width = 0
                Else
                    GcSpreadGrid_出力.Columns(effectRow + 右の空白列).Width = CInt(dgrMeisai.Columns(col).Width.DisplayValue)
                End If

                GcSpreadGrid_出力.Rows(表示行).Height = 30
                For row = 0 To DGRレコード数 - 1
                    Dim タイプ As String = ""
                    Dim 記号コード As String = ""
                    Dim データ As String = ""

                    'データの書式を取得
                    dgrMeisai_get値(データ, タイプ, 記号コード, col, row)

                    ' Numeric values that come with a format become right-aligned decimals using
                    ' that format. Anything else is written as plain text, centred only when the
                    ' returned code is "Center".
                    If IsNumeric(データ) AndAlso String.IsNullOrWhiteSpace(タイプ) = False Then
                        Dim IoTypes = New GeneralCellType()

                        ' A decimal format on a value without a decimal point is replaced by
                        ' "#,###", e.g. "1200" prints as "1,200".
                        If タイプ.Contains(".#") AndAlso データ.Contains(".") = False Then
                            タイプ = "#,###"
                        End If

                        IoTypes.FormatString = タイプ
                        GcSpreadGrid_出力.Cells(row + 表示列 + 表示行, effectRow + 右の空白列).HorizontalAlignment = CellHorizontalAlignment.Right
                        GcSpreadGrid_出力.Cells(row + 表示列 + 表示行, effectRow + 右の空白列).CellType = IoTypes
                        GcSpreadGrid_出力.Cells(row + 表示列 + 表示行, effectRow + 右の空白列).Value = CDec(データ)
                    Else

                        If String.IsNullOrWhiteSpace(データ) Then
                            プラス列対応(col) = 1
                        End If

                        GcSpreadGrid_出力.Cells(row + 表示列 + 表示行, effectRow + 右の空白列).Focusable = False
                        GcSpreadGrid_出力.Cells(row + 表示列 + 表示行, effectRow + 右の空白列).CellType = GenCelltype

                        If 記号コード = "Center" Then
                            GcSpreadGrid_出力.Cells(row + 表示列 + 表示行, effectRow + 右の空白列).HorizontalAlignment = CellHorizontalAlignment.Center
                        End If

                        GcSpreadGrid_出力.Cells(row + 表示列 + 表示行, effectRow + 右の空白列).Value = データ

                    End If

                    GcSpreadGrid_出力.Rows(row + 表示列 + 表示行).Height = dgrMeisai.RowHeight

                Next

            Next

            '枠線
            Dim srId As CellRange = New CellRange(0 + 表示行, 1, GcSpreadGrid_出力.Rows.Count - 表示行 - 下の空白行, GcSpreadGrid_出力.Columns.Count - 右の空白列 - 左の空白列)
            GcSpreadGrid_出力.SetBorder(srId, New BorderLine(Colors.Black, BorderLineStyle.Double), SetBorderOptions.RightBorder Or SetBorderOptions.LeftBorder Or SetBorderOptions.TopBorder Or SetBorderOptions.BottomBorder)
            GcSpreadGrid_出力.SetBorder(srId, New BorderLine(Colors.Black, BorderLineStyle.Double), SetBorderOptions.InsideVerticalBorders Or SetBorderOptions.InsideHorizontalBorders)

            Return True

        Catch ex As Exception
            ' Failures are written to the event log and the file log, then reported to the user;
            ' False tells the caller nothing is ready to preview.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            MessageBox.Show("button_出力_表示　に失敗しました。" & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows whatever GcSpreadGrid_出力 currently holds in a modal preview, so button_出力_表示 has to
    ''' have filled it first.
    ''' </summary>
    Private Function button_出力_呼出() As Boolean
        Try
            Dim skDic As New SkClasses.Common.Dictionary
            Dim dic As New Dictionary(Of String, Object)
            Dim skDicPrm As New Dictionary(Of String, Object)

            ' Works on a copy of _dic設定, so the mode and header set here do not change the form's
            ' own settings.
            skDic.dicCopy(dic, _dic設定)
            skDic.ValueSet(dic, "モード", "印刷単価表_施工パッケージ")
            ' The priority-order setting is deserialized into its own dictionary and stored back
            ' under the same key before the copy is handed to the preview.
            skDic.dicserializeReverce(0, skDicPrm, _dic設定("パラメータセンタ設定_優先順"))
            skDic.ValueSet(dic, "パラメータセンタ設定_優先順", skDicPrm)

            Dim str As String

            ' The print header carries 名称／規格 on its first line and the name and spec on the
            ' second.
            str = "名称／規格" & vbCrLf & _lstTankahyoHyodai(0).名称 & "／" & _lstTankahyoHyodai(0).規格
            skDic.ValueSet(dic, H2_SP_Yobidashi.PrmKey_印刷ヘッダー, str)

            Dim IH As New Innsatu_View_Keihi(dic)
            GcSpreadGrid_出力.Locked = True

            '罫線無し
            Dim newBlfs1 As New BorderLine()
            newBlfs1.Style = BorderLineStyle.None
            GcSpreadGrid_出力.VerticalGridLine = newBlfs1
            GcSpreadGrid_出力.HorizontalGridLine = newBlfs1

            '罫線消し＆行幅０　罫線とかつか貼り付けられている。なぜか
            GcSpreadGrid_出力.RowHeader.ColumnCount = 0
            GcSpreadGrid_出力.ColumnHeader.RowCount = 0

            IH.GcSpreadGrid_Preview_Property = GcSpreadGrid_出力

            IH.ShowDialog()

            GcSpreadGrid_出力.RowHeader.ColumnCount = 1
            GcSpreadGrid_出力.ColumnHeader.RowCount = 1

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            MessageBox.Show("button_出力_呼出()　に失敗しました。" & ex.Message)
            Return False
        End Try
    End Function

#End Region

End Class

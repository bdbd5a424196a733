' Works out the print area of a report template and prepares the expense-detail data for the
' breakdown-by-work-type report. TemplateSize picks the range text for sheet 1 to 3, accepts ";"
' as well as ":" between the cells, and hands the start and end cells to ExcelColRowBunkatu.
' disp_準備_工種別内訳 gathers expense sheet names from dic定数. For each name, plain and with "_合算", it
' resolves the expense-detail definition, fills the grid through ZenhyoList_KeihiMeisai_Set and
' builds replacement and level dictionaries from the 経費明細 rows. It writes the results back into
' dic定数. Both methods log exceptions to the event and file logs and return False rather than
' rethrowing.
Imports Microsoft.Win32
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Excel
Imports H2.Innsatu.IO

Imports H2Classes.Model
Imports H2Classes.ViewModel

Imports SkClasses.Common
Imports System.Data.SqlClient
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Common.SkSetTable
Imports SkClasses.Common.Inventory
Imports H2.Select
Imports SkClasses.Model
Imports System.ComponentModel
Imports GrapeCity.Documents.Text
Imports System.IO.Compression
Imports SkClasses.Protection

Imports SkClasses.Win.SkGcSpread
Imports SkClasses.Common.FarPoint328Util

Imports SkClasses.WPF.Design
Imports SkClasses.WPF
Imports SkClasses
Imports SkClasses.Win
Imports H2Classes.ViewModel.ViewModel_DataGridHead
Imports SkClasses.Common.SkCrypt
Imports GrapeCity.Spreadsheet
Imports GrapeCity.Spreadsheet.Drawing
Imports SkClasses.Model.Root

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' シート番号テンプレートの座標
    ''' </summary>
    ''' <param name="intSheetNO"></param>
    ''' <param name="recTemplateProperty"></param>
    ''' <param name="FromTop"></param>
    ''' <param name="FromLeft"></param>
    ''' <param name="FromRows"></param>
    ''' <param name="FromCols"></param>
    ''' <returns></returns>
    Public Function TemplateSize(
                        ByVal intSheetNO As Integer,
                        recTemplateProperty As TemplateProperty,
                        ByRef FromTop As Integer,
                        ByRef FromLeft As Integer,
                        ByRef FromRows As Integer,
                        ByRef FromCols As Integer
                        ) As Boolean
        Try
            Dim strSheetCoordinate As String = ""
            ' Only sheets 1 to 3 have a range. Any other number shows a message and leaves the
            ' string empty, so it then also fails the next check.
            Select Case intSheetNO
                Case 1
                    strSheetCoordinate = recTemplateProperty.出力範囲1
                Case 2
                    strSheetCoordinate = recTemplateProperty.出力範囲2
                Case 3
                    strSheetCoordinate = recTemplateProperty.出力範囲3
                Case Else
                    MessageBox.Show("想定していないシート番号です。")
            End Select
            ' In VB a string compared with Nothing counts as empty, so both an unset and an empty
            ' range take this branch.
            If strSheetCoordinate = Nothing Then
                MessageBox.Show("テンプレートシート[" & intSheetNO & "]の座標が登録されていません 例　A1:P43　など")
                Return False
            Else
                ' "A1;P43" becomes "A1:P43". After this only the presence of a colon is checked,
                ' not that both cells are valid.
                strSheetCoordinate = Replace(strSheetCoordinate, ";", ":")
                If strSheetCoordinate.Contains(":") = False Then
                    MessageBox.Show("テンプレートシート[" & intSheetNO & "]の座標が登録が正しくありません 例　A1:P43　など")
                    Return False
                End If
            End If

            ' For "A1:P43" the start cell "A1" goes to the column output FromLeft and the row
            ' output FromTop. The end cell fills FromCols and FromRows below.
            Call ExcelColRowBunkatu(Split(strSheetCoordinate, ":")(0), FromLeft, FromTop)
            ' For report type 2 the end cell always comes from 出力範囲2, whatever sheet was asked
            ' for. The area then runs from this sheet's start cell to the end of range 2. That
            ' string gets the same ";" replacement but no ":" check.
            If recTemplateProperty.帳票種類 = 2 And Trim(recTemplateProperty.出力範囲2) <> "" Then
                Call ExcelColRowBunkatu(Split(Replace(recTemplateProperty.出力範囲2, ";", ":"), ":")(1), FromCols, FromRows)
            Else
                ' Only the first two colon-separated pieces are used, so with "A1:B2:C3" the end
                ' cell is "B2".
                Call ExcelColRowBunkatu(Split(strSheetCoordinate, ":")(1), FromCols, FromRows)
            End If

            Return True
        Catch ex As Exception
            ' Any failure, including a malformed cell, is logged and reported as False, so callers
            ' must check the result.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 「工種別内訳」帳票作成するための前準備
    ''' </summary>
    ''' <param name="intNo"></param>
    ''' <param name="dic定数"></param>
    ''' <param name="dic帳票"></param>
    ''' <param name="recTemplateProperty"></param>
    ''' <param name="lstTemplateProperty"></param>
    ''' <param name="lstZenhyoList"></param>
    ''' <param name="GcSS_00"></param>
    ''' <returns></returns>
    Public Function disp_準備_工種別内訳(intNo As Integer,
                                   ByRef dic定数 As Dictionary(Of String, Object),
                                   dic帳票 As Dictionary(Of String, Object),
                                   recTemplateProperty As TemplateProperty,
                                   lstTemplateProperty As List(Of TemplateProperty),
                                   ByRef lstZenhyoList As List(Of ZenhyoList),
                                   ByRef GcSS_00 As GcSpreadGrid,
                                   ByRef dicItiran As Dictionary(Of Decimal, String),
                                   ByRef intSortF As Integer,
                                   lstU000_U040_Kijyun As List(Of H2Classes.Model.Row_U000_U040),
                                   dicL002_L003 As Dictionary(Of Integer, Integer),
                                   lstU000_U040_Taisyo As List(Of H2Classes.Model.Row_U000_U040)
                                   ) As Boolean
        Try
            Dim myViewModel002 As New H2Classes.ViewModel.SeKeisyo
            Dim cGmain As New SkClasses.Common.SkStringMath.SkStringData()
            Dim cMb As New SkClasses.Common.Dictionary()
            Dim cMath As New SkClasses.Common.SkStringMath.SkStringMath()
            ' intAction starts as intNo. The loop moves it to the index of the first template
            ' whose 帳票種類 is 1, and intCnt counts all such templates. If there are none, intAction
            ' stays intNo.
            Dim intAction As Integer = intNo
            Dim intCnt As Integer = 0
            For intIdx As Integer = 0 To lstTemplateProperty.Count - 1
                If lstTemplateProperty(intIdx).帳票種類 = 1 Then
                    intCnt = intCnt + 1
                    If intCnt = 1 Then
                        intAction = intIdx
                    End If
                End If
            Next
            ' The count is stored as text, so "工種別内訳の帳票数" is "0" when no template has type 1.
            cMb.ValueSet(dic定数, "工種別内訳の帳票数", intCnt.ToString())
            cMath.StrSuti("D2", intNo + 1)
            Dim dic経費名称 As New Dictionary(Of String, String)
            Dim dic帳票Main As New Dictionary(Of String, Object)
            Dim dic置換情報_Main As New Dictionary(Of String, Object)
            Dim dicレベル情報_Main As New Dictionary(Of String, Object)

            '経費名称一覧を「[明細別途]=>1」で重複削除して詰める
            For Each kvp In dic定数
                If kvp.Key.Contains("経費区分備考") Then
                    Dim st() As String = Split(kvp.Value, ",")
                    For Each z In st
                        If dic経費名称.ContainsKey(cGmain.PrmGet(z, "経費帳票指定")) = False Then
                            dic経費名称.Add(cGmain.PrmGet(z, "経費帳票指定"), "")
                        End If
                    Next
                End If
            Next
            Dim strKey As String = ""
            ' Each collected name is handled twice, once as is and once with "_合算". A blank name
            ' gets no suffix, so both of its passes use the same value.
            For Each kvp In dic経費名称
                Dim aryL_Key() As String = {"", "_合算"}
                For Each l_Key In aryL_Key
                    Dim work As String = kvp.Key
                    If Not String.IsNullOrWhiteSpace(kvp.Key) Then
                        work = kvp.Key & l_Key
                    End If
                    Dim 経費明細情報 As String = ""
                    Dim dicItiran2 As New Dictionary(Of Decimal, String)

                    Dim dic経費置換情報 As New Dictionary(Of String, String)
                    Dim dicレベル情報 As New Dictionary(Of String, String)

                    ' The 経費区分_経費帳票対応 parameter is split on "[区切]" into "区分:対応" entries. Entries
                    ' without a colon are skipped. For a duplicate key the first mapping is kept
                    ' and a message is shown. This map is rebuilt on every pass, so that message
                    ' repeats.
                    Dim st_経費区分_経費帳票対応 As String() = Split(cGmain.PrmGet(recTemplateProperty.定義情報, "経費区分_経費帳票対応"), "[区切]")
                    Dim dic_経費区分_経費帳票対応 As New Dictionary(Of String, String)
                    For Each s In st_経費区分_経費帳票対応
                        If String.IsNullOrWhiteSpace(s) = False Then
                            If Split(s, ":").Count >= 2 Then
                                If dic_経費区分_経費帳票対応.ContainsKey(Split(s, ":")(0)) = False Then
                                    dic_経費区分_経費帳票対応.Add(Split(s, ":")(0), Split(s, ":")(1))
                                Else
                                    MessageBox.Show($"「{"経費区分_経費帳票対応"}」の定義が重複しています。詳細設定画面を開いて確認してください。→" & cGmain.PrmGet(recTemplateProperty.定義情報, "経費区分_経費帳票対応"))
                                End If
                            End If
                        End If
                    Next

                    ' "帳票テンプレート" stays the key unless a registered expense report is found below.
                    ' It is the key the final copy into dic定数 looks for.
                    strKey = "帳票テンプレート"
                    ''工種別内訳の現在の，経費明細情報を設定する
                    経費明細情報 = lstTemplateProperty(intNo).経費明細情報
                    ' For work "経費A_合算" the pattern name is "標準_経費_経費A_合算".
                    Dim newPattarn As String = "標準_経費_" & work
                    Dim vm_Innsatu As New ViewModel_Innsatu
                    Dim dic帳票_1f As New Dictionary(Of String, Object)

                    ' The lookup first tries the key with "_合算" and then falls back to the name
                    ' with "_合算" replaced by nothing. This lets a summed variant share its base
                    ' name's mapping.
                    Dim strKey2 As String = work
                    If dic_経費区分_経費帳票対応.ContainsKey(strKey2) = False Then
                        strKey2 = cGmain.skReplace(work, "_合算", "")
                    End If

                    Dim blnFound As Boolean = False
                    If dic_経費区分_経費帳票対応.ContainsKey(strKey2) Then
                        '経費_xxxが１つの時
                        If Split(dic_経費区分_経費帳票対応(strKey2), "|").Count = 1 Then
                            If dic帳票.ContainsKey(dic定数("パターンID")) Then
                                If dic帳票(dic定数("パターンID")).containskey(newPattarn) = True AndAlso dic帳票(dic定数("パターンID"))(newPattarn).containskey("経費明細情報") = True Then
                                    ' The entry for the current pattern ID is replaced by what
                                    ' Load_CyouhyouPattern puts into dic帳票_1f, and 経費明細情報 is then
                                    ' read from that replacement.
                                    vm_Innsatu.Load_CyouhyouPattern(dic帳票(dic定数("パターンID")), dic帳票_1f)
                                    dic帳票(dic定数("パターンID")) = dic帳票_1f
                                    経費明細情報 = dic帳票(dic定数("パターンID"))(newPattarn)("経費明細情報")
                                    strKey = strKey2
                                    blnFound = True
                                End If
                            End If
                            If Not blnFound Then
                                MessageBox.Show("指定の経費帳票が登録されていません1。⇒" & dic_経費区分_経費帳票対応(strKey2))
                            End If
                        ElseIf Split(dic_経費区分_経費帳票対応(strKey2), "|").Count = 2 Then
                            If dic帳票.ContainsKey(Split(dic_経費区分_経費帳票対応(strKey2), "|")(0)) Then
                                If dic帳票(Split(dic_経費区分_経費帳票対応(strKey2), "|")(0)).containskey(Split(dic_経費区分_経費帳票対応(strKey2), "|")(1)) = True AndAlso dic帳票(Split(dic_経費区分_経費帳票対応(strKey2), "|")(0))(Split(dic_経費区分_経費帳票対応(strKey2), "|")(1)).containskey("経費明細情報") = True Then
                                    vm_Innsatu.Load_CyouhyouPattern(dic帳票(Split(dic_経費区分_経費帳票対応(strKey2), "|")(0)), dic帳票_1f)
                                    dic帳票(Split(dic_経費区分_経費帳票対応(strKey2), "|")(0)) = dic帳票_1f
                                    経費明細情報 = dic帳票(Split(dic_経費区分_経費帳票対応(strKey2), "|")(0))(Split(dic_経費区分_経費帳票対応(strKey2), "|")(1))("経費明細情報")
                                    strKey = strKey2
                                    blnFound = True
                                End If
                            End If
                            If Not blnFound Then
                                MessageBox.Show("指定の経費帳票が登録されていません2。⇒" & dic_経費区分_経費帳票対応(strKey2))
                            End If
                        Else
                            '一致なし
                            MessageBox.Show("指定の経費帳票が登録されていません3。⇒" & dic_経費区分_経費帳票対応(strKey2))
                        End If
                    ElseIf dic定数("パターンID").length > 4 AndAlso dic定数("パターンID").substring(0, 4) = "標準34" AndAlso Not String.IsNullOrWhiteSpace(work) AndAlso Not IsNothing(dic_経費区分_経費帳票対応) AndAlso dic_経費区分_経費帳票対応.Count > 0 Then
                        '34 pattern default
                        MessageBox.Show($"この帳票は、経費計算で使用した経費区分[{work}]に対応していません。正しく出力されない可能性があります。" & vbCrLf &
                            "この出力結果で応札した場合、必要な明細が含まれないなどの理由により失格することがあります。出力結果に必要な項目が含まれていることをよくご確認ください。" & vbCrLf &
                            "この問題は、直工入力画面に戻り、「経費」画面で、経費区分を画面上部の「再選択」で再選択することで、解決できます。", "経費区分の警告", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    End If

                    ' intSortF is passed by reference and is 1 only while the detail rows are set.
                    ' If the call throws, it stays 1 and the method returns False.
                    intSortF = 1
                    ' A blank definition falls back to the first type-1 template found above.
                    If String.IsNullOrWhiteSpace(経費明細情報) = True Then
                        経費明細情報 = lstTemplateProperty(intAction).経費明細情報
                    End If
                    '明細の設定
                    ZenhyoList_KeihiMeisai_Set(
                                        GcSS_00,
                                        経費明細情報,
                                        lstZenhyoList,
                                        lstTemplateProperty(intAction).定義情報,
                                        lstU000_U040_Kijyun,
                                        dic定数
                                        )
                    intSortF = 0

                    ' Each 経費明細 row yields a "階層の深さ=…;出力=…" string keyed by its untrimmed key名称,
                    ' and a later row with the same key overwrites it. A non-blank 名称編集 is also
                    ' kept under "経費置換情報_" plus the trimmed key.
                    For intZen As Integer = 0 To lstZenhyoList.Count - 1
                        If lstZenhyoList(intZen).明細種別 = "経費明細" Then
                            Dim dm_Temp = $"階層の深さ={lstZenhyoList(intZen).レベル}" &
                                       $";出力={lstZenhyoList(intZen).出力}" &
                                       $";コード_編集={lstZenhyoList(intZen).コード_編集}" &
                                       $";名称編集={lstZenhyoList(intZen).名称編集}" &
                                       $";規格編集={lstZenhyoList(intZen).規格編集}" &
                                       $";単位編集={lstZenhyoList(intZen).単位編集}" &
                                       $";数量編集={lstZenhyoList(intZen).数量編集}"

                            If dic経費置換情報.ContainsKey(lstZenhyoList(intZen).key名称) = False Then
                                dic経費置換情報.Add(lstZenhyoList(intZen).key名称, dm_Temp)
                            Else
                                dic経費置換情報(lstZenhyoList(intZen).key名称) = dm_Temp
                            End If
                            If Trim(lstZenhyoList(intZen).名称編集) <> "" Then
                                If dic経費置換情報.ContainsKey("経費置換情報_" & Trim(lstZenhyoList(intZen).key名称)) = False Then
                                    dic経費置換情報.Add("経費置換情報_" & Trim(lstZenhyoList(intZen).key名称), lstZenhyoList(intZen).名称編集)
                                Else
                                    dic経費置換情報("経費置換情報_" & Trim(lstZenhyoList(intZen).key名称)) = lstZenhyoList(intZen).名称編集
                                End If
                            End If
                        End If
                    Next
                    '工種別内訳は１シート目しか使わないから、１シート目の値だけ拾ってくればよい
                    If recTemplateProperty.帳票種類 = 1 Then
                        ' The rows are rebuilt with the same arguments. Only rows whose key was
                        ' recorded above update the copied string. Depth is always reset, while
                        ' 単位, 数量, 名称 and 規格 are replaced only when non-blank, so blank values keep
                        ' the first pass's text.
                        ZenhyoList_KeihiMeisai_Set(
                           GcSS_00,
                            経費明細情報,
                            lstZenhyoList,
                            lstTemplateProperty(intAction).定義情報,
                            lstU000_U040_Kijyun,
                            dic定数
                                )

                        For intZen As Integer = 0 To lstZenhyoList.Count - 1
                            If lstZenhyoList(intZen).明細種別 = "経費明細" AndAlso dic経費置換情報.ContainsKey(lstZenhyoList(intZen).key名称) Then
                                Dim strWork As String = dic経費置換情報(lstZenhyoList(intZen).key名称)
                                strWork = cGmain.PrmSet(strWork, $"階層の深さ={lstZenhyoList(intZen).レベル}")
                                If Trim(lstZenhyoList(intZen).単位編集) <> "" Then
                                    strWork = cGmain.PrmSet(strWork, $"単位編集={lstZenhyoList(intZen).単位編集}")
                                End If
                                If Trim(lstZenhyoList(intZen).数量編集) <> "" Then
                                    strWork = cGmain.PrmSet(strWork, $"数量編集={lstZenhyoList(intZen).数量編集}")
                                End If
                                If Trim(lstZenhyoList(intZen).名称編集) <> "" Then
                                    strWork = cGmain.PrmSet(strWork, $"名称編集={lstZenhyoList(intZen).名称編集}")
                                End If
                                If Trim(lstZenhyoList(intZen).規格編集) <> "" Then
                                    strWork = cGmain.PrmSet(strWork, $"規格編集={lstZenhyoList(intZen).規格編集}")
                                End If

                                If Not dicレベル情報.ContainsKey(lstZenhyoList(intZen).key名称) Then
                                    dicレベル情報.Add(lstZenhyoList(intZen).key名称, strWork)
                                Else
                                    dicレベル情報(lstZenhyoList(intZen).key名称) = strWork
                                End If
                            End If
                        Next
                    End If
                    ' The grid source is swapped only when the rows differ element by element from
                    ' the shared field _lstZenhyoListWork. The field then refers to the same list
                    ' object.
                    If Not lstZenhyoList.SequenceEqual(_lstZenhyoListWork) Then
                        GcSS_00.ItemsSource = lstZenhyoList
                        _lstZenhyoListWork = lstZenhyoList
                    End If

                    ' dicItiran2 is built fresh from the grid on each pass. The caller's dicItiran
                    ' is filled only while it is empty, so the first pass's list is the one
                    ' returned there.
                    myViewModel002.MakeDicItiran(dicItiran2, GcSS_00, recTemplateProperty.定義情報, dicL002_L003, lstU000_U040_Taisyo, dic定数)
                    If dicItiran Is Nothing OrElse dicItiran.Count = 0 Then
                        cMb.dicCopy(dicItiran, dicItiran2)
                    End If

                    ' The first pass to reach a key wins. For example, every unmapped name
                    ' resolves to "帳票テンプレート", and only the first of them is kept.
                    If dic帳票Main.ContainsKey(strKey) = False Then
                        dic帳票Main.Add(strKey, dicItiran2)
                        dic置換情報_Main.Add(strKey, dic経費置換情報)
                        dicレベル情報_Main.Add(strKey, dicレベル情報)
                    End If
                Next

            Next

            ' The three per-key dictionaries are stored as single entries in dic定数, keyed by
            ' report or mapping name.
            cMb.ValueSet(dic定数, "dicItiran", dic帳票Main)
            cMb.ValueSet(dic定数, "dic経費置換情報", dic置換情報_Main)
            cMb.ValueSet(dic定数, "dicレベル情報", dicレベル情報_Main)

            ' With report type 2, or with exactly one collected key, the default template's
            ' replacement entries are also copied into dic定数 as individual top-level constants.
            ' This happens only when the default key is present.
            If (recTemplateProperty.帳票種類 = 2 Or dic置換情報_Main.Count = 1) And dic置換情報_Main.ContainsKey("帳票テンプレート") Then
                For Each d In dic置換情報_Main("帳票テンプレート")
                    cMb.ValueSet(dic定数, d.Key, d.Value)
                Next
            End If
            Return True
        Catch ex As Exception
            ' Errors anywhere, including a missing pattern ID in dic定数, are logged and end the
            ' preparation with False. Partly filled ByRef arguments keep their values.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

End Class

' Reads a pipe-separated display settings string from dic設定 and keeps only the entries whose
' reference-price and product-category conditions match the current settings. From those entries
' it copies numeric font sizes and row heights back into dic設定 under area-specific keys. It then
' resolves those keys against defaults in gdic設定 into global variables and sets the row height of
' the condition grid it is given. The partial class also offers a name-based accessor that returns
' one field of a JyokenClass record, plus a helper that picks an edit code over a plain code. Each
' method logs any exception and returns False or an empty string.
Option Strict Off
Option Explicit On

Imports System.Windows
Imports H2.Tankahyo.H2_SP_Yobidashi
Imports H2Classes.Model
Imports SkClasses

Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' フォントサイズの設定があれば、DBから読み取りした物をフォントサイズへ設定する
    ''' </summary>
    Public Function setフォントサイズ(dic設定 As Dictionary(Of String, Object), ByRef dgrJyoken As System.Windows.Controls.DataGrid) As Boolean
        ' A missing key in dic設定, such as 歩掛年月, 適用基準単価 or 条件リスト改行, throws from the indexer and
        ' ends here as a False result. Values already written to dic設定 and the globals before the
        ' failure are kept.
        Try
            Dim cStrData As New SkClasses.Common.SkStringMath.SkStringData
            Dim cDic As New SkClasses.Common.Dictionary
            ''フォントサイズ等が記載されている場合読み込み----

            Dim str As String = dic設定("フォントサイズ変更機能使用フラグ")
            ' The attribute-name array is built once from the whole settings string and reused for
            ' every lookup on every entry.
            Dim strAtribute属性 = cStrData.ParameterCenter属性名配列(str)
            ' Each piece between pipes is one entry; an entry that starts with none of the
            ' prefixes below changes nothing.
            Dim strJyoken() = Split(str, "|")
            For Each strJyokenData In strJyoken
                ' Both restriction values are read for this entry using 歩掛年月, the entry text and
                ' the shared attribute array; an empty result means the entry has no restriction.
                Dim paramater_価格 = cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "適用基準単価")
                Dim paramater_製品区分 = cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "適用製品区分")

                ' This is a substring test, not equality: a restriction text of "A,B" accepts a
                ' current 適用基準単価 of "B" after trimming. The trim is late-bound because Option
                ' Strict is Off.
                If String.IsNullOrWhiteSpace(paramater_価格) OrElse
                    paramater_価格.Contains(dic設定("適用基準単価").trim()) Then

                    ' The category is narrowed, lowercased and trimmed before comparing, so a
                    ' full-width "ＣＴ" becomes "ct". Such an entry is skipped when gblnEH公土研 is
                    ' True.
                    If String.IsNullOrWhiteSpace(paramater_製品区分) OrElse
                        ((LCase(StrConv(paramater_製品区分, VbStrConv.Narrow)).Trim = LCase("CT") AndAlso gblnEH公土研 = True) = False) Then

                        ' This is the mirror rule: an "eh" entry is skipped when gblnEH公土研 is
                        ' False. Entries with any other category, or none, pass both checks.
                        If String.IsNullOrWhiteSpace(paramater_製品区分) OrElse
                            ((LCase(StrConv(paramater_製品区分, VbStrConv.Narrow)).Trim = LCase("EH") AndAlso gblnEH公土研 = False) = False) Then

                            ' The prefix blocks are independent Ifs on the trimmed entry, so each
                            ' entry is handled only by the block whose prefix it starts with.
                            If strJyokenData.Trim.StartsWith("条件コンボリスト") Then
                                ' Each value is extracted twice, once for the numeric check and
                                ' once for storing. A non-numeric value such as "大" is ignored,
                                ' and that key is not set from this entry.
                                If IsNumeric(cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "フォントサイズ")) Then
                                    cDic.ValueSet(dic設定, "条件コンボリスト_フォントサイズ", cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "フォントサイズ"))
                                End If
                                If IsNumeric(cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "行の高さ")) Then
                                    cDic.ValueSet(dic設定, "条件コンボリスト_行の高さ", cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "行の高さ"))
                                End If
                            End If

                            If strJyokenData.Trim.StartsWith("条件グリッド") Then
                                If IsNumeric(cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "フォントサイズ")) Then
                                    cDic.ValueSet(dic設定, "条件グリッド_フォントサイズ", cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "フォントサイズ"))
                                End If
                                If IsNumeric(cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "行の高さ")) Then
                                    cDic.ValueSet(dic設定, "条件グリッド_行の高さ", cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "行の高さ"))
                                End If
                            End If

                            ' The orderer-condition area and the three table areas below take only
                            ' a font size; any row height on these entries is not read.
                            If strJyokenData.Trim.StartsWith("発注者条件") Then
                                If IsNumeric(cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "フォントサイズ")) Then
                                    cDic.ValueSet(dic設定, "発注者条件_フォントサイズ", cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "フォントサイズ"))
                                End If
                            End If

                            If strJyokenData.Trim.StartsWith("単価表_表題") Then
                                If IsNumeric(cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "フォントサイズ")) Then
                                    cDic.ValueSet(dic設定, "単価表_表題_フォントサイズ", cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "フォントサイズ"))
                                End If
                            End If

                            If strJyokenData.Trim.StartsWith("単価表_明細") Then
                                If IsNumeric(cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "フォントサイズ")) Then
                                    cDic.ValueSet(dic設定, "単価表_明細_フォントサイズ", cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "フォントサイズ"))
                                End If
                            End If

                            If strJyokenData.Trim.StartsWith("単価表_登録単価") Then
                                If IsNumeric(cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "フォントサイズ")) Then
                                    cDic.ValueSet(dic設定, "単価表_登録単価_フォントサイズ", cStrData.ParameterCenter値取出(dic設定("歩掛年月"), strJyokenData, strAtribute属性, "フォントサイズ"))
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' The fallback is nested: the value from dic設定 if present, else the 初期値 key in gdic設定,
            ' else the literal "12". The result is assigned without a numeric check and is
            ' converted implicitly.
            gint条件グリッド_フォントサイズ = cDic.ValueGet(dic設定, "条件グリッド_フォントサイズ", (cDic.ValueGet(gdic設定, "条件グリッド_フォントサイズ_初期値", "12")))
            gint条件グリッド_行の高さ = cDic.ValueGet(dic設定, "条件グリッド_行の高さ", (cDic.ValueGet(gdic設定, "条件グリッド_行の高さ_初期値", "28")))

            ' The default here comes from indexing gdic設定 directly, not from ValueGet with a
            ' literal. The global is set only when the resolved value is numeric; otherwise it
            ' keeps its previous value.
            If IsNumeric(cDic.ValueGet(dic設定, "発注者条件_フォントサイズ", gdic設定("発注者条件_フォントサイズ_初期値"))) = True Then
                gint発注者条件_フォントサイズ = cDic.ValueGet(dic設定, "発注者条件_フォントサイズ", gdic設定("発注者条件_フォントサイズ_初期値"))
            End If

            ' The default passed here is an empty string, so the grid's row height changes only
            ' when the settings string itself gave a numeric row height. The gdic設定 default alone
            ' never changes it.
            If IsNumeric(cDic.ValueGet(dic設定, "条件グリッド_行の高さ", "")) = True Then
                '行の高さの設定があった場合
                Dim cFont = New FontSizeConverter
                ' With line wrapping set to "使用する", RowHeight is set to NaN so WPF sizes each row
                ' to its content and the configured height is not used.
                If dic設定("条件リスト改行").trim() = "使用する" Then
                    dgrJyoken.RowHeight = Double.NaN
                Else
                    ' FontSizeConverter reads the value as points and returns device-independent
                    ' pixels: "28pt" becomes 28 × 96 / 72 ≈ 37.33.
                    dgrJyoken.RowHeight = cFont.ConvertFromString(cDic.ValueGet(dic設定, "条件グリッド_行の高さ", (cDic.ValueGet(gdic設定, "条件グリッド_行の高さ_初期値", "28"))) & "pt")
                End If
            End If

            ' The title, detail and registered-price font sizes all follow the same rule: the
            ' value is taken from dic設定, else from the gdic設定 default, and is assigned only if
            ' numeric.
            If IsNumeric(cDic.ValueGet(dic設定, "単価表_表題_フォントサイズ", gdic設定("単価表_表題_フォントサイズ_初期値"))) = True Then
                'フォントサイズがあった場合
                gint単価表_表題_フォントサイズ = cDic.ValueGet(dic設定, "単価表_表題_フォントサイズ", gdic設定("単価表_表題_フォントサイズ_初期値"))
            End If

            If IsNumeric(cDic.ValueGet(dic設定, "単価表_明細_フォントサイズ", gdic設定("単価表_明細_フォントサイズ_初期値"))) = True Then
                'フォントサイズがあった場合
                gint単価表_明細_フォントサイズ = cDic.ValueGet(dic設定, "単価表_明細_フォントサイズ", gdic設定("単価表_明細_フォントサイズ_初期値"))
            End If

            If IsNumeric(cDic.ValueGet(dic設定, "単価表_登録単価_フォントサイズ", gdic設定("単価表_登録単価_フォントサイズ_初期値"))) = True Then
                'フォントサイズがあった場合
                gint単価表_登録単価_フォントサイズ = cDic.ValueGet(dic設定, "単価表_登録単価_フォントサイズ", gdic設定("単価表_登録単価_フォントサイズ_初期値"))
            End If
            ' True is returned only when every step above completed without an exception.
            setフォントサイズ = True
        Catch ex As Exception
            ' The message is written as a Warning with event id 1 to both the event log and the
            ' file log, and then False is returned.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            setフォントサイズ = False
        End Try
    End Function


    ''' <summary>
    ''' テーブル名称とプロパティー名から値を返す
    ''' </summary>
    ''' <param name="strPropertyName">取り出したいプロパティー名</param>
    ''' <param name="recJyokenClass">取り出したいデータクラス名</param>
    Public Function getlstJyoken_Property(strPropertyName As String, recJyokenClass As JyokenClass) As String
        Try
            ' The match ignores case because both the argument and each label are lowercased; for
            ' example, "K1_NAME" and "k1_Name" both select K1_name.
            Select Case LCase(strPropertyName)
                Case LCase("k1_name")
                    Return recJyokenClass.K1_name
                Case LCase("k2_name")
                    Return recJyokenClass.K2_name
                Case LCase("k3_name")
                    Return recJyokenClass.K3_name
                Case LCase("k4_name")
                    Return recJyokenClass.K4_name
                Case LCase("k5_name")
                    Return recJyokenClass.K5_name

                Case LCase("r1_name")
                    Return recJyokenClass.R1_name
                Case LCase("r2_name")
                    Return recJyokenClass.R2_name
                Case LCase("r3_name")
                    Return recJyokenClass.R3_name
                Case LCase("r4_name")
                    Return recJyokenClass.R4_name
                Case LCase("r5_name")
                    Return recJyokenClass.R5_name

                Case LCase("z1_name")
                    Return recJyokenClass.Z1_name
                Case LCase("z2_name")
                    Return recJyokenClass.Z2_name
                Case LCase("z3_name")
                    Return recJyokenClass.Z3_name
                Case LCase("z4_name")
                    Return recJyokenClass.Z4_name
                Case LCase("z5_name")
                    Return recJyokenClass.Z5_name

                Case LCase("s1_name")
                    Return recJyokenClass.S1_name
                Case LCase("s2_name")
                    Return recJyokenClass.S2_name
                Case LCase("s3_name")
                    Return recJyokenClass.S3_name

                ' The SP code fields are not returned raw; each is passed through CodeOkikae with
                ' the gdicT041 table, and that result is returned.
                Case LCase("k1_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.K1_SP_code)
                Case LCase("k2_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.K2_SP_code)
                Case LCase("k3_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.K3_SP_code)
                Case LCase("k4_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.K4_SP_code)
                Case LCase("k5_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.K5_SP_code)

                Case LCase("r1_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.R1_SP_code)
                Case LCase("r2_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.R2_SP_code)
                Case LCase("r3_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.R3_SP_code)
                Case LCase("r4_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.R4_SP_code)
                Case LCase("r5_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.R5_SP_code)

                Case LCase("z1_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.Z1_SP_code)
                Case LCase("z2_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.Z2_SP_code)
                Case LCase("z3_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.Z3_SP_code)
                Case LCase("z4_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.Z4_SP_code)
                Case LCase("z5_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.Z5_SP_code)

                Case LCase("s1_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.S1_SP_code)
                Case LCase("s2_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.S2_SP_code)
                Case LCase("s3_SP_code")
                    Return CodeOkikae(gdicT041, recJyokenClass.S3_SP_code)

                ' The percentage and price fields are converted to String by the function's return
                ' type if they are not already strings.
                Case LCase("kikai_Percentage")
                    Return recJyokenClass.kikai_Percentage
                Case LCase("Roumu_Percentage")
                    Return recJyokenClass.Roumu_Percentage
                Case LCase("Zairyou_Percentage")
                    Return recJyokenClass.Zairyou_Percentage
                Case LCase("Shijou_Percentage")
                    Return recJyokenClass.Shijou_Percentage

                Case LCase("Standard_price")
                    Return recJyokenClass.Standard_price

                Case LCase("J1_name")
                    Return recJyokenClass.J1_name
                Case LCase("J2_name")
                    Return recJyokenClass.J2_name
                Case LCase("J3_name")
                    Return recJyokenClass.J3_name
                Case LCase("J4_name")
                    Return recJyokenClass.J4_name
                Case LCase("J5_name")
                    Return recJyokenClass.J5_name
                Case LCase("J6_name")
                    Return recJyokenClass.J6_name
                Case LCase("J7_name")
                    Return recJyokenClass.J7_name
                Case LCase("J8_name")
                    Return recJyokenClass.J8_name
                Case LCase("J9_name")
                    Return recJyokenClass.J9_name
                Case LCase("J10_name")
                    Return recJyokenClass.J10_name

                Case LCase("J1_data")
                    Return recJyokenClass.J1_data
                Case LCase("J2_data")
                    Return recJyokenClass.J2_data
                Case LCase("J3_data")
                    Return recJyokenClass.J3_data
                Case LCase("J4_data")
                    Return recJyokenClass.J4_data
                Case LCase("J5_data")
                    Return recJyokenClass.J5_data
                Case LCase("J6_data")
                    Return recJyokenClass.J6_data
                Case LCase("J7_data")
                    Return recJyokenClass.J7_data
                Case LCase("J8_data")
                    Return recJyokenClass.J8_data
                Case LCase("J9_data")
                    Return recJyokenClass.J9_data
                Case LCase("J10_data")
                    Return recJyokenClass.J10_data
                ' An unknown name shows a message box and returns an empty string, which the
                ' caller cannot tell apart from a field that is really empty.
                Case Else
                    MessageBox.Show("指定のプロパティー名が有りません。⇒" & strPropertyName)
                    Return ""
            End Select
        Catch ex As Exception
            ' An exception, such as a null recJyokenClass or a failure inside CodeOkikae, is
            ' logged and returns an empty string.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 置き換えコードを作成する
    ''' </summary>
    Public Function MakeTukekaeCode(strM900 As String) As String
        Try
            Dim cStrData As New SkClasses.Common.SkStringMath.SkStringData
            Dim strReturn As String = ""
            ' ｺｰﾄﾞ_編集 takes priority. For example, if ｺｰﾄﾞ_編集 is empty and ｺｰﾄﾞ is "A01", the
            ' result is "A01". PrmGet is called a second time for the chosen key.
            If cStrData.PrmGet(strM900, "ｺｰﾄﾞ_編集") <> "" Then
                strReturn = cStrData.PrmGet(strM900, "ｺｰﾄﾞ_編集")
            ElseIf cStrData.PrmGet(strM900, "ｺｰﾄﾞ") <> "" Then
                strReturn = cStrData.PrmGet(strM900, "ｺｰﾄﾞ")
            End If
            ' When both parameters are empty, the initial empty string is returned, which matches
            ' the result on an exception.
            Return strReturn
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function
End Class

' Builds the lookup table _dic計算設定説明, which maps each calculation-setting key to its explanation
' text. Rows of _dataset_Sonota.T400 whose category is "計算設定説明" are read first. Built-in defaults
' are then added only for keys still missing, so text from the data set takes precedence. The four
' 諸雑費有効桁 entries for 特別単価表, 標準単価表, 施工Ｐ and 機械運転 are the exception: they are always overwritten
' with built-in text. Load計算設定説明_明細 runs last, inside the same Try block. Any exception is logged
' and makes the function return False.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Text
Imports H2Classes.Model
Imports H2.Kihon.H_Common

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' Returns True when every entry, including those added by Load計算設定説明_明細, was added without an
    ''' exception. On False, entries added before the failure stay in the dictionary.
    ''' </summary>
    Protected Function Load計算設定説明() As Boolean

        ' The dictionary is created only once and keeps its entries across calls. Every Add below
        ' is therefore guarded by ContainsKey, because Dictionary.Add throws ArgumentException
        ' when the key already exists.
        If _dic計算設定説明 Is Nothing Then _dic計算設定説明 = New Dictionary(Of String, String)

        Dim sb As StringBuilder = Nothing

        ' Shared footer appended to several 単位当たり_小数端数処理 explanations. It tells the user how
        ' values are rounded when "処理しない" is chosen.
        Dim message_追加 As String = vbCrLf + "「処理しない」を選択した時、" +
                                                vbCrLf + "　「端数処理」を設定していない場合：小数第３位四捨五入されます。" +
                                                vbCrLf + "　「端数処理」を設定している場合：小数第５位四捨五入されます。"
        ' Shared footer appended to every 諸雑費有効桁 explanation. It describes the yen ranges added
        ' for unit quantities 1, 10, 100 and 1000.
        Dim message_追加_有効桁 As String = vbCrLf + vbCrLf +
                                                "「算定数量※」は、単位数量当りの単価表の合計金額が、" + vbCrLf +
                                                "単位数量が1及び10の場合は、10円単位となるよう　5～  14円の端数を計上する。" + vbCrLf +
                                                "単位数量が100の場合は、　　100円単位となるよう 50～ 149円の端数を計上する。" + vbCrLf +
                                                "単位数量が1000の場合は、　1000円単位となるよう500～1499円の端数を計上する。" + vbCrLf +
                                                "「算定数量」は、単位数量当りの単価表の合計金額が、" + vbCrLf +
                                                "単位数量が10の場合および算定単位がｈ、日の場合は、10円単位となるよう　5～  14円の端数を計上する。" + vbCrLf +
                                                "単位数量が100の場合は、　　100円単位となるよう 50～ 149円の端数を計上する。" + vbCrLf +
                                                "単位数量が1000の場合は、　1000円単位となるよう500～1499円の端数を計上する。"

        Try
            Dim db = New DataManager_Sonota(Global_Variable.CS_Sonota)

            ' The LINQ query is deferred and is enumerated only by the loop below. Only rows whose
            ' name category equals "計算設定説明" take part.
            Dim rows = From a In _dataset_Sonota.T400 Where a.A000_名称_区分 = "計算設定説明"
            Dim key = ""

            ' Each qualifying row supplies one key, taken from A010_リストデータ, and its text, taken
            ' from M010_備考. When several rows share a key, the first one enumerated wins and later
            ' ones are ignored.
            For Each row In rows
                ' Rows with a null or empty list value are skipped, so no entry with an empty key
                ' is ever added from the data set.
                If Not row.IsA010_リストデータNull AndAlso row.A010_リストデータ <> "" Then
                    key = row.A010_リストデータ
                    If _dic計算設定説明.ContainsKey(key) = False Then
                        ' A null remark stores a placeholder text. In that case the Select Case
                        ' additions below are not applied either.
                        If row.IsM010_備考Null Then
                            _dic計算設定説明.Add(key, "説明がありません。")
                        Else
                            _dic計算設定説明.Add(key, row.M010_備考)
                            ' For the listed keys, the stored remark is replaced by the remark
                            ' plus an extra note. The four 内訳表 keys get a shorter one-line note,
                            ' while the four 単価表 and 機械運転 keys get message_追加.
                            Select Case key
                                Case "直工_内訳表_含右大_N階層_表題_単位当たり_小数端数処理",
                                    "直工_内訳表_左大_N階層_表題_単位当たり_小数端数処理",
                                    "共通仮設費_内訳表_含右大_N階層_表題_単位当たり_小数端数処理",
                                    "共通仮設費_内訳表_左大_N階層_表題_単位当たり_小数端数処理"
                                    _dic計算設定説明(key) = row.M010_備考 + _
                                            vbCrLf + "「処理しない」を選択した時、小数第３位四捨五入されます。"
                                Case "特別単価表_表題_単位当たり_小数端数処理",
                                    "標準単価表_表題_単位当たり_小数端数処理", "施工Ｐ_表題_単位当たり_小数端数処理", "機械運転_表題_単位当たり_小数端数処理"  'Mantis.14484 2023/09/08 条件追加
                                    _dic計算設定説明(key) = row.M010_備考 + message_追加
                            End Select

                        End If
                    End If
                End If
            Next

            'Mantis.12597(ユーザー設定) 2023/02/24 追加_S
            'Mantis.16746(コメント変更) 2025/05/19
            If _dic計算設定説明.ContainsKey("端数処理計算対象") = False Then
                ' The text built here contrasts the two rounding orders, using a total of 71,662
                ' yen and a quantity of 22.2 m. Rounding the total first gives 3,227 per unit;
                ' dividing first and then rounding gives 3,228.
                Dim 端数処理計算対象Comment As StringBuilder = New StringBuilder()
                端数処理計算対象Comment.AppendLine("「合計金額で端数処理する」を選択した場合、合計金額を端数処理して、単位当り金額を計算します。")
                端数処理計算対象Comment.AppendLine("「単位当りで端数処理する」を選択した場合、単位当り金額を計算した後に端数処理します。")
                端数処理計算対象Comment.AppendLine("例）")
                端数処理計算対象Comment.AppendLine("　端数処理　有効４桁切り捨て　合計金額　71,662円　算定数量22.2ｍ")
                端数処理計算対象Comment.AppendLine("　「合計金額で端数処理する」を選択した場合　合計金額端数処理 71,660円　⇒　単位当り金額3,227円")
                端数処理計算対象Comment.AppendLine("　「単位当りで端数処理する」を選択した場合　71,662円/22.2ｍを端数処理　⇒　単位当り金額3,228円")
                _dic計算設定説明.Add("端数処理計算対象", 端数処理計算対象Comment.ToString)
            End If
            If _dic計算設定説明.ContainsKey("ユーザー集計端数処理") = False Then
                Dim ユーザー集計端数処理Comment As String = "ユーザー集計区分の集計金額の端数処理を設定します。"
                _dic計算設定説明.Add("ユーザー集計端数処理", ユーザー集計端数処理Comment)
            End If
            If _dic計算設定説明.ContainsKey("経費対象外集計") = False Then
                Dim 経費対象外集計Comment As String = "部材集計されている経費対象外の集計金額の端数処理を設定します。"
                _dic計算設定説明.Add("経費対象外集計", 経費対象外集計Comment)
            End If
            If _dic計算設定説明.ContainsKey("部材集計端数処理") = False Then
                Dim 部材集計端数処理Comment As String = "部材集計金額の端数処理を設定します。"
                _dic計算設定説明.Add("部材集計端数処理", 部材集計端数処理Comment)
            End If
            'Mantis.16746(コメント追加) 2025/05/19
            If _dic計算設定説明.ContainsKey("単位当り１円未満") = False Then
                ' The example in this text: 230 yen over 1000 m is 0.23 yen per unit. Truncating
                ' at the first decimal yields 0, and the checkbox raises that result to 1 yen. The
                ' total stays unchanged.
                Dim 単位当り１円未満Comment As String = "単価表の算定単位当りの金額が１円未満になる場合に、１円にします。" + vbCrLf +
                        "合計金額は１円未満の金額のままです。" + vbCrLf +
                        "例）" + vbCrLf +
                        " 合計金額 230円　算定数量1000ｍ　端数処理が小数第１位切捨て" + vbCrLf +
                        " 算定単位当り = 230 / 1000 = 0.23円で端数処理すると０円となるケース" + vbCrLf +
                        " 　チェックなしの場合　算定単位当り　0円" + vbCrLf +
                        " 　チェックありの場合　算定単位当り　1円"
                _dic計算設定説明.Add("単位当り１円未満", 単位当り１円未満Comment)
            End If
            'Mantis.15939追加_S 2024/11/19
            If _dic計算設定説明.ContainsKey("基礎単価_官貸費設定") = False Then
                ' The local name is reused from the block above, but each block holds its own
                ' text, which belongs to the key on the next line.
                Dim 単位当り１円未満Comment As String = "チェックがある場合、官貸費に設定された明細を直工金額に含めません。"
                _dic計算設定説明.Add("基礎単価_官貸費設定", 単位当り１円未満Comment)
            End If
            'Mantis.15939追加_E

            'Mantis.17037 2025/07/29 追加
            If _dic計算設定説明.ContainsKey("基礎単価_管材費自動設定") = False Then
                Dim 単位当り１円未満Comment As String = "チェックがある場合、管材費を明細ユーザー集計区分へ自動設定しません。"
                _dic計算設定説明.Add("基礎単価_管材費自動設定", 単位当り１円未満Comment)
            End If

            If _dic計算設定説明.ContainsKey("単価端数処理_一括区分別") = False Then
                Dim 単位当り１円未満Comment As String = "基礎単価、損料単価の端数処理を一括で設定するか、区分別にそれぞれ設定するかを指定します。"
                _dic計算設定説明.Add("単価端数処理_一括区分別", 単位当り１円未満Comment)
            End If
            ' Adds one default per category. For example, "材料費" becomes the key "基礎単価端数処理_材料費",
            ' with text naming that category.
            Dim lsts = New String() {"材料費", "労務費", "経費", "損料単価", "市場単価", "実行単価"}
            For Each g In lsts
                If _dic計算設定説明.ContainsKey("基礎単価端数処理_" + g) = False Then
                    Dim 単位当り１円未満Comment As String = "区分別を選択している場合に、区分が" + g + "の基礎単価の端数処理を指定します。"
                    _dic計算設定説明.Add("基礎単価端数処理_" + g, 単位当り１円未満Comment)
                End If
            Next

            'Mantis.16570(コメント変更) 2024/10/11
            'Mantis.16448(新規追加）2024/09/06
            If _dic計算設定説明.ContainsKey("土木工事標準単価端数処理") = False Then
                Dim 土木工事標準単価端数処理 As String = ""
                ' The builder is seeded with an empty string, so its content is just the appended
                ' lines. Each line ends with a newline.
                sb = New StringBuilder(土木工事標準単価端数処理)
                With sb
                    .AppendLine("基礎単価の「D09650」から始まる土木工事標準単価の端数処理を設定します。")
                    .AppendLine("この設定は、")
                    .AppendLine("基礎単価・損料単価一括")
                    .AppendLine("補正単価（賃料）")
                    .AppendLine("補正単価（単価計算式）")
                    .AppendLine("より優先される設定となります。")
                    .AppendLine("端数処理をしない場合は、コンボから「処理しない」を選択してください。")
                    .AppendLine("空白（設定しない）の場合は、区分別の基礎単価　市場単価の設定で処理されます。")
                    .AppendLine("この単価の集計区分は市場単価になります。")
                End With
                _dic計算設定説明.Add("土木工事標準単価端数処理", sb.ToString)
                ' The builder is cleared and released after use. It is recreated before its next
                ' use further down.
                sb.Clear()
                sb = Nothing
            End If

            'Mantis.18327 2032/10/15 追加
            If _dic計算設定説明.ContainsKey("単価表明細、補正有り端数処理") = False Then
                Dim 単価表明細_補正有り端数処理 As String = ""
                sb = New StringBuilder(単価表明細_補正有り端数処理)
                With sb
                    .AppendLine("単価表の明細に「基本_補正有りの場合」と補正係数が設定されている場合の端数処理を設定します。")
                    .AppendLine("例：土木工事標準単価")
                    .AppendLine("　　　B0K00241-821210-00")
                    .AppendLine("　　　　区画線設置")
                    .AppendLine("（No24331）")
                End With
                _dic計算設定説明.Add("単価表明細、補正有り端数処理", sb.ToString)
                sb.Clear()
                sb = Nothing
            End If

            If _dic計算設定説明.ContainsKey("損料単価端数処理") = False Then
                Dim 損料単価端数処理 As String = "区分別を選択している場合に、損料単価の端数処理を指定します。"
                _dic計算設定説明.Add("損料単価端数処理", 損料単価端数処理)
            End If


            'Mantis.16081(新規追加）2024/02/15
            If _dic計算設定説明.ContainsKey("補正単価端数処理") = False Then
                Dim 補正単価端数処理 As String = "基礎単価の単価計算式の計算後の値の端数処理を指定します。"
                _dic計算設定説明.Add("補正単価端数処理", 補正単価端数処理)
            End If

            If _dic計算設定説明.ContainsKey("補正単価端数処理_賃料") = False Then
                Dim 補正単価端数処理_賃料 As String = "基礎単価の補正された賃料の端数処理を指定します。"
                _dic計算設定説明.Add("補正単価端数処理_賃料", 補正単価端数処理_賃料)
            End If
            'Mantis.16081(新規追加）Ｅ

            Dim 工事_種目_科目_名称() = New String() {"工事", "種目", "科目", "中科目", "細目", "別紙明細", "代価表"}

            ' sfx and value are reused by every loop below. Each assignment overwrites them before
            ' they are stored.
            Dim sfx As String
            Dim value As String

            ' For each of the seven categories, four keys are produced. For example, g = "工事"
            ' yields "工事_明細_金額_端数処理", "工事_明細_単価_端数処理", "工事_表題_単位当たり_小数端数処理" and
            ' "工事_表題_単位当たり_諸雑費有効桁".
            For Each g In 工事_種目_科目_名称
                key = String.Format("{0}_{1}_端数処理", g, "明細_金額")
                ' The label shown in the text comes from Get明細種類置換え名称 when that call returns True.
                ' On False, the category name itself is used.
                If Not Get明細種類置換え名称(g, sfx) Then sfx = g
                value = "表題の明細種類が" & sfx & "の明細の金額に対する端数処理を設定します。" _
                            & vbCrLf & "設定値で『計算式』を選択すると、「▼詳細」ボタンをクリックして明細金額に応じて異なる端数処理を変更できる条件付の特殊な端数処理が設定できます。" _
                            & vbCrLf & "設定例）　「10万円以上1000円未満切り捨て、1万円以上100円未満切り捨て」などの設定ができます。"
                If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

                key = String.Format("{0}_{1}_端数処理", g, "明細_単価")
                value = "表題の明細種類が" & sfx & "の明細の単価に対する端数処理を設定します。" _
                            & vbCrLf & "設定値で『計算式』を選択すると、「▼詳細」ボタンをクリックして明細単価に応じて異なる端数処理を変更できる条件付の特殊な端数処理が設定できます。" _
                            & vbCrLf & "設定例）　「10万円以上1000円未満切り捨て、1万円以上100円未満切り捨て」などの設定ができます。"
                If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

                key = g + "_表題_単位当たり_小数端数処理"
                value = "表題の明細種類が" & sfx & "の表題の単位当たり金額の端数処理を設定します。"
                ' Only the 小数端数処理 text gets message_追加. The 諸雑費有効桁 text below gets message_追加_有効桁
                ' instead.
                value += vbCrLf + "設定値で『計算式』を選択すると、「▼詳細」ボタンをクリックして金額に応じて異なる端数処理を変更できる条件付の特殊な端数処理が設定できます。" + message_追加
                If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

                key = g + "_表題_単位当たり_諸雑費有効桁"
                value = "表題の明細種類が" & sfx & "の表題の単位当たり金額の丸めの有効桁を設定します。明細に諸雑費が存在し、端数処理の時、有効になります。" + message_追加_有効桁
                If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

            Next

            Dim 明細_表題 As String

            ' Only these three heading categories get the per-detail-type keys below. That is 18
            ' 明細 keys, 4 表題 keys, 1 基礎単価・損料単価 key and 2 単価 keys per category.
            For Each g2 In New String() {"細目", "別紙明細", "代価表"}
                If Get明細種類置換え名称(g2, sfx) = False Then sfx = g2

                'named initial
                For Each ftype In New String() {"単価", "金額"}
                    For Each danka_stype In New String() {"別紙明細", "代価表", "基礎単価"}
                        ' The detail-type label is looked up the same way as sfx, falling back to
                        ' the raw type name.
                        If Get明細種類置換え名称(danka_stype, 明細_表題) = False Then 明細_表題 = danka_stype
                        ' The detail type goes in parentheses at the end. For example, g2 = "細目",
                        ' ftype = "単価" and danka_stype = "別紙明細" give "細目_明細_単価_端数処理(別紙明細)".
                        key = String.Format("{0}_明細_{1}_端数処理({2})", g2, ftype, danka_stype)
                        value = "表題の明細種類が" & sfx & "において、明細が" & 明細_表題 & "に対する" & ftype & "の端数処理を指定します。" & _
                                vbCrLf & "設定値で『計算式』を選択すると、「▼詳細」ボタンをクリックして明細" & ftype & "に応じて異なる端数処理を変更できる条件付の特殊な端数処理が設定できます。" & _
                                vbCrLf & "設定例）　「10万円以上1000円未満切り捨て、1万円以上100円未満切り捨て」などの設定ができます。"
                        If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)
                    Next
                Next

                '表題_単位当たり
                For Each ftype In New String() {"単位当たり"}
                    For Each danka_stype In New String() {"代価表", "未設定"}
                        If Get明細種類置換え名称(danka_stype, 明細_表題) = False Then 明細_表題 = danka_stype
                        ' This produces, for example, "細目_表題_単位当たり_小数端数処理(代価表)". The matching
                        ' 諸雑費有効桁 key is built from the same parts.
                        key = String.Format("{0}_表題_{1}_小数端数処理({2})", g2, ftype, danka_stype)
                        value = "表題の明細種類が" & sfx & "において、明細の明細種類が" & 明細_表題 & "に対する単位当たり金額の端数処理を指定します。" & _
                                vbCrLf & "設定値で『計算式』を選択すると、「▼詳細」ボタンをクリックして明細" & ftype & "に応じて異なる端数処理を変更できる条件付の特殊な端数処理が設定できます。" & _
                                vbCrLf & "設定例）　「10万円以上1000円未満切り捨て、1万円以上100円未満切り捨て」などの設定ができます。" + message_追加
                        If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

                        key = String.Format("{0}_表題_{1}_諸雑費有効桁({2})", g2, ftype, danka_stype)
                        value = "表題の明細種類が" & sfx & "において、明細の明細種類が" & 明細_表題 & "に対する単位当たり金額の丸めの有効桁を設定します。明細に諸雑費が存在し、端数処理の時、有効になります。" + message_追加_有効桁
                        If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

                    Next
                Next
                '単価、金額
                For Each ftype In New String() {"基礎単価損料単価"}
                    ' The key does not use ftype, and the array has one element, so this runs once
                    ' per g2. For example, "細目" yields "細目_基礎単価・損料単価_明細単価端数処理".
                    key = String.Format("{0}_基礎単価・損料単価_明細単価端数処理", g2)
                    value = "表題の明細種類が" & sfx & "において、明細が基礎単価または損料単価に対する単価の端数処理を指定します。" & _
                            vbCrLf & "設定値で『計算式』を選択すると、「▼詳細」ボタンをクリックして明細単価に応じて異なる端数処理を変更できる条件付の特殊な端数処理が設定できます。" & _
                            vbCrLf & "設定例）　「10万円以上1000円未満切り捨て、1万円以上100円未満切り捨て」などの設定ができます。"
                    If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)
                Next

                For Each danka_stype In New String() {"未設定", "代価表"}
                    ' "未設定" gets a fixed descriptive label instead of a lookup, because it stands
                    ' for details that have no detail type set.
                    If danka_stype = "未設定" Then
                        明細_表題 = "設定されていない明細（標準単価表や基礎単価等）"
                    Else
                        If Get明細種類置換え名称(danka_stype, 明細_表題) = False Then 明細_表題 = danka_stype
                    End If
                    ' The format indices are out of order, so the detail type comes before "明細".
                    ' For example, "細目" and "未設定" give "細目_未設定_明細_単価_端数処理".
                    key = String.Format("{0}_{2}_明細_{1}_端数処理", g2, "単価", danka_stype)
                    value = "表題の明細種類が" & sfx & "において、明細の明細種類が" & 明細_表題 & "に対する単価の端数処理を指定します。" & _
                                vbCrLf & "設定値で『計算式』を選択すると、「▼詳細」ボタンをクリックして明細単価に応じて異なる端数処理を変更できる条件付の特殊な端数処理が設定できます。" & _
                                vbCrLf & "設定例）　「10万円以上1000円未満切り捨て、1万円以上100円未満切り捨て」などの設定ができます。"
                    If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)
                Next
            Next


            lsts = New String() {"単価率", "数量率"}

            For Each s In lsts
                ' Removing "率" gives the base word. For example, "単価率" produces the key
                ' "単価率_端数処理", whose text starts with "単価".
                value = s.Replace("率", "") & "に" & s & "を掛けた後の端数処理を指定します。" & vbNullString
                key = String.Format("{0}_端数処理", s)
                If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)
            Next

            key = "資材単価単位換算端数処理"
            value = "資材単価で単位変換された場合の端数処理を設定します。単位換算式の端数処理に設定されている場合に設定が反映されます。"
            If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

            ' This produces keys such as "週休２日_労務費_端数処理". Only "機械経費_賃料" gets its own wording; the
            ' others insert the name as it stands.
            lsts = New String() {"労務費", "機械経費_賃料", "市場単価", "土木工事標準単価"}
            For Each s In lsts
                key = "週休２日_" & s & "_端数処理"
                If s = "機械経費_賃料" Then
                    value = "週休２日の補正が設定されている時、機械経費（賃料）の補正後の単価の端数処理を設定します。"
                Else
                    'Mantis.16570(コメント変更) 2024/10/11
                    value = "週休２日の補正が設定されている時、" & s & "の補正後の単価の端数処理を設定します。"
                End If
                If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)
            Next

            ' Both builder blocks above end with sb set to Nothing, and sb starts as Nothing. So a
            ' fresh builder is needed here before the reuse below.
            If sb Is Nothing Then sb = New StringBuilder

            key = "諸雑費行までの合計額"
            sb.Clear()
            With sb
                .AppendLine("「率＋端数処理」の時、諸雑費行までの合計額を端数処理します。")
                .AppendLine("チェックオン：「率＋端数処理」は内訳表、単価表の諸雑費行までの合計額で端数処理をします。")
                .AppendLine("　　　　　　　（諸雑費行以下の明細は端数処理の対象外となります。）")
                .AppendLine("チェックオフ：「率＋端数処理」は内訳表、単価表に含まれる全ての明細の合計額で端数処理をします")
            End With
            value = sb.ToString
            If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

            'Mantis.15249(新規追加）2023/12/03
            key = "諸雑費行「率または端数処理」までの合計額"
            ' Clearing is required here. Without it, the second explanation would also contain the
            ' lines of the first.
            sb.Clear()
            With sb
                .AppendLine("「率または端数処理」の時、諸雑費行までの合計額を端数処理します。")
                .AppendLine("チェックオン：「率または端数処置」は内訳表、単価表の諸雑費行までの合計額で端数処理をします。")
                .AppendLine("　　　　　　　（諸雑費行以下の明細は端数処理の対象外となります。）")
                .AppendLine("チェックオフ：「率または端数処置」は内訳表、単価表に含まれる全ての明細の合計額で端数処理をします")
            End With
            value = sb.ToString
            If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

            ' Four 複合単価表 keys follow. The 小数端数処理 and 諸雑費有効桁 texts carry the same footers as the
            ' per-category keys above.
            key = "複合単価表_表題_単位当たり_明細単価表算定単位当たり"
            value = "標準単価表の子明細の単価表の単位当たりの端数処理を有効にします。チェックがある時、標準単価表の子明細の単価表に複合単価表の表題当たりの端数処理設定が反映されます。"
            If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

            key = "複合単価表_表題_単位当たり_小数端数処理"
            value = "標準単価表の子明細の単価表の単位当たりの端数処理を設定します。明細単価表算定単位当たりにチェックがある時、反映されます。" + message_追加
            If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

            key = "複合単価表_表題_単位当たり_諸雑費有効桁"
            value = "標準単価表の子明細の単価表の単位当たりの有効桁を設定します。明細単価表算定単位当たりにチェックがある時、反映されます。" + message_追加_有効桁
            If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)


            key = "複合単価表_表題_単位当たり_端数処理"
            value = "標準単価表の子明細の単価表の単価の端数処理を設定します。" _
                    & vbCrLf & "（小数端数処理、諸雑費有効桁の後に処理されます。）" _
                    & vbCrLf & "明細単価表算定単位当たりにチェックがある時、反映されます。"
            If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

            key = "損料単価_被災地補正"
            value = "福島県被災地補正適用対象の3機種（ブルドーザ、バックホウ、ダンプトラック）の損料単価に補正をかける場合に設定します。単価計算式に被災地補正が設定されている場合に、ここで設定された補正値を反映します。"
            If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

            'Mantis.16570 2026/04/06
            key = "標準単価表_表題_単位当たり_単位当たり後に端数処理"
            ' The example in this text: 775.75 rounded down to 770 and then multiplied by 0.8
            ' gives 616 when unchecked. Multiplying first gives 620.6, which rounds down to 620
            ' when checked. ChrW(&HA0) inserts a non-breaking space.
            value = "チェックをONにすると、「単位当たり計算式」の計算をした後に「端数処理」を行います。" _
                        & vbCrLf & "例：　端数処理に「十円未満切り捨て」を設定している場合" _
                        & vbCrLf & "　チェックOFF" _
                        & vbCrLf & "　　単位当たり　　　端数処理　　　　単位当たり計算式　　　結果" _
                        & vbCrLf & "　　 775.75円" & ChrW(&HA0) & " →　　770円　　　→ 　770＊0.8＝616円　　　 616円" _
                        & vbCrLf _
                        & vbCrLf & "　チェックON" _
                        & vbCrLf & "　　単位当たり　　　単位当たり計算式　　　　　端数処理　　結果" _
                        & vbCrLf & "　　 775.75円" & ChrW(&HA0) & " →　  775.75＊0.8=620.6円　→　 620円　　　 620円"
            If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

            'Mantis.14915 2024/04/05 改修
            key = "特別単価表_表題_単位当たり_諸雑費有効桁"
            value = "明細に「諸雑費」行のある特別単価表の「合計金額」に対して、指定した有効桁で端数処理を行います。 " & vbCrLf &
                    "「諸雑費」行の設定が、「率＋端数処理」のときは切り捨てられ、「端数処理」「率または端数処理」のときは切り上げられます。" & vbCrLf &
                    "明細行に「諸雑費」行が無い場合、あるいは「諸雑費」行の設定がこの２つ以外の時は、端数処理は行われません。" & vbCrLf &
                    vbCrLf &
                    "率有り　→「合計金額」端数処理される" & vbCrLf &
                    "率無し　→「合計金額」端数処理される" & vbCrLf &
                    vbCrLf &
                    "例" & vbCrLf &
                    "諸雑費有効桁を３桁に設定した時、合計金額が123456 円では、" & vbCrLf &
                    "「諸雑費」行の設定が「率＋端数処理」の時 －＞単位当たり123000 円" & vbCrLf &
                    "「諸雑費」行の設定が「端数処理」の時 －＞単位当たり124000 円" + message_追加_有効桁
            ' Unlike most entries, this key and the three 諸雑費有効桁 keys after it are overwritten
            ' when already present. Their built-in text replaces any text read from the data set.
            If _dic計算設定説明.ContainsKey(key) = False Then
                _dic計算設定説明.Add(key, value)
            Else
                _dic計算設定説明(key) = value
            End If
            key = "標準単価表_表題_単位当たり_諸雑費有効桁"
            value = "明細に「諸雑費」行のある標準単価表の「合計金額」に対して、指定した有効桁で端数処理を行います。 " & vbCrLf &
                    "「諸雑費」行の設定が、「率＋端数処理」のときは切り捨てられ、「端数処理」「率または端数処理」のときは切り上げられます。" & vbCrLf &
                    "明細行に「諸雑費」行が無い場合、あるいは「諸雑費」行の設定がこの２つ以外の時は、端数処理は行われません。" & vbCrLf &
                    vbCrLf &
                    "例" & vbCrLf &
                    "諸雑費有効桁を３桁に設定した時、合計金額が123456 円では、" & vbCrLf &
                    "「諸雑費」行の設定が「率＋端数処理」の時 －＞単位当たり123000 円" & vbCrLf &
                    "「諸雑費」行の設定が「端数処理」の時 －＞単位当たり124000 円" + message_追加_有効桁
            If _dic計算設定説明.ContainsKey(key) = False Then
                _dic計算設定説明.Add(key, value)
            Else
                _dic計算設定説明(key) = value
            End If
            'Mantis.14915 2024/02/27 新規追加
            key = "施工Ｐ_表題_単位当たり_諸雑費有効桁"
            value = "明細に「諸雑費」行のある施工パッケージ単価表の「合計金額」に対して、指定した有効桁で端数処理を行います。 " & vbCrLf &
                    "「諸雑費」行の設定が、「率＋端数処理」のときは切り捨てられ、「端数処理」「率または端数処理」のときは切り上げられます。" & vbCrLf &
                    "明細行に「諸雑費」行が無い場合、あるいは「諸雑費」行の設定がこの２つ以外の時は、端数処理は行われません。" & vbCrLf &
                    vbCrLf &
                    "例" & vbCrLf &
                    "諸雑費有効桁を３桁に設定した時、合計金額が123456 円では、" & vbCrLf &
                    "「諸雑費」行の設定が「率＋端数処理」の時 －＞単位当たり123000 円" & vbCrLf &
                    "「諸雑費」行の設定が「端数処理」の時 －＞単位当たり124000 円" + message_追加_有効桁
            If _dic計算設定説明.ContainsKey(key) = False Then
                _dic計算設定説明.Add(key, value)
            Else
                _dic計算設定説明(key) = value
            End If

            'Mantis.14513 2023/10/16 追加
            'Mantis.14915 2024/02/27 「機械運転」を追加
            key = "機械運転_表題_単位当たり_諸雑費有効桁"
            value = "明細に「諸雑費」行のある機械運転の「合計金額」に対して、指定した有効桁で端数処理を行います。 " & vbCrLf &
                    "「諸雑費」行の設定が、「率＋端数処理」のときは切り捨てられ、「端数処理」「率または端数処理」のときは切り上げられます。" & vbCrLf &
                    "明細行に「諸雑費」行が無い場合、あるいは「諸雑費」行の設定がこの２つ以外の時は、端数処理は行われません。" & vbCrLf &
                    vbCrLf &
                    "率有り　→「合計金額」端数処理される" & vbCrLf &
                    "率無し　→「合計金額」端数処理される" & vbCrLf &
                    vbCrLf &
                    "例" & vbCrLf &
                    "諸雑費有効桁を３桁に設定した時、合計金額が123456 円では、" & vbCrLf &
                    "「諸雑費」行の設定が「率＋端数処理」の時 －＞単位当たり123000 円" & vbCrLf &
                    "「諸雑費」行の設定が「端数処理」の時 －＞単位当たり124000 円" + message_追加_有効桁
            If _dic計算設定説明.ContainsKey(key) = False Then
                _dic計算設定説明.Add(key, value)
            Else
                _dic計算設定説明(key) = value
            End If


            ' Each of the eight sheet names gets one key, such as "標準単価表_賃料_明細_単価_端数処理". All of
            ' them share the same text.
            Dim 賃料明細_明細_単価_端数処理_シート名称() = New String() {"標準単価表", "特別単価表", "機械運転", "施工Ｐ", "内訳_含右大_N階層", "内訳_左大_N階層", "内訳_共通仮設費_含右大_N階層", "内訳_共通仮設費_左大_N階層"}

            For Each s In 賃料明細_明細_単価_端数処理_シート名称
                key = s & "_賃料_明細_単価_端数処理"
                value = "賃料の明細に対する単価の端数処理を設定します。設定がない場合は、通常の明細の端数処理で処理されます。"
                If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)
            Next

            'Mantis.14915 2024/01/26 新規追加
            Dim 内訳_含右大_N階層_N階層 As String() = New String() {"直工_内訳表_含右大", "直工_内訳表_左大", "共通仮設費_内訳表_含右大", "共通仮設費_内訳表_左大"}

            ' This produces, for example, "直工_内訳表_含右大_N階層_表題_単位当たり_諸雑費有効桁". Existing entries are
            ' kept.
            For Each シート名 In 内訳_含右大_N階層_N階層
                key = シート名 & "_N階層_表題_単位当たり_諸雑費有効桁"
                'Mantis.16570(コメント変更) 2024/10/10
                value = "明細に「諸雑費」行がある内訳において、「諸雑費」行の集計設定に端数処理が設定されている場合に、「単位当たりの金額」（「合計金額」）が指定した有効桁になるように、「諸雑費」で金額調整します。 " + message_追加_有効桁
                If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)
            Next

            'Mantis.15346（新規追加) 2023/11/06
            key = "配管工の労務単価補正"
            value = "配管工の労務単価に対し、加算補正する率を設定します。 " & vbCrLf &
                    "　「公共事業設計労務単価」に4%の範囲内で加算した額を使用する。" & vbCrLf &
                    "設定例：　4％" & vbCrLf &
                    "　　　　　3％" & vbCrLf &
                    "　　　　　0.02"
            ' The explanation accepts the rate either as a percentage, such as 4%, or as a
            ' fraction, such as 0.02, as its examples show.
            If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)


            key = "配管工補正端数処理"
            'Mantis.16433 2024/10/19 仕様変更
            value = "配管工の単価補正で計算された労務単価の端数処理を設定します。 "
            If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)


            'Mantis.17190 2026/04/20 追加
            Dim キーワードのシート As String() = {"内訳_キーワード指定_表題_合計", "内訳_共通仮設費_キーワード指定_表題_合計"}

            ' Each of the two keyword sheets gets a "_端数処理" key and a "_キーワード" key. For example,
            ' "内訳_キーワード指定_表題_合計_端数処理".
            For Each seet In キーワードのシート


                key = seet & "_端数処理"
                value = "キーワードに指定された値が設定された内訳の表題の合計金額に指定した端数処理を適用します。" & vbCrLf &
                        "キーワードは対象となる内訳に対して明細メモに「明細キーワード=(キーワード)」の形式で設定します。" & vbCrLf &
                        "通常の内訳の表題の合計金額の端数処理の設定より優先します。"
                If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

                key = seet & "_キーワード"
                ' The "_キーワード" key shares the text built for the "_端数処理" key of the same sheet.
                If _dic計算設定説明.ContainsKey(key) = False Then _dic計算設定説明.Add(key, value)

            Next

            '明細_(区分/単価または金額)_端数処理
            Load計算設定説明_明細()

        Catch ex As Exception
            ' The full exception, including its stack, goes to the event log, and only the message
            ' goes to the file log. Both use event id 2478.
            myEventlog.WriteEntry(ex.ToString, EventLogEntryType.Error, 2478, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Error, 2478)
            Return False
        End Try
        ' This point is reached only when the Try block, including Load計算設定説明_明細, ran without
        ' throwing.
        Return True
    End Function

End Class

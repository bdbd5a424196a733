' Works out the text printed for one template field of a report row and hands it back through the
' ByRef strAtai, returning True on success and False when an exception is caught and logged. The
' expense settings from _dic定数 are merged into strRecValue first, and the 基準枠 setting decides
' which of the two row sets counts as the edited side. The raw value comes from the expense
' lookup, the quantity field or the 拡張エリア row data. The field's calculation formula, replacement
' rules and the 金抜き出力指定 mode are then applied to it in that order. A per-item expense replacement
' stored in _dic定数 is applied last.
Option Strict Off
Imports System.ComponentModel
Imports System.Windows
Imports H2.Innsatu.H2_Insatu_ViewModelHyoji_Params
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' データテーブルの項目テキストを任意の値に変換するための関数
    ''' </summary>
    ''' <param name="RecTemplateKomokuProperty">テンプレート情報</param>
    Public Function G2_SS_GetAtai(RecTemplateProperty As TemplateProperty,
                                  RecTemplateKomokuProperty As TemplateKomokuProperty,
                                  lstHyomatuProperty As List(Of HyomatuProperty),
                                  recU000_U040_Kijyun As Row_U000_U040,
                                  recU000_U040_Taisyo As Row_U000_U040,
                                  lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                  lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                  TblU000_U040 As DataTable,
                                  ByRef strAtai As String, strRecValue As String,
                                  intMeiSyuOutCount As Integer) As Boolean
        Try

            ' sd parses and rewrites the key/value parameter strings held in strRecValue and the
            ' template definitions, and dic2 reads _dic定数 with a default when a key is absent.
            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            Dim dic2 As New SkClasses.Common.Dictionary
            Dim HazureSetteiKomoku As Boolean
            Dim strOyaAtai As String = ""
            Dim str置換対象 As String = ""
            Dim strRefKomokuName As String

            ' Execution continues after this message. A non-numeric 基準枠 makes the CInt at the
            ' row-set selection below throw, and the Catch turns that into a False return.
            If Not IsNumeric(dic2.ValueGet(_dic定数, "基準枠", "")) Then
                MessageBox.Show("基準枠の設定が正しくありません")
            End If

            '階層の深さを取得 
            If Not IsNumeric(sd.PrmGet(strRecValue, "階層の深さ")) Then
                MessageBox.Show("G2_SS_GetAtai 階層の深さが不正です→" & sd.PrmGet(strRecValue, "階層の深さ"))
            End If
            Dim intH As Integer = CInt(sd.PrmGet(strRecValue, "階層の深さ"))


            ' The row kind (明細種別) drives the expense depth adjustment here, the choice of
            ' replacement edits later, and which 金抜き rules apply.
            Dim strMS As String = sd.PrmGet(strRecValue, "明細種別")

            ' Expense rows take their depth and edit strings from the expense master entry stored
            ' in _dic定数 under the row's level name.
            If strMS.Contains("経費") Then
                '経費項目を処理する場合は、階層の深さに使用マスタの項目定数の階層の深さを加える
                Dim strLvName = Trim(sd.PrmGet(strRecValue, "レベル１名称"))
                '経費項目判別用「名称」の有無を確認する
                If strLvName = "" And Split(sd.PrmGet(strRecValue, "レベル名称"), "[レベル名称]").Count > 1 Then
                    '名称が含まれる場合、値を参照する
                    strLvName = Trim(Split(sd.PrmGet(strRecValue, "レベル名称"), "[レベル名称]")(1))
                End If

                ' Both conditions are required: the level name must be non-empty and must also
                ' exist as a key in _dic定数. Otherwise the depth and edit settings are left as they
                ' came in.
                If _dic定数.ContainsKey(strLvName) And strLvName <> "" Then
                    ' For a roll-up row the master depth is added, less one for the root. A row
                    ' depth of 2 with a master depth of 3 gives 2 + 3 - 1 = 4.
                    If strMS.Contains("経費積上") Then
                        'ルートノードとなるので、経費マスタ内の階層の深さマイナス１
                        intH += CInt(sd.PrmGet(_dic定数(strLvName), "階層の深さ")) - 1
                    End If
                    ' A detail row does not add depths; it replaces intH with the master's depth
                    ' outright. A master depth of 3 gives intH = 3 whatever the row said.
                    If strMS.Contains("経費明細") Then
                        intH = CInt(sd.PrmGet(_dic定数(strLvName), "階層の深さ"))
                        Trace.WriteLine(strLvName)
                    End If
                    ' This checks the depth originally given in strRecValue, not the adjusted
                    ' intH, so only first-level expense rows copy the master's edit strings.
                    If CInt(sd.PrmGet(strRecValue, "階層の深さ")) = 1 Then
                        Dim intKouSyu As Integer = 0
                        If IsNumeric(dic2.ValueGet(_dic定数, "工種別内訳の帳票数", "0")) Then
                            intKouSyu = CInt(dic2.ValueGet(_dic定数, "工種別内訳の帳票数", "0"))
                        End If

                        ' This is the same condition used near the end of the method. It holds
                        ' when there is one 工種別内訳 sheet, or when the template's inherit setting is
                        ' blank or the text "True".
                        If intKouSyu = 1 Or
                           String.IsNullOrWhiteSpace(sd.PrmGet(RecTemplateProperty.定義情報, "前の工種別内訳の設定を引き継ぐ")) Or
                           sd.PrmGet(RecTemplateProperty.定義情報, "前の工種別内訳の設定を引き継ぐ") = "True" Then
                            '1枚目の工種別内訳の場合は、常に経費マスタ設定の1枚目を使用する   
                            'また、「前の工種別内訳の設定を引き継ぐ」が未設定（新規に作成した帳票）、「前の工種別内訳の設定を引き継ぐ」＝Trueの時も
                            '経費マスタ設定の1枚目を使用する   
                            strRecValue = sd.PrmSet(strRecValue, "コード_編集=" & sd.PrmGet(_dic定数(strLvName), "コード_編集"))
                            strRecValue = sd.PrmSet(strRecValue, "名称編集=" & sd.PrmGet(_dic定数(strLvName), "名称編集"))
                            strRecValue = sd.PrmSet(strRecValue, "規格編集=" & sd.PrmGet(_dic定数(strLvName), "規格編集"))
                            strRecValue = sd.PrmSet(strRecValue, "単位編集=" & sd.PrmGet(_dic定数(strLvName), "単位編集"))
                            strRecValue = sd.PrmSet(strRecValue, "数量編集=" & sd.PrmGet(_dic定数(strLvName), "数量編集"))
                            strRecValue = sd.PrmSet(strRecValue, "補正レベル=" & intH)
                        End If
                    End If
                End If
            End If

            Dim lstU000_U040_bEdit As List(Of Row_U000_U040)
            Dim lst_siteikijyun_u040 As List(Of Row_U000_U040)
            Dim recU000_U040_bEdit As Row_U000_U040
            Dim rec_siteikijyun_u040 As Row_U000_U040

            Dim kan As H2_Insatu_Kansu

            lstU000_U040_bEdit = New List(Of Row_U000_U040)
            lst_siteikijyun_u040 = New List(Of Row_U000_U040)
            recU000_U040_bEdit = New Row_U000_U040
            rec_siteikijyun_u040 = New Row_U000_U040

            '経費積上などレベル（構成単価）と各行を比較する場合があるので、それに対応する
            If CInt(_dic定数("基準枠")) = 1 Then
                lstU000_U040_bEdit = lstU000_U040_Kijyun
                lst_siteikijyun_u040 = lstU000_U040_Taisyo
                recU000_U040_bEdit = recU000_U040_Kijyun
                rec_siteikijyun_u040 = recU000_U040_Taisyo
            Else
                lst_siteikijyun_u040 = lstU000_U040_Kijyun
                lstU000_U040_bEdit = lstU000_U040_Taisyo
                rec_siteikijyun_u040 = recU000_U040_Kijyun
                recU000_U040_bEdit = recU000_U040_Taisyo
            End If

            ' The field's frame number is written into _dic定数 before H2_Insatu_Kansu is built from
            ' that dictionary, and the entry is overwritten on every call.
            If Not _dic定数.ContainsKey("枠") Then
                _dic定数.Add("枠", RecTemplateKomokuProperty.枠)
            Else
                _dic定数("枠") = RecTemplateKomokuProperty.枠
            End If


            ' The item name is kept here because strAtai is overwritten below. It selects the
            ' 拡張エリア branch and the "コード" blank-marker rule near the end.
            strOyaAtai = RecTemplateKomokuProperty.項目名

            '変数計算クラス
            kan = New H2_Insatu_Kansu(_dic定数, intH, strMS)

            '条件内ならば処理を実行する

            Dim strSyutuJyoken As String = ""
            Dim strSyutuKeisan As String = ""

            strSyutuJyoken = RecTemplateKomokuProperty.出力条件
            strSyutuKeisan = RecTemplateKomokuProperty.項目計算式

            ' An output condition is evaluated before any value is computed. If HazureSetteiKomoku
            ' is still False afterwards, the method returns True and leaves strAtai as the caller
            ' passed it.
            If strSyutuJyoken <> "" Then
                kan.SyuryokuJyokenBefore(HazureSetteiKomoku, strSyutuJyoken, intH, recU000_U040_bEdit, rec_siteikijyun_u040, RecTemplateProperty, lstHyomatuProperty, RecTemplateKomokuProperty, strRecValue, intMeiSyuOutCount)
                If HazureSetteiKomoku = False Then Return True
            End If

            ' rec親 is the row the field reads from: the edited row for frame 1, the other row
            ' otherwise. It stays a fresh empty row when the chosen one is Nothing.
            Dim rec親 As Row_U000_U040
            rec親 = New Row_U000_U040

            If RecTemplateKomokuProperty.枠 = 1 Then
                If (recU000_U040_bEdit Is Nothing) = False Then
                    ' This is a reference to the caller's row, so the name, spec and unit edits
                    ' written to rec親 below persist on that row object.
                    rec親 = recU000_U040_bEdit
                End If
            Else
                If (rec_siteikijyun_u040 Is Nothing) = False Then
                    rec親 = rec_siteikijyun_u040
                End If
            End If


            '①_テーブルID、項目名により取得先情報を選択し、次の値を設定する
            ' Ⅰ_strAtai（取得値）

            '①_テーブルID(データベースのテーブルIDに応じて、参照先を決定する）
            '項目名が名称、規格、単位の場合→経費名称を編集して設定する
            '項目名がそれ以外の場合→対象項目名をデータベース上のテーブル名（全項目名＋"_"を除いたもの）に変換し、直接データを取得する　＊１　＊２

            'テンプレート項目の中で選択された'数量'コードする
            'イベントシーケンス関連で設定する「数量」は＊２の取得方法を変える為に特殊処理を行う
            'イベントシーケンス内の計算式で参照する場合は、編集を反映したい為
            '処理条件変更箇所に値を設定する

            '経費項目名称検索する為
            If RecTemplateKomokuProperty.経費項目名.Length > 0 Then
                ' Expense item values are only looked up when the 金抜き mode is exactly "しない". In
                ' every other mode strAtai keeps its incoming value at this point.
                If _dic定数.ContainsKey("金抜き出力指定") AndAlso Trim(_dic定数("金抜き出力指定")) = "しない" Then
                    kan.経費_値の取得(strAtai, RecTemplateKomokuProperty.経費項目名, RecTemplateKomokuProperty.型)
                End If
            Else
                ' Only three table IDs are handled; for any other ID strAtai is left unchanged by
                ' this block.
                Select Case RecTemplateKomokuProperty.テーブルID
                    Case enumU40.A082_数量
                        strAtai = RecTemplateKomokuProperty.項目値
                    Case enumU40.M099_件名
                        MessageBox.Show("使用しない　⇒" & RecTemplateKomokuProperty.フィールド名)

                    Case enumU40.M900_拡張エリア
                        '名称・規格・単位を"拡張エリア"の設定により補正する
                        If "名称　規格　単位".Contains(strOyaAtai) Then
                            Dim str拡張データ As String = ""
                            Dim boB000 As Boolean = False
                            str拡張データ = rec親.U040_M900_M_予備2
                            ' A True control flag makes each of the three cases ignore the
                            ' extension edit and fall back to the row's own value.
                            If rec親.U040_B000_制御 Is Nothing Then
                                boB000 = False
                            Else
                                boB000 = rec親.U040_B000_制御
                            End If

                            Dim newName As String = ""
                            Select Case strOyaAtai
                                Case "名称"
                                    If boB000 = False Then
                                        newName = sd.KeywordHenkanToKey(sd.PrmGet(str拡張データ, "名称_編集"))
                                    Else
                                        newName = ""
                                    End If

                                    ' An edited value wins and is also written back to the row, so
                                    ' later fields reading this row see the edited name.
                                    If newName = "" Then
                                        strAtai = rec親.U040_A011_名称
                                    Else
                                        strAtai = newName
                                        rec親.U040_A011_名称 = newName
                                    End If
                                Case "規格"
                                    If boB000 = False Then
                                        newName = sd.KeywordHenkanToKey(sd.PrmGet(str拡張データ, "規格_編集"))
                                    Else
                                        newName = ""
                                    End If

                                    If newName = "" Then
                                        strAtai = rec親.U040_A012_規格
                                    Else
                                        strAtai = newName
                                        rec親.U040_A012_規格 = newName
                                    End If
                                Case "単位"
                                    If boB000 = False Then
                                        newName = sd.KeywordHenkanToKey(sd.PrmGet(str拡張データ, "単位_編集"))
                                    Else
                                        newName = ""
                                    End If

                                    If newName = "" Then
                                        ' The summary-table unit is preferred whenever it is
                                        ' non-empty; the plain unit is used otherwise.
                                        If String.IsNullOrEmpty(rec親.U040_A050_総括表用単位) Then
                                            strAtai = rec親.U040_A014_単位
                                        Else
                                            strAtai = rec親.U040_A050_総括表用単位
                                        End If
                                    Else
                                        strAtai = newName
                                        rec親.U040_A014_単位 = newName
                                    End If
                            End Select
                        Else
                            'それ以外はDBから取得
                            Dim tblCopy As New Tbl_U000_U040

                            ' The caller's DataTable is emptied and refilled with the chosen row,
                            ' but only when that row's U000 control value is set. With no rows,
                            ' strAtai stays unchanged.
                            TblU000_U040.Clear()
                            If RecTemplateKomokuProperty.枠 = 1 Then
                                If (recU000_U040_bEdit Is Nothing) = False Then
                                    If recU000_U040_bEdit.U000_B000_制御 IsNot Nothing Then
                                        tblCopy.Copytbl_U000_U040_FromList(recU000_U040_bEdit, TblU000_U040)
                                    End If
                                End If
                            Else
                                If (rec_siteikijyun_u040 Is Nothing) = False Then
                                    If rec_siteikijyun_u040.U000_B000_制御 IsNot Nothing Then
                                        tblCopy.Copytbl_U000_U040_FromList(rec_siteikijyun_u040, TblU000_U040)
                                    End If
                                End If
                            End If

                            If TblU000_U040.Rows.Count > 0 Then
                                ' Only the part before the first ";" names the column. For
                                ' example, "名称;補足" uses "名称", which FieldNameHenkan maps to the
                                ' table's column name.
                                Dim strKeyAndName = Split(strOyaAtai, ";")(0)
                                Dim ValTemp As String = TblU000_U040.Rows(0)(kan.FieldNameHenkan(strKeyAndName, RecTemplateKomokuProperty.テーブルID)).ToString

                                If ValTemp Is Nothing Then
                                    strAtai = ""
                                Else
                                    strAtai = ValTemp
                                End If
                            End If
                        End If
                End Select
            End If

            ' And binds tighter than Or here, so this holds for 経費明細 rows, for 経費積上 rows at depth
            ' 1, or for any kind containing "ルート". The depth text is compared to 1 under Option
            ' Strict Off.
            If sd.PrmGet(strRecValue, "明細種別") = "経費明細" Or sd.PrmGet(strRecValue, "明細種別") = "経費積上" And
                     sd.PrmGet(strRecValue, "階層の深さ") = 1 Or sd.PrmGet(strRecValue, "明細種別").Contains("ルート") Then

                '「明細種別」＝"経費明細"、"|経費積上"の場合　かつ 「階層の深さ」=1の場合
                'strAtaiは変更しない
                If RecTemplateKomokuProperty.項目名.Contains("コード") Then
                    Dim strCodeEdit As String = sd.PrmGet(strRecValue, "コード_編集")
                    If Trim(strCodeEdit) <> "" Then
                        If Trim(strCodeEdit) = "-" Then
                            str置換対象 = "置換_"
                        Else
                            ' An edit of "A-1" gives "置換_A-1", which later becomes the printed
                            ' "A-1". An edit of "-" gives "置換_", which later becomes an empty
                            ' string.
                            str置換対象 = "置換_" & strCodeEdit
                        End If
                    End If
                End If

                If RecTemplateKomokuProperty.項目名.Contains("名称") Then
                    Dim strNameEdit As String = sd.PrmGet(strRecValue, "名称編集")
                    If Trim(strNameEdit) <> "" Then
                        If Trim(strNameEdit) = "-" Then
                            str置換対象 = "置換_"
                        Else
                            str置換対象 = "置換_" & strNameEdit
                        End If
                    End If
                End If


                If RecTemplateKomokuProperty.項目名.Contains("規格") Then

                    '経費単価の場合、「経費率式を出力する」の設定によって規格の処理を変更する必要あり
                    If sd.PrmGet(strRecValue, "明細種別") = "経費明細" And
                        LCase(sd.PrmGet(RecTemplateProperty.定義情報, "経費率式を出力する")) = LCase("false") Then
                        '「経費率式を出力する」にチェックが無い場合
                        'strAtaiを空白に変更する
                        str置換対象 = "置換_"
                    Else
                        Dim strKikakuEdit As String = sd.PrmGet(strRecValue, "規格編集")
                        If Trim(strKikakuEdit) <> "" Then
                            If Trim(strKikakuEdit) = "-" Then
                                str置換対象 = "置換_"
                            Else
                                str置換対象 = "置換_" & strKikakuEdit
                            End If
                        End If
                    End If
                End If

                If RecTemplateKomokuProperty.項目名.Contains("単位") Then
                    Dim strTaniEdit As String = sd.PrmGet(strRecValue, "単位編集")
                    If Trim(strTaniEdit) <> "" Then
                        If Trim(strTaniEdit) = "-" Then
                            str置換対象 = "置換_"
                        Else
                            str置換対象 = "置換_" & strTaniEdit
                        End If
                    End If
                End If

                If RecTemplateKomokuProperty.項目名.Contains("数量") Then
                    Dim strSuryoEdit As String = sd.PrmGet(strRecValue, "数量編集")
                    If Trim(strSuryoEdit) <> "" Then
                        If Trim(strSuryoEdit) = "-" Then
                            str置換対象 = "置換_"
                        Else
                            ' The quantity edit is passed for decimal-place alignment before it is
                            ' wrapped in the marker, so the marker carries the text as it stands
                            ' after that call.
                            kan.数値項目_小数桁合わせ("数量", strSuryoEdit, RecTemplateKomokuProperty)
                            str置換対象 = "置換_" & strSuryoEdit
                        End If
                    End If
                End If


            End If

            ' The value before the formula and replacements is kept as the key used by ChikanJyoho
            ' and by the 経費置換情報_ lookup at the end.
            strRefKomokuName = strAtai


            '②_項目計算式に従い、値を算出
            If strSyutuKeisan <> "" Then
                ' The formula receives both row sets, both current rows and the replacement
                ' marker, and may rewrite strAtai.
                kan.SyuturyokuKomokuKeisan(strSyutuKeisan,
                                           lstU000_U040_bEdit, lst_siteikijyun_u040, recU000_U040_bEdit,
                                           rec_siteikijyun_u040, lstHyomatuProperty,
                                           RecTemplateProperty, RecTemplateKomokuProperty, str置換対象, strAtai, strRecValue)

            End If

            '条件内ならば処理を実行する
            If strSyutuJyoken <> "" Then
                ' The output condition is evaluated a second time after the formula, and its flag
                ' is not checked again here.
                kan.SyuryokuJyokenBefore(HazureSetteiKomoku, strSyutuJyoken, intH, recU000_U040_bEdit, rec_siteikijyun_u040, RecTemplateProperty, lstHyomatuProperty, RecTemplateKomokuProperty, strRecValue, intMeiSyuOutCount)
            End If

            ' A lone tab means "delete this field". A code value such as "空白_123" (longer than
            ' three characters and starting with "空白_") is also blanked.
            If strAtai = vbTab OrElse
               (strOyaAtai = "コード" AndAlso
                strAtai.Length > 3 AndAlso
                strAtai.Substring(0, 3) = "空白_") Then strAtai = "" ' tabは項目削除用

            Dim KomokuChikan As Boolean = False

            ' If the value before the formula was blank, the final value becomes the key for
            ' replacements.
            If String.IsNullOrWhiteSpace(strRefKomokuName) Then strRefKomokuName = strAtai

            '値を補間
            If RecTemplateKomokuProperty.置換情報.Length > 0 Then
                ' When the field has its own replacement info, only ChikanJyoho's result counts,
                ' and only if it reports a match through KomokuChikan. The 置換_ marker is then
                ' ignored.
                Dim strBK As String = ChikanJyoho(RecTemplateKomokuProperty, strAtai, strRefKomokuName, sd.PrmGet(strRecValue, "明細種別"), KomokuChikan)
                '置換対象の項目かどうかの判別に、項目の値を使用する（＊２）
                If KomokuChikan = True Then strAtai = strBK
            Else
                ' IndexOf = 0 means the marker starts the string; an empty marker gives -1 and is
                ' skipped. "置換_X" becomes "X", and "置換_" alone becomes "".
                If str置換対象.IndexOf("置換_") = 0 Then
                    '置換情報を値としてセットする
                    strAtai = Replace(str置換対象, "置換_", "")
                End If
            End If

            If _dic定数.ContainsKey("金抜き出力指定") Then
                ' In 金額＋単価 mode, names get the strike-through sequence (except on expense detail
                ' rows), specs are struck through or cleared on expense detail rows, and price,
                ' amount, total and page fields are cleared.
                Select Case Trim(_dic定数("金抜き出力指定"))
                    Case "金額＋単価"
                        '計算結果の帳票への表示クリア(表紙、内訳、予定価格調書、見積書、数量調書)
                        If RecTemplateKomokuProperty.項目名 = "名称" Then
                            'シーケンス指定文字列(取り消し線)を強制挿入
                            If Not sd.PrmGet(strRecValue, "明細種別").Contains("経費明細") Then
                                strAtai = kan.取り消し(strAtai)
                            End If
                        ElseIf RecTemplateKomokuProperty.項目名 = "規格" Then
                            If sd.PrmGet(strRecValue, "明細種別").Contains("経費明細") Then
                                '経費明細の時のみ規格をクリアする
                                strAtai = ""
                            Else
                                '規格値は消さずに取消し線を挿入する
                                strAtai = kan.取り消し(strAtai)
                            End If
                        ElseIf RecTemplateKomokuProperty.項目名.Contains("単価") Or
                                RecTemplateKomokuProperty.項目名.Contains("金額") Or
                               RecTemplateKomokuProperty.項目名.Contains("単位当") Or
                               RecTemplateKomokuProperty.項目名.Contains("合計") Or
                               RecTemplateKomokuProperty.項目計算式.Contains("採用単価名") Or
                               RecTemplateKomokuProperty.項目計算式.Contains("明細資料ページ") Then
                            strAtai = ""
                        End If
                    ' In every quantity-hiding mode, names and specs are struck through and
                    ' price-type fields cleared. Quantity fields not computed from 算定数量 are then
                    ' kept or cleared by the per-mode unit and category rules below, all read from
                    ' rec親.
                    Case "金額＋単価＋数量", "金額＋単価＋数量(材料・市場単価・単位「式」・ガソリン等は表示)",
                         "金額＋単価＋数量(単位「人」(交通誘導)「l」(コード限定) 「式」「m3」「t」以外は、材料・市場単価・機械運転以外表示)",
                         "金額＋単価＋数量(「式」「m3」「t」「kg」「50kg」「100kg」「10t」「m3・ｔ」「枚」以外は、経費・損料・機械運転・単位「人」「h」「日」「供用日」以外表示)",
                         "金額＋単価＋数量(機械運転以外は材料or損料or(労務費and単位「式」)表示)",
                         "金額＋単価＋数量(単位(「人」And交通誘導員)or「l」or「式」or「m3」or「t」or材料or市場単価は表示)",
                         "金額＋単価＋数量(単位「人」or「時間」or「日」or「月」関連は非表示)"
                        '計算結果の帳票への表示クリア(表紙、内訳、予定価格調書、見積書、数量調書)
                        If RecTemplateKomokuProperty.項目名 = "名称" Or RecTemplateKomokuProperty.項目名 = "規格" Then
                            'シーケンス指定文字列(取り消し線)を強制挿入
                            If Not sd.PrmGet(strRecValue, "明細種別").Contains("経費明細") Then
                                strAtai = kan.取り消し(strAtai)
                            End If
                        ElseIf RecTemplateKomokuProperty.項目名.Contains("単価") Or
                                RecTemplateKomokuProperty.項目名.Contains("金額") Or
                               RecTemplateKomokuProperty.項目名.Contains("単位当") Or
                               RecTemplateKomokuProperty.項目名.Contains("合計") Or
                               RecTemplateKomokuProperty.項目計算式.Contains("採用単価名") Or
                               RecTemplateKomokuProperty.項目計算式.Contains("明細資料ページ") Then
                            strAtai = ""
                        ElseIf RecTemplateKomokuProperty.項目計算式.Contains("算定数量") = False AndAlso
                            RecTemplateKomokuProperty.項目名.Contains("数量") Then
                            Select Case Trim(_dic定数("金抜き出力指定"))
                                Case "金額＋単価＋数量(材料・市場単価・単位「式」・ガソリン等は表示)"
                                    ' For 区分 D or E the quantity stays when the unit is 式, 集計区分 is
                                    ' 0 or 4, or the fuel code is non-zero, and is cleared
                                    ' otherwise. For other 区分 values only W, J and H are cleared.
                                    If rec親.U040_A006_区分 = "D" OrElse rec親.U040_A006_区分 = "E" Then
                                        If rec親.U040_A014_単位 = "式" OrElse
                                           (rec親.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 0 OrElse
                                           rec親.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 4) OrElse
                                           rec親.U040_I027_燃料区分_計算式区分 <> 0 Then
                                        Else
                                            strAtai = ""
                                        End If
                                    Else
                                        Select Case rec親.U040_A006_区分
                                            Case "W", "J", "H"
                                                strAtai = ""
                                        End Select
                                    End If
                                Case "金額＋単価＋数量(単位「人」(交通誘導)「l」(コード限定) 「式」「m3」「t」以外は、材料・市場単価・機械運転以外表示)"
                                    ' Precedence groups this as (人 and 交通誘導) or (l and not one of
                                    ' the two listed 明細ID values) or 式, m3 or t, all of which keep
                                    ' the quantity. Other units keep it only for 集計区分 0 or 4
                                    ' outside 区分 J.
                                    If rec親.U040_A014_単位 = "人" And rec親.U040_A011_名称.Contains("交通誘導") Or
                                        StrConv(rec親.U040_A014_単位, VbStrConv.Lowercase) = "l" And
                                        rec親.U040_A001_明細ID <> "D009330300001000000000" And
                                        rec親.U040_A001_明細ID <> "D009330100001000000000" Or
                                       rec親.U040_A014_単位 = "式" Or
                                       StrConv(rec親.U040_A014_単位, VbStrConv.Lowercase) = "m3" Or
                                       StrConv(rec親.U040_A014_単位, VbStrConv.Lowercase) = "t" Then
                                        'それ以外
                                    Else
                                        If (rec親.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 0 OrElse
                                            rec親.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 4) AndAlso
                                           rec親.U040_A006_区分 <> "J" Then
                                        Else
                                            strAtai = ""
                                        End If
                                    End If
                                Case "金額＋単価＋数量(「式」「m3」「t」「kg」「50kg」「100kg」「10t」「m3・ｔ」「枚」以外は、経費・損料・機械運転・単位「人」「h」「日」「供用日」以外表示)"
                                    ' Units are lower-cased before comparing, so "M3" and "T"
                                    ' count as listed units. Listed units keep the quantity.
                                    If rec親.U040_A014_単位 = "式" Or
                                        StrConv(rec親.U040_A014_単位, VbStrConv.Lowercase) = "m3" Or
                                        StrConv(rec親.U040_A014_単位, VbStrConv.Lowercase) = "t" Or
                                        StrConv(rec親.U040_A014_単位, VbStrConv.Lowercase) = "kg" Or
                                        StrConv(rec親.U040_A014_単位, VbStrConv.Lowercase) = "10kg" Or
                                        StrConv(rec親.U040_A014_単位, VbStrConv.Lowercase) = "50kg" Or
                                        StrConv(rec親.U040_A014_単位, VbStrConv.Lowercase) = "100kg" Or
                                        StrConv(rec親.U040_A014_単位, VbStrConv.Lowercase) = "10t" Or
                                        StrConv(rec親.U040_A014_単位, VbStrConv.Lowercase) = "m3・t" Or
                                        StrConv(rec親.U040_A014_単位, VbStrConv.Lowercase) = "枚" Then
                                        'それ以外
                                    Else
                                        ' Unlisted units keep the quantity only for 集計区分 0, 1 or
                                        ' 4, 区分 other than J, and a unit that is not h, 日, 供用日 or
                                        ' 人.
                                        If (rec親.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 0 OrElse
                                            rec親.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 1 OrElse
                                            rec親.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 4) AndAlso
                                           rec親.U040_A006_区分 <> "J" AndAlso
                                           rec親.U040_A014_単位 <> "h" AndAlso
                                           rec親.U040_A014_単位 <> "日" AndAlso
                                           rec親.U040_A014_単位 <> "供用日" AndAlso
                                           rec親.U040_A014_単位 <> "人" Then
                                        Else
                                            strAtai = ""
                                        End If
                                    End If
                                Case "金額＋単価＋数量(単位(「人」And交通誘導員)or「l」or「式」or「m3」or「t」or材料or市場単価は表示)" 'Atai = "J"第4代⇒数量不表示（数量出力は行わない）　2022　2/28　
                                    ' The kept units are (人 with 交通誘導), any l, 式, m3 or t. Other
                                    ' units keep the quantity only for 集計区分 0 or 4 outside 区分 J.
                                    If rec親.U040_A014_単位 = "人" And rec親.U040_A011_名称.Contains("交通誘導") Or
                                        StrConv(rec親.U040_A014_単位, VbStrConv.Lowercase) = "l" Or
                                        rec親.U040_A014_単位 = "式" Or
                                        StrConv(rec親.U040_A014_単位, VbStrConv.Lowercase) = "m3" Or
                                        StrConv(rec親.U040_A014_単位, VbStrConv.Lowercase) = "t" Then
                                        'それ以外
                                    Else
                                        If (rec親.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 0 OrElse
                                            rec親.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 4) AndAlso
                                           rec親.U040_A006_区分 <> "J" Then
                                        Else
                                            strAtai = ""
                                        End If
                                    End If
                                Case "金額＋単価＋数量(機械運転以外は材料or損料or(労務費and単位「式」)表示)"
                                    ' 区分 J is always cleared. Otherwise the quantity stays for
                                    ' 集計区分 0 or 3, or for unit 式 with 集計区分 1, and is cleared for
                                    ' everything else.
                                    If rec親.U040_A006_区分 = "J" Then
                                        strAtai = ""
                                    ElseIf (rec親.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 0 OrElse
                                           rec親.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 3) OrElse
                                           (rec親.U040_A014_単位 = "式" AndAlso rec親.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 1) Then
                                        'それ以外
                                    Else
                                        strAtai = ""
                                    End If
                                Case "金額＋単価＋数量(単位「人」or「時間」or「日」or「月」関連は非表示)"
                                    ' This is a substring test, so a unit such as "人日" or "ｈ"
                                    ' clears the quantity while "m2" keeps it.
                                    If Not (rec親.U040_A014_単位.Contains("人") Or
                                            rec親.U040_A014_単位.Contains("時間") Or
                                            rec親.U040_A014_単位.Contains("h") Or
                                            rec親.U040_A014_単位.Contains("ｈ") Or
                                            rec親.U040_A014_単位.Contains("H") Or
                                            rec親.U040_A014_単位.Contains("Ｈ") Or
                                            rec親.U040_A014_単位.Contains("日") Or
                                            rec親.U040_A014_単位.Contains("月")) Then
                                    Else
                                        strAtai = ""
                                    End If
                                ' The plain "金額＋単価＋数量" mode reaches this branch, so it clears
                                ' every quantity field that reaches this rule.
                                Case Else
                                    strAtai = ""
                            End Select
                        End If
                End Select
                ' Any mode starting with 金額 blanks the table-title unit price field and replaces
                ' the area price formula text with three full-width spaces.
                If Trim(_dic定数("金抜き出力指定")).StartsWith("金額") Then
                    'ルールにより表示しない項目を強制的に消す(単価に相当する)
                    If RecTemplateKomokuProperty.項目計算式 = "標準_表題SP標準単価_枠" Then
                        strAtai = ""
                    ElseIf RecTemplateKomokuProperty.項目計算式 = "標準_積算地区単価計算式文字列" Then
                        strAtai = "　　　"
                    End If
                End If
            End If


            Dim ncount As Integer = 0

            '複数の工種項目に対応
            If IsNumeric(dic2.ValueGet(_dic定数, "工種別内訳の帳票数", "0")) Then
                ncount = CInt(dic2.ValueGet(_dic定数, "工種別内訳の帳票数", "0"))
            End If

            ' The same sheet-count and inherit condition as the expense setup above decides
            ' whether the stored expense replacement applies.
            If ncount = 1 Or
               String.IsNullOrWhiteSpace(sd.PrmGet(RecTemplateProperty.定義情報, "前の工種別内訳の設定を引き継ぐ")) Or
               sd.PrmGet(RecTemplateProperty.定義情報, "前の工種別内訳の設定を引き継ぐ") = "True" Then

                ' For expense rows with no item-level replacement, a _dic定数 entry named "経費置換情報_"
                ' plus the reference value overrides all earlier results. A reference value of "X"
                ' reads the key "経費置換情報_X".
                If KomokuChikan = False Then
                    If sd.PrmGet(strRecValue, "明細種別").Contains("経費") Then
                        If _dic定数.ContainsKey("経費置換情報_" & strRefKomokuName) Then
                            strAtai = _dic定数("経費置換情報_" & strRefKomokuName)
                        End If
                    End If
                End If

            End If

            Return True

        Catch ex As Exception
            ' The exception message goes to both the event log and the file log. strAtai keeps
            ' whatever was assigned before the failure, and the caller sees False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False

        End Try

    End Function


End Class

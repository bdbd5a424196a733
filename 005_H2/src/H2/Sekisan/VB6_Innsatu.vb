' Runs one command sent by a host process and answers through the same parameter dictionary,
' gdicPrm. The command is picked by its "モード" value. A few modes are matched on the raw value
' first. The rest are converted to full-width uppercase and routed through a Select Case: pattern,
' code and lookup helpers run without starting the application, while any other mode goes through
' a chain of startup stages (global file, ini, protect, variables, data) before the print and cost
' dialogs open. Results go back into gdicPrm, usually under "return", or the dictionary is cleared
' and refilled, and the Boolean result reports success. Any exception is shown, logged when a file
' log is registered, and turned into False.
Imports System.Text
Imports System.Windows
Imports H2Classes
Imports H2Classes.Model
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath

Namespace H2.Sekisan
    Partial Public Class VB6_Innsatu
        Implements IDisposable
#Region "代価表送信"
        ''' <param name="gdicPrm">
        ''' ==== 印刷コマンド共通パラメータ
        ''' </param>
        Public Function Show_Innsatu(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
            ''**************************************
            '' 印刷処理を起動プロセスで起動
            ''  {MODE=[パターン別に展開],key=【パターンkey】,data=【パターンデータ】}
            ''  {MODE=[パターン結合],key=【パターンkey】,data=【パターンデータ】,copy=【結合結果データ】}
            ''  {MODE=[パターン抽出],key=【パターンkey】,data=【パターンデータ】,copy=【抽出パターンID】}
            ''    【パターンデータ】に含まれるデータは抽出パターンID以外を削除して返す
            ''  {MODE=[パターン学習クリア],key=【パターンkey】,data=【個別情報データ】}
            ''  {MODE=[クリップボードから貼り付け],必須=[必須項目配列],可能=[可能項目配列]}
            ''************************************************************************************************

            ' The PDF modes' view models and the Catch below read the Application's properties: one is made on a
            ' host's first call, as the other entries do.
            ApplicationSub.VB6_Application_Create()
            ' bolReturn holds the result for modes that leave the Select Case instead of returning
            ' at once; a mode that exits early without setting it returns False.
            Dim bolReturn As Boolean = False
            ' Global_Variable is refreshed from the application properties only when it already
            ' holds a value. When it is Nothing it stays so until the startup branch under Case
            ' Else assigns it. TryCast gives Nothing when the stored object is missing or of
            ' another type.
            If Not IsNothing(Global_Variable) Then
                Global_Variable = TryCast(Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
            End If
            ' StrTool supplies the parameter-string helpers used below: PrmGet, PrmSet, skReplace
            ' and ParameterCenter_値取得.
            Dim StrTool As New SkStringData

            ' Every failure inside this Try ends in the Catch, which reports it and returns False.
            ' This includes KeyNotFoundException from direct indexer reads such as
            ' gdicPrm("排他試行回数") or kvp.Value("パターンID"), and ArgumentException from Add on a key
            ' that already exists.
            Try
                ''**********************************
                '' 文化設定
                Dim guisv As New Globalization.CultureInfo("ja-JP", False)
                ' Setting the Gregorian calendar makes the "yyyy/MM/dd" dates that the pattern
                ' modes format through guisv always print Gregorian years.
                guisv.DateTimeFormat.Calendar = New System.Globalization.GregorianCalendar

                ''**********************************
                '' ファイル操作ツール設定
                Dim cFl As New SkClasses.Common.SkFile.SkFile

                ''Log取り(開始時間)
                Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":開始")

                ''************************************
                '' 印刷条件画面へ引き渡すデータがディクショナリーなのでパラメータ引き渡しインターフェイスと形式を合わせ使用する
                Dim DicTool As New SkClasses.Common.Dictionary
                ''設計書比較 に付随する終了処理
                If DicTool.ValueGet(gdicPrm, "モード", "") = "設計書比較閉じる" Then
                    ' Closing the comparison window is checked before the mode is normalised, so
                    ' "モード" must match exactly. If the window is absent or not loaded nothing is
                    ' closed, and True is returned either way.
                    If Not _H2_insatu_Hikaku1 Is Nothing AndAlso _H2_insatu_Hikaku1.IsLoaded = True Then
                        _H2_insatu_Hikaku1.Close()
                    End If
                    Return True
                End If
                ' Reads condition-name pairs from the file named in "ファイルパス" and adds each pair to
                ' gdicPrm as a new key, so the caller gets the pairs alongside its own keys.
                If DicTool.ValueGet(gdicPrm, "モード", "") = "施工P条件名対応読込" Then
                    Dim path As String = DicTool.ValueGet(gdicPrm, "ファイルパス", "")
                    If Not FileIO.FileSystem.FileExists(path) Then
                        ' A missing file is reported to the user and the mode returns False
                        ' without touching gdicPrm.
                        MessageBox.Show("指定のファイルが見つかりません。")
                        Return False
                    End If
                    Dim dic As Dictionary(Of String, String) = EH_条件名称データ取り込み(path)
                    For Each kvp As KeyValuePair(Of String, String) In dic
                        ' Add is used, not ValueSet. A pair whose key already exists in gdicPrm,
                        ' such as "モード" or "ファイルパス", raises an exception, and the Catch turns it
                        ' into False.
                        gdicPrm.Add(kvp.Key, kvp.Value)
                    Next
                    Return True
                End If
                ''*********************************************
                ''  PDF明細コード取り出し
                ''   内部でPDFのメタ情報にコードを収めるために使用

                If DicTool.ValueGet(gdicPrm, "モード", "") = "PDF明細コード取り出し" Then
                    ' The serialized detail string is taken first, then gdicPrm is emptied, so the
                    ' caller gets back only the per-row summary lines built below.
                    Dim pdf明細 As String = DicTool.ValueGet(gdicPrm, "pdf明細", "")
                    gdicPrm.Clear()

                    Dim d As New Dictionary(Of String, Object)
                    ' The whole string is deserialized at level 0 into d. Each top-level value
                    ' that is itself a dictionary is treated as one detail row.
                    DicTool.dicserializeReverce(0, d, pdf明細)
                    For i As Integer = 0 To d.Count - 1
                        If TypeOf d.Values(i) Is Dictionary(Of String, Object) Then
                            ' Rows with two or fewer entries are skipped, but i still advances.
                            ' Row labels therefore follow the position in d, not the count of
                            ' lines written.
                            If d.Values(i).count > 2 Then
                                Dim d_row = CType(d.Values(i), Dictionary(Of String, Object))
                                ' A field missing from the row stays an empty string, so every
                                ' output line carries all four labels.
                                Dim コード As String = ""
                                Dim 標準コード As String = ""
                                Dim 名称 As String = ""
                                Dim 規格 As String = ""
                                If d_row.ContainsKey("コード") Then
                                    コード = d_row("コード")
                                End If
                                If d_row.ContainsKey("標準コード") Then
                                    標準コード = d_row("標準コード")
                                End If
                                If d_row.ContainsKey("名称") Then
                                    名称 = d_row("名称")
                                End If
                                If d_row.ContainsKey("規格") Then
                                    規格 = d_row("規格")
                                End If
                                ' Example: the third entry of d holding コード "A1" and 名称 "X" gives
                                ' the key "3行目" with the value "コード=A1;標準コード=;名称=X;規格=".
                                gdicPrm.Add((i + 1).ToString & "行目", "コード=" & コード & ";標準コード=" & 標準コード & ";名称=" & 名称 & ";規格=" & 規格)
                            End If
                        End If
                    Next
                    ' Returns True even when d held no usable rows; gdicPrm is then left empty.
                    Return True
                End If

                ''*********************************************
                ''  ＰＤＦ標準明細置換
                ''     実処理は呼び出し先で行う
                ''      このルートは、WEBからの通信時に処理を分けたい場合に使用する

                If DicTool.ValueGet(gdicPrm, "モード", "") = "ＰＤＦ標準明細置換" Then

                    ' In development mode the PDF inputs come from a fixed local text file instead
                    ' of from the caller. The keys "Pdf明細", "発注者" and "明細" are added to gdicPrm
                    ' before the view model runs.
                    If DicTool.ValueGet(gdicPrm, "開発モード", "") = "True" Then
                        Dim txt As String = ""
                        cFl.Textfile_Input("C:\CT_広島他\sys\h2innsatu_VB6toWPF.txt", txt)

                        Dim pdfflg As Boolean = False
                        Dim pdfmeisai As String = ""

                        '文字列をCr+Lfで分割する。
                        Dim gyo() As String = Split(txt, vbCrLf)

                        ' How lines are read. A line starting with "明細" opens the detail block,
                        ' and the text after those two characters becomes its first line.
                        ' Following lines are appended with CrLf while pdfflg is True. A "Pdf明細"
                        ' or "発注者" line closes the block and is stored under its own key, with the
                        ' label removed.
                        For Each strLine As String In gyo
                            '空ではない場合
                            If Not String.IsNullOrWhiteSpace(strLine) Then
                                '明細の項目は次の項目までの改行までを一つの項目とする
                                ' pdfflg :TrueではじめFalseになるまでを一つとして処理する
                                '先頭が"Pdf明細"か

                                If strLine.Trim.IndexOf("Pdf明細") = 0 Then
                                    ' pdfflg is cleared before the append step below, so the
                                    ' "Pdf明細" line itself never enters the detail text.
                                    pdfflg = False
                                    gdicPrm.Add("Pdf明細", Replace(strLine, "Pdf明細", "").Trim)
                                End If

                                ' This append runs before the "発注者" check, so the closing "発注者"
                                ' line is appended too. Example: the lines "明細 A", "B", "発注者 X"
                                ' give 明細 = "A" CrLf "B" CrLf "発注者 X" and 発注者 = "X".
                                If pdfflg = True Then 'フラグがTrueは状態で保持する。Trueは次の発注者の手前まで
                                    If Not String.IsNullOrWhiteSpace(pdfmeisai) Then
                                        pdfmeisai &= vbCrLf
                                    End If
                                    pdfmeisai &= strLine.Trim
                                End If

                                '先頭が"明細"か
                                If strLine.Trim.IndexOf("明細") = 0 Then
                                    pdfflg = True
                                    '明細の先頭項目名は省略する
                                    If Not String.IsNullOrWhiteSpace(pdfmeisai) Then
                                        pdfmeisai &= vbCrLf
                                    End If
                                    ' This is a plain assignment, so a later "明細" line replaces
                                    ' everything gathered so far, including the CrLf added just
                                    ' above. The substring is taken from the untrimmed line, while
                                    ' the test above used the trimmed one.
                                    pdfmeisai = strLine.Substring(2).Trim
                                End If

                                '先頭が"発注者"か
                                If strLine.Trim.IndexOf("発注者") = 0 Then
                                    pdfflg = False
                                    ' A second "発注者" or "Pdf明細" line in the file makes Add raise,
                                    ' which ends in the Catch.
                                    gdicPrm.Add("発注者", Replace(strLine, "発注者", "").Trim)
                                End If

                            End If
                        Next

                        ' "明細" is added even when no "明細" line was found, as an empty string. Add
                        ' also raises if the caller already passed a "明細" key.
                        gdicPrm.Add("明細", pdfmeisai)

                    End If


                    Dim InnsatuViewModel As New H2.Innsatu.Innsatu_ViewModel
                    ' The replacement itself is done by the view model's hierarchy-unit check,
                    ' which works on gdicPrm. This mode reports True whenever that call returns
                    ' without throwing.
                    InnsatuViewModel.kaishi_階層単位チェック(gdicPrm)

                    Return True
                End If

                ''*********************************************
                ''  ＰＤＦ登録単価置換
                ''     実処理は呼び出し先で行う
                ''      条件判定を行う
                If DicTool.ValueGet(gdicPrm, "モード", "") = "ＰＤＦ登録単価置換" Then

                    ' Same development-mode parsing as the standard-detail mode above, with the
                    ' same line rules and the same three keys added.
                    If DicTool.ValueGet(gdicPrm, "開発モード", "") = "True" Then
                        Dim txt As String = ""
                        cFl.Textfile_Input("C:\CT\sys\h2innsatu_VB6toWPF.txt", txt)

                        Dim pdfflg As Boolean = False
                        Dim pdfmeisai As String = ""

                        '文字列をCr+Lfで分割する。
                        Dim gyo() As String = Split(txt, vbCrLf)

                        For Each strLine As String In gyo
                            '空ではない場合
                            If Not String.IsNullOrWhiteSpace(strLine) Then
                                '明細の項目は次の項目までの改行までを一つの項目とする
                                ' pdfflg :TrueではじめFalseになるまでを一つとして処理する
                                '先頭が"Pdf明細"か

                                If strLine.Trim.IndexOf("Pdf明細") = 0 Then
                                    pdfflg = False
                                    gdicPrm.Add("Pdf明細", Replace(strLine, "Pdf明細", "").Trim)
                                End If

                                If pdfflg = True Then 'フラグがTrueは状態で保持する。Trueは次の発注者の手前まで
                                    If Not String.IsNullOrWhiteSpace(pdfmeisai) Then
                                        pdfmeisai &= vbCrLf
                                    End If
                                    pdfmeisai &= strLine.Trim
                                End If

                                '先頭が"明細"か
                                If strLine.Trim.IndexOf("明細") = 0 Then
                                    pdfflg = True
                                    '明細の先頭項目名は省略する
                                    If Not String.IsNullOrWhiteSpace(pdfmeisai) Then
                                        pdfmeisai &= vbCrLf
                                    End If
                                    pdfmeisai = strLine.Substring(2).Trim
                                End If

                                '先頭が"発注者"か
                                If strLine.Trim.IndexOf("発注者") = 0 Then
                                    pdfflg = False
                                    gdicPrm.Add("発注者", Replace(strLine, "発注者", "").Trim)
                                End If

                            End If
                        Next

                        gdicPrm.Add("明細", pdfmeisai)

                    End If


                    ' Unlike the standard-detail mode, this one hands the result of the condition
                    ' and registered-price check back to the caller as the function value.
                    bolReturn = kaishi_条件及び登録単価チェック(gdicPrm)
                    Return bolReturn
                End If

                ''最初の印刷からの処理でmode文字列に設計書比較が含まれる場合のみ処理実行
                If Not gdicPrm.ContainsKey("モード") AndAlso gdicPrm.ContainsKey("1") AndAlso gdicPrm("1")("モード") = "設計書比較" Then

                    ' KariHanni will carry the owner window handle as a decimal string, or "" when
                    ' no handle was passed.
                    Dim KariHanni As String
                    Dim ImportMove As Dictionary(Of String, Object)
                    ' The first comparison document may arrive as a COM Scripting.Dictionary or as
                    ' a .NET dictionary. Both are turned into Dictionary(Of String, Object) so the
                    ' later code can read them the same way.
                    If TypeOf gdicPrm("1") Is Scripting.Dictionary Then
                        ImportMove = DicTool.ConvertFromScriptingDictionary(gdicPrm("1"))
                    ElseIf TypeOf gdicPrm("1") Is Dictionary(Of String, Object) Then
                        ImportMove = gdicPrm("1")
                    Else
                        ' Any other type cannot be read, so the mode stops with a message and
                        ' returns False.
                        MessageBox.Show("引き渡し処理に問題が発生しました。")
                        Return False
                    End If
                    Dim ImportMove_From As Dictionary(Of String, Object)
                    ' The second document, under "2", gets the same conversion. It is indexed
                    ' directly, so a missing "2" key raises and ends in the Catch.
                    If TypeOf gdicPrm("2") Is Scripting.Dictionary Then
                        ImportMove_From = DicTool.ConvertFromScriptingDictionary(gdicPrm("2"))
                    ElseIf TypeOf gdicPrm("2") Is Dictionary(Of String, Object) Then
                        ImportMove_From = gdicPrm("2")
                    Else
                        MessageBox.Show("引き渡し処理に問題が発生しました。")
                        Return False
                    End If
                    ' The retry count is read before the Clear below so that it survives the
                    ' rebuild.
                    Dim 排他試行回数 = gdicPrm("排他試行回数")

                    '起動プロセス上の処理なので個別にパラメータを作る必要がある
                    KariHanni = ""
                    ' Only an IntPtr value of "Owner" is converted; anything else leaves KariHanni
                    ' as "". IntPtr.ToInt32 raises OverflowException for a value beyond 32 bits,
                    ' and the Catch handles it.
                    If gdicPrm.ContainsKey("Owner") AndAlso TypeOf gdicPrm("Owner") Is IntPtr Then
                        Dim P As IntPtr = CType(gdicPrm("Owner"), IntPtr)
                        KariHanni = P.ToInt32.ToString
                    End If
                    ' Rebuilding drops every other key the caller sent. The later stages see only
                    ' the two documents, the retry count, the owner and the three values copied
                    ' from document "1".
                    gdicPrm.Clear() '一旦クリアしImportMoveから読み込む
                    gdicPrm.Add("1", ImportMove)
                    gdicPrm.Add("2", ImportMove_From)
                    gdicPrm.Add("排他試行回数", 排他試行回数)
                    gdicPrm.Add("Owner", KariHanni)
                    ' "モード" is copied from document "1" to the top level so the normalisation and
                    ' dispatch below route this call to the comparison print. sekkeisyono and
                    ' sekisanno default to 0 when document "1" lacks them.
                    DicTool.ValueSet(gdicPrm, "モード", DicTool.ValueGet(gdicPrm("1"), "モード", ""))
                    DicTool.ValueSet(gdicPrm, "sekkeisyono", DicTool.ValueGet(gdicPrm("1"), "sekkeisyono", CInt(0)))
                    DicTool.ValueSet(gdicPrm, "sekisanno", DicTool.ValueGet(gdicPrm("1"), "sekisanno", CInt(0)))

                End If

                ' These top-level numbers select the design document and estimate passed to
                ' VB6_DataFill and VB6_DataUpdate later on. Both default to 0.
                Dim Sekkeisyono As Integer = DicTool.ValueGet(gdicPrm, "sekkeisyono", 0)
                Dim Sekisanno As Integer = DicTool.ValueGet(gdicPrm, "sekisanno", 0)

                ''***************************************
                '' 大文字ハンカク を ゼンカク大文字 に変換する
                Dim Mode As String = StrConv(StrConv(DicTool.ValueGet(gdicPrm, "モード", ""), vbWide), vbUpperCase).Trim
                ''********************************************************************
                '' mode を解析

                Dim strMode As String = StrConv(Mode, vbWide)
                ' Mode is widened and uppercased before the comparison, so a half-width
                ' "ParameterStringBuilder" matches the full-width label below. strMode applies
                ' vbWide again, which changes nothing. The inner dispatch further down compares
                ' Mode, not strMode.
                Select Case strMode
                    ' Runs only the first half of the print parameter handling through
                    ' ParameterCenter_値取得 and returns its outcome directly.
                    Case "ＰＡＲＡＭＥＴＥＲＳＴＲＩＮＧＢＵＩＬＤＥＲ"
                        ''------------------------------------------
                        ' 印刷の前半を使う文字列生成
                        ''------------------------------------------
                        If StrTool.ParameterCenter_値取得(gdicPrm) = True Then
                            Return True
                        Else
                            Return False
                        End If

                    ' Hands gdicPrm to コード検索, which works on it in place. This mode reports True
                    ' whatever the search finds.
                    Case "コード検索"
                        'パラメーター gdicPrm
                        コード検索(gdicPrm)
                        Return True
                    ' Takes A006, 階層 and 基準歩掛年月日 and asks the search view model for the matching
                    ' work-type number. The whole dictionary is then replaced by the two results.
                    Case "階層工種番号取得"
                        ' パラメーター gdicPrm
                        ' 工種基準年月日、見積単価番号A006、階層文字列の三つを引数
                        '[戻り値]
                        '工種番号
                        '工種番号階層登録Flug　正常な小科目階層入力されかつ見つかった場合、"True"
                        Dim cKensaku As New H2Classes.ViewModel.ViewModel_Kensaku

                        Dim A006 As String = DicTool.ValueGet(gdicPrm, "A006", "")
                        Dim strKaisou As String = DicTool.ValueGet(gdicPrm, "階層", "")
                        Dim 基準歩掛年月日 As String = DicTool.ValueGet(gdicPrm, "基準歩掛年月日", "")
                        Dim 工種番号 As String = ""
                        Dim flgKaisou As Boolean = False
                        cKensaku.工種別歩掛年度判定_階層工種番号取得(基準歩掛年月日, A006, strKaisou, 工種番号, flgKaisou)
                        gdicPrm.Clear()
                        gdicPrm.Add("工種番号", 工種番号)
                        ' The flag is written with Boolean.ToString, so the caller receives the
                        ' text "True" or "False", not a Boolean.
                        gdicPrm.Add("工種番号階層登録Flug", flgKaisou.ToString)
                        Return True
                    ' Uses the caller's work-type number with A006 and the base date to get the
                    ' converted date. gdicPrm is then replaced by 工種番号 and 変換歩掛年月日 only.
                    Case "工種番号歩掛年月日取得"
                        ' パラメーター gdicPrm
                        ' 工種冊子版基準年月日、見積単価番号A006、工種番号　の三つを引数
                        '機能：与えられた情報工種冊子基準年月日から該当する歩掛年月日を与える
                        '[戻り値]  工種番号、変換歩掛年月日　
                        Dim cKensaku As New H2Classes.ViewModel.ViewModel_Kensaku
                        Dim A006 As String = DicTool.ValueGet(gdicPrm, "A006", "")
                        Dim 工種番号 As String = DicTool.ValueGet(gdicPrm, "工種番号", "")

                        Dim 基準歩掛年月日 As String = DicTool.ValueGet(gdicPrm, "基準歩掛年月日", "")


                        Dim 変換歩掛年月日 As String = ""
                        cKensaku.工種別歩掛年度判定_工種番号歩掛年月取得(基準歩掛年月日, A006, 工種番号, 変換歩掛年月日)

                        gdicPrm.Clear()
                        gdicPrm.Add("工種番号", 工種番号)
                        gdicPrm.Add("変換歩掛年月日", 変換歩掛年月日)
                        Return True
                    ' Combines the two lookups above. From the hierarchy string it yields the
                    ' work-type number, the converted date, and whether the number came from the
                    ' hierarchy. That last value is returned under the same flag key as 階層工種番号取得.
                    Case "階層歩掛年月日取得"
                        ' パラメーター gdicPrm
                        ' 工種冊子版基準年月日 、見積単価番号A006、 階層文　の三つを引数
                        '[戻り値]
                        '工種番号 (階層無しの数値)、変換歩掛年月日(階層版歩掛年月日)、工種番号階層登録Flug
                        Dim cKensaku As New H2Classes.ViewModel.ViewModel_Kensaku
                        Dim A006 As String = DicTool.ValueGet(gdicPrm, "A006", "")
                        Dim strKaisou As String = DicTool.ValueGet(gdicPrm, "階層", "")
                        Dim 工種冊子版基準年月日 As String = DicTool.ValueGet(gdicPrm, "基準歩掛年月日", "")

                        Dim 工種番号 As String = ""
                        Dim 工種番号分解済 As Boolean = False
                        Dim 変換歩掛年月日 As String = ""
                        cKensaku.工種別歩掛年度判定_階層歩掛年月日取得(工種冊子版基準年月日, A006, strKaisou, 工種番号, 工種番号分解済, 変換歩掛年月日)
                        gdicPrm.Clear()
                        gdicPrm.Add("工種番号", 工種番号)
                        gdicPrm.Add("変換歩掛年月日", 変換歩掛年月日)
                        gdicPrm.Add("工種番号階層登録Flug", 工種番号分解済.ToString)
                        Return True

                    ' The hand-over string comes from "引渡変数" when the caller supplies it.
                    ' Otherwise it is rebuilt from a text file in "テキストパス" or a default folder.
                    Case "呉市水道経費"
                        Dim 呼出し元獲得引渡変数 As String = DicTool.ValueGet(gdicPrm, "引渡変数", "")
                        Dim KuresKeihi_bunsyou As String = ""
                        If String.IsNullOrWhiteSpace(呼出し元獲得引渡変数) Then

                            Dim Txtpath As String = DicTool.ValueGet(gdicPrm, "テキストパス", "")

                            If String.IsNullOrWhiteSpace(Txtpath) Then
                                Txtpath = "C:\CT_広島他\sys"
                            End If
                            ' After the default above the path is never blank, so this only adds a
                            ' missing trailing backslash before the file name is joined on.
                            If Not String.IsNullOrWhiteSpace(Txtpath) AndAlso
                                Txtpath.Substring(Txtpath.Length - 1, 1) <> "\" Then

                                Txtpath &= "\"
                            End If

                            cFl.Textfile_Input(Txtpath & "h2innsatu_VB6toWPF_呉市水道経費.txt", KuresKeihi_bunsyou)

                            ' The caller's keys are discarded here and gdicPrm is refilled from
                            ' the file. This happens only in this branch.
                            gdicPrm.Clear()

                            '文字列をCr+Lfで分割する。
                            Dim srtlines() As String = Split(KuresKeihi_bunsyou, vbCrLf)

                            ' Each non-blank line containing a space becomes one entry: the text
                            ' before the first space is the key, and the rest, trimmed, is the
                            ' value. A repeated key keeps its first value. Example: the line "引渡変数
                            ' mode=1" gives key "引渡変数" and value "mode=1".
                            For Each strline As String In srtlines
                                If Not String.IsNullOrWhiteSpace(strline) AndAlso strline.IndexOf(" ") > -1 Then
                                    If Not gdicPrm.ContainsKey(strline.Substring(0, strline.IndexOf(" ")).Trim) Then
                                        gdicPrm.Add(strline.Substring(0, strline.IndexOf(" ")).Trim,
                                                    strline.Substring(strline.IndexOf(" ")).Trim)
                                    End If
                                End If
                            Next
                            呼出し元獲得引渡変数 =
                                DicTool.ValueGet(gdicPrm, "引渡変数", "")
                        End If

                        ' Each dialog field is pulled from the hand-over string by parameter name.
                        ' 積算番号 comes from "L001", 設計書番号 from "L000", and the database path from
                        ' "data".
                        Dim H2KuresKeihi As New H2.privifenKeihi.H2_KuresKeihi
                        H2KuresKeihi._Mode = StrTool.PrmGet(呼出し元獲得引渡変数, "mode")
                        H2KuresKeihi._strオリジナル集計シートパス = StrTool.PrmGet(呼出し元獲得引渡変数, "オリジナル集計シートパス")
                        H2KuresKeihi._str事業年度 = StrTool.PrmGet(呼出し元獲得引渡変数, "事業年度")
                        H2KuresKeihi._str積算担当者 = StrTool.PrmGet(呼出し元獲得引渡変数, "設計者名")
                        H2KuresKeihi._str積算番号 = StrTool.PrmGet(呼出し元獲得引渡変数, "L001")
                        H2KuresKeihi._str設計書番号 = StrTool.PrmGet(呼出し元獲得引渡変数, "L000")
                        H2KuresKeihi._設計書mdbパス = StrTool.PrmGet(呼出し元獲得引渡変数, "data")
                        ' The dialog is modal, so this call blocks until the user closes it.
                        H2KuresKeihi.ShowDialog()

                        ' Only an OK result from the dialog counts as success; any other result
                        ' returns False.
                        If H2KuresKeihi.DialogResult = System.Windows.Forms.DialogResult.OK Then
                            Return True
                        Else
                            Return False
                        End If

                    ' A bare start check. It returns True and does no startup work.
                    Case "起動"
                        bolReturn = True
                    Case "互換性モードチェック"
                        ' True only when StrConv turns the half-width "1" into the full-width "１".
                        ' The mode normalisation above depends on that same conversion.
                        bolReturn = StrConv("1", vbWide) = "１"

                    ' The input keys are decimal sort keys and their values are the codes. The
                    ' output replaces gdicPrm with each sort key mapped to its 1-based position in
                    ' the order CodeSort produces.
                    Case "コードのソート"

                        '-------------------------------------------
                        '引数は先頭キー順、コード(キーが並び順)
                        '戻りはソート後のキーと順番
                        Dim LastKey As String = DicTool.ValueGet(gdicPrm, "先頭キー順", "")
                        Dim AaListDic As New Dictionary(Of Decimal, String)
                        Dim BaSkDic As New Dictionary(Of Decimal, String)

                        For Each kvp As KeyValuePair(Of String, Object) In gdicPrm
                            If kvp.Key.Trim <> "モード" AndAlso kvp.Key.Trim <> "先頭キー順" Then
                                ' IsNumeric checks the untrimmed key. A non-numeric key stops the
                                ' mode with a message and returns False, leaving gdicPrm
                                ' uncleared. Keys such as "1" and "1.0" both convert to the same
                                ' Decimal, and the second Add raises.
                                If IsNumeric(kvp.Key) Then
                                    BaSkDic.Add(CDec(kvp.Key), "コード=" & kvp.Value)
                                Else
                                    MessageBox.Show("処理を中止します。コードのソート key に、数字以外の値があります。→" & kvp.Key)
                                    Return False
                                End If
                            End If
                        Next

                        ' CodeSort builds AaListDic from BaSkDic using 先頭キー順. Only the iteration
                        ' order of AaListDic matters to the output below.
                        DicTool.CodeSort(LastKey, AaListDic, BaSkDic)
                        gdicPrm.Clear()
                        Dim i As Integer = 1
                        For Each kvp As KeyValuePair(Of Decimal, String) In AaListDic
                            ' Example: if AaListDic lists the keys 20 then 10, the result is
                            ' "20"→1 and "10"→2.
                            gdicPrm.Add(kvp.Key.ToString, i)
                            i += 1
                        Next
                        Return True

                    ' There are three routes. A key containing "_地区" merges old and new pattern
                    ' sets. Data that carries the pattern section is listed as records. Any other
                    ' data is deserialized whole and listed the same way.
                    Case "パターン別に展開"
                        Dim key As String = DicTool.ValueGet(gdicPrm, "key", "")
                        Dim result2 As New Dictionary(Of String, Object)

                        Dim data As String = DicTool.ValueGet(gdicPrm, "data", "")
                        Dim return_s As String = ""

                        '***** 旧位置の対応***********************
                        '旧相当が地区として残っている
                        If Not String.IsNullOrWhiteSpace(key) AndAlso key.Contains("_地区") Then

                            ' The suffix is removed so that both the old and the new data are read
                            ' under the same "dic" & key section.
                            key = StrTool.skReplace(key, "_地区", "")
                            Dim data_old As String = DicTool.ValueGet(gdicPrm, "data_old", "")
                            Dim dic_0_pattern As New Dictionary(Of String, Object)
                            Dim dic_oldset_data As New Dictionary(Of String, Object)
                            Dim dic_wrk_data As New Dictionary(Of String, Object)


                            '現在の有効データをパターン区分データで選択し
                            DicTool.DicReverse("dic" & key, data_old, dic_oldset_data)

                            '必要データを分類区分(選択セット)でまとめる
                            'dic_0_patternには選択した区分分の全てのパターンが入る
                            DicTool.DicReverse("dic" & key, data, result2)

                            ' The marking loop walks the copy dic_0_pattern and writes into the
                            ' matching entries of result2. It tags each new pattern with the
                            ' parameter 代理店=data in its 社内備考.
                            DicTool.dicCopy(dic_0_pattern, result2)
                            For Each kvp As KeyValuePair(Of String, Object) In dic_0_pattern
                                If TypeOf kvp.Value Is Dictionary(Of String, Object) Then
                                    Dim sy As String = DicTool.ValueGet(kvp.Value, "社内備考", "")
                                    sy = StrTool.PrmSet(sy, "代理店=data")
                                    result2(kvp.Key)("社内備考") = sy
                                End If
                            Next
                            'それを古いデータに含まれるパターンIDに読み込む
                            For Each kvp As KeyValuePair(Of String, Object) In dic_oldset_data
                                ' Old entries are visited first, so the old order is kept. An old
                                ' entry already tagged 代理店=data that is absent from the new data
                                ' is dropped. Otherwise the new version is used when present, and
                                ' the old one when not.
                                If TypeOf kvp.Value Is Dictionary(Of String, Object) Then
                                    Dim sy As String = DicTool.ValueGet(kvp.Value, "社内備考", "")
                                    If Not String.IsNullOrWhiteSpace(sy) AndAlso sy.Contains("代理店=data") AndAlso
                                        Not result2.ContainsKey(kvp.Key) Then
                                        'パターンデータの選択でない時相手にないかつrな区分
                                        Continue For
                                    End If
                                    If result2.ContainsKey(kvp.Key) Then
                                        dic_wrk_data.Add(kvp.Key, result2(kvp.Key))
                                    Else
                                        dic_wrk_data.Add(kvp.Key, kvp.Value)
                                    End If
                                End If
                            Next
                            ' New patterns that are not in the old set are appended after the old
                            ' ones. Example: old {A tagged, B untagged, D tagged} and new {A, C}
                            ' give A (new version), B (old), C; D is dropped.
                            For Each kvp As KeyValuePair(Of String, Object) In result2
                                If Not dic_wrk_data.ContainsKey(kvp.Key) Then
                                    dic_wrk_data.Add(kvp.Key, kvp.Value)
                                End If
                            Next
                            ' The merged set is wrapped under "dic" & key and serialized into
                            ' "return". The Exit Select below skips the other two routes.
                            Dim result As New Dictionary(Of String, Object)
                            Dim result3 As String = ""
                            result.Add("dic" & key, dic_wrk_data)
                            DicTool.dicserialize(0, result, result3)
                            DicTool.ValueSet(gdicPrm, "return", result3)
                            bolReturn = True
                            Exit Select
                        End If

                        '********** パターンデータ切り出し *************
                        '*********************************************
                        If data.IndexOf("[区分1]dic" & key) >= 0 OrElse data.IndexOf("{[J改行]  ""dic" & key) >= 0 Then
                            ' This route is taken when data holds the "dic" & key section in
                            ' either marker form. If that section cannot be read, bolReturn stays
                            ' False.
                            If DicTool.DicReverse("dic" & key, data, result2) = False Then
                                Exit Select
                            End If
                            For Each kvp As KeyValuePair(Of String, Object) In result2
                                ' パターンID is read by direct index, so a pattern without it raises.
                                ' The other fields default to "" through ValueGet.
                                Dim パターンid As String = kvp.Value("パターンID")
                                Dim パターン名 As String = DicTool.ValueGet(kvp.Value, "パターン名", "")
                                Dim 表示順_数値 As Integer
                                ' A missing or non-numeric 表示順 leaves the integer at 0, so "0" is
                                ' sent.
                                Integer.TryParse(DicTool.ValueGet(kvp.Value, "表示順", ""), 表示順_数値)
                                Dim 表示順 As String = 表示順_数値.ToString
                                Dim 分類2 As String = DicTool.ValueGet(kvp.Value, "分類2", "")
                                Dim 分類3 As String = DicTool.ValueGet(kvp.Value, "分類3", "")
                                Dim 備考 As String = DicTool.ValueGet(kvp.Value, "備考", "")
                                Dim 更新 As Date
                                ' Date.TryParse resets 更新 to Date.MinValue on failure. Each date
                                ' that cannot be parsed therefore comes out as "0001/01/01", never
                                ' as the previous field's date.
                                Date.TryParse(DicTool.ValueGet(kvp.Value, "更新日", ""), 更新)
                                Dim 更新日 As String = 更新.ToString("yyyy/MM/dd", guisv)
                                Date.TryParse(DicTool.ValueGet(kvp.Value, "作成日", ""), 更新)
                                Dim 作成日 As String = 更新.ToString("yyyy/MM/dd", guisv)
                                Date.TryParse(DicTool.ValueGet(kvp.Value, "バージョン日付", ""), 更新)
                                Dim バージョン As String = 更新.ToString("yyyy/MM/dd", guisv)
                                ' Record format: nine fields joined by CR in the order ID, name,
                                ' display order, 分類2, 分類3, 備考, updated, created, version. Records
                                ' are joined by Tab. Two patterns give "id1 CR … CR ver1 TAB id2
                                ' CR … CR ver2".
                                If return_s.Length = 0 Then
                                    return_s = パターンid & vbCr & パターン名 & vbCr & 表示順 & vbCr & 分類2 & vbCr & 分類3 & vbCr & 備考 & vbCr & 更新日 & vbCr & 作成日 & vbCr & バージョン
                                Else
                                    return_s &= vbTab & パターンid & vbCr & パターン名 & vbCr & 表示順 & vbCr & 分類2 & vbCr & 分類3 & vbCr & 備考 & vbCr & 更新日 & vbCr & 作成日 & vbCr & バージョン
                                End If
                            Next
                            DicTool.ValueSet(gdicPrm, "return", return_s)

                            bolReturn = True
                            Exit Select
                        End If
                        '*************************************************
                        '即ちＰＤＦ１セットの抽出であり抽出を行い結果を返す
                        If Not DicTool.dicserializeReverce(0, result2, data) Then
                            ' Data without the pattern section is deserialized whole at level 0.
                            ' If that fails, bolReturn stays False.
                            Exit Select 'パターンがないデータ(通常ないが)であり次へ

                        End If

                        ' Each top-level entry is formatted with the same nine-field record rules
                        ' as the route above.
                        For Each kvp As KeyValuePair(Of String, Object) In result2

                            Dim パターンid As String = kvp.Value("パターンID")
                            Dim パターン名 As String = DicTool.ValueGet(kvp.Value, "パターン名", "")
                            Dim 表示順_数値 As Integer
                            Integer.TryParse(DicTool.ValueGet(kvp.Value, "表示順", ""), 表示順_数値)
                            Dim 表示順 As String = 表示順_数値.ToString
                            Dim 分類2 As String = DicTool.ValueGet(kvp.Value, "分類2", "")
                            Dim 分類3 As String = DicTool.ValueGet(kvp.Value, "分類3", "")
                            Dim 備考 As String = DicTool.ValueGet(kvp.Value, "備考", "")
                            Dim 更新 As Date
                            Date.TryParse(DicTool.ValueGet(kvp.Value, "更新日", ""), 更新)
                            Dim 更新日 As String = 更新.ToString("yyyy/MM/dd", guisv)
                            Date.TryParse(DicTool.ValueGet(kvp.Value, "作成日", ""), 更新)
                            Dim 作成日 As String = 更新.ToString("yyyy/MM/dd", guisv)
                            Date.TryParse(DicTool.ValueGet(kvp.Value, "バージョン日付", ""), 更新)
                            Dim バージョン As String = 更新.ToString("yyyy/MM/dd", guisv)
                            If return_s.Length = 0 Then
                                return_s = パターンid & vbCr & パターン名 & vbCr & 表示順 & vbCr & 分類2 & vbCr & 分類3 & vbCr & 備考 & vbCr & 更新日 & vbCr & 作成日 & vbCr & バージョン

                            Else
                                return_s &= vbTab & パターンid & vbCr & パターン名 & vbCr & 表示順 & vbCr & 分類2 & vbCr & 分類3 & vbCr & 備考 & vbCr & 更新日 & vbCr & 作成日 & vbCr & バージョン

                            End If
                        Next
                        DicTool.ValueSet(gdicPrm, "return", return_s)
                        bolReturn = True
                    ' Reads the "dic" & key section of data and the serialized copy. Each copy
                    ' entry overwrites or is added to the new set by key. The result is wrapped
                    ' under "dic" & key again and stored in "return".
                    Case "パターン結合"
                        Dim key As String = DicTool.ValueGet(gdicPrm, "key", "")
                        Dim dic_newset_data As New Dictionary(Of String, Object)
                        Dim data As String = DicTool.ValueGet(gdicPrm, "data", "")
                        Dim dic_copy_data As New Dictionary(Of String, Object)
                        Dim copy As String = DicTool.ValueGet(gdicPrm, "copy", "")
                        Dim dic_re_data As String = ""

                        ' If either string cannot be deserialized, nothing is written and False is
                        ' returned.
                        If Not DicTool.DicReverse("dic" & key, data, dic_newset_data) OrElse
                        Not DicTool.dicserializeReverce(0, dic_copy_data, copy) Then
                            Exit Select
                        End If
                        For Each kvp As String In dic_copy_data.Keys
                            ' Both branches store the entry the same way, so matching keys are
                            ' replaced and new keys are added.
                            If dic_newset_data.ContainsKey(kvp) Then
                                DicTool.ValueSet(dic_newset_data, kvp, dic_copy_data(kvp))
                            Else
                                DicTool.ValueSet(dic_newset_data, kvp, dic_copy_data(kvp))
                            End If
                        Next
                        Dim result As New Dictionary(Of String, Object)
                        result.Add("dic" & key, dic_newset_data)
                        If Not DicTool.dicserialize(0, result, dic_re_data) Then
                            Exit Select 'パターンがないデータ(通常ないが)であり次へ
                        End If
                        DicTool.ValueSet(gdicPrm, "return", dic_re_data)

                        bolReturn = True
                    ' copy is a CR-separated list of pattern IDs. Only entries whose パターンID
                    ' matches a listed ID exactly are kept, and all other patterns are left out of
                    ' the returned data.
                    Case "パターン抽出"
                        Dim key As String = DicTool.ValueGet(gdicPrm, "key", "")
                        Dim dic_newset_data As New Dictionary(Of String, Object)
                        Dim data As String = DicTool.ValueGet(gdicPrm, "data", "")
                        Dim dic_copy_data As New Dictionary(Of String, Object)
                        ' An empty copy splits into one empty string, so only patterns whose ID is
                        ' "" would match.
                        Dim Array_copy() As String = Split(DicTool.ValueGet(gdicPrm, "copy", ""), vbCr)
                        Dim dic_re_data As String = ""

                        'PDFからのセットである場合
                        If data.IndexOf("[区分1]dic" & key) >= 0 OrElse data.IndexOf("{[J改行]  ""dic" & key) >= 0 Then
                            If DicTool.DicReverse("dic" & key, data, dic_newset_data) = False Then
                                Exit Select
                            End If
                            For Each kvp As KeyValuePair(Of String, Object) In dic_newset_data
                                ' As in the listing mode, a pattern without パターンID raises here.
                                Dim パターンid As String = kvp.Value("パターンID")
                                If Array_copy.Contains(パターンid) Then
                                    DicTool.ValueSet(dic_copy_data, kvp.Key, dic_newset_data(kvp.Key))
                                End If
                            Next
                            ' The kept entries are serialized as they are, without the "dic" & key
                            ' wrapper that パターン結合 adds.
                            If Not DicTool.dicserialize(0, dic_copy_data, dic_re_data) Then
                                Exit Select
                            End If
                            DicTool.ValueSet(gdicPrm, "return", dic_re_data)
                            bolReturn = True
                            Exit Select

                        End If

                        ' Same filtering for data without the section marker, after a whole
                        ' level-0 deserialization.
                        If Not DicTool.dicserializeReverce(0, dic_newset_data, data) Then
                            Exit Select 'パターンがないデータ(通常ないが)であり次へ
                        End If

                        For Each kvp As KeyValuePair(Of String, Object) In dic_newset_data
                            Dim パターンid As String = kvp.Value("パターンID")
                            If Array_copy.Contains(パターンid) Then
                                DicTool.ValueSet(dic_copy_data, kvp.Key, dic_newset_data(kvp.Key))
                            End If
                        Next
                        If Not DicTool.dicserialize(0, dic_copy_data, dic_re_data) Then
                            Exit Select
                        End If
                        DicTool.ValueSet(gdicPrm, "return", dic_re_data)
                        bolReturn = True


                    ' Clears the learned display order for one key. It reads the dic個別情報 section,
                    ' deletes "dic表示順_" & key if present, and returns the section serialized
                    ' again. A missing entry is not an error.
                    Case "パターン学習クリア"
                        Dim key As String = DicTool.ValueGet(gdicPrm, "key", "")
                        Dim data As String = DicTool.ValueGet(gdicPrm, "data", "")


                        Dim result As New Dictionary(Of String, Object) '個別情報格納ディクショナリー
                        Dim result_s As String = ""
                        If Not DicTool.DicReverse("dic個別情報", data, result) Then
                            Exit Select
                        End If
                        If result.ContainsKey("dic表示順_" & key) Then result.Remove("dic表示順_" & key)
                        Dim result_ As New Dictionary(Of String, Object)
                        result_.Add("dic個別情報", result)
                        If Not DicTool.dicserialize(0, result_, result_s) Then
                            Exit Select
                        End If
                        DicTool.ValueSet(gdicPrm, "return", result_s)

                        bolReturn = True
                    ' 必須 and 可能 are passed on as given, or as "" when absent. The clipboard
                    ' reader's result is stored under "return".
                    Case "クリップボードから貼り付け"
                        Dim ViewSekisan As New H2Classes.ViewModel.ViewModel_Sekisan
                        Dim 必須 As String = ""
                        If gdicPrm.ContainsKey("必須") Then
                            必須 = gdicPrm("必須")
                        End If
                        Dim 可能 As String = ""
                        If gdicPrm.ContainsKey("可能") Then
                            可能 = gdicPrm("可能")
                        End If
                        Dim Result2 = ViewSekisan.Clipboard_読込(必須, 可能)
                        DicTool.ValueSet(gdicPrm, "return", Result2)
                        bolReturn = True

                    ' Moves to the next differing detail in the open comparison window. The column
                    ' and row found come back in L002_00 and L002_01.
                    Case "設計書比較＿次へ"
                        Dim 列index As Integer = -1
                        Dim 行index As Integer = -1
                        ' The window must exist and be loaded, and the shared baseline list on
                        ' H2_insatu_Hikaku must not be empty.
                        If Not _H2_insatu_Hikaku1 Is Nothing AndAlso _H2_insatu_Hikaku1.IsLoaded = True AndAlso H2.Innsatu.H2_insatu_Hikaku.glstU000_U040_Kijyun_01.Count > 0 Then
                            bolReturn = _H2_insatu_Hikaku1.相違明細検索("次へ", 列index, 行index)
                            DicTool.ValueSet(gdicPrm, "L002_00", 列index)
                            DicTool.ValueSet(gdicPrm, "L002_01", 行index)
                        Else
                            MessageBox.Show("比較チェックウィンドウが閉じられています。再度比較を実行してください。",
                                            "",
                            MessageBoxButton.OK,
                            MessageBoxImage.Information)
                            ' When the window is gone, the user is told to rerun the comparison
                            ' and -1 is returned for both indexes. The call still reports True, so
                            ' the host can only recognise this case by the indexes.
                            bolReturn = True
                            DicTool.ValueSet(gdicPrm, "L002_00", 列index)
                            DicTool.ValueSet(gdicPrm, "L002_01", 行index)
                        End If
                    ' Same as the forward search, but steps to the previous differing detail.
                    Case "設計書比較＿前へ"
                        Dim 列index As Integer = -1
                        Dim 行index As Integer = -1
                        If Not _H2_insatu_Hikaku1 Is Nothing AndAlso _H2_insatu_Hikaku1.IsLoaded = True AndAlso H2.Innsatu.H2_insatu_Hikaku.glstU000_U040_Kijyun_01.Count > 0 Then
                            bolReturn = _H2_insatu_Hikaku1.相違明細検索("前へ", 列index, 行index)
                            DicTool.ValueSet(gdicPrm, "L002_00", 列index)
                            DicTool.ValueSet(gdicPrm, "L002_01", 行index)
                        Else
                            MessageBox.Show("比較チェックウィンドウが閉じられています。再度比較を実行してください。",
                                            "",
                            MessageBoxButton.OK,
                            MessageBoxImage.Information)
                            bolReturn = True
                            DicTool.ValueSet(gdicPrm, "L002_00", 列index)
                            DicTool.ValueSet(gdicPrm, "L002_01", 行index)
                        End If

                    ' Every other mode needs the application fully started. A stage that fails
                    ' leaves a label in "innsaturesult" naming that stage, and bolReturn stays
                    ' False.
                    Case Else
                        Dim apsub As New ApplicationSub

                        If apsub.VB6_Application_Startup_Global = True Then
                            'グローバルファイルセット完了
                            Global_Variable = CType(Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)

                            ' The ini settings are read once the global variable is in place.
                            apsub.Application_Startup_IniFile()

                            ' A comparison run hands the current program kind and mode back to the
                            ' caller. Every other run takes them from the caller, defaulting to 0
                            ' and 2, and then runs the protect step.
                            If Mode = "設計書比較" Then
                                DicTool.ValueSet(gdicPrm, "ProKubu", Global_Variable.Program_Kubu)
                                DicTool.ValueSet(gdicPrm, "ProMode", Global_Variable.Program_Mode)
                            Else

                                Global_Variable.Program_Kubu = DicTool.ValueGet(gdicPrm, "ProKubu", 0)
                                Global_Variable.Program_Mode = DicTool.ValueGet(gdicPrm, "ProMode", 2)
                                'WPFのプロテクトクラスはCommon.Mainの前に読まないとエラー(Common.Mainでプロテクト実行)
                                apsub.VB6_Application_Startup_Protect(gdicPrm)
                            End If

                            ' Variables, and then data, are started in that order, each only after
                            ' the previous stage succeeded.
                            If apsub.Application_Startup_Variable() Then

                                If apsub.VB6_Application_Startup_Data(gdicPrm) Then


                                    ' A fresh work data set replaces any earlier one on every call
                                    ' that reaches here.
                                    Windows.Application.Current.Properties("dataset_sagyo") = New DataSet_Sagyo

                                    Dim SekkeisyoPath As String = DicTool.ValueGet(gdicPrm, "data", "")

                                    ' The extension of the "data" path decides which connection
                                    ' string is replaced. A ".tmp" file, in any letter case, is
                                    ' opened as the design document; any other file is opened as
                                    ' the work database.
                                    Global_Variable.Sekkeisyo_Data = IO.Path.GetExtension(SekkeisyoPath).ToLower = ".tmp"
                                    If Global_Variable.Sekkeisyo_Data Then

                                        '---------------
                                        ' 接続文字列変更
                                        Global_Variable.CS_Sekkeisyo = _
                                            skDBAccess.Get_ConnectionString( _
                                                            "Microsoft.ACE.OLEDB.12.0",
                                                            SekkeisyoPath,
                                                            Global_Variable.Workgroup_FilePath,
                                                            Global_Const.CT_SEKKEISYO_TBL.PASSWORD,
                                                            "AppUser",
                                                            "<PASSWORD>")

                                    Else

                                        '---------------
                                        ' 接続文字列変更
                                        Global_Variable.CS_Sagyo = skDBAccess.Get_ConnectionString(
                                            "Microsoft.ACE.OLEDB.12.0",
                                            SekkeisyoPath,
                                            Global_Variable.Workgroup_FilePath,
                                                            Global_Const.CT_SAGYO_TBL.PASSWORD,
                                                            "AppUser",
                                                            "<PASSWORD>")

                                    End If

                                    '-----------------------------------------------
                                    Dim di_May As New DataManager_Gakusyu(Global_Variable.CS_Gakusyu)
                                    ' Ds2 is the learning data set that startup stored in the
                                    ' application properties. The output settings below are read
                                    ' from it and added to it.
                                    Dim Ds2 As DataSet_Gakusyu = TryCast(Windows.Application.Current.Properties("dataset_gakusyu"), DataSet_Gakusyu)

                                    ' Seven output settings are resolved. Choose picks the i-th
                                    ' item of each list. For example, i = 2 gives key "fax",
                                    ' setting name "出力FAX" and default "", and i = 6 gives "出力先パス"
                                    ' with the user's Documents folder as its default.
                                    For i As Integer = 1 To 7
                                        Dim Row_T330 As DataSet_Gakusyu.T330Row = Nothing

                                        Dim str_key As String = Choose(i, "tel", "fax", "kaisyamei", "jyuusyo", "shimei", "出力先パス", "出力回答者氏名")
                                        Dim str_KeyName As String = "出力" & Choose(i, "TEL", "FAX", "会社名", "住所", "氏名", "先パス", "回答者氏名")
                                        Dim strValue As String = Choose(i, "", "", "", "", "", Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments), "")

                                        ' A value stored at area 2 is used as it is. Otherwise a
                                        ' new area-2 row is built from area 1, else area 0, else
                                        ' the default, and added, so the next call finds the value
                                        ' at area 2.
                                        If di_May.GetRow_T330_L000_A000_I000_A001(Ds2, Row_T330, 2, "INI", -1, str_KeyName) Then
                                            'こちら側は、実行者会社があればそれを採用する
                                            If Row_T330.IsM010_値Null = False Then strValue = Row_T330.M010_値
                                        Else
                                            Dim T As DataSet_Gakusyu.T330Row = CType(Ds2.T330.NewRow, DataSet_Gakusyu.T330Row)
                                            T.B000_制御 = CByte(0)
                                            T.L000_領域区分 = 2
                                            T.A000_Form = "INI"
                                            T.I000_Index = -1
                                            T.A001_KeyName = str_KeyName

                                            If di_May.GetRow_T330_L000_A000_I000_A001(Ds2, Row_T330, 1, "INI", -1, str_KeyName) Then
                                                'こちら側は、実行者会社があればそれを採用する
                                                If Row_T330.IsM010_値Null = False Then strValue = Row_T330.M010_値
                                            ElseIf di_May.GetRow_T330_L000_A000_I000_A001(Ds2, Row_T330, 0, "INI", -1, str_KeyName) Then

                                                'こちら側は、実行者会社があればそれを採用する
                                                If Row_T330.IsM010_値Null = False Then strValue = Row_T330.M010_値

                                            End If
                                            ' A found row whose value is null is skipped, so the
                                            ' default from Choose remains.
                                            T.M010_値 = strValue
                                            T.M900_M_予備1 = ""

                                            di_May.Add_T330(Ds2, T)
                                        End If
                                        ' Every resolved value is also returned to the caller
                                        ' under its short key.
                                        DicTool.ValueSet(gdicPrm, str_key, strValue)
                                    Next


                                    ' Modes beginning with "印刷" need a usable default printer
                                    ' before any dialog opens. Substring(0, 2) raises on a mode
                                    ' shorter than two characters, which ends in the Catch.
                                    If Mode.Substring(0, 2) = "印刷" Then
                                        Try
                                            Dim myLocalPrint1 As New System.Printing.LocalPrintServer
                                            If myLocalPrint1.DefaultPrintQueue.Name Is Nothing Then
                                                Beep()
                                                MessageBox.Show("通常使用するプリンタの指定がされていません。" & Chr(13) & _
                                                    "このまま印刷すると正常に出力されません。" & Chr(13) & _
                                                    Chr(13) & _
                                                    "通常使用するプリンタの指定をしてから印刷してください。", "確認", _
                                                MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                                Return False
                                            End If
                                        Catch ex2 As Exception
                                            Beep()
                                            MessageBox.Show("通常使用するプリンタの指定が不正です。" & Chr(13) & _
                                                "このまま印刷すると正常に出力されません。" & Chr(13) & _
                                                Chr(13) & _
                                                "通常使用するプリンタの指定を確認してから印刷してください。" & Chr(13) & _
                                                Chr(13) & _
                                                ex2.Message, "確認", _
                                                MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                            Return False
                                        End Try
                                    End If

                                    ' When Qwork is True the busy check is skipped. That is always
                                    ' the case for 印刷合算 and 検索画面; for other modes only when "test"
                                    ' has a non-empty value.
                                    Dim Qwork As Boolean
                                    If Mode = "印刷合算" Then
                                        Qwork = True
                                    ElseIf Mode = "検索画面" Then
                                        Qwork = True
                                    Else
                                        Qwork = Not String.IsNullOrEmpty(DicTool.ValueGet(gdicPrm, "test", ""))
                                    End If


                                    'ビジー状態ならば、処理は行わず、事前に起動中のプロセスを確認する
                                    Dim ReService As New StringBuilder
                                    If Qwork = False Then
                                        ' For the exact comparison mode both documents are
                                        ' checked. Other modes that contain 設計書比較 pass this branch
                                        ' without any check.
                                        If Mode.Contains("設計書比較") Then
                                            If Mode = "設計書比較" Then
                                                ' A busy document stops the call here. Exit Select
                                                ' leaves the outer Select Case, and the function
                                                ' returns whatever bolReturn holds after BusyCheck.
                                                If BusyCheck(ReService, gdicPrm("1"), bolReturn) = False Then
                                                    Exit Select
                                                End If
                                                If BusyCheck(ReService, gdicPrm("2"), bolReturn) = False Then
                                                    Exit Select
                                                End If
                                            End If

                                        ElseIf BusyCheck(ReService, gdicPrm, bolReturn) = False Then
                                            Exit Select
                                        End If
                                        ' The retry count is cleared only after every busy check
                                        ' has passed.
                                        DicTool.ValueSet(gdicPrm, "排他試行回数", "")
                                    End If

                                    Select Case Mode
                                        ' Work happens here only when the caller passes a debug
                                        ' key: the fixed text file is read and handed to
                                        ' Read_TextData_sub2. bolReturn is not set in this branch.
                                        Case "検索画面"
                                            Dim result As New Dictionary(Of String, Object)
                                            If gdicPrm.ContainsKey("デバッグ") Then

                                                Dim txt As String = ""
                                                cFl.Textfile_Input("C:\CT\sys\h2innsatu_VB6toWPF.txt", txt)

                                                Read_TextData_sub2(txt)
                                            End If

                                        '************************************************************** 印刷処理
                                        Case "印刷", "コードの付替", "設計書比較", "ＩＫ＿設計書テキスト"
                                            ''Log取り(完了時間)
                                            Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":終了")
                                            ' After a successful print the edited data is written
                                            ' back. For comparison, both documents are saved using
                                            ' the numbers inside "1" and "2", and any with
                                            ' sekisanno 4 is skipped.
                                            If Show_InnsatuSub(gdicPrm) Then
                                                If Mode = "設計書比較" Then
                                                    If gdicPrm.ContainsKey("1") Then
                                                        Sekkeisyono = DicTool.ValueGet(gdicPrm("1"), "sekkeisyono", CInt(0))
                                                        Sekisanno = DicTool.ValueGet(gdicPrm("1"), "sekisanno", CInt(0))
                                                        If Sekisanno <> 4 Then
                                                            apsub.VB6_DataUpdate(Sekkeisyono, Sekisanno)
                                                        End If
                                                        Sekkeisyono = DicTool.ValueGet(gdicPrm("2"), "sekkeisyono", CInt(0))
                                                        Sekisanno = DicTool.ValueGet(gdicPrm("2"), "sekisanno", CInt(0))
                                                        If Sekisanno <> 4 Then
                                                            If apsub.VB6_DataUpdate(Sekkeisyono, Sekisanno) Then

                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    ' Other print modes save using the top-level numbers
                                                    ' read before the dispatch.
                                                    apsub.VB6_DataUpdate(Sekkeisyono, Sekisanno)
                                                End If
                                                bolReturn = True
                                            End If

                                        '************************************************************** 印刷に付随する処理
                                        Case "印刷経費"
                                            ' Cost print: the parameters are converted in place,
                                            ' the data is loaded, and the dialog is shown. Only a
                                            ' True dialog result saves the data and reports
                                            ' success.
                                            Dim ready As Boolean = convert_InnsatuDic(gdicPrm, gdicPrm)
                                            If ready Then
                                                If apsub.VB6_DataFill(Sekkeisyono, Sekisanno) Then
                                                    Dim form As New H2.Innsatu.Innsatu_View_Keihi(gdicPrm)
                                                    If form.ShowDialog = True Then
                                                        apsub.VB6_DataUpdate(Sekkeisyono, Sekisanno)
                                                        bolReturn = True
                                                    End If
                                                End If
                                            Else
                                                MessageBox.Show("パラメータ不正です。")
                                            End If
                                        ' Combined print follows the same convert, fill, dialog
                                        ' and save flow through the same dialog class.
                                        Case "印刷合算"

                                            If convert_InnsatuDic(gdicPrm, gdicPrm) Then
                                                If apsub.VB6_DataFill(Sekkeisyono, Sekisanno) Then
                                                    Dim form1 As New H2.Innsatu.Innsatu_View_Keihi(gdicPrm)
                                                    If form1.ShowDialog = True Then
                                                        apsub.VB6_DataUpdate(Sekkeisyono, Sekisanno)
                                                        bolReturn = True
                                                    End If
                                                End If
                                            Else
                                                MessageBox.Show("パラメータ不正です。")

                                            End If
                                        ' The three price-list print modes share that same flow.
                                        Case "印刷機労材", "印刷単価表", "印刷単価表＿施工パッケージ"
                                            If convert_InnsatuDic(gdicPrm, gdicPrm) Then
                                                If apsub.VB6_DataFill(Sekkeisyono, Sekisanno) Then
                                                    Dim form1 As New H2.Innsatu.Innsatu_View_Keihi(gdicPrm)
                                                    If form1.ShowDialog = True Then
                                                        apsub.VB6_DataUpdate(Sekkeisyono, Sekisanno)
                                                        bolReturn = True
                                                    End If
                                                End If
                                            Else
                                                MessageBox.Show("パラメータ不正です。")
                                            End If
                                        ' Detail print skips the data fill and the save; only the
                                        ' dialog result decides success.
                                        Case "印刷設計書明細"
                                            If convert_InnsatuDic(gdicPrm, gdicPrm) Then
                                                Dim form1 As New H2.Innsatu.Innsatu_View_Keihi(gdicPrm)
                                                If form1.ShowDialog = True Then
                                                    bolReturn = True
                                                End If
                                            Else
                                                MessageBox.Show("パラメータ不正です。")
                                            End If

                                        ' The random coefficient table uses the same fill, dialog
                                        ' and save flow as the cost print.
                                        Case "ランダム係数表"
                                            If convert_InnsatuDic(gdicPrm, gdicPrm) Then
                                                If apsub.VB6_DataFill(Sekkeisyono, Sekisanno) Then
                                                    Dim form1 As New H2.Innsatu.Innsatu_View_Keihi(gdicPrm)
                                                    If form1.ShowDialog = True Then
                                                        apsub.VB6_DataUpdate(Sekkeisyono, Sekisanno)
                                                        bolReturn = True
                                                    End If
                                                End If
                                            Else
                                                MessageBox.Show("パラメータ不正です。")
                                            End If
                                    End Select
                                Else
                                    ' The data stage failed, so no dialog is opened.
                                    DicTool.ValueSet(gdicPrm, "innsaturesult", "データ関連 エラー")
                                End If
                            Else
                                ' The variable stage failed, so the data stage was not attempted.
                                DicTool.ValueSet(gdicPrm, "innsaturesult", "変数関連 エラー")
                            End If
                        Else
                            ' The global stage failed, so none of the later stages ran.
                            DicTool.ValueSet(gdicPrm, "innsaturesult", "Global関連 エラー")
                        End If
                End Select

                ' Only modes that leave the Select Case reach this memory release; the early
                ' Returns above skip it.
                SkClasses.Common.Diagnostics.Process.ReleaseMemory()
                Return bolReturn

            Catch ex As Exception
                MessageBox.Show(ex.Message, "確認",
                            MessageBoxButton.OK,
                            MessageBoxImage.Error)
                ' The file log is optional. Without one, the error is only shown to the user.
                Dim _log As SkLog.SKFileLog = TryCast(Windows.Application.Current.Properties("filelog"), SkLog.SKFileLog)
                If Not _log Is Nothing Then _log.Append(ex.ToString(), EventLogEntryType.Error, 0)
                Return False
            End Try


        End Function
#End Region

    End Class
End Namespace

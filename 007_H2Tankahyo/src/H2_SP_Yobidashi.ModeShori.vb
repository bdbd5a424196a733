' Each function here handles one request mode and uses a Dictionary (dicNet or dic設定) both as
' input and as output, usually by adding a "チェック結果" or "tankahyoresult" key that the caller reads
' back. The functions share module-level globals (gdic設定, glstsp_Keisu, gstr単価表コード, gintSyanaiMode
' and others), which グローバル変数初期化 resets to defaults and which supplies the event and file loggers
' that the Catch blocks use. 施工P_正規化CSV fills glstsp_Keisu and 施工P_非正規化CSV reads it back, so
' converting back depends on an earlier forward conversion in the same session. 一覧定義保守 joins
' per-name list definitions with 一覧定義結合, shows an editing window, and then splits the edited text
' back into per-name entries.
Imports System.IO
Imports System.Reflection

Imports H2.Tankahyo.Global_Variable
Imports H2.Tankahyo.Global_Tankahyo
Imports H2.Tankahyo.Global_Tankahyo_Bill
Imports H2.Tankahyo.Global_H2Select
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.Model.Data_その他
Imports H2Classes.ViewModel
Imports H2Classes.View

Imports SkClasses.Common
Imports SkClasses.Common.File
Imports SkClasses.Common.SkLog

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable

    ''' <summary>
    ''' Works only when dicNet holds "T040_0" and that value has a non-blank M900 parameter.
    ''' Otherwise it returns True, leaves dicNet untouched and adds no "チェック結果". When it runs, it
    ''' copies the table code and name into globals, loads the package detail quantities, compares
    ''' them with the PDF detail list, and replaces dicNet's contents with the check result. It
    ''' returns False only when an exception is caught and logged.
    ''' </summary>
    Private Function 計上明細(ByRef dicNet As Dictionary(Of String, Object)) As Boolean
        Try

            Dim dic As New Dictionary
            Dim cls積上 As New H2_SP_JyokenJIdo

            '【Hyoka】判断基準　dic設定から　各項目使う
            If dicNet.ContainsKey("T040_0") = True AndAlso
            Not String.IsNullOrWhiteSpace(skData.PrmGet(dicNet("T040_0"), "M900", vbTab)) Then

                '【Hyoka】判断基準　dic設定から　各項目使う
                gstr単価表コード = skData.PrmGet(dicNet("T040_0"), "A001", vbTab)
                gstr単価表コードA004 = skData.PrmGet(dicNet("T040_0"), "A004", vbTab)
                gstr単価表名 = skData.PrmGet(dicNet("T040_0"), "A011", vbTab)
                If dicNet.ContainsKey("条件_発注者") Then
                    ' The ordering-party condition is moved into the global and removed from
                    ' dicNet, so later reads of dicNet no longer see it.
                    gstr条件_発注者 = CStr(dic.ValueGet(dicNet, "条件_発注者", ""))
                    dicNet.Remove("条件_発注者")
                End If

                Dim str見積条件ID As String
                str見積条件ID = skData.PrmGet(dicNet("T040_0"), "M900", vbTab)
                ' The list definition is a sub-parameter of the M900 value. It is deserialized
                ' into dicPdf明細一覧 as a fallback, which is replaced at 69 when the loader supplies
                ' its own "pdf明細一覧" dictionary in dicKeys.
                Dim str一覧定義 As String = skData.PrmGet(str見積条件ID, "Pdf明細一覧")

                Dim dicPdf明細一覧 As New Dictionary(Of String, Object)

                dic.dicserializeReverce(0, dicPdf明細一覧, str一覧定義)

                Dim dic歩掛数量 As New Dictionary(Of String, String)
                Dim dicKeys As New Dictionary(Of String, Object)

                ' "自動積み上げ" is always present in dicKeys (empty when not supplied), so the
                ' comparison with "する" further down never depends on a missing key.
                If dicNet.ContainsKey("自動積み上げ") Then
                    dicKeys.Add("自動積み上げ", dicNet.Item("自動積み上げ"))
                Else
                    dicKeys.Add("自動積み上げ", "")
                End If
                ' gintSyanaiMode is overwritten only for a numeric "mode"; otherwise it keeps its
                ' earlier value, which グローバル変数初期化 sets to 1.
                If dicNet.ContainsKey("mode") AndAlso IsNumeric(dicNet("mode")) Then
                    gintSyanaiMode = CInt(dicNet("mode"))
                End If
                ' A failed load only shows a message. Processing continues with whatever dic歩掛数量
                ' holds.
                If cls積上.Yomikomi_積上_Meisai(dic歩掛数量, dicNet, dicKeys) = False Then
                    System.Windows.Forms.MessageBox.Show("施工パッケージ明細データ読込(SekoP_MeisaiYomikomi)に失敗しました")
                End If

                Dim str未確定チェック結果 As Boolean
                Dim str未確定内容 As String = ""

                If dicKeys.ContainsKey("pdf明細一覧") AndAlso
                    TypeOf dicKeys("pdf明細一覧") Is Dictionary(Of String, Object) Then
                    dicPdf明細一覧 = CType(dicKeys("pdf明細一覧"), Dictionary(Of String, Object))
                End If

                ' The Dictionary indexer throws when "単価表コード" or "歩掛年月" is absent. The Catch block
                ' then logs the error and the function returns False.
                dic.ValueSet(dicKeys, "単価表コード", dicNet("単価表コード"))

                dic.ValueSet(dicKeys, "歩掛年月", dicNet("歩掛年月"))
                ' Clearing must come after the two reads above. From here on dicNet carries only
                ' the check result back to the caller.
                dicNet.Clear()

                ' TryCast yields Nothing when the "variable" property is missing or of another
                ' type, and the test below then skips the parameter-center settings.
                Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)

                If IsNothing(Global_Variable) = False AndAlso CType(Global_Variable.dicパラメータセンタ_優先順, Dictionary(Of String, Object)).Count > 0 Then
                    dicKeys.Add("dicパラメータセンタ設定", CType(Global_Variable.dicパラメータセンタ_優先順, Dictionary(Of String, Object)))
                End If

                '仕訳変換したデータを使用して自動抽出情報振分を実行
                If cls積上.発注図書明細との比較_積上(dic歩掛数量, dicPdf明細一覧, str未確定内容, str未確定チェック結果, dicKeys) = False Then
                    Dim dicパラメータセンタ設定 As New Dictionary(Of String, Object)
                    If dicKeys.ContainsKey("dicパラメータセンタ設定") Then
                        dicパラメータセンタ設定 = CType(dicKeys("dicパラメータセンタ設定"), Dictionary(Of String, Object))
                    End If
                    ' The flag is read from the parameter-center settings when they were passed
                    ' in. Otherwise it is read from an empty dictionary, which yields "".
                    Dim str条件設定チェックフラグ As String = dic.valueGet2(dicパラメータセンタ設定, "自動計上設定[,]条件設定チェックフラグ", "").Trim
                    Dim blnMsg表示 As Boolean = False
                    If dic.ValueGet(dicKeys, "自動積み上げ", "") = "する" Then
                        blnMsg表示 = True
                    End If
                    If str条件設定チェックフラグ = "使用する(条件設定完了時_表示)" Then
                        blnMsg表示 = True
                    End If
                    If str条件設定チェックフラグ = "使用する(条件設定完了時_表示)_社内モード" AndAlso gintSyanaiMode = 1 Then
                        blnMsg表示 = True
                    End If
                    If blnMsg表示 Then
                        ' Only the False case carries "チェック内容", which holds the unresolved-item
                        ' text filled in by the comparison.
                        dicNet.Add("チェック結果", "False")
                        dicNet.Add("チェック内容", str未確定内容)
                    Else
                        dicNet.Add("チェック結果", "True")
                    End If
                Else
                    dicNet.Add("チェック結果", "True")
                End If

            End If

            Return True
        Catch ex As Exception
            ' Only the stack trace is logged, prefixed by _strErr; the exception message is not
            ' written.
            myEventlog.WriteEntry(_strErr & ":" & ex.StackTrace, EventLogEntryType.Warning, 1)
            myFilelog.Append(_strErr & ":" & ex.StackTrace, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Always reports "チェック結果" = "True". If the key already exists, Add throws, and the function
    ''' logs the error and returns False.
    ''' </summary>
    Private Function 選択条件(ByRef dicNet As Dictionary(Of String, Object)) As Boolean

        Try

            dicNet.Add("チェック結果", "True")

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(_strErr & ":" & ex.StackTrace, EventLogEntryType.Warning, 1)
            myFilelog.Append(_strErr & ":" & ex.StackTrace, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Resets every shared dictionary, list, string and flag to its default, then makes sure both
    ''' loggers exist. It has no declared return type, so it returns an Object (True). Unlike the
    ''' other functions it rethrows after logging, so the caller sees any failure.
    ''' </summary>
    Private Function グローバル変数初期化()
        Try
            gdic基準単価_編集.Clear()
            gdic基準単価.Clear()
            gdic設定.Clear()
            gdicKeisan.Clear()

            gdicT040.Clear()
            gdicT041.Clear()
            gdicT055.Clear()
            gdict420.Clear()
            gdict421.Clear()
            gdicGakusyu.Clear()
            gdicJyokenKakutei.Clear()
            gdict423.Clear()
            gdict424.Clear()
            gdict427.Clear()
            gdicT010.Clear()
            gdic参照コード.Clear()

            gdicSelectedJoken.Clear()
            gdicSelecteditiran.Clear()

            gdicHikitugiJyoken.Clear()
            ' -1 marks "no inherited condition selected", as opposed to index 0.
            gintHikitugiJyoken = -1

            glstsp_Keisu.Clear()
            gdic設定.Clear()
            gdic条件.Clear()
            gdic登録単価.Clear()
            gdic土木マスター置換用リスト.Clear()
            gdic発注者別_追加データ置換.Clear()
            gdic追加コンボリスト.Clear()
            gdic発注者別_基準単価.Clear()

            gintautotan = 0
            gintautotan_新規 = 0
            gstrMode_sub = ""
            gintMitumjoriHyoji = 0
            ' Company-internal mode defaults to 1, which 計上明細 keeps unless the request supplies a
            ' numeric "mode".
            gintSyanaiMode = 1
            gintProKubu = 0
            gstr標準mdb = ""
            gstrﾕｰｻﾞｰmdb = ""
            gintjyoukensentaku = 0   '-1 HOKANでの選択　-2　保守からの実行
            gintGamenNo = -1
            gintjyoukentab = 0
            gstrSaiKeisanOkikaeInfo = ""
            gstrSaiKeisanMitumoriTanka = ""
            gblnSaiKeisanMitumoriTankaNG = False
            gstrPDF条件 = ""
            gstrPDF条件_Work = ""
            gstr単価表名 = ""
            gstr単価表コード = ""
            gstrＩＣＴ活用規格 = ""
            gstr条件_発注者 = ""
            gstr失敗理由 = ""
            gstr補正区分文字列 = "生ｺﾝｸﾘｰﾄ割増の有無 生ｺﾝ小型車割増額(実数入力) 生ｺﾝその他割増額(実数入力) 生ｺﾝ打設量夜間割増 生ｺﾝ夜間割増　ｱｽﾌｧﾙﾄ夜間割増 生ｺﾝ小型車割増 ｱｽﾌｧﾙﾄ小型車割増 砕石小型車割増 生ｺﾝ冬季割増 生ｺﾝ山岳割増 タイヤ損耗費 施工量補正 賃料補正　 賃料長期補正 損率補正 鉄筋工補正 長期割引単価区分(賃料機械)"
            gintＩＣＴ活用フラグ = 0
            gintProKiniri = 0
            gstrKaihatuMoe = ""
            gintProJidoSekisan = 0
            gint名称表示 = 0
            gint規格表示 = 0
            gint名称規格単位変更 = 0
            glstKisotanka.Clear()
            _dicAtaiKijyun.Clear()
            _dic設定ワーク.Clear()
            gdic条件置換_タイトル.Clear()
            gdic条件置換_選択項目.Clear()
            gbln変更更新 = False
            gbln積上単価表の直接照合に継続を適用する単価表 = False
            gstr自動確定ログ = ""
            gintgakusyujoken = 0

            ' Loggers already stored in the application's "eventlog" and "filelog" properties are
            ' reused. New ones are created only when those are absent, and only a newly created
            ' file log gets the log path and Shift_JIS encoding.
            If IsNothing(myEventlog) Then
                myEventlog = CType(System.Windows.Application.Current.Properties("eventlog"), SKEventLog)
                If IsNothing(myEventlog) Then
                    myEventlog = New SKEventLog
                End If
            End If
            If IsNothing(myFilelog) Then
                myFilelog = CType(System.Windows.Application.Current.Properties("filelog"), SKFileLog)
                If IsNothing(myFilelog) Then
                    myFilelog = New SKFileLog
                    myFilelog.strLogFile = H2Classes.Model.Global_Variable.GetLogFilePath()
                    myFilelog.textEncoding = System.Text.Encoding.GetEncoding("shift_jis")
                End If
            End If

            Return True
        Catch ex As Exception
            ' The loggers are checked for Nothing because the failure may happen before they are
            ' assigned.
            If IsNothing(myEventlog) = False Then
                myEventlog.WriteEntry(_strErr & ":" & ex.StackTrace, EventLogEntryType.Warning, 1)
            End If
            If IsNothing(myFilelog) = False Then
                myFilelog.Append(_strErr & ":" & ex.StackTrace, EventLogEntryType.Warning, 1)
            End If
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Writes the old and new CSV to text files next to the executing assembly, revises the new CSV
    ''' with 施工P年度改訂, and appends a line to a log. It then writes the post-call CSVs and reports
    ''' "false" when the revision text contains "不正", otherwise "ok". There is no Try, so I/O or key
    ''' errors propagate to the caller.
    ''' </summary>
    Private Function 年度改訂(ByRef dicNet As Dictionary(Of String, Object)) As Boolean
        Dim dic As New Dictionary
        Dim cls As New SkClasses.Common.SkFile.SkFile
        Dim cls施工P As New H2_ViewModelClass
        Dim Cvs As String
        Dim path As String = Assembly.GetExecutingAssembly().Location
        ' Keeps the folder part of the assembly path. For example, "C:\App\H2.dll" becomes
        ' "C:\App".
        path = path.Substring(0, path.LastIndexOf("\"c))
        ' The file base name is the first tab-separated field of the old CSV. For example, "K01" +
        ' Tab + "..." gives K01_旧.txt and K01_新.txt.
        Cvs = Split(dicNet("旧CSV"), vbTab)(0)
        Dim str改訂要素 As String = ""
        cls.Textfile_Output(path & "\" & Cvs & "_旧.txt", dicNet("旧CSV"))

        cls.Textfile_Output(path & "\" & Cvs & "_新.txt", dicNet("新CSV"))

        ' str改訂要素 is filled in by the call, and dicNet("新CSV") is replaced with the revised text
        ' before the _改訂_ files are written.
        dicNet("新CSV") = cls施工P.施工P年度改訂(dicNet("旧CSV"), dicNet("新CSV"), str改訂要素)
        ' Each log line is "name,revision elements,timestamp", appended so that earlier runs are
        ' kept.
        cls.Textfile_Append(path & "\h2_Tankahyo_年度改訂.log", Cvs & "," & str改訂要素 & "," & DateTime.Now & vbNewLine)
        cls.Textfile_Output(path & "\" & Cvs & "_改訂_旧.txt", dicNet("旧CSV"))

        cls.Textfile_Output(path & "\" & Cvs & "_改訂_新.txt", dicNet("新CSV"))

        dic.ValueSet(dicNet, "改訂要素", str改訂要素)
        If str改訂要素.Contains("不正") Then
            dicNet.Add("tankahyoresult", "false")
        Else
            dicNet.Add("tankahyoresult", "ok")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Shows the condition-maintenance window modally with the current settings and the full
    ''' definition text. On OK it stores the window's selected definition back under "一覧定義" and
    ''' reports "ok"; otherwise it reports "cancel" and leaves "一覧定義" as it was.
    ''' </summary>
    Private Function 一覧定義編集(ByRef dicNet As Dictionary(Of String, Object)) As Boolean
        Dim dic As New Dictionary
        Dim str一覧定義_全 As String = ""
        If dicNet.ContainsKey("一覧定義") Then str一覧定義_全 = dicNet("一覧定義")
        Dim wnd As New View_Hosyu_Jyoken
        Dim clsJyoken As New H2Classes.Model.JyokenClass
        wnd.dic設定 = gdic設定
        wnd.str一覧定義_全 = str一覧定義_全
        wnd.strMode = gstrMode
        wnd.ShowDialog()
        If wnd.DialogResult = True Then
            dic.ValueSet(dicNet, "一覧定義", wnd.str一覧定義_選択)
            dicNet.Add("tankahyoresult", "ok")
        Else
            dicNet.Add("tankahyoresult", "cancel")
        End If
        ' The window is disposed only after its DialogResult and selection have been read.
        wnd.Dispose()
        wnd = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Builds the full definition text, opens the basic-list maintenance window, and on OK rebuilds
    ''' dic設定 from the edited text. The result goes back in the same dictionary under
    ''' "tankahyoresult".
    ''' </summary>
    Private Function 一覧定義保守(ByRef dic設定 As Dictionary(Of String, Object)) As Boolean
        Dim dic As New Dictionary
        Dim str一覧定義_全 As String = ""
        If gblnテスト Then

            dic.ValueSet(gdic設定, "条件_発注者", "枚方市")
            一覧定義読込(dic設定)

            str一覧定義_全 = dic.ValueGet(dic設定, "一覧定義", "")
        End If
        ' The string rebuilt from the caller's 一覧定義_ entries takes precedence. The stored 一覧定義
        ' string is used only when that result is blank.
        str一覧定義_全 = 一覧定義結合(dic設定)
        If String.IsNullOrWhiteSpace(str一覧定義_全) Then
            If dic設定.ContainsKey("一覧定義") Then
                str一覧定義_全 = dic設定("一覧定義")
            End If
        End If

        'ProKubuの設定
        If Global_Protect Is Nothing Then
            ' Global_Protect is created from the SkProtection_GI singleton and stored in
            ' application properties only the first time, so later calls reuse it.
            System.Windows.Application.Current.Properties("protect") = SkProtection.SkProtection.SkProtection_GI.Instance
            Global_Protect = CType(System.Windows.Application.Current.Properties("protect"), Global.SkProtection.SkProtection.SkProtection_GI)
        End If
        ' ProKubu comes from the "prokubu" setting and defaults to 0.
        Global_Protect.ProKubu = CInt(dic.ValueGet(dic設定, "prokubu", 0))

        Dim wnd As New View_Hosyu_kisoItiran
        wnd.lstKensakuTaisyoMeisai = _lstKensakuTaisyoMeisai
        wnd.str一覧定義名 = ""
        wnd.dic設定 = dic設定
        wnd.str一覧定義_全 = str一覧定義_全
        wnd.ShowDialog()
        If wnd.DialogResult = True Then
            str一覧定義_全 = wnd.str一覧定義_全
            ' On OK, all incoming entries are discarded. dic設定 then holds only the rebuilt "一覧定義_"
            ' entries, "一覧定義" and "tankahyoresult". On cancel the incoming entries stay in place.
            dic設定.Clear()
            ' Splitting reverses 一覧定義結合. For example, "A[定義]B" yields two pieces, each keyed by
            ' the 一覧定義名 found inside its 一覧定義表題 parameter.
            Dim str定義() As String = Split(str一覧定義_全, "[定義]")
            For Each item In str定義
                Dim str一覧定義名 As String
                str一覧定義名 = skData.PrmGet(skData.PrmGet(item, "一覧定義表題", vbTab), "一覧定義名")
                If dic設定.ContainsKey("一覧定義_" & str一覧定義名) = False Then
                    dic設定.Add("一覧定義_" & str一覧定義名, skData.KeywordHenkanToWord(item))
                Else
                    ' On a duplicate name, the first definition is kept and the later one is only
                    ' reported.
                    System.Windows.Forms.MessageBox.Show("一覧定義名が重複しています➡定義名：" & str一覧定義名 & "　　データ：" & item)
                End If
            Next
            dic.ValueSet(dic設定, "一覧定義", str一覧定義_全)
            dic設定.Add("tankahyoresult", "ok")
        Else
            dic設定.Add("tankahyoresult", "cancel")
        End If

        Return True
    End Function
    ''' <summary>
    ''' Treats input without a "鏡" section as non-normalized. Each non-blank line is parsed into a
    ''' coefficient object appended to glstsp_Keisu, and the whole set is converted to normalized
    ''' CSV. Input that already has "鏡" is passed through unchanged. Either way, the result is
    ''' stored under "施工P_正規化CSV".
    ''' </summary>
    Private Function 施工P_正規化CSV(ByRef dicNet As Dictionary(Of String, Object)) As Boolean
        Dim dic As New Dictionary
        Dim str_物調CSV As String = dic.ValueGet(dicNet, "施工P_非正規化CSV", "")
        Dim str_正規化CSV As String = ""
        Dim clsKagami As New H2Classes.Model.Sp_Kagami
        Dim lstJoken As New List(Of H2Classes.Model.Sp_JyokenClass)
        Dim lstkousei As New List(Of H2Classes.Model.SP_KoseiClass)
        Dim lstkoseihi As New List(Of H2Classes.Model.SP_KoseihiClass)
        Dim cls施工P As New H2Classes.ViewModel.ViewModel_Jacic

        If String.IsNullOrWhiteSpace(skData.PrmGet(str_物調CSV, "鏡")) Then
            Dim strcvs() As String = Split(str_物調CSV, vbNewLine)
            Dim cls_SP As New H2Classes.Model.H2_SP_Models
            For Each line In strcvs
                If String.IsNullOrWhiteSpace(line) = False Then
                    Dim cls物調係数 As New H2Classes.Model.JyokenClass

                    cls物調係数 = cls_SP.Get_SP_keisu(line)
                    ' glstsp_Keisu is cleared only by グローバル変数初期化, so coefficients from earlier
                    ' calls stay in the list and are passed to the conversion as well.
                    glstsp_Keisu.Add(cls物調係数)

                End If
            Next
            '物調CSV変換
            cls施工P.変換物調To正規化(clsKagami, lstJoken, lstkousei, lstkoseihi, glstsp_Keisu, str_正規化CSV)
        Else
            '変換しない
            str_正規化CSV = str_物調CSV
        End If
        dic.ValueSet(dicNet, "施工P_正規化CSV", str_正規化CSV)

        Return True

    End Function
    ''' <summary>
    ''' Reverses 施工P_正規化CSV. Normalized input (with "鏡") is converted back using the coefficients
    ''' held in glstsp_Keisu, and other input is passed through unchanged.
    ''' </summary>
    Private Function 施工P_非正規化CSV(ByRef dicNet As Dictionary(Of String, Object)) As Boolean

        Dim dic As New Dictionary
        Dim str_物調CSV As String = ""
        Dim str_正規化CSV As String = dic.ValueGet(dicNet, "施工P_正規化CSV", "")
        Dim clsKagami As New H2Classes.Model.Sp_Kagami

        If Not String.IsNullOrWhiteSpace(skData.PrmGet(str_正規化CSV, "鏡")) Then
            Dim cls施工P As New H2Classes.ViewModel.ViewModel_Jacic
            '非正規化CSV変換
            cls施工P.変換正規化To物調_CSV(str_正規化CSV, str_物調CSV, glstsp_Keisu)
        Else
            '変換しない
            str_物調CSV = str_正規化CSV
        End If
        dic.ValueSet(dicNet, "施工P_非正規化CSV", str_物調CSV)

        Return True

    End Function
    ''' <summary>
    ''' Joins the values of every key that contains "一覧定義_", converting each with
    ''' KeywordHenkanToKey, in the dictionary's enumeration order. "[定義]" is inserted only once the
    ''' accumulated text is non-blank. For example, values X and Y give "X'[定義]Y'", and a blank
    ''' first value leaves no leading separator.
    ''' </summary>
    Private Function 一覧定義結合(dicNet As Dictionary(Of String, Object)) As String
        Try
            Dim str一覧定義_全 As String = ""
            For Each item In dicNet
                ' The plain "一覧定義" key does not contain "一覧定義_", so the stored full text is never
                ' joined into itself.
                If item.Key.Contains("一覧定義_") Then
                    If String.IsNullOrWhiteSpace(str一覧定義_全) = False Then
                        str一覧定義_全 = str一覧定義_全 & "[定義]"
                    End If

                    str一覧定義_全 = str一覧定義_全 & skData.KeywordHenkanToKey(item.Value)
                End If
            Next
            Return str一覧定義_全
        Catch ex As Exception
            ' On failure it returns "", which makes 一覧定義保守 fall back to the stored "一覧定義" text.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Reads every file under the fixed folder and its subfolders, and joins their raw contents
    ''' with the same "[定義]" separator, without keyword conversion. It logs the error and returns ""
    ''' when the folder cannot be read.
    ''' </summary>
    Private Function 一覧定義結合_旧形式() As String
        Try
            Dim cls As New SkClasses.Common.SkFile.SkFile
            Dim files = Directory.GetFiles("C:\Work\新しいフォルダー\一覧定義", "*", SearchOption.AllDirectories)
            Dim str一覧定義_全 As String = ""

            For Each item In files
                Dim str定義 As String = ""
                cls.Textfile_Input(item, str定義)
                If String.IsNullOrWhiteSpace(str一覧定義_全) = False Then
                    str一覧定義_全 = str一覧定義_全 & "[定義]"
                End If
                str一覧定義_全 = str一覧定義_全 & str定義

            Next

            Return str一覧定義_全
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Looks up the definitions for the ordering party held in "条件_発注者" and stores both the full
    ''' text and the per-name dictionary in dic設定. Exceptions are swallowed, and the function
    ''' returns False without logging.
    ''' </summary>
    Private Function 一覧定義読込(ByRef dic設定 As Dictionary(Of String, Object)) As Boolean

        Try
            Dim dic As New Dictionary
            Dim str発注者コード As String = dic.ValueGet(dic設定, "条件_発注者", "")
            Dim cls一覧定義 As New Data_その他.data_一覧定義
            Dim str_一覧定義_全 As String = ""

            Dim dic一覧定義 As Dictionary(Of String, String) = cls一覧定義.一覧定義(str発注者コード, str_一覧定義_全)
            dic.ValueSet(dic設定, "一覧定義", str_一覧定義_全)
            dic.ValueSet(dic設定, "dic一覧定義", dic一覧定義)

            Return True
        Catch ex As Exception
            'パス指定エラー
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Builds a carriage-return-separated list of unit-price codes, returned both as the result and
    ''' through strTanka. The list always starts with the same two codes, and the value of "適用基準単価"
    ''' selects extra codes. "岡山県" adds none.
    ''' </summary>
    Private Function 基礎単価コード取得(dicNet As Dictionary(Of String, Object), ByRef strTanka As String) As String

        Dim dic As New Dictionary
        strTanka = "D099000000141000000000"
        strTanka &= vbCr & "D081013100000000000000"

        Dim str基準単価 As String = (dic.ValueGet(dicNet, "適用基準単価", "")).ToString
        Select Case str基準単価
            Case "長崎県"

                strTanka &= vbCr & "D003070100205000000000"
                strTanka &= vbCr & "D011030205710000000000"
                strTanka &= vbCr & "D011030200210000000000"
                strTanka &= vbCr & "D011030200310000000000"

                'D003010112204000000000    =>バックフォウ超クローラー型2.0m3　←課題
                strTanka &= vbCr & "D003010112204000000000"
                'D003010222202000000000    =>バックフォウ超クローラー型2.0m3　←課題
                strTanka &= vbCr & "D003010222202000000000"
                'D003010122203000000000    =>超軟弱地盤等クローラー型2.5m3　←課題
                strTanka &= vbCr & "D003010122203000000000"
                strTanka &= vbCr & "D099000000073000000000"
                strTanka &= vbCr & "D099000000074000000000"
                'D003070200201000000000   　==>ダンプトラック　←課題
                strTanka &= vbCr & "D003070200201000000000"
                '長崎県
                strTanka &= vbCr & "D099000000076000000000"
            Case "佐賀県"
                strTanka &= vbCr & "D099995103262000000000"
                strTanka &= vbCr & "D099995103263000000000"
                strTanka &= vbCr & "D099995103264000000000"
                strTanka &= vbCr & "D099995103265000000000"
                strTanka &= vbCr & "D099995103266000000000"
            Case "川崎市"
                strTanka &= vbCr & "D0999924K0160000000000"
                strTanka &= vbCr & "D0999924K0163000000000"
            Case "岡山県"

            Case "公土研_標準"
                strTanka &= vbCr & "D099000000015000000000"
                strTanka &= vbCr & "D099000000017000000000"

            Case Else
                ' Other values get the two extra codes only when they are longer than two
                ' characters and start with "EH". "EH01" yields four codes in total, while "EH"
                ' alone yields only the base two.
                If dic.ValueGet(dicNet, "適用基準単価", "").ToString.Length > 2 Then
                    If dic.ValueGet(dicNet, "適用基準単価", "").ToString.Substring(0, 2) = "EH" Then
                        strTanka &= vbCr & "D099000000015000000000"
                        strTanka &= vbCr & "D099000000017000000000"
                    End If
                End If

        End Select
        Return strTanka
    End Function

    ''' <summary>
    ''' Publishes the base and edited unit-price texts in gdic設定, makes sure dicNet has "適用基準単価"
    ''' (falling back to gdic設定's value for a missing or Nothing entry), and then shows the
    ''' unit-price window. The second argument is True only in "基準単価保守" mode.
    ''' </summary>
    Private Function 基準単価編集(ByRef dicNet As Dictionary(Of String, Object), strMode As String) As Boolean
        Dim dic As New Dictionary
        Dim ret As Boolean
        Try
            ' Add throws when these keys are already present, for example on a second call without
            ' グローバル変数初期化. The Catch block then shows the message and returns False.
            gdic設定.Add("基準単価", _str基準単価)
            gdic設定.Add("基準単価_編集", _str基準単価_編集)

            If dicNet.ContainsKey("適用基準単価") = True Then
                If dicNet("適用基準単価") Is Nothing Then
                    dicNet("適用基準単価") = dic.ValueGet(gdic設定, "適用基準単価", "")
                End If
            Else
                dicNet.Add("適用基準単価", dic.ValueGet(gdic設定, "適用基準単価", ""))
            End If


            If gstrMode = "基準単価保守" Then
                ret = ShowKijunTanka(dicNet, True)
            Else
                ret = ShowKijunTanka(dicNet)
            End If
            If ret = True Then
                ret = True
            Else
                ret = False
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Renkei_err")
            ret = False
            Return ret
        End Try

        Return ret
    End Function


End Class

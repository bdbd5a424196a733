' Runs one linked call of the unit-price-table program: Renkei takes a mode string and a shared
' dictionary that serves as both input and output, and routes the work. It first registers loggers
' in Application.Current.Properties, then picks gstrMode from the argument, a test-mode lookup, or
' a "mode" parameter inside the string. Many modes go straight to a handler and return its result.
' The remaining modes load CSV or linked data into module-level dictionaries and adjust gdic設定,
' then run Renkei_実行. Finally they copy many globals into a new dictionary that replaces the
' caller's. _strErr records progress markers for the error handler, and Finally resets shared
' flags on every exit.
Imports System.Collections.Generic
Imports System.IO
Imports Microsoft.VisualBasic
Imports SkClasses.Common
Imports H2Classes
Imports H2Classes.Common
Imports H2Classes.Model
Imports H2Classes.View
Imports H2Classes.ViewModel
Imports H2Classes.Model.H2Classes_Classes
Imports H2.Kiniri
Imports System.Windows
Imports H2Classes.Model.SkBokuTo
Imports SkClasses.Common.SkLog
Imports MessageBox = System.Windows.Forms.MessageBox
Imports MessageBoxButtons = System.Windows.Forms.MessageBoxButtons
Imports MessageBoxIcon = System.Windows.Forms.MessageBoxIcon

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable

#Region " Renkei_"
    ''' <summary>
    ''' Returns True on the normal paths and from handlers that succeed. Returns False from failing
    ''' handlers and most exceptions. dicNet is ByRef because the default path replaces it with a
    ''' new dictionary, so callers must read results from the variable after the call. The "no 基準単価"
    ''' path returns True with dicNet("tankahyoresult") = "cancel", so callers need to check that
    ''' key as well as the Boolean.
    ''' </summary>
    Public Function Renkei(ByRef strMode_w As String, ByRef dicNet As Dictionary(Of String, Object)) As Boolean
        ' The label text before the date pattern contains no date format letters, so
        ' DateTime.ToString copies it unchanged. Each Trace line (e.g. "0-1 2024/..") therefore
        ' marks which checkpoint was reached and when.
        Trace.WriteLine(DateTime.Now.ToString("準備開始 yyyy/MM/dd/ HH:mm:ss:fff"))

        Dim skfile As New SkFile.SkFile
        Dim dic As New Dictionary
        ' _strErr starts at "1" and gets ",3", ",4" … ",7" appended as the method advances. The
        ' generic catch shows it, so "1,3,4,5" means the failure came after Renkei_単価表編集準備 was
        ' reached but before ",6" was appended.
        _strErr = "1"
        ' Parses 歩掛年月 in the 締固め check below. The explicit GregorianCalendar makes the year read
        ' as a Western year, so it can be compared with 2017-04-01.
        Dim japan As New System.Globalization.CultureInfo("ja-JP", False)
        japan.DateTimeFormat.Calendar = New System.Globalization.GregorianCalendar()


        ' With _intdebug = 1, numbered message boxes ("0-1", "1", "4-1"…) pause at each stage, so
        ' a tester can see how far the call got.
        If _intdebug = 1 Then
            MessageBox.Show("0-1")
        End If
        Dim os As OperatingSystem = Environment.OSVersion
        ' The version is stored as "major.minor" (e.g. 10.0 gives "10.0") only on NT platforms.
        ' Otherwise gstrOSVersion keeps its previous value.
        If os.Platform = PlatformID.Win32NT Then
            gstrOSVersion = os.Version.Major & "." & os.Version.Minor
        End If

        gstrMode = strMode_w

        ' Becomes 1 only when the test-mode fallback below picks the mode. Later that sets
        ' gstr支給品費設定 to "支給品費".
        Dim intFlg As Integer = 0

        Try

            gint歩車道境界ブロック各種ｍ表示 = 0

            ' The three loggers are stored under the keys "eventlog", "filelog" and "messagelog"
            ' so that other classes can fetch them from the application properties. This needs a
            ' running WPF Application. If Application.Current is Nothing, the generic catch
            ' reports the NullReferenceException.
            Dim eventlog As New SKEventLog
            Application.Current.Properties("eventlog") = eventlog

            Dim filelog As New SKFileLog
            Application.Current.Properties("filelog") = filelog

            filelog.strLogFile = H2Classes.Model.Global_Variable.GetLogFilePath()
            ' The log file is written in Shift_JIS so the Japanese labels in entries such as
            ' "再計算_終了" are kept.
            filelog.textEncoding = System.Text.Encoding.GetEncoding("shift_jis")

            ''共通Log
            Dim messagelog As New SKMessageLog
            Application.Current.Properties("messagelog") = messagelog

            '''現在のプロセスを取得
            Dim PS As Process = Process.GetCurrentProcess()

            If _intdebug = 1 Then
                MessageBox.Show("0-3")
            End If
            ' Created before the mode checks. It is used later to rebuild glstsp_Keisu line by
            ' line and to read the detail list into gdic設定.
            Dim jyokenJido As New H2_SP_JyokenJIdo

            ' "Tanka" mode returns before グローバル変数初期化, so the module-level state is left as it was.
            ' The code goes back in dicNet("TankaResult"). If that key already exists, Add throws
            ' and the ArgumentException handler reports it.
            If gstrMode = "Tanka" Then
                Dim tanka As String = ""
                基礎単価コード取得(dicNet, tanka)
                dicNet.Add("TankaResult", tanka)
                Return True
            End If

            グローバル変数初期化()
            Trace.WriteLine(DateTime.Now.ToString("0-0 yyyy/MM/dd/ HH:mm:ss:fff"))
            If _intdebug = 1 Then
                MessageBox.Show("0-2")
            End If
            Dim VM As New H2_ViewModelClass

            ' A blank mode falls back to getTestMode_2. When that yields a mode, the window is not
            ' kept on top and "prokubu" defaults to 13 unless the caller supplied one.
            If String.IsNullOrWhiteSpace(gstrMode) Then
                gstrMode = getTestMode_2()
                If String.IsNullOrWhiteSpace(gstrMode) = False Then
                    gblnTopMost = False
                    If dicNet.ContainsKey("prokubu") = False Then
                        dicNet.Add("prokubu", 13)
                    End If
                    Dim strCsvData As String = ""
                    Dim strLines() As String = {}
                    ' The test file is split into blocks. A line containing "旧CSV" starts the old
                    ' block, a line containing "新CSV" closes it into dicNet("旧CSV") and starts the
                    ' new block, and other lines are appended with CRLF. For example, "旧CSV
                    ' a","x","新CSV b","y" gives 旧CSV = "a"+CRLF+"x" and 新CSV = "b"+CRLF+"y". A
                    ' second "新CSV" line makes Add throw. A missing file adds nothing.
                    If gstrMode = "年度改訂" Then
                        Dim strFilePath As String = "C:\CT\sys\h2Tankahyo_VB6toWPFB3K00001-210010-00.txt"
                        If File.Exists(strFilePath) Then
                            skfile.Textfile_Input(strFilePath, strLines)
                            For Each strLine As String In strLines
                                If strLine.Contains("旧CSV") Then
                                    strCsvData = Trim(skData.skReplace(strLine, "旧CSV", ""))
                                ElseIf strLine.Contains("新CSV") Then
                                    dicNet.Add("旧CSV", strCsvData)
                                    strCsvData = Trim(skData.skReplace(strLine, "新CSV", ""))
                                Else
                                    strCsvData = strCsvData & vbCrLf & strLine
                                End If
                            Next
                            dicNet.Add("新CSV", strCsvData)
                        End If
                    Else
                        ' Other test modes take the protection class number from
                        ' dicNet("prokubu"), with "0" as the fallback argument.
                        Global_Protect.ProKubu = dic.ValueGet(dicNet, "prokubu", "0")
                    End If
                End If
            End If

            Trace.WriteLine(DateTime.Now.ToString("0-1 yyyy/MM/dd/ HH:mm:ss:fff"))

            ' These modes run after the globals are initialised but before any settings are
            ' loaded. Each returns its handler's Boolean, except 計上明細 and 選択条件, which return True
            ' whatever happens inside.
            If gstrMode = "年度改訂" Then
                If 年度改訂(dicNet) Then
                    Return True
                Else
                    Return False
                End If
            ElseIf gstrMode = "一覧定義編集" Then
                If 一覧定義編集(dicNet) Then
                    Return True
                Else
                    Return False
                End If
            ElseIf gstrMode = "一覧定義保守" Then
                If 一覧定義保守(dicNet) Then
                    Return True
                Else
                    Return False
                End If
            ElseIf gstrMode = "施工P_正規化CSV" Then
                If 施工P_正規化CSV(dicNet) Then
                    Return True
                Else
                    Return False
                End If
            ElseIf gstrMode = "施工P_非正規化CSV" Then
                If 施工P_非正規化CSV(dicNet) Then
                    Return True
                Else
                    Return False
                End If
            ElseIf gstrMode = "計上明細" Then
                計上明細(dicNet)
                Return True
            ElseIf gstrMode = "選択条件" Then
                選択条件(dicNet)
                Return True
            End If

            Trace.WriteLine(DateTime.Now.ToString("0-5-0 yyyy/MM/dd/ HH:mm:ss:fff"))
            If _intdebug = 1 Then
                MessageBox.Show("0-3")
            End If

            Dim dicHikinokoshijyoken As New Dictionary(Of String, String)

            Dim dicKomoku As New Dictionary(Of String, Object)
            Dim sp As New H2Classes.Model.H2_SP_Models
            Dim dic歩掛 As New Dictionary(Of String, String)
            Dim dic発注者別_基準単価_施工_残置 As New Dictionary(Of String, String)
            Dim strMasterDB_Name As String = ""
            Dim 発注者マスター名 As String = ""
            Dim 県別仕様区分 As String = ""

            ' gstrMode may itself be a parameter string carrying "mode". Its value is split on
            ' "_": the first segment becomes gstrMode and the second becomes gstrMode_sub. For
            ' example, "再計算_X" gives "再計算" and "X", and "a_b_c" gives "a" and "b", with the third
            ' segment dropped.
            If skData.PrmGet(gstrMode, "mode") <> "" Then

                If skData.PrmGet(gstrMode, "mode").Contains("_") Then
                    gstrMode_sub = Strings.Split(skData.PrmGet(gstrMode, "mode"), "_")(1)
                Else
                    gstrMode_sub = ""
                End If
                gstrMode = Strings.Split(skData.PrmGet(gstrMode, "mode"), "_")(0)
            Else
                ' The condition is true when gstrMode contains "mode" without a usable value, or
                ' is blank. In that case getTestMode chooses the mode, and intFlg records that the
                ' test path was taken.
                If Not (gstrMode.Contains("mode") = False And String.IsNullOrWhiteSpace(gstrMode) = False) Then

                    gstrMode = getTestMode()

                    gblnTopMost = False
                    intFlg = 1
                End If


            End If

            ' 基礎単価改訂 does not return here. After its handler runs, control continues into the full
            ' linking path in the final Else below.
            If gstrMode = "基礎単価改訂" Then
                基礎単価改訂(dicNet)
            End If

            ' These modes need none of the settings loaded below and return True straight after
            ' their work. "自動積上_積上単価表_発注者条件" returns True without calling anything.
            If gstrMode = "自動積上_引継判定" Then
                自動積上_引継判定(dicNet)
                Return True
            ElseIf gstrMode = "自動積上_積上単価表_判定" Then
                自動積上_積上単価表_判定(dicNet)
                Return True
            ElseIf gstrMode = "AI用データ変換" Then
                AI用データ変換()
                Return True
            ElseIf gstrMode = "自動積上_積上単価表_発注者条件" Then
                Return True
            ElseIf gstrMode = "追加設定パラメータの書出" Or gstrMode = "追加設定パラメータの読込" Then
                ' The same modal dialog handles both writing and reading the additional
                ' parameters. It receives the caller's dictionary directly, and strMode selects
                ' the direction.
                Dim dialogOut As New View_SP_ParametaOut
                dialogOut.dic設定 = dicNet
                dialogOut.strMode = gstrMode
                dialogOut.ShowDialog()
                Return True
            Else
                Dim renkeiret As Integer = 0
                Dim strKeisanMode As String = ""
                Dim int連番 As Integer = 0

                If _intdebug = 1 Then
                    MessageBox.Show("1")
                End If
                ' Called again after gdic設定 has been filled and adjusted, so each call sees a
                ' different state of the settings and master name.
                dic設定のチェック(gdic設定, strMasterDB_Name)
                If _intdebug = 1 Then
                    MessageBox.Show("1-2")
                End If


                Dim strHatutyuCode As String = ""
                Dim strKenbetuSiyoKubun As String = ""
                _strErr = _strErr & ",3"
                Trace.WriteLine(DateTime.Now.ToString("0-5-1 yyyy/MM/dd/ HH:mm:ss:fff"))
                ' An empty dicNet means there is no linked data, so settings come from the CSV
                ' source, and H2 mode is decided from "L000" after reading. Otherwise "L000" is
                ' checked in dicNet itself before Read_renkeiData. For example, "1" is numeric and
                ' turns on both H2 mode and the speed flag, while "" turns both off.
                If dicNet.Count = 0 Then
                    read_CsvData(dicHikinokoshijyoken, 県別仕様区分, strMasterDB_Name, _
                                 発注者マスター名, glstsp_Keisu, dicNet)

                    If IsNumeric(dic.ValueGet(gdic設定, "L000", "")) Then
                        gblnH2Mode = True
                        gblnIH速度改善 = True
                    Else
                        gblnH2Mode = False
                        gblnIH速度改善 = False
                    End If
                Else
                    If IsNumeric(dic.ValueGet(dicNet, "L000", "")) Then
                        gblnH2Mode = True
                        gblnIH速度改善 = True
                    Else
                        gblnH2Mode = False
                        gblnIH速度改善 = False
                    End If
                    Read_renkeiData(dicNet, _
                                    dicHikinokoshijyoken, 県別仕様区分, strMasterDB_Name, _
                                    発注者マスター名, glstsp_Keisu)
                End If


                ' The orderer condition must be in gdic設定 before 一覧定義読込 reads it.
                dic.ValueSet(gdic設定, "条件_発注者", gstr条件_発注者)
                一覧定義読込(gdic設定)
                Trace.WriteLine(DateTime.Now.ToString("0-5-2 yyyy/MM/dd/ HH:mm:ss:fff"))

                Dim dicパラメータセンタ設定_優先順 As New Dictionary(Of String, Object)
                ' The parameter-centre priority settings come from the shared Global_Variable when
                ' it already holds entries. Otherwise they are deserialized from dicNet. If
                ' neither has them, an empty dictionary is stored.
                Global_Variable = TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)

                If Not IsNothing(Global_Variable) AndAlso Global_Variable.dicパラメータセンタ_優先順.Count > 0 Then

                    dicパラメータセンタ設定_優先順 = Global_Variable.dicパラメータセンタ_優先順

                Else

                    If dicNet.ContainsKey("パラメータセンタ設定_優先順") Then
                        dic.dicserializeReverce(0, dicパラメータセンタ設定_優先順, dicNet("パラメータセンタ設定_優先順"))
                    End If
                End If

                dic.ValueSet(gdic設定, "dicパラメータセンタ設定", dicパラメータセンタ設定_優先順)
                dic.ValueSet(gdic設定, "歩掛年月", gstr歩掛年月)
                ' valueGet2 paths use "[,]" to separate the section from the item name.
                dic.ValueSet(gdic設定, "条件設定チェックフラグ", dic.valueGet2(dicパラメータセンタ設定_優先順, "自動計上設定[,]条件設定チェックフラグ"))
                Dim str工種別歩掛年度 As String = dic.valueGet2(dicパラメータセンタ設定_優先順, "基本入力設定[,]工種別歩掛年月日")

                ' Records only whether a work-type year mapping exists for the requested year: "有"
                ' for a non-empty result, "無" for Nothing or empty.
                Dim dic工種別w As Dictionary(Of String, String) = New H2Classes.ViewModel.ViewModel_Kensaku().工種別歩掛年度対応表取得(str工種別歩掛年度, gstr歩掛年月)
                If Not IsNothing(dic工種別w) AndAlso dic工種別w.Count > 0 Then
                    dic.ValueSet(gdic設定, "工種別歩掛年月日", "有")
                Else
                    dic.ValueSet(gdic設定, "工種別歩掛年月日", "無")
                End If

                ' Iterating a copy lets gdicT040 values be overwritten without changing the
                ' collection being enumerated. Every value has "手入力単価" replaced by "直接単価入力".
                Dim dic手入力単価付け替え As New Dictionary(Of String, String)
                dic.dicCopy(dic手入力単価付け替え, gdicT040)
                For Each kvp As KeyValuePair(Of String, String) In dic手入力単価付け替え
                    gdicT040(kvp.Key) = skData.skReplace(kvp.Value, "手入力単価", "直接単価入力")
                Next
                ' Strips any "_連番…" suffix from gdict421 keys, and the first entry for each base
                ' key wins. For example, "T055_001_連番001" and "T055_001_連番002" collapse to one
                ' "T055_001". New sequential suffixes are added again when the output is built.
                Dim dicw As New Dictionary(Of String, String)
                For Each Kvp As KeyValuePair(Of String, String) In gdict421
                    If Not dicw.ContainsKey(Strings.Split(Kvp.Key, "_連番")(0)) Then
                        dicw.Add(Strings.Split(Kvp.Key, "_連番")(0), Kvp.Value)
                    End If
                Next
                gdict421 = dicw

                Trace.WriteLine(DateTime.Now.ToString("0-6 yyyy/MM/dd/ HH:mm:ss:fff"))

                dic.ValueSet(gdic設定, "歩掛年月", gstr歩掛年月)

                dic.ValueSet(gdic設定, "発注者マスター名", 発注者マスター名)

                ' A missing 基準単価 is tolerated only for the two editing modes. Other modes show the
                ' message, set tankahyoresult to "cancel" and 失敗理由 in dicNet, and return True
                ' without running anything else.
                If String.IsNullOrEmpty(_str基準単価) Then
                    Select Case gstrMode
                        Case "追加データ編集", "構成データ編集"
                        Case Else
                            MessageBox.Show(String.Format("歩掛年月：{0}の基準単価のデータがありません。", gstr歩掛年月) & vbCrLf & "メンテナンスが正常に出来ているか確認してください。", "施工パッケージエラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            If dicNet.ContainsKey("tankahyoresult") Then
                                dicNet("tankahyoresult") = "cancel"
                            Else
                                dicNet.Add("tankahyoresult", "cancel")
                            End If
                            If dicNet.ContainsKey("失敗理由") Then
                                dicNet("失敗理由") = String.Format("歩掛年月：{0}の基準単価のデータがありません。", gstr歩掛年月)
                            Else
                                dicNet.Add("失敗理由", String.Format("歩掛年月：{0}の基準単価のデータがありません。", gstr歩掛年月))
                            End If
                            Return True
                    End Select
                End If

                If _intdebug = 1 Then
                    MessageBox.Show("1-3  " & gintProKubu)
                End If

                If IsNothing(gintProKubu) = False Then
                    If dicNet.ContainsKey("prokubu") = False Then
                        dic.ValueSet(dicNet, "prokubu", gintProKubu)
                    End If
                End If
                Dim プログラムモード判定 As New H2Classes_Classes.プログラムモード判定()

                ' Only ever sets gblnEH公土研 to True. A False result leaves any earlier value in
                ' place.
                If プログラムモード判定.EH判定(gintProKubu, "") Then
                    gblnEH公土研 = True
                End If
                ' The Tokyo handling runs only when the 東京都_条件対応表 key already exists, the program
                ' is EH, and the applied standard is "EH東京都". A missing key just gets an empty
                ' dictionary. In that case the priority settings are reloaded, here from gdic設定
                ' rather than dicNet. gintMode_EH東京土木 is -2 unless automatic posting is set to
                ' "する_東京都様式", which gives -1.
                If gdic設定.ContainsKey("東京都_条件対応表") = False Then
                    gdic設定.Add("東京都_条件対応表", New Dictionary(Of String, Object))
                Else

                    If gblnEH公土研 Then
                        If gdic設定("適用基準単価") = "EH東京都" Then

                            gstr条件_発注者 = "東京都"

                            If Not IsNothing(Global_Variable) AndAlso Global_Variable.dicパラメータセンタ_優先順.Count > 0 Then

                                dicパラメータセンタ設定_優先順 = Global_Variable.dicパラメータセンタ_優先順

                            Else

                                If gdic設定.ContainsKey("パラメータセンタ設定_優先順") Then
                                    dic.dicserializeReverce(0, dicパラメータセンタ設定_優先順, gdic設定("パラメータセンタ設定_優先順"))
                                End If
                            End If

                            gintMode_EH東京土木 = -2
                            If dicパラメータセンタ設定_優先順.Count > 0 Then
                                If dic.valueGet2(dicパラメータセンタ設定_優先順, "自動計上設定[,]積上単価表とマスターの直接照合による自動計上機能") = "する_東京都様式" Then
                                    gintMode_EH東京土木 = -1
                                End If

                            End If

                        End If
                    End If

                End If

                Trace.WriteLine(DateTime.Now.ToString("0-7 yyyy/MM/dd/ HH:mm:ss:fff"))

                dic設定のチェック(gdic設定, strMasterDB_Name)
                If _intdebug = 1 Then
                    MessageBox.Show("1-4")
                End If


                ' T040_0 is a tab-separated record whose M900 field is itself a parameter list.
                ' Its "情報化施工" switch decides the ICT wording and marks the function as set per
                ' table. Without T040_0, the ＩＣＴ活用 wording is used.
                If gdicT040.ContainsKey("T040_0") AndAlso skData.PrmGet(skData.PrmGet(gdicT040("T040_0"), "M900", vbTab), "情報化施工") = "する" Then
                    gstrＩＣＴ活用文字列 = "情報化施工"
                    dic.ValueSet(gdic設定, "情報化施工機能使用フラグ", "単価表ごとに指定")
                Else
                    gstrＩＣＴ活用文字列 = "ＩＣＴ活用"
                End If
                ' The protection object is created once and shared through the application
                ' properties, so later calls reuse the same instance.
                If Global_Protect Is Nothing Then
                    Application.Current.Properties("protect") = SkProtection.SkProtection.SkProtection_GI.Instance
                    Global_Protect = CType(Application.Current.Properties("protect"), Global.SkProtection.SkProtection.SkProtection_GI)
                End If
                ' The program variables likewise (the condition window reads their Program_Kubu, set below).
                If Global_Variable Is Nothing Then
                    Application.Current.Properties("variable") = New H2Classes.Model.Global_Variable
                    Global_Variable = CType(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
                End If
                If Not IsNothing(Global_Protect) Then
                    ' Both values are read from dicNet with 0 as the fallback argument.
                    Global_Protect.ProKihon = dic.ValueGet(dicNet, "ProKihon", 0)
                    Global_Protect.ProKubu = dic.ValueGet(dicNet, "prokubu", 0)

                End If
                If Not IsNothing(Global_Variable) Then
                    Global_Variable.Program_Kubu = gintProKubu
                    Global_Variable.CS_Hyoujyun = ""
                    Global_Variable.BackgroundColor_Label = Global_Variable.BackgroundColor_Label
                    Global_Variable.BackgroundColor_NormalTabItem = Global_Variable.BackgroundColor_NormalTabItem
                    Global_Variable.BackgroundColor_SelectedTabItem = Global_Variable.BackgroundColor_SelectedTabItem
                    Global_Variable.BackgroundColor_WindowBase = Global_Variable.BackgroundColor_WindowBase
                    Global_Variable.BackgroundColor_WindowButtonPannel = Global_Variable.BackgroundColor_WindowButtonPannel

                End If

                If _intdebug = 1 Then
                    MessageBox.Show("3")
                End If


                ' Only CSV text with a "鏡" section is converted. A copy is passed as input and
                ' _strCSV receives the converted text.
                If String.IsNullOrWhiteSpace(skData.PrmGet(_strCSV, "鏡")) = False Then
                    Dim csv1 As String = _strCSV
                    Dim VM_ As New ViewModel_Jacic
                    VM_.変換正規化To物調_CSV(csv1, _strCSV, glstsp_Keisu)
                End If

                Trace.WriteLine(DateTime.Now.ToString("0-4 yyyy/MM/dd/ HH:mm:ss:fff"))


                Dim str工種別 As String = ""
                ' (20) declares 21 elements, 0 to 20. The same array and str工種別 are passed for
                ' every CSV line after glstsp_Keisu is emptied, so the list is rebuilt from the
                ' current _strCSV alone.
                Dim intJyoutaiKeyWordArray(20) As Integer
                glstsp_Keisu.Clear()
                For Each strLine4 As String In Split(_strCSV, vbCrLf)
                    jyokenJido.条件追加(intJyoutaiKeyWordArray, strLine4, str工種別, glstsp_Keisu, gdic発注者別_基準単価, gdic設定("適用基準単価"))
                Next


#Region "連携"
                _strErr = _strErr & ",4"
                ' Later string work on the master name expects a string, so Nothing becomes "".
                If strMasterDB_Name Is Nothing Then
                    strMasterDB_Name = ""
                End If

                ' The editing and maintenance modes return here without building the output
                ' dictionary. 構成データ編集 copies its own item dictionary into dicNet before returning.
                If gstrMode = "基準単価編集" Or gstrMode = "基準単価保守" Then
                    Return 基準単価編集(dicNet, gstrMode)
                ElseIf gstrMode = "構成データ編集" Then
                    Global_Protect.ProKubu = dic.ValueGet(dicNet, "prokubu", 0)
                    Dim result構成データ編集 As Boolean = 構成データ編集(dicKomoku, _str追加構成)
                    dic.dicCopy(dicNet, dicKomoku)
                    Return result構成データ編集
                Else
                    Dim ViewModel_Hosyu_Jyoken As New ViewModel_Hosyu_Jyoken
                    Dim glst_Model_CSVData As New List(Of SP_CsvPlus)
                    If _intdebug = 1 Then
                        MessageBox.Show("4")
                    End If

                    If gstrMode = "追加データ編集" Then
                        If _intdebug = 1 Then
                            MessageBox.Show("4-1")
                        End If

                        ' A serialized 施工パッケージ設定 in dicNet overrides the applied base-price table
                        ' for both gdic設定 and the master name used by 追加データ編集.
                        If String.IsNullOrWhiteSpace(dic.ValueGet(dicNet, "施工パッケージ設定", "")) = False Then
                            Dim dic施工パッケージ設定 As New Dictionary(Of String, Object)
                            dic.dicserializeReverce(0, dic施工パッケージ設定, dic.ValueGet(dicNet, "施工パッケージ設定", ""))
                            dic.ValueSet(gdic設定, "適用基準単価", dic.ValueGet(dic施工パッケージ設定, "適用基準単価", ""))

                            strMasterDB_Name = dic.ValueGet(dic施工パッケージ設定, "適用基準単価", "")

                        End If
                        Global_Protect.ProKubu = dic.ValueGet(dicNet, "prokubu", 0)
                        If _intdebug = 1 Then
                            MessageBox.Show("追加データ編集①")

                        End If
                        Dim result As Boolean = 追加データ編集(gstrMode, glst_Model_CSVData, dicKomoku, strHatutyuCode, strKenbetuSiyoKubun, gdic設定, dicNet)
                        dic.dicCopy(dicNet, dicKomoku)
                        Return result
                    Else

                        ' This requires gdicT040 to hold "T040_0". A missing key throws
                        ' KeyNotFoundException into the generic handler.
                        gstr単価表コード = skData.PrmGet(gdicT040("T040_0"), "A001", vbTab)
                        dic.ValueSet(gdic設定, "単価表コード", gstr単価表コード)
                        ' The first "|" item of the flag supplies the attribute names. Each listed
                        ' name is then checked against the table code. On a prefix match, every
                        ' 引継ぎ条件 value has the 変更前 text replaced by the 変更後 text. An empty 単価コード
                        ' matches every table, because StartsWith("") is True.
                        Dim 案_切直し() As String = skData.ParameterCenter属性名配列(Split(gdic設定("条件選択名変更一覧機能使用フラグ"), "|")(0))
                        If 案_切直し IsNot Nothing AndAlso String.IsNullOrWhiteSpace(案_切直し(0)) = False Then
                            For Each strName As String In Split(gdic設定("条件選択名変更一覧機能使用フラグ"), "|")
                                Dim 単価コード As String = skData.ParameterCenter値取出(gdic設定("歩掛年月"), strName, 案_切直し, "コード")
                                If gstr単価表コード.StartsWith(単価コード) Then
                                    Dim 単価名前 As String = skData.ParameterCenter値取出(gdic設定("歩掛年月"), strName, 案_切直し, "変更前")
                                    Dim 単価名後 As String = skData.ParameterCenter値取出(gdic設定("歩掛年月"), strName, 案_切直し, "変更後")

                                    Dim dic引継ぎ条件_変更前後_仮 As New Dictionary(Of String, String)
                                    dic.dicCopy(dic引継ぎ条件_変更前後_仮, gdicHikitugiJyoken)
                                    For Each kvp As KeyValuePair(Of String, String) In dic引継ぎ条件_変更前後_仮
                                        gdicHikitugiJyoken(kvp.Key) = skData.skReplace(kvp.Value, 単価名前, 単価名後)
                                    Next

                                End If
                            Next

                        End If
                        If intFlg = 1 Then
                            gstr支給品費設定 = "支給品費"
                        End If

                        ' gdic設定 is replaced by the returned dictionary, so anything read from it
                        ' afterwards reflects the detail list.
                        gdic設定 = jyokenJido.Yomikomi_SekoP_Meisai_明細一覧(gdicT040, gdic設定)


                        ''''広島県でpdf対応の項目の設定
                        If gstr条件_発注者 = "広島県" Then
                            Dim dicPdf明細一覧 As New Dictionary(Of String, Object)
                            If gdic設定.ContainsKey("DicPdf明細一覧") Then
                                dicPdf明細一覧 = gdic設定("DicPdf明細一覧")
                            End If

                            ' For 下層路盤 tables, the loss rate comes after "ロス率:" in a matching
                            ' detail's 規格. For example, "全仕上り厚150 ロス率:0.3" gives "0.3", and
                            ' "ロス率:0.3mm" is not numeric and gives "0.27". With no details, "0.27"
                            ' is used. If details exist but none match, the value is left unset,
                            ' and a later match overwrites an earlier one.
                            If VM.下層路盤_判定(gstr単価表コード) Then
                                If dicPdf明細一覧.Count > 0 Then
                                    For Each kvp As KeyValuePair(Of String, Object) In dicPdf明細一覧
                                        If TypeOf kvp.Value Is Dictionary(Of String, Object) AndAlso kvp.Value.count > 2 Then
                                            Dim dic_明細 As Dictionary(Of String, Object) = kvp.Value
                                            If dic_明細.ContainsKey("名称") AndAlso dic_明細("名称").contains("路盤材単価") = True _
                                                AndAlso dic_明細.ContainsKey("規格") AndAlso (dic_明細("規格").contains("全仕上り厚") = True And dic_明細("規格").contains("ロス率:") = True) Then

                                                Dim strRosseritu As String = dic_明細("規格")

                                                If Split(strRosseritu, "ロス率:").Count > 1 AndAlso IsNumeric(Split(strRosseritu, "ロス率:")(1)) Then
                                                    dic.ValueSet(gdic設定, "路盤材ロス率", Split(strRosseritu, "ロス率:")(1))
                                                Else
                                                    dic.ValueSet(gdic設定, "路盤材ロス率", "0.27")

                                                End If

                                            End If
                                        End If
                                    Next

                                Else
                                    dic.ValueSet(gdic設定, "路盤材ロス率", "0.27")

                                End If
                            End If

                            If VM.舗装締固め密度_判定(gstr単価表コード) Then
                                Dim 締固めの注釈あり As String = ""
                                For Each kvp As KeyValuePair(Of String, Object) In dicPdf明細一覧
                                    If TypeOf kvp.Value Is Dictionary(Of String, Object) AndAlso kvp.Value.count > 2 Then
                                        Dim dic_明細 As Dictionary(Of String, Object) = kvp.Value
                                        If dic_明細.ContainsKey("名称") AndAlso dic_明細("名称").contains("アスファルト混合物単価") = True _
                                            AndAlso dic_明細.ContainsKey("規格") AndAlso (dic_明細("規格").contains("1層当り平均仕上り厚(mm)") = True And dic_明細("規格").contains("1000*締固め後密度") = True) Then
                                            Dim strRosseritu As String = dic_明細("規格")
                                            締固めの注釈あり = "有効"
                                        End If
                                    End If
                                Next

                                Dim strPdf条件 As String = skData.PrmGet(skData.PrmGet(gdicT040("T040_0"), "M900", vbTab), "pdf条件")
                                ' AndAlso binds tighter than OrElse, so this reads as: a
                                ' compaction note exists, or (pdf条件 is blank and 歩掛年月 is on or
                                ' after 2017-04-01). DateTime.Parse runs only when there is no
                                ' note and pdf条件 is blank.
                                If String.IsNullOrWhiteSpace(締固めの注釈あり) = False OrElse String.IsNullOrWhiteSpace(strPdf条件) AndAlso DateTime.Parse(gdic設定("歩掛年月"), japan) >= New DateTime(2017, 4, 1) Then
                                    Dim H2_SP_DataClass As New H2_SP_Data()
                                    Dim dic締固め後密度 As New Dictionary(Of String, String)
                                    Dim dic締固め後密度_条件 As New Dictionary(Of String, String)
                                    dic締固め後密度 = H2_SP_DataClass.施工P2017_締固め後密度()
                                    ' Keeps the densities whose key starts with the table code,
                                    ' keyed by the second "_" segment. Two matches with the same
                                    ' segment, or one equal to a fixed "各種" key below, make Add
                                    ' throw.
                                    For Each Kvp As KeyValuePair(Of String, String) In dic締固め後密度
                                        If Kvp.Key.StartsWith(gstr単価表コード) Then
                                            dic締固め後密度_条件.Add(Strings.Split(Kvp.Key, "_")(1), Kvp.Value)
                                        End If
                                    Next

                                    ' Each fixed range maps to its midpoint. For example,
                                    ' 2.00–2.10 t/m3 maps to 2.05. The Double is converted to the
                                    ' dictionary's String type.
                                    dic締固め後密度_条件.Add("各種(1.90以上2.00t/m3未満)", 1.95)
                                    dic締固め後密度_条件.Add("各種(2.00以上2.10t/m3未満)", 2.05)
                                    dic締固め後密度_条件.Add("各種(2.10以上2.20t/m3未満)", 2.15)
                                    dic締固め後密度_条件.Add("各種(2.20以上2.30t/m3未満)", 2.25)
                                    dic締固め後密度_条件.Add("各種(2.30以上2.40t/m3未満)", 2.35)
                                    dic締固め後密度_条件.Add("各種(2.40以上2.50t/m3未満)", 2.45)
                                    dic.ValueSet(gdic設定, "締固め後密度", dic締固め後密度_条件)

                                End If

                            End If

                        End If

                        Trace.WriteLine(DateTime.Now.ToString("0-6 yyyy/MM/dd/ HH:mm:ss:fff"))

                        _strErr = _strErr & ",5"

                        Renkei_単価表編集準備(dic歩掛, dic発注者別_基準単価_施工_残置, _
                                        glst_Model_CSVData, _
                                        strMasterDB_Name, gdic設定)

                        '2015.8.31
                        Dim dicT055_A001_短縮なしコード As New Dictionary(Of String, String)
                        ' In H2 mode, each T055 record's A001 is passed through kisotikan and
                        ' コード_先頭3バイト削除 and written back. Records with a blank A001 are kept
                        ' unchanged.
                        If gblnH2Mode Then
                            For Each Kvp As KeyValuePair(Of String, String) In gdicT055
                                Dim strA001_コード As String = skData.PrmGet(Kvp.Value, "A001")
                                Dim strA001_コード_2 As String = ""
                                If String.IsNullOrWhiteSpace(strA001_コード) = False Then
                                    strA001_コード_2 = VM.kisotikan(strA001_コード)
                                    strA001_コード_2 = VM.コード_先頭3バイト削除(strA001_コード_2)
                                    dicT055_A001_短縮なしコード.Add(Kvp.Key, skData.PrmSet(Kvp.Value, "A001=" & strA001_コード_2))
                                Else

                                    dicT055_A001_短縮なしコード.Add(Kvp.Key, Kvp.Value)
                                End If

                            Next
                            gdicT055 = dicT055_A001_短縮なしコード
                        End If

                        ' Contains("広島") covers every applied standard with that text. Program
                        ' class 19 shows quoted prices and reads the pdf reference price from
                        ' M900. Other classes hide them. Every other standard uses the normal
                        ' display.
                        If (gdic設定("適用基準単価") IsNot Nothing AndAlso TypeOf gdic設定("適用基準単価") Is String AndAlso gdic設定("適用基準単価").Contains("広島")) Then


                            Select Case gintProKubu
                                Case 19
                                    gint登録単価表示 = TorokuTankaHyoji.広島見積単価
                                    gstrpdf登録単価参照 = skData.PrmGet(skData.PrmGet(gdicT040("T040_0"), "M900", vbTab), "pdf参照単価")
                                Case Else
                                    gint登録単価表示 = TorokuTankaHyoji.広島非表示
                                    gstrpdf登録単価参照 = Nothing
                            End Select
                        Else
                            gint登録単価表示 = TorokuTankaHyoji.標準
                            gstrpdf登録単価参照 = Nothing
                        End If


                        Trace.WriteLine(DateTime.Now.ToString("0-7 yyyy/MM/dd/ HH:mm:ss:fff"))

                        If renkeiret = 0 Then
                            ' Sets strKeisanMode, which later becomes tankahyoresult and decides
                            ' whether 条件開始行 is kept.
                            Renkei_実行(strKeisanMode, strMasterDB_Name)

                            Dim strpdf条件 As String = skData.PrmGet(skData.PrmGet(gdicT040("T040_0"), "M900", vbTab), "pdf条件")
                            ' For 広島市, "全ての費用" in pdf条件 is rewritten as "全て計上". The change is
                            ' written back through both nesting levels: pdf条件 into M900, then M900
                            ' into the T040_0 record.
                            If gdic設定("適用基準単価") = "広島市" AndAlso strpdf条件.Contains("全ての費用") Then

                                Dim strM900 As String = skData.PrmGet(gdicT040("T040_0"), "M900", vbTab)
                                strpdf条件 = skData.KeywordHenkanToWord(skData.skReplace(strpdf条件, "全ての費用", "全て計上"))
                                strM900 = skData.PrmSet(strM900, "pdf条件=" & strpdf条件)
                                gdicT040("T040_0") = skData.PrmSet(gdicT040("T040_0"), "M900=" & strM900, vbTab)
                            End If

                        End If

                        Dim intGamenNo As String = gintGamenNo

                        ' From here dicKomoku is built with Add, so any key added twice, including
                        ' keys copied from the global dictionaries below, throws ArgumentException
                        ' into the handler.
                        If gbln変更更新 = True Then
                            dicKomoku.Add("更新", "あり")
                        Else
                            dicKomoku.Add("更新", "なし")
                        End If

                        dicKomoku.Add("prokubu", gintProKubu)
                        dicKomoku.Add("標準mdb", gstr標準mdb)

                        'ユーザーmdb
                        dicKomoku.Add("ﾕｰｻﾞｰmdb", gstrﾕｰｻﾞｰmdb)

                        dicKomoku.Add("支給品費設定", gstr支給品費設定)

                        dicKomoku.Add("ProKiniri", gintProKiniri)

                        dicKomoku.Add("ProJidoSekisan", gintProJidoSekisan)


                        dicKomoku.Add("mode", gintSyanaiMode)
                        dicKomoku.Add("mitumorihyoji", gintMitumjoriHyoji)
                        If String.IsNullOrWhiteSpace(strMasterDB_Name) = False Then
                            dicKomoku.Add("発注者", strMasterDB_Name)
                        End If
                        dicKomoku.Add("条件_発注者", gdic設定("条件_発注者"))
                        dicKomoku.Add("県別仕様区分", 県別仕様区分)
                        dicKomoku.Add("発注者マスター名", 発注者マスター名)
                        dicKomoku.Add("名称表示", gint名称表示)
                        dicKomoku.Add("規格表示", gint規格表示)

                        Dim 施工パッケージ設定_w As New Dictionary(Of String, Object)

                        dic.dicserializeReverce(0, 施工パッケージ設定_w, _str施工パッケージ設定)
                        ' 条件開始行 survives in the package settings only for "chikan" results that
                        ' have a start row in gdic設定. Otherwise it is removed. The settings are
                        ' then serialized back into _str施工パッケージ設定.
                        If strKeisanMode = "chikan" And gdic設定.ContainsKey("条件開始行") Then
                            If 施工パッケージ設定_w.ContainsKey("条件開始行") Then
                                施工パッケージ設定_w("条件開始行") = gdic設定("条件開始行")
                            Else
                                施工パッケージ設定_w.Add("条件開始行", gdic設定("条件開始行"))
                            End If
                        Else
                            If 施工パッケージ設定_w.ContainsKey("条件開始行") Then
                                施工パッケージ設定_w.Remove("条件開始行")
                            End If

                        End If
                        ''' 施工パッケージ_基準単価はgdic設定に保存している場合がある
                        dic.ValueSet(施工パッケージ設定_w, "適用基準単価", gdic設定("適用基準単価"))
                        dic.dicserialize(0, 施工パッケージ設定_w, _str施工パッケージ設定)

                        If gdic設定.ContainsKey("更新パラメータ") Then
                            dicKomoku.Add("更新パラメータ", gdic設定("更新パラメータ"))
                        End If

                        dicKomoku.Add("パラメータセンタ設定_優先順", _strパラメータセンタ設定_優先順)
                        dicKomoku.Add("追加コンボリスト", _str追加コンボリスト)
                        dicKomoku.Add("基準単価", _str基準単価)
                        dicKomoku.Add("置換コード", _str置換コード)
                        dicKomoku.Add("基準単価編集", _str基準単価_編集)
                        '<2014.6.3>積上計上区分
                        dicKomoku.Add("明細ユーザー集計区分", _Str明細ユーザー集計区分)
                        dicKomoku.Add("県土木部単価", gdic設定("県土木部単価"))
                        dicKomoku.Add("tankahyogamen", gintGamenNo)

                        If gdic設定.ContainsKey("計算設定_端数処理") Then
                            dicKomoku.Add("計算設定_端数処理", gdic設定("計算設定_端数処理"))
                        End If


                        If gdic設定.ContainsKey("表題単価端数処理") Then
                            dicKomoku.Add("表題単価端数処理", gdic設定("表題単価端数処理"))
                        End If
                        If gdic設定.ContainsKey("明細単価端数処理") Then
                            dicKomoku.Add("明細単価端数処理", gdic設定("明細単価端数処理"))
                        End If
                        dicKomoku.Add("タイヤ損耗費引継", _dic設定ワーク("タイヤ損耗費引継"))
                        dicKomoku.Add("夜間割増引継", _dic設定ワーク("夜間割増引継"))


                        For Each kvp As KeyValuePair(Of String, String) In gdicKeisan

                            dicKomoku.Add(kvp.Key, kvp.Value)

                        Next

                        If gdic設定.ContainsKey("条件自動設定") Then
                            dicKomoku.Add("条件自動設定", gdic設定("条件自動設定"))
                        End If

                        Dim str自動積み上げ As String = ""
                        If gdic設定.ContainsKey("自動積み上げ") Then
                            str自動積み上げ = gdic設定("自動積み上げ")
                        End If
                        dicKomoku.Add("自動積み上げ", str自動積み上げ)
                        dicKomoku.Add("jyoukensentaku", gintjyoukensentaku)
                        dicKomoku.Add("autotan", gintautotan)
                        _strErr = _strErr & ",6"
                        dicKomoku.Add("歩掛年月", gstr歩掛年月)
                        dicKomoku.Add("jyoukentab", gintjyoukentab)
                        ' Removes the "施工P条件名対応" label and trims the rest. For example, "施工P条件名対応
                        ' abc" gives "abc". Nothing gives a single space.
                        If Not IsNothing(_str施工P条件名対応) Then
                            If _str施工P条件名対応.Contains("施工P条件名対応") Then
                                dicKomoku.Add("施工P条件名対応", skData.skReplace(_str施工P条件名対応, "施工P条件名対応", " ").Trim)
                            Else
                                dicKomoku.Add("施工P条件名対応", _str施工P条件名対応.Trim)
                            End If
                        Else
                            dicKomoku.Add("施工P条件名対応", " ")
                        End If


                        dicKomoku.Add("csv+", _strCSV追加)
                        dicKomoku.Add("csv", _strCSV)
                        dicKomoku.Add("keyword", _strキーワード)

                        ' Only non-empty entries get a number. For example, values "a", "", "b"
                        ' give GAKU_001 and GAKU_002.
                        int連番 = 0
                        For Each Kvp As KeyValuePair(Of String, String) In gdicGakusyu
                            If Kvp.Value <> "" Then
                                int連番 = int連番 + 1
                                dicKomoku.Add("GAKU_" & Format(int連番, "000"), Kvp.Key & vbTab & Kvp.Value)
                            End If
                        Next
                        ' A011 and A012 of T040_0 are overwritten with M900's 積上名称 and 積上規格 before
                        ' the T040 records are copied out.
                        Dim strM900_W As String = skData.PrmGet(gdicT040("T040_0"), "M900", vbTab)
                        gdicT040("T040_0") = skData.PrmSet(gdicT040("T040_0"), "A011=" & skData.PrmGet(strM900_W, "積上名称"), vbTab)
                        gdicT040("T040_0") = skData.PrmSet(gdicT040("T040_0"), "A012=" & skData.PrmGet(strM900_W, "積上規格"), vbTab)
                        For Each Kvp As KeyValuePair(Of String, String) In gdicT040
                            Dim str1 As String = Kvp.Value

                            dicKomoku.Add(Kvp.Key, str1)
                        Next
                        ' An empty A001 makes Substring(0, 1) throw ArgumentOutOfRangeException,
                        ' which the ArgumentException handler catches.
                        For Each Kvp As KeyValuePair(Of String, String) In gdicT041
                            Dim strA001_ As String = skData.PrmGet(Kvp.Value, "A001", vbTab).Trim
                            Dim strA001_2 As String = VM.コード_先頭3バイト付加(strA001_.Substring(0, 1), strA001_)
                            Dim str1 As String = skData.PrmSet(Kvp.Value, "A001=" & strA001_2, vbTab)
                            dicKomoku.Add(Kvp.Key, str1)
                        Next


                        For Each Kvp As KeyValuePair(Of String, String) In dic発注者別_基準単価_施工_残置
                            dicKomoku.Add(Kvp.Key, Kvp.Value)
                        Next

                        Dim int置換ｶｳﾝﾄ As Integer = 0
                        ' T420 entries marked "_置換" in A011 are left out. The count takes the
                        ' numeric second segment of the last copied key in enumeration order; for
                        ' example, "T420_005" gives 5. Replacement entries from gdicGakusyu are
                        ' then numbered from the next value.
                        For Each Kvp As KeyValuePair(Of String, String) In gdict420
                            If skData.PrmGet(Kvp.Value, "A011", vbTab).Contains("_置換") = False Then
                                dicKomoku.Add(Kvp.Key, Kvp.Value)
                                int置換ｶｳﾝﾄ = Strings.Split(Kvp.Key, "_")(1)
                            End If
                        Next

                        Dim StrMath As New SkClasses.Common.SkStringMath.SkStringMath


                        For Each Kvp As KeyValuePair(Of String, String) In gdicGakusyu
                            If Kvp.Key.Contains("_置換") Then
                                int置換ｶｳﾝﾄ = int置換ｶｳﾝﾄ + 1
                                Dim str置換_入力条件 As String = ""
                                sp.t423_Data_New(str置換_入力条件)
                                str置換_入力条件 = skData.PrmSet(str置換_入力条件, "A011=" & Kvp.Key, vbTab)
                                str置換_入力条件 = skData.PrmSet(str置換_入力条件, "M900=" & Kvp.Value, vbTab)
                                dicKomoku.Add("T420_" & StrMath.StrSuti("D3", int置換ｶｳﾝﾄ), str置換_入力条件)
                            End If
                        Next

                        Dim str421 As String = ""
                        Dim str421_Value As String = ""
                        int連番 = 0
                        For Each Kvp As KeyValuePair(Of String, String) In gdict421

                            str421_Value = Kvp.Value


                            ' T055 and T010 keys are renamed to T421, and any other key is kept as
                            ' is.
                            If Strings.InStr(Kvp.Key, "T055") > 0 Then
                                str421 = skData.skReplace(Kvp.Key, "T055", "T421")
                            ElseIf Strings.InStr(Kvp.Key, "T010") > 0 Then
                                str421 = skData.skReplace(Kvp.Key, "T010", "T421")

                            Else
                                str421 = Kvp.Key
                                str421_Value = Kvp.Value

                            End If
                            '置換コード編集
                            If skData.PrmGet(Kvp.Value, "A010", vbTab).Length >= 4 Then

                                ' When characters 3–4 of A010 are "置換", the first T040 record
                                ' whose SPKubun equals the first two characters supplies its
                                ' SPKijyun_Code to this record's M900. For example, A010 "01置換"
                                ' looks for SPKubun "01".
                                If skData.PrmGet(Kvp.Value, "A010", vbTab).Substring(2, 2) = "置換" Then

                                    For Each Kvp1 As KeyValuePair(Of String, String) In gdicT040
                                        Dim strM9001 As String = skData.PrmGet(Kvp1.Value, "M900", vbTab)
                                        If skData.PrmGet(strM9001, "SPKubun") = skData.PrmGet(Kvp.Value, "A010", vbTab).Substring(0, 2) Then

                                            Dim strM900_ As String = skData.PrmGet(str421_Value, "M900", vbTab)

                                            strM900_ = skData.PrmSet(strM900_, "SPKijyun_Code=" & skData.PrmGet(strM9001, "SPKijyun_Code"))

                                            str421_Value = skData.PrmSet(str421_Value, "M900=" & strM900_, vbTab)
                                            Exit For
                                        End If
                                    Next

                                End If
                            End If


                            int連番 = int連番 + 1
                            ' The running number restores unique keys after the earlier collapse.
                            ' For example, the third entry becomes "T421_…_連番003".
                            dicKomoku.Add(str421 & "_連番" & Format(int連番, "000"), str421_Value)
                        Next

                        For Each Kvp As KeyValuePair(Of String, String) In gdict423
                            dicKomoku.Add(Kvp.Key, Kvp.Value)
                        Next

                        For Each Kvp As KeyValuePair(Of String, String) In gdict424
                            dicKomoku.Add(Kvp.Key, Kvp.Value)
                        Next

                        For Each Kvp As KeyValuePair(Of String, String) In gdict427
                            dicKomoku.Add(Kvp.Key, Kvp.Value)
                        Next

                        int連番 = 0
                        For Each Kvp As KeyValuePair(Of String, String) In gdicSelecteditiran
                            If Kvp.Key <> "" Then
                                Dim str521 As String = ""
                                str521 = skData.PrmSet(str521, "A010=" & Kvp.Key, vbTab)
                                str521 = skData.PrmSet(str521, "A011=" & Kvp.Value, vbTab)
                                int連番 = int連番 + 1
                                dicKomoku.Add("t521_" & Format(int連番, "000"), str521)
                            End If
                        Next
                        int連番 = 0

                        ' When a condition selection is set, the held-back conditions become t523
                        ' rows. Otherwise learned conditions are used only when gintgakusyujoken
                        ' is on. Both start at t523_001 because int連番 was reset.
                        If gintjyoukensentaku <> 0 Then
                            For Each Kvp As KeyValuePair(Of String, String) In dicHikinokoshijyoken
                                If Kvp.Key <> "" Then
                                    Dim str523 As String = ""
                                    str523 = skData.PrmSet(str523, "A010=" & Kvp.Key, vbTab)
                                    str523 = skData.PrmSet(str523, "A011=" & Kvp.Value, vbTab)
                                    int連番 = int連番 + 1
                                    dicKomoku.Add("t523_" & Format(int連番, "000"), str523)
                                End If
                            Next
                        Else
                            If gintgakusyujoken Then
                                If String.IsNullOrWhiteSpace(_strgakusyujyoken) Then
                                    dicKomoku.Add("学習条件", "")
                                Else
                                    dicKomoku.Add("学習条件", _strgakusyujyoken)
                                End If

                                For Each Kvp As KeyValuePair(Of String, String) In gdicSelectedJoken
                                    If Kvp.Key <> "" Then
                                        Dim str523 As String = ""
                                        str523 = skData.PrmSet(str523, "A010=" & Kvp.Key, vbTab)
                                        str523 = skData.PrmSet(str523, "A011=" & Kvp.Value, vbTab)
                                        int連番 = int連番 + 1
                                        dicKomoku.Add("t523_" & Format(int連番, "000"), str523)
                                    End If
                                Next
                            End If
                        End If
                        ' The selected conditions are consumed once per call. Finally clears them
                        ' again on error paths.
                        gdicSelectedJoken.Clear()
                        For Each Kvp As KeyValuePair(Of String, String) In dic歩掛

                            dicKomoku.Add(Kvp.Key, Kvp.Value)
                        Next


                        _strErr = _strErr & ",7"

                        If gblnH2Mode Then
                            dic.ValueSet(dicKomoku, "L000", gdic設定("L000"))
                            dic.ValueSet(dicKomoku, "L001", gdic設定("L001"))
                            dic.ValueSet(dicKomoku, "L002", gdic設定("L002"))
                            dic.ValueSet(dicKomoku, "M900", gdic設定("M900"))
                            dic.ValueSet(dicKomoku, "対象年度", gdic設定("対象年度"))
                            dic.ValueSet(dicKomoku, "タイプ", gdic設定("タイプ"))
                        End If

                        dic.ValueSet(dicKomoku, "失敗理由", gstr失敗理由)

                        ' Holds the result Renkei_実行 wrote into strKeisanMode.
                        dicKomoku.Add("tankahyoresult", strKeisanMode)


                        ' For recalculation, the replacement info and the quotation price message
                        ' are joined with CRLF. For example, "A" and "B" give "A"+CRLF+"B", and
                        ' only "B" gives "B".
                        If gstrMode = "再計算" Then
                            Dim strSaiKeisanMessage As String = ""
                            If gstrSaiKeisanOkikaeInfo IsNot Nothing Then
                                strSaiKeisanMessage = gstrSaiKeisanOkikaeInfo
                            End If

                            If String.IsNullOrWhiteSpace(gstrSaiKeisanMitumoriTanka) = False Then
                                If String.IsNullOrWhiteSpace(strSaiKeisanMessage) = False Then
                                    strSaiKeisanMessage = strSaiKeisanMessage & vbCrLf & gstrSaiKeisanMitumoriTanka
                                Else
                                    strSaiKeisanMessage = gstrSaiKeisanMitumoriTanka
                                End If

                            End If
                            dicKomoku.Add("saikeisanmessage", strSaiKeisanMessage)
                        End If

                        ' The caller's variable now refers to dicKomoku. Entries of the original
                        ' dicNet survive only where they were copied above.
                        dicNet = dicKomoku

                        filelog.Append(gstrMode & "_終了," & DateTime.Now & "," & DateTime.Now.Millisecond & " [" & gstr単価表コード & "]", EventLogEntryType.Warning, 1)

                        Return True
                    End If
                End If
#End Region
            End If

        Catch ex_arg As ArgumentException
            ' Both texts are converted to full width before comparing, so half-width ﾊﾟｯｹｰｼﾞ in
            ' the pattern matches either width in the exception message.
            If gstrMode = "再計算" AndAlso Strings.StrConv(ex_arg.Message, VbStrConv.Wide).Contains(StrConv("施工ﾊﾟｯｹｰｼﾞ単価表は再作成が必要です。", VbStrConv.Wide)) Then

                ' The saved Master search's 読込ERR text is appended to the message. When the
                ' quotation price check failed with a message, that message is appended instead.
                Dim str読込ERR As String = skData.PrmGet(dic.ValueGet(gdic設定, "Master検索", ""), "読込ERR")

                If gblnSaiKeisanMitumoriTankaNG Then
                    If String.IsNullOrWhiteSpace(gstrSaiKeisanMitumoriTanka) = False Then
                        str読込ERR = gstrSaiKeisanMitumoriTanka
                    End If
                End If

                If dicNet.ContainsKey("saikeisanmessage") Then
                    dicNet("saikeisanmessage") = "施工パッケージは再作成が必要です。" & str読込ERR
                Else
                    dicNet.Add("saikeisanmessage", "施工パッケージは再作成が必要です。" & str読込ERR)
                End If
                ' EH programs with 更新区分 "2" log only to file and report success. A failed
                ' quotation check with a message also returns True without writing the event log.
                If gblnEH公土研 AndAlso gdic設定.ContainsKey("更新区分") AndAlso gdic設定("更新区分") = "2" Then
                    myFilelog.Append(ex_arg.Message, EventLogEntryType.Warning, 1)

                    Return True
                ElseIf gblnSaiKeisanMitumoriTankaNG AndAlso String.IsNullOrWhiteSpace(gstrSaiKeisanMitumoriTanka) = False Then
                    Return True
                End If
            Else
                MessageBox.Show(ex_arg.Message, "Renkei_err")

            End If

            myEventlog.WriteEntry(ex_arg.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex_arg.Message, EventLogEntryType.Warning, 1)

            ' Any other ArgumentException is logged and returns False, unless a quotation price
            ' message exists, in which case it returns True.
            If String.IsNullOrWhiteSpace(gstrSaiKeisanMitumoriTanka) = False Then
                Return True
            Else

                Return False
            End If


        Catch ex As Exception
            ' Shows the progress markers in _strErr with the message and logs the stack trace, so
            ' the failing stage can be found from the log.
            MessageBox.Show(ex.Message, "Renkei_err" & ":" & _strErr)

            myEventlog.WriteEntry(_strErr & ":" & ex.StackTrace, EventLogEntryType.Warning, 1)
            myFilelog.Append(_strErr & ":" & ex.StackTrace, EventLogEntryType.Warning, 1)
            Return False

        Finally
            ' Runs on every exit, including early Returns such as "Tanka", so the
            ' quotation-failure flag and selected conditions never carry over to the next call.
            gblnSaiKeisanMitumoriTankaNG = False
            If Not gdicSelectedJoken Is Nothing Then
                gdicSelectedJoken.Clear()
            End If

        End Try


    End Function
#End Region

End Class

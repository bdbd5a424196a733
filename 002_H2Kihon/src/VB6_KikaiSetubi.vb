' Exposes two COM-callable entry points that take their parameters and return their results
' through a Scripting.Dictionary. Show_HasuuSyori reads the mode, the title-total flag and the
' level counts from the dictionary. It then loads the calculation-setting header from the Data
' entry or builds a default one, and fills in missing rows through New計算設定AddForEH (modes 3, 9,
' 15, 18) or New計算設定Add (all other modes) before showing an editing dialog. When the dialog is
' accepted, it copies total settings with 計算設定整合, moves the pipe-fitter correction values back
' into the dictionary and saves the header through KeisanSettei_LoadAndSave. GokeiHasuDispKoshin
' relabels the N-level total rows before the dialog and restores their labels afterwards, so its
' two calls must bracket the dialog. Calc_HasuuSyori hands the dictionary to HasuKeisan, and both
' entry points share the event log and file log kept in the WPF application's Properties.
Imports System.Runtime.InteropServices
Imports SkClasses.Common.SkLog
Imports H2Classes

''' <summary>
''' The class is registered for COM with the three GUIDs below, and COM clients find the class, its
''' default interface and its event interface by these values. Changing any of them breaks clients
''' already bound to them.
''' </summary>
<ComClass(VB6_KikaiSetubi.ClassId, VB6_KikaiSetubi.InterfaceId, VB6_KikaiSetubi.EventsId)> _
Public Class VB6_KikaiSetubi

    Public Const ClassId As String = "e93e3957-a0f1-410d-b1a6-bf93138ed1bd"
    Public Const InterfaceId As String = "96fe31f3-f2d3-4f8b-b8d2-79acfc8a87e2"
    Public Const EventsId As String = "b5bbcb04-5ac8-41f2-b316-8b0861f1a22a"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        ' COM creation needs a public constructor with no parameters. This one does nothing beyond
        ' the base constructor.
        MyBase.New()
    End Sub

    ''' <summary>
    ''' 単位未満表示
    ''' </summary>
    ''' <param name="sdicPrm"></param>
    ''' <returns></returns>
    Public Function Show_HasuuSyori(ByRef sdicPrm As Scripting.Dictionary) As Boolean

        'SQL Server用
        Dim objSKEventLog As New SkClasses.Common.SkLog.SKEventLog() 'イベントログファイル
        ' This line runs outside the Try block, so it needs a running WPF Application. A new event
        ' log object replaces any earlier one on every call, while the file log below is stored
        ' only when the application has none yet.
        System.Windows.Application.Current.Properties("eventlog") = objSKEventLog 'イベントログ情報をAppに保持

        ' A file log object is configured on each call with the path from Global_Variable and
        ' Shift_JIS encoding.
        Dim objSKFileLog = New SkClasses.Common.SkLog.SKFileLog() 'ファイルログファイル
        objSKFileLog.strLogFile = Model.Global_Variable.GetLogFilePath() 'ログファイル名設定
        objSKFileLog.textEncoding = System.Text.Encoding.GetEncoding("shift_jis") 'ASCII   
        ' Once a file log is stored, later calls leave it in place, so the first stored log's path
        ' stays in effect for the whole application.
        If System.Windows.Application.Current.Properties("filelog") Is Nothing Then
            System.Windows.Application.Current.Properties("filelog") = objSKFileLog
        End If

        '出力モード設定(整数)
        Dim ProKubunMode As Integer
        '表題合計用かどうか設定
        Dim BoolDaimoku As Boolean = False

        '内訳階層用初期化
        Dim intMaxLevelCyoko As Integer = 0
        '共通仮設用初期化
        Dim intMaxLevelKeihi As Integer = 0

        '補正率用初期化
        Dim strHoseiritsu As String = Nothing
        ' These two strings carry the pipe-fitter correction values from the dictionary into
        ' temporary rows and, after the dialog, back into the dictionary.
        Dim strHosei_Hasu As String = Nothing

        ' Returns False when Data cannot be read, when no header results, or on any exception.
        ' Otherwise it returns True, whether the dialog was accepted or cancelled.
        Try
            ' One loader instance both reads the header before the dialog and saves it afterwards,
            ' and both calls take the dictionary's Data entry.
            Dim KeisanSetteiLoad_ = New KeisanSettei_LoadAndSave()

            With sdicPrm
                ' A missing or non-numeric ProKubu gives mode 0, which falls into the Case Else
                ' branch below.
                If .Exists("ProKubu") Then
                    ' A numeric value is converted implicitly to Integer on assignment; for
                    ' example, a string "9" becomes mode 9.
                    If IsNumeric(.Item("ProKubu")) Then
                        '出力モードを設定
                        ProKubunMode = .Item("ProKubu")
                    Else
                        ProKubunMode = 0
                    End If
                Else
                    ProKubunMode = 0
                End If

                ' Only the exact text 表題合計金額端数処理 turns on the title-total flag. Any other value,
                ' or no モード key, leaves it False.
                If .Exists("モード") Then
                    If .Item("モード") = "表題合計金額端数処理" Then
                        BoolDaimoku = True
                    Else
                        BoolDaimoku = False
                    End If
                Else
                    intMaxLevelCyoko = 0
                End If

                If .Exists("内訳_階層数") Then
                    ' Integer or Short values are taken directly. Anything else goes through
                    ' Integer.TryParse on its string form, so "2" gives 2, while "2.5" or "abc"
                    ' gives 0.
                    If TypeOf .Item("内訳_階層数") Is Integer OrElse
                        TypeOf .Item("内訳_階層数") Is Short Then

                        intMaxLevelCyoko = .Item("内訳_階層数")
                    Else
                        '数値以外が入っている場合は0を代入
                        If Not Integer.TryParse(.Item("内訳_階層数"), intMaxLevelCyoko) Then
                            intMaxLevelCyoko = 0
                        End If
                    End If
                Else
                    intMaxLevelCyoko = 0
                End If

                ' Follows the same rules as the 内訳_階層数 value above. This count labels the 共通仮設費
                ' rows in GokeiHasuDispKoshin, where -1 selects the last-level captions.
                If .Exists("内訳_共通仮設費_階層数") Then
                    If TypeOf .Item("内訳_共通仮設費_階層数") Is Integer OrElse
                        TypeOf .Item("内訳_共通仮設費_階層数") Is Short Then

                        intMaxLevelKeihi = .Item("内訳_共通仮設費_階層数")
                    Else
                        '数値以外が入っている場合は0を代入
                        If Not Integer.TryParse(.Item("内訳_共通仮設費_階層数"), intMaxLevelKeihi) Then
                            intMaxLevelKeihi = 0
                        End If
                    End If
                Else
                    intMaxLevelKeihi = 0
                End If

                '始めに計算設定を構成する
                Dim recRow_KeisanSettei_Header1 As Model.Row_KeisanSettei_Header
                ' Modes 3, 9, 15 and 18 take the title path with New計算設定AddForEH. Every other
                ' mode, including the default 0, takes the detail path with New計算設定Add.
                Select Case ProKubunMode
                    Case 3, 9, 15, 18   '表題の単価と金額の場合
                        ' Scripting.Dictionary returns Empty for a missing key (and adds the key),
                        ' and Trim turns that into an empty string. So a missing or blank Data
                        ' entry builds a default header instead of reading one.
                        If Trim(.Item("Data")) = "" Then
                            recRow_KeisanSettei_Header1 = New Model.Row_KeisanSettei_Header
                            Dim lstKeisanSettei_Meisai As New List(Of Model.Row_KeisanSettei_Meisai)
                            ' The default header uses ID 100000000 and zero for 設計書No, 積算No and
                            ' 階層ID, with one row for the 施工Ｐ title unit rounding. New計算設定AddForEH
                            ' then adds the rest.
                            recRow_KeisanSettei_Header1.計算設定ID = 100000000
                            recRow_KeisanSettei_Header1.設計書No = 0
                            recRow_KeisanSettei_Header1.積算No = 0
                            recRow_KeisanSettei_Header1.階層ID = 0

                            Dim row_KeisanSettei_Meisai1 As New Model.Row_KeisanSettei_Meisai
                            row_KeisanSettei_Meisai1.分類１ = "単位当たり金額端数処理"
                            row_KeisanSettei_Meisai1.分類２ = "施工ﾊﾟｯｹｰｼﾞ単価表"
                            row_KeisanSettei_Meisai1.名称_ID = "施工Ｐ_表題_単位当たり_端数処理"
                            lstKeisanSettei_Meisai.Add(row_KeisanSettei_Meisai1)
                            recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1 = lstKeisanSettei_Meisai
                        Else
                            '計算設定を読み込む
                            If KeisanSetteiLoad_.Keisansetei_Read_Main(.Item("Data"), recRow_KeisanSettei_Header1) = False Then
                                Windows.MessageBox.Show("パラメータの形式が正しくありません。")
                                .Item("ErrorMessage") = "パラメータの形式が正しくありません。"
                                Return False
                            End If
                        End If
                        '計算設定を構成する
                        New計算設定AddForEH(recRow_KeisanSettei_Header1)

                        ' The N-level total rows exist only after New計算設定AddForEH has run, so this
                        ' relabelling must come after it. ModeLoad True turns their 分類２ into level
                        ' captions for the dialog.
                        If BoolDaimoku = True Then
                            GokeiHasuDispKoshin(recRow_KeisanSettei_Header1, True, intMaxLevelCyoko, intMaxLevelKeihi)
                        End If
                    Case Else   '単位未満表示
                        If Trim(.Item("Data")) = "" Then
                            ' The default header for the detail path uses the same IDs as above,
                            ' with five rows: detail unit-price rounding for 内訳, 標準単価表, 特別単価表 and
                            ' 機械運転, and 被集計率 rounding.
                            recRow_KeisanSettei_Header1 = New Model.Row_KeisanSettei_Header
                            Dim lstKeisanSettei_Meisai As New List(Of Model.Row_KeisanSettei_Meisai)
                            recRow_KeisanSettei_Header1.計算設定ID = 100000000
                            recRow_KeisanSettei_Header1.設計書No = 0
                            recRow_KeisanSettei_Header1.積算No = 0
                            recRow_KeisanSettei_Header1.階層ID = 0

                            Dim row_KeisanSettei_Meisai1 As New Model.Row_KeisanSettei_Meisai
                            row_KeisanSettei_Meisai1.分類１ = "明細単価端数処理"
                            row_KeisanSettei_Meisai1.分類２ = "内訳"
                            row_KeisanSettei_Meisai1.名称_ID = "内訳_明細_単価_端数処理"

                            Dim row_KeisanSettei_Meisai2 As New Model.Row_KeisanSettei_Meisai
                            row_KeisanSettei_Meisai2.分類１ = "明細単価端数処理"
                            row_KeisanSettei_Meisai2.分類２ = "標準単価表"
                            row_KeisanSettei_Meisai2.名称_ID = "標準単価表_明細_単価_端数処理"

                            Dim row_KeisanSettei_Meisai3 As New Model.Row_KeisanSettei_Meisai
                            row_KeisanSettei_Meisai3.分類１ = "明細単価端数処理"
                            row_KeisanSettei_Meisai3.分類２ = "特別単価表"
                            row_KeisanSettei_Meisai3.名称_ID = "特別単価表_明細_単価_端数処理"

                            Dim row_KeisanSettei_Meisai4 As New Model.Row_KeisanSettei_Meisai
                            row_KeisanSettei_Meisai4.分類１ = "明細単価端数処理"
                            row_KeisanSettei_Meisai4.分類２ = "機械運転"
                            row_KeisanSettei_Meisai4.名称_ID = "機械運転_明細_単価_端数処理"

                            Dim row_KeisanSettei_Meisai5 As New Model.Row_KeisanSettei_Meisai
                            row_KeisanSettei_Meisai5.分類１ = "被集計率計算端数処理"
                            row_KeisanSettei_Meisai5.分類２ = "被集計率"
                            row_KeisanSettei_Meisai5.名称_ID = "被集計率計算端数処理"
                            ' The rows are added in order 1 to 5, and New計算設定Add later inserts its
                            ' own missing rows in front of them.
                            lstKeisanSettei_Meisai.Add(row_KeisanSettei_Meisai1)
                            lstKeisanSettei_Meisai.Add(row_KeisanSettei_Meisai2)
                            lstKeisanSettei_Meisai.Add(row_KeisanSettei_Meisai3)
                            lstKeisanSettei_Meisai.Add(row_KeisanSettei_Meisai4)
                            lstKeisanSettei_Meisai.Add(row_KeisanSettei_Meisai5)
                            recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1 = lstKeisanSettei_Meisai
                        Else
                            '計算設定を読み込む
                            If KeisanSetteiLoad_.Keisansetei_Read_Main(.Item("Data"), recRow_KeisanSettei_Header1) = False Then
                                Windows.MessageBox.Show("パラメータの形式が正しくありません。")
                                .Item("ErrorMessage") = "パラメータの形式が正しくありません。"
                                Return False
                            End If
                        End If
                        '計算設定を構成する
                        New計算設定Add(recRow_KeisanSettei_Header1)
                End Select

                ' Guards the dialog and the later list updates against a header that is still
                ' Nothing. The message and ErrorMessage text here differ from those on the
                ' read-failure path.
                If recRow_KeisanSettei_Header1 Is Nothing Then

                    Windows.MessageBox.Show("予期しないエラー")
                    .Item("ErrorMessage") = "予期しないエラー"
                    Return False
                End If

                ' Outside title-total mode, two temporary rows carry the pipe-fitter correction
                ' rate and its rounding into the dialog. They are taken out again after the
                ' dialog, so their values return through the dictionary and are not saved with the
                ' header.
                If BoolDaimoku = False Then
                    '労務費 配管工
                    '補正率
                    If .Exists("労務費_配管工_補正率") Then
                        '0.04から4%へ変換
                        strHoseiritsu = .Item("労務費_配管工_補正率")
                        Dim dblHosei As Decimal

                        ' Only a value that parses as Decimal and equals exactly 0.04 is shown as
                        ' "4%". For example, "0.04" becomes "4%", while "0.05" or "abc" passes to
                        ' the dialog unchanged.
                        If Not String.IsNullOrWhiteSpace(strHoseiritsu) AndAlso
                           Decimal.TryParse(strHoseiritsu, dblHosei) Then

                            If dblHosei = 0.04 Then
                                strHoseiritsu = "4%"
                            End If
                        End If
                    Else
                        ' A missing key gives an empty setting value rather than Nothing.
                        strHoseiritsu = String.Empty
                    End If
                    Dim recRow_KeisanSettei_Meisai_Ut As New Model.Row_KeisanSettei_Meisai
                    recRow_KeisanSettei_Meisai_Ut.分類１ = "配管工の労務単価補正"
                    recRow_KeisanSettei_Meisai_Ut.分類２ = "補正率"
                    recRow_KeisanSettei_Meisai_Ut.名称_ID = "労務費_配管工_補正率"
                    recRow_KeisanSettei_Meisai_Ut.設定値 = strHoseiritsu
                    '補正 端数処理
                    If .Exists("労務費_配管工_補正端数処理") Then
                        ' The rounding value is copied as it is, with no conversion.
                        strHosei_Hasu = .Item("労務費_配管工_補正端数処理")
                    Else
                        strHosei_Hasu = String.Empty
                    End If
                    Dim recRow_KeisanSettei_Meisai_Os As New Model.Row_KeisanSettei_Meisai
                    recRow_KeisanSettei_Meisai_Os.分類１ = "配管工の労務単価補正"
                    recRow_KeisanSettei_Meisai_Os.分類２ = "端数処理"
                    recRow_KeisanSettei_Meisai_Os.名称_ID = "労務費_配管工_補正端数処理"
                    recRow_KeisanSettei_Meisai_Os.設定値 = strHosei_Hasu

                    ' Both rows go at the end of the list, after any rows the helper methods
                    ' inserted.
                    recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.Add(recRow_KeisanSettei_Meisai_Ut)
                    recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.Add(recRow_KeisanSettei_Meisai_Os)
                Else

                End If

                ' The dialog receives the header object itself, the mode and the flag. Edits are
                ' read back from its view model's header, not from the local variable.
                Dim frm_001 = New Kihon_View_KeisanSettei_HasuuSyori_Kikaisetsubi(recRow_KeisanSettei_Header1,
                                                                                  ProKubunMode,
                                                                                  BoolDaimoku
                                                                                  )

                ' ShowDialog returns a nullable Boolean, so only an explicit True runs the update
                ' and the save. A cancel or close skips both, but the method still returns True.
                If frm_001.ShowDialog = True Then
                    計算設定整合(frm_001.currentVM.Row_KeisanSettei_Header)
                    ' In title-total mode, the pipe-fitter rows were never added, so only the
                    ' relabelling is needed.
                    If BoolDaimoku = True Then
                        'ダイアログで指定された内容を記録用レコードに転記する
                        GokeiHasuDispKoshin(frm_001.currentVM.Row_KeisanSettei_Header, False, intMaxLevelCyoko, intMaxLevelKeihi)
                    Else
                        '補正端数処理格納用の変数
                        Dim recRow_KeisanSettei_Meisai_Ut_Hosei As Model.Row_KeisanSettei_Meisai = Nothing
                        ' These keep the matched rows so they can be removed after the loop.
                        ' Removing them inside For Each would change the list during enumeration
                        ' and throw.
                        Dim recRow_KeisanSettei_Meisai_Os_Hasu As Model.Row_KeisanSettei_Meisai = Nothing
                        With frm_001.currentVM.Row_KeisanSettei_Header
                            '補正 率と端数処理
                            For Each ROW_Meisai In .Row_KeisanSettei_Meisai1
                                ' Rows are matched by 名称_ID. If an ID appears more than once, the
                                ' dictionary is updated for every match, but only the last match
                                ' is removed.
                                Select Case ROW_Meisai.名称_ID
                                    Case "労務費_配管工_補正率"
                                        recRow_KeisanSettei_Meisai_Ut_Hosei = ROW_Meisai
                                        '4%の場合でも0.04を返すように変換
                                        If String.IsNullOrWhiteSpace(recRow_KeisanSettei_Meisai_Ut_Hosei.設定値) Then
                                            strHoseiritsu = String.Empty
                                        Else
                                            If recRow_KeisanSettei_Meisai_Ut_Hosei.設定値.Trim().EndsWith("%") _
                                           OrElse recRow_KeisanSettei_Meisai_Ut_Hosei.設定値.Trim().EndsWith("％") Then

                                                Dim dblValue As Decimal
                                                If Decimal.TryParse(recRow_KeisanSettei_Meisai_Ut_Hosei.設定値.Trim().TrimEnd("%"c, "％"c), dblValue) Then
                                                    ' The division is done in Double, so the result text
                                                    ' comes from Double.ToString under the current
                                                    ' culture.
                                                    Dim dblResult As Double = dblValue / 100.0
                                                    strHoseiritsu = dblResult.ToString()
                                                Else
                                                    strHoseiritsu = String.Empty
                                                End If
                                            ElseIf IsNumeric(recRow_KeisanSettei_Meisai_Ut_Hosei.設定値.Trim()) Then
                                                ' The trimmed text is stored as it is, so its
                                                ' formatting, for example "0.040", is kept.
                                                strHoseiritsu = recRow_KeisanSettei_Meisai_Ut_Hosei.設定値.Trim()
                                            Else
                                                strHoseiritsu = String.Empty
                                            End If
                                        End If
                                        '辞書の更新
                                        If sdicPrm.Exists("労務費_配管工_補正率") Then
                                            sdicPrm.Item("労務費_配管工_補正率") = strHoseiritsu
                                        Else
                                            sdicPrm.Add("労務費_配管工_補正率", strHoseiritsu)
                                        End If
                                    Case "労務費_配管工_補正端数処理"
                                        recRow_KeisanSettei_Meisai_Os_Hasu = ROW_Meisai
                                        '辞書の更新
                                        If sdicPrm.Exists("労務費_配管工_補正端数処理") Then
                                            ' The rounding value goes back unchanged, including an
                                            ' empty string.
                                            sdicPrm.Item("労務費_配管工_補正端数処理") = recRow_KeisanSettei_Meisai_Os_Hasu.設定値
                                        Else
                                            sdicPrm.Add("労務費_配管工_補正端数処理",
                                                        recRow_KeisanSettei_Meisai_Os_Hasu.設定値
                                                        )
                                        End If
                                End Select
                            Next

                            ' Removing the temporary rows keeps the pipe-fitter values out of the
                            ' saved calculation settings; those values travel only through the
                            ' dictionary.
                            If recRow_KeisanSettei_Meisai_Ut_Hosei IsNot Nothing Then
                                frm_001.currentVM.Row_KeisanSettei_Header.Row_KeisanSettei_Meisai1.Remove(recRow_KeisanSettei_Meisai_Ut_Hosei)
                            End If

                            If recRow_KeisanSettei_Meisai_Os_Hasu IsNot Nothing Then
                                frm_001.currentVM.Row_KeisanSettei_Header.Row_KeisanSettei_Meisai1.Remove(recRow_KeisanSettei_Meisai_Os_Hasu)
                            End If
                        End With
                    End If

                    '計算設定を保存
                    KeisanSetteiLoad_.Keisansetei_Hozon_Main(.Item("Data"), frm_001.currentVM.Row_KeisanSettei_Header)
                End If

                ' The dialog is disposed on both the accepted and the cancelled paths, but not
                ' when an exception is thrown before this line.
                frm_001.Dispose()

                Return True

            End With

        Catch ex As Exception

            ' Any exception shows its full text, including the stack trace, and returns False.
            ' Unlike the read-failure path, ErrorMessage is not set here.
            Windows.MessageBox.Show(ex.ToString)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' For 内訳 and then 内訳_共通仮設費, finds the first row named &lt;name&gt;_表題_合計_端数処理 and copies its
    ''' 設定値 into the first &lt;name&gt;_含右大_N階層 and &lt;name&gt;_左大_N階層 total rows. For example,
    ''' 内訳_表題_合計_端数処理 holding X gives both 内訳 N-level rows X. A missing source skips that name, and
    ''' a missing target is skipped on its own.
    ''' </summary>
    Private Sub 計算設定整合(ByRef Row_KeisainSetteiHeader As Model.Row_KeisanSettei_Header)
        Try
            '内訳_表題_合計_端数処理  有の場合
            '内訳_含右大_N階層_表題_合計_端数処理,　内訳_左大_N階層_表題_合計_端数処理 に同じ内容を転記する。 有無を問わず

            Dim rowFrom As Model.Row_KeisanSettei_Meisai
            Dim rowTo As Model.Row_KeisanSettei_Meisai
            With Row_KeisainSetteiHeader.Row_KeisanSettei_Meisai1
                For Each NameText In {"内訳", "内訳_共通仮設費"}
                    Dim NameIDMotoTable = NameText + "_表題_合計_端数処理"
                    ' The lambda captures NameIDMotoTable, which is declared inside the loop, so
                    ' each pass searches with its own ID.
                    rowFrom = .Where(Function(a) a.名称_ID = NameIDMotoTable).FirstOrDefault

                    If rowFrom IsNot Nothing Then

                        Dim NameIDDaiDaicho = NameText + "_含右大_N階層_表題_合計_端数処理"
                        rowTo = .Where(Function(a) a.名称_ID = NameIDDaiDaicho).FirstOrDefault

                        If rowTo IsNot Nothing Then
                            If rowTo.設定値 IsNot rowFrom.設定値 Then
                                rowTo.設定値 = rowFrom.設定値
                            End If
                        End If

                        Dim NameIDSyoDaicho = NameText + "_左大_N階層_表題_合計_端数処理"
                        rowTo = .Where(Function(a) a.名称_ID = NameIDSyoDaicho).FirstOrDefault

                        If rowTo IsNot Nothing Then
                            If rowTo.設定値 IsNot rowFrom.設定値 Then
                                rowTo.設定値 = rowFrom.設定値
                            End If
                        End If
                    End If

                Next

            End With

        Catch ex As Exception
            ' Rethrows the exception unchanged so that Show_HasuuSyori's handler reports it.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Makes sure the detail-path header holds every row the dialog expects and fixes the 分類２ of
    ''' some existing 共通仮設費 rows. New total, unit-amount and rental rows are collected first and
    ''' inserted at the front in one step, while new 週休２日 rows are collected separately and appended
    ''' at the end. Nothing happens when the header or its row list is Nothing.
    ''' </summary>
    Private Sub New計算設定Add(ByRef recRow_KeisanSettei_Header1 As Model.Row_KeisanSettei_Header)

        If recRow_KeisanSettei_Header1 Is Nothing OrElse
            recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1 Is Nothing Then Exit Sub

        '準備
        Dim NameIDtext As String
        Dim recRow_KeisanSettei_Meisai As Model.Row_KeisanSettei_Meisai
        ' Collects the new rows that are inserted at the front of the list.
        Dim Row_KeisanSettei_Meisai_Tj As New List(Of Model.Row_KeisanSettei_Meisai)
        ' Collects the new 週休２日 rows that are appended at the end of the list.
        Dim Row_KeisanSettei_Meisai_Tt As New List(Of Model.Row_KeisanSettei_Meisai)

        ''
        ''+--------------------------------------+
        ''| 内訳_端数●_表題_合計_端数処理 この位置で調査
        ''+==============+=================+=====+==================+====+====+
        ''| 名称_ID      | 内訳_表題_合計_端数処理 | 有 |
        ''+--------------+-----------------+-----+------------------+----+----+
        ''| 設定値       | -               |

        'テーブルに内訳_表題_合計_端数処理を追加
        For Each NameText In {"内訳", "内訳_共通仮設費"}
            NameIDtext = NameText & "_表題_合計_端数処理"

            recRow_KeisanSettei_Meisai = recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.Where(
            Function(a) a.名称_ID = NameIDtext).FirstOrDefault
            If recRow_KeisanSettei_Meisai Is Nothing Then
                Dim row_KeisanSettei_Meisai1 As New Model.Row_KeisanSettei_Meisai
                row_KeisanSettei_Meisai1.分類１ = "合計金額端数処理"
                If NameText.Contains("共通仮設費") Then
                    row_KeisanSettei_Meisai1.分類２ = "内訳　共通費（各種積上げ）"
                Else
                    row_KeisanSettei_Meisai1.分類２ = NameText
                End If
                row_KeisanSettei_Meisai1.名称_ID = NameIDtext
                Row_KeisanSettei_Meisai_Tj.Add(row_KeisanSettei_Meisai1)
            ElseIf recRow_KeisanSettei_Meisai.名称_ID = "内訳_共通仮設費_表題_合計_端数処理" Then
                recRow_KeisanSettei_Meisai.分類２ = "内訳　共通費（各種積上げ）"

            End If
        Next

        For Each NameText In {"内訳_共通仮設費"}
            NameIDtext = NameText & "_明細_単価_端数処理"

            recRow_KeisanSettei_Meisai = recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.Where(
            Function(a) a.名称_ID = NameIDtext).FirstOrDefault
            If recRow_KeisanSettei_Meisai Is Nothing Then
                Dim row_KeisanSettei_Meisai1 As New Model.Row_KeisanSettei_Meisai
                row_KeisanSettei_Meisai1.分類１ = "明細単価端数処理"
                If NameText.Contains("共通仮設費") Then
                    row_KeisanSettei_Meisai1.分類２ = "内訳　共通費（各種積上げ）"
                Else
                    row_KeisanSettei_Meisai1.分類２ = NameText
                End If
                row_KeisanSettei_Meisai1.名称_ID = NameIDtext
                Row_KeisanSettei_Meisai_Tj.Add(row_KeisanSettei_Meisai1)
            Else
                If NameText.Contains("共通仮設費") Then
                    ' AndAlso binds tighter than OrElse. So the label is replaced when it is
                    ' Nothing or differs from the standard text, and it is left alone only when it
                    ' already matches.
                    If recRow_KeisanSettei_Meisai.分類２ IsNot Nothing AndAlso
                        recRow_KeisanSettei_Meisai.分類２ <> "内訳　共通費（各種積上げ）" OrElse
                        recRow_KeisanSettei_Meisai.分類２ Is Nothing Then
                        recRow_KeisanSettei_Meisai.分類２ = "内訳　共通費（各種積上げ）"
                    End If
                Else
                    recRow_KeisanSettei_Meisai.分類２ = NameText

                End If

            End If
        Next

        ' Removes every row whose 名称_ID ends with _表題_単位当り_端数処理, spelled with 当り. Rows still in
        ' the local buffer are untouched, because the buffer is inserted only later.
        recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.RemoveAll(
         Function(a) a.名称_ID.EndsWith("_表題_単位当り_端数処理"))

        ''
        ''+--------------------------------------+
        ''| 単位当り金額 この位置で調査
        ''+==============+=================+======+==================+------------------+-------------------+
        ''| 名称_ID      | 標準単価表_表題_単位当たり_端数処理 | 施工Ｐ_表題_単位当たり_端数処理 | 複合単価表_表題_単位当たり_端数処理 |
        ''| 名称         | -               | -                | -                | 　　　　　　　＊ | DBに登録せず
        ''+--------------+-----------------+------------------+------------------+
        ''| 設定値       | -               | -                | -                |
        ''+--------------+-----------------+------------------+------------------+

        For Each NameText In {"標準単価表", "特別単価表", "機械運転"}
            ' Each of 標準単価表, 特別単価表 and 機械運転 gets a title unit-amount row labelled with its own
            ' name when the row is missing. Existing rows are not changed.
            NameIDtext = NameText & "_表題_単位当たり_端数処理"

            recRow_KeisanSettei_Meisai = recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.Where(
            Function(a) a.名称_ID = NameIDtext).FirstOrDefault
            If recRow_KeisanSettei_Meisai Is Nothing Then
                Dim row_KeisanSettei_Meisai1 As New Model.Row_KeisanSettei_Meisai
                row_KeisanSettei_Meisai1.分類１ = "単位当たり金額端数処理"
                row_KeisanSettei_Meisai1.分類２ = NameText
                row_KeisanSettei_Meisai1.名称_ID = NameIDtext
                Row_KeisanSettei_Meisai_Tj.Add(row_KeisanSettei_Meisai1)
            End If
        Next

        ' The 施工Ｐ row is handled on its own because its 分類２ text differs from the ID prefix.
        NameIDtext = "施工Ｐ_表題_単位当たり_端数処理"
        recRow_KeisanSettei_Meisai = recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.Where(
            Function(a) a.名称_ID = NameIDtext).FirstOrDefault
        If recRow_KeisanSettei_Meisai Is Nothing Then
            Dim row_KeisanSettei_Meisai1 As New Model.Row_KeisanSettei_Meisai
            row_KeisanSettei_Meisai1.分類１ = "単位当たり金額端数処理"
            row_KeisanSettei_Meisai1.分類２ = "施工ﾊﾟｯｹｰｼﾞ単価表"
            row_KeisanSettei_Meisai1.名称_ID = NameIDtext
            Row_KeisanSettei_Meisai_Tj.Add(row_KeisanSettei_Meisai1)
        End If

        NameIDtext = "複合単価表_表題_単位当たり_端数処理"
        recRow_KeisanSettei_Meisai = recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.Where(
            Function(a) a.名称_ID = NameIDtext).FirstOrDefault
        If recRow_KeisanSettei_Meisai Is Nothing Then
            Dim row_KeisanSettei_Meisai1 As New Model.Row_KeisanSettei_Meisai
            row_KeisanSettei_Meisai1.分類１ = "単位当たり金額端数処理"
            '分類２
            '内訳・共通仮設費
            '標準単価表ー明細
            '施工Ｐー単価表
            '標準単価表ー明細
            '千円単位
            '特別単価表
            '機械運転
            '標準単価表-明細の単価表

            row_KeisanSettei_Meisai1.分類２ = "標準単価表-明細の単価表"
            row_KeisanSettei_Meisai1.名称_ID = NameIDtext
            Row_KeisanSettei_Meisai_Tj.Add(row_KeisanSettei_Meisai1)
        End If

        '内訳新章で追加
        NameIDtext = "施工Ｐ_明細_単価_端数処理"
        ' When missing, the 施工Ｐ detail unit-price row is added with the 施工ﾊﾟｯｹｰｼﾞ単価表 label.
        recRow_KeisanSettei_Meisai = recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.Where(
            Function(a) a.名称_ID = NameIDtext).FirstOrDefault
        If recRow_KeisanSettei_Meisai Is Nothing Then
            Dim row_KeisanSettei_Meisai1 As New Model.Row_KeisanSettei_Meisai
            row_KeisanSettei_Meisai1.分類１ = "明細単価端数処理"
            row_KeisanSettei_Meisai1.分類２ = "施工ﾊﾟｯｹｰｼﾞ単価表"
            row_KeisanSettei_Meisai1.名称_ID = NameIDtext
            Row_KeisanSettei_Meisai_Tj.Add(row_KeisanSettei_Meisai1)
        End If


        ''+--------------------------------------+
        ''| 賃料系の項目
        ''+--------------------------------------+
        For Each NameText In {"内訳", "内訳_共通仮設費", "標準単価表", "施工Ｐ", "特別単価表", "機械運転"}
            ' For example, 施工Ｐ gives 施工Ｐ_賃料_明細_単価_端数処理 labelled 施工ﾊﾟｯｹｰｼﾞ単価表（賃料）, and 標準単価表 gives
            ' a row labelled 標準単価表（賃料）. Among existing rental rows, only the 共通仮設費 one has its
            ' label reset.
            NameIDtext = NameText & "_賃料_明細_単価_端数処理"
            recRow_KeisanSettei_Meisai = recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.Where(
                Function(a) a.名称_ID = NameIDtext).FirstOrDefault

            If recRow_KeisanSettei_Meisai Is Nothing Then
                Dim row_KeisanSettei_Meisai1 As New Model.Row_KeisanSettei_Meisai
                row_KeisanSettei_Meisai1.分類１ = "明細単価端数処理"
                If NameText = "施工Ｐ" Then
                    row_KeisanSettei_Meisai1.分類２ = "施工ﾊﾟｯｹｰｼﾞ単価表（賃料）"
                ElseIf NameText = "内訳_共通仮設費" Then
                    row_KeisanSettei_Meisai1.分類２ = "内訳　共通費（各種積上げ）（賃料）"
                Else
                    row_KeisanSettei_Meisai1.分類２ = NameText & "（賃料）"
                End If

                row_KeisanSettei_Meisai1.名称_ID = NameIDtext
                Row_KeisanSettei_Meisai_Tj.Add(row_KeisanSettei_Meisai1)
            Else
                If NameIDtext = "内訳_共通仮設費_賃料_明細_単価_端数処理" AndAlso
                    recRow_KeisanSettei_Meisai.分類２ <> "内訳　共通費（各種積上げ）（賃料）" Then
                    recRow_KeisanSettei_Meisai.分類２ = "内訳　共通費（各種積上げ）（賃料）"
                End If
            End If
        Next


        If Row_KeisanSettei_Meisai_Tj.Count > 0 Then
            ' InsertRange(0) keeps the collection order. The new rows therefore come first:
            ' totals, 共通仮設費 detail unit price, title unit amounts, 施工Ｐ detail, then rentals.
            recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.InsertRange(0, Row_KeisanSettei_Meisai_Tj)
        End If

        Try
            '週休２日対応　労務費、市場単価、土木工事標準単価，機械経費　処理追加
            For Each NameText In {"労務費", "機械経費_賃料", "市場単価", "土木工事標準単価"}

                '単価端数処理()
                NameIDtext = "週休２日_" + NameText + "_端数処理"
                recRow_KeisanSettei_Meisai = recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.Where(
                                            Function(a) a.名称_ID = NameIDtext).FirstOrDefault

                If recRow_KeisanSettei_Meisai Is Nothing Then
                    Dim row_KeisanSettei_Meisai1 As New Model.Row_KeisanSettei_Meisai
                    row_KeisanSettei_Meisai1.名称_ID = NameIDtext
                    With row_KeisanSettei_Meisai1
                        If NameText = "機械経費_賃料" Then
                            .分類１ = "週休２日の補正端数処理"
                            .分類２ = "機械経費（賃料）"
                            .名称_表示用 = NameText
                            .名称 = "週休２日の補正端数処理_機械経費（賃料）"
                        Else
                            .分類１ = "週休２日の補正端数処理"
                            .分類２ = NameText
                            .名称_表示用 = NameText
                            .名称 = "週休２日の補正端数処理_" & NameText
                        End If
                        ' Only this method sets 設定区分 on new 週休２日 rows; New計算設定AddForEH leaves it
                        ' unset.
                        .設定区分 = "週休２日の補正端数処理"
                    End With
                    Row_KeisanSettei_Meisai_Tt.Add(row_KeisanSettei_Meisai1)

                End If

            Next

            If Row_KeisanSettei_Meisai_Tt.Count > 0 Then
                ' These rows are appended after the front insert, so they end up last in the list.
                recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.AddRange(Row_KeisanSettei_Meisai_Tt)
            End If

        Catch ex As Exception
            Throw

        Finally

            ' Clearing the local buffer does not remove the rows from the header, because AddRange
            ' has already copied the references into the header's list.
            If Row_KeisanSettei_Meisai_Tt IsNot Nothing Then
                Row_KeisanSettei_Meisai_Tt.Clear()
                Row_KeisanSettei_Meisai_Tt = Nothing
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Title-path counterpart of New計算設定Add. It adds any missing 標準単価表 and 特別単価表 title unit-amount
    ''' rows at the front and missing 週休２日 rows at the end. It also adds the four N-level total rows
    ''' that GokeiHasuDispKoshin and 計算設定整合 work on. Nothing happens when the header or its list is
    ''' Nothing.
    ''' </summary>
    Private Sub New計算設定AddForEH(ByRef recRow_KeisanSettei_Header1 As Model.Row_KeisanSettei_Header)

        If recRow_KeisanSettei_Header1 Is Nothing OrElse
            recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1 Is Nothing Then Exit Sub

        '準備
        Dim NameIDtext As String
        Dim recRow_KeisanSettei_Meisai_Tj As Model.Row_KeisanSettei_Meisai
        Dim Row_KeisanSettei_Meisai_Tj As New List(Of Model.Row_KeisanSettei_Meisai)
        Dim Row_KeisanSettei_Meisai_Tt As New List(Of Model.Row_KeisanSettei_Meisai)

        Try

            ''+--------------------------------------+
            ''| 単位当り金額 この位置で調査
            ''+==============+=================+======+==================+------------------+-------------------+
            ''| 名称_ID      | 標準単価表_表題_単位当たり_端数処理 | 施工Ｐ_表題_単位当たり_端数処理 | 複合単価表_表題_単位当たり_端数処理 |
            ''| 名称         | -               | -                | -                | 　　　　　　　＊ | DBに登録せず
            ''+--------------+-----------------+------------------+------------------+
            ''| 設定値       | -               | -                | -                |
            ''+--------------+-----------------+------------------+------------------+

            For Each NameText In {"標準単価表", "特別単価表"}
                NameIDtext = NameText & "_表題_単位当たり_端数処理"

                recRow_KeisanSettei_Meisai_Tj = recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.Where(
                Function(a) a.名称_ID = NameIDtext).FirstOrDefault
                If recRow_KeisanSettei_Meisai_Tj Is Nothing Then
                    Dim row_KeisanSettei_Meisai1 As New Model.Row_KeisanSettei_Meisai
                    row_KeisanSettei_Meisai1.分類１ = "単位当たり金額端数処理"
                    row_KeisanSettei_Meisai1.分類２ = NameText
                    row_KeisanSettei_Meisai1.名称_ID = NameIDtext
                    Row_KeisanSettei_Meisai_Tj.Add(row_KeisanSettei_Meisai1)
                End If
            Next
            If Row_KeisanSettei_Meisai_Tj.Count > 0 Then
                ' The rows are inserted at the front in collection order, 標準単価表 before 特別単価表.
                recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.InsertRange(0, Row_KeisanSettei_Meisai_Tj)
            End If

            '週休２日対応　労務費、市場単価、土木工事標準単価，機械経費　処理追加
            For Each NameText In {"労務費", "機械経費_賃料", "市場単価", "土木工事標準単価"}

                '単価端数処理()
                NameIDtext = "週休２日_" + NameText + "_端数処理"
                recRow_KeisanSettei_Meisai_Tj = recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.Where(
                                            Function(a) a.名称_ID = NameIDtext).FirstOrDefault

                If recRow_KeisanSettei_Meisai_Tj Is Nothing Then
                    Dim row_KeisanSettei_Meisai1 As New Model.Row_KeisanSettei_Meisai
                    With row_KeisanSettei_Meisai1
                        If NameText = "機械経費_賃料" Then
                            .分類１ = "週休２日の補正端数処理"
                            .分類２ = "機械経費（賃料）"
                            .名称_表示用 = NameText
                            .名称 = "週休２日の補正端数処理_機械経費（賃料）"
                        Else
                            .分類１ = "週休２日の補正端数処理"
                            .分類２ = NameText
                            .名称_表示用 = NameText
                            .名称 = "週休２日の補正端数処理_" & NameText
                        End If
                    End With
                    row_KeisanSettei_Meisai1.名称_ID = NameIDtext
                    Row_KeisanSettei_Meisai_Tt.Add(row_KeisanSettei_Meisai1)
                End If
            Next

            If Row_KeisanSettei_Meisai_Tt.Count > 0 Then
                recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.AddRange(Row_KeisanSettei_Meisai_Tt)
            End If

            '合計金額端数処理_内訳_含右大_N階層, 合計金額端数処理_内訳_左大_N階層を追加
            For Each NameText In {"内訳_左大_N階層", "内訳_含右大_N階層", "内訳_共通仮設費_左大_N階層", "内訳_共通仮設費_含右大_N階層"}
                '合計_端数処理()
                NameIDtext = NameText + "_表題_合計_端数処理"
                ' For example, 内訳_左大_N階層 gives the ID 内訳_左大_N階層_表題_合計_端数処理.
                recRow_KeisanSettei_Meisai_Tj = recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.Where(
                                            Function(a) a.名称_ID = NameIDtext).FirstOrDefault

                If recRow_KeisanSettei_Meisai_Tj Is Nothing Then
                    Dim row_KeisanSettei_Meisai1 As New Model.Row_KeisanSettei_Meisai
                    ' A new N-level row starts with an empty setting. After the dialog, 計算設定整合
                    ' fills it from the matching total row when that row exists.
                    row_KeisanSettei_Meisai1.分類１ = "表題合計金額端数処理"
                    row_KeisanSettei_Meisai1.分類２ = NameText
                    row_KeisanSettei_Meisai1.名称_ID = NameIDtext
                    row_KeisanSettei_Meisai1.設定値 = ""
                    ' The loop runs over a fixed string array, not over the header's list, so
                    ' adding rows to the list directly here does not disturb the loop.
                    recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1.Add(row_KeisanSettei_Meisai1)

                ElseIf recRow_KeisanSettei_Meisai_Tj.分類１ Is Nothing OrElse
                       recRow_KeisanSettei_Meisai_Tj.分類１ <> "表題合計金額端数処理" Then
                    recRow_KeisanSettei_Meisai_Tj.分類１ = "表題合計金額端数処理"
                End If
            Next

        Catch ex As Exception
            Throw ex
        Finally
            If Row_KeisanSettei_Meisai_Tt IsNot Nothing Then
                Row_KeisanSettei_Meisai_Tt.Clear()
                Row_KeisanSettei_Meisai_Tt = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Relabels the four N-level total rows. With ModeLoad True, 分類２ becomes a level caption built
    ''' from LevelCyoko for the 内訳 rows and from LevelKeihi for the 共通仮設費 rows. With ModeLoad False,
    ''' it is reset to the row's name text so the saved rows do not keep the captions. Missing rows,
    ''' or a Nothing header or list, are skipped.
    ''' </summary>
    Private Sub GokeiHasuDispKoshin(ByRef recRow_KeisanSettei_Header1 As Model.Row_KeisanSettei_Header, ModeLoad As Boolean, LevelCyoko As Integer, LevelKeihi As Integer)
        Try
            If recRow_KeisanSettei_Header1 IsNot Nothing AndAlso
                recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1 IsNot Nothing Then

                Dim rowMoto As Model.Row_KeisanSettei_Meisai
                With recRow_KeisanSettei_Header1.Row_KeisanSettei_Meisai1
                    For Each NameText In {"内訳_左大_N階層", "内訳_含右大_N階層", "内訳_共通仮設費_左大_N階層", "内訳_共通仮設費_含右大_N階層"}
                        Dim NameIDMotoTable = NameText + "_表題_合計_端数処理"
                        rowMoto = .Where(Function(a) a.名称_ID = NameIDMotoTable).FirstOrDefault

                        If rowMoto IsNot Nothing Then
                            If ModeLoad = True Then
                                'レベル　何階層目まで何か表示する。
                                Select Case NameText
                                    Case "内訳_左大_N階層"
                                        ' A positive level N splits at N: the 左大 row reads
                                        ' レベルN+1以降 and the 含右大 row reads レベルNまで. So LevelCyoko = 2
                                        ' gives レベル3以降 and 直工 内訳表 レベル2まで.
                                        If LevelCyoko > 0 Then
                                            rowMoto.分類２ = String.Format("　　 　　　 レベル{0}以降", LevelCyoko + 1)
                                        ElseIf LevelCyoko = -1 Then
                                            rowMoto.分類２ = "　　 　　　 最終レベル"
                                        Else
                                            rowMoto.分類２ = "　　 　　　 レベル1以降"
                                        End If

                                    Case "内訳_含右大_N階層"
                                        If LevelCyoko > 0 Then
                                            rowMoto.分類２ = String.Format("直工 内訳表 レベル{0}まで", LevelCyoko)
                                        ElseIf LevelCyoko = -1 Then
                                            rowMoto.分類２ = "直工 内訳表 最終レベルより上"
                                        Else
                                            rowMoto.分類２ = "直工 内訳表 レベル0"
                                        End If

                                    Case "内訳_共通仮設費_左大_N階層"
                                        If LevelKeihi > 0 Then
                                            rowMoto.分類２ = String.Format("　　　　　 　　　 レベル{0}以降", LevelKeihi + 1)
                                        ElseIf LevelKeihi = -1 Then
                                            rowMoto.分類２ = "　　　　　 　　　 最終レベル"
                                        Else
                                            rowMoto.分類２ = "　　　　　 　　　 レベル1以降"
                                        End If

                                    Case "内訳_共通仮設費_含右大_N階層"
                                        If LevelKeihi > 0 Then
                                            rowMoto.分類２ = String.Format("共通仮設費 内訳表 レベル{0}まで", LevelKeihi)
                                        ElseIf LevelKeihi = -1 Then
                                            rowMoto.分類２ = "共通仮設費 内訳表 最終レベルより上"
                                        Else
                                            rowMoto.分類２ = "共通仮設費 内訳表 レベル0"
                                        End If
                                End Select
                            Else
                                ' The label is overwritten only when it differs, so after this
                                ' call every N-level row's 分類２ equals its name text.
                                If rowMoto.分類２ <> NameText Then
                                    rowMoto.分類２ = NameText
                                End If
                            End If
                        End If
                    Next

                End With
            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' 単位未満端数処理計算 処理
    ''' </summary>
    ''' <param name="sdicPrm">imputDatasBase.ToDictionary関数で変換後のDictionary（大文字変換後）</param>
    ''' <returns>True:実行OK　False:中止</returns>
    Public Function Calc_HasuuSyori(ByRef sdicPrm As Scripting.Dictionary) As Boolean

        'SQL Server用
        Dim objSKEventLog As New SkClasses.Common.SkLog.SKEventLog() 'イベントログファイル
        ' Uses the same log setup as Show_HasuuSyori, except that a file log object is created
        ' only when none is stored yet; otherwise the stored one is reused.
        System.Windows.Application.Current.Properties("eventlog") = objSKEventLog 'イベントログ情報をAppに保持

        Dim objSKFileLog As SkClasses.Common.SkLog.SKFileLog 'ファイルログファイル
        If System.Windows.Application.Current.Properties("filelog") Is Nothing Then
            objSKFileLog = New SkClasses.Common.SkLog.SKFileLog()
            objSKFileLog.strLogFile = Model.Global_Variable.GetLogFilePath() 'ログファイル名設定
            objSKFileLog.textEncoding = System.Text.Encoding.GetEncoding("shift_jis") 'ASCII
            System.Windows.Application.Current.Properties("filelog") = objSKFileLog
        Else
            objSKFileLog = CType(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog) 'ファイルログ情報をAppに保持
        End If

        'Hasu Keisan VBCOMオブジェクト生成
        Try
            ' The whole calculation is delegated to HasuKeisan.端数処理計算 with the same dictionary,
            ' and its Boolean result is returned as it is.
            Dim HasuuKeisan_Objc = New HasuKeisan
            Return HasuuKeisan_Objc.端数処理計算(sdicPrm)

        Catch ex As Exception
            ' Unlike Show_HasuuSyori, an error here shows no message. The error text is put in
            ' ErrorMessage and False is returned.
            If sdicPrm IsNot Nothing Then
                ' The null check keeps the handler itself from failing when no dictionary was
                ' passed.
                sdicPrm.Item("ErrorMessage") = ex.Message
            End If
            Return False
        End Try

    End Function

End Class

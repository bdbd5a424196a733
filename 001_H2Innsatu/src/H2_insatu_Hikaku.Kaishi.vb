' Runs a side-by-side comparison of two 設計書 in the H2_insatu_Hikaku window and reports progress in
' steps of 0, 20, 40, 60, 80 and 100 percent. Kaishi builds a per-side settings dictionary from
' _dicPrm and reads each side's data through the shared datasets into glstU000_U040_Kijyun_00 or
' _01. It renames rows, builds the table lists and tree models, and compares the 定数_積算 settings of
' both sides. It then runs either the 積上 comparison or the 発注図書 comparison and orders the grids
' and trees so that a 発注図書 side comes first. Side 1 must be fully processed before side 2, because
' both sides reuse _dic定数, the datasets and the same helper objects.
Option Explicit On

Imports System.IO
Imports H2.Innsatu.H2_CommonSubroutine

Imports H2Classes.ViewModel
Imports H2Classes.Model

Imports SkClasses.Win.SkGcSpread
Imports SkClasses.WPF.Windows.SpreadGrid

Imports SkClasses
Imports SkClasses.Common
Imports GrapeCity.Spreadsheet

Imports SkClasses.WPF.Gakusyu
Imports SkClasses.Win.SKPDFViewer
Imports SkClasses.Win.SKPrintPreView
Imports SkClasses.Win
Imports SkClasses.WPF
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports System.Windows
Imports H2.Columns
Imports H2Classes.Win.SKPDFViewer

Imports System.Windows.Markup

Imports System.Windows.Documents
Imports System.Windows.Media.Effects


Partial Public Class H2_insatu_Hikaku
    Inherits Window

#Region "画面表示部品"
    ''' <summary>
    ''' Returns True on success and also when an escape is detected after a progress event. Returns
    ''' False when SekeisyoYomikomi fails or any exception is caught. In every case the Finally
    ''' block restores the window state.
    ''' </summary>
    Public Function Kaishi(ByVal strMode As String) As Boolean

    Try
        ' The window stays disabled for the whole run, and only the Finally block enables it
        ' again, whatever the outcome.
        Me.IsEnabled = False

        Public変数の初期化()

        ' gintEsc is reset to 1 before any work starts. Each progress step later stops the run if
        ' the value has become 2. The handler is removed before it is added, so calling Kaishi
        ' again never attaches Progress_Change twice.
        gintEsc = 1
        RemoveHandler ProgressBaer_changed, AddressOf Progress_Change
        AddHandler ProgressBaer_changed, AddressOf Progress_Change

        ' The settings-difference panel starts hidden and is shown again further down only when
        ' the two sides' 定数_積算 values differ.
        Grid_基本_経費比較.Visibility = Visibility.Collapsed

        grid_設計書エリア.Visibility = System.Windows.Visibility.Collapsed

        TextBlock_工事名1.Text = ""
        TextBlock_工事名2.Text = ""

        Dim cDic_ As New SkClasses.Common.Dictionary

        If Not myFilelog Is Nothing Then myFilelog.AppendWithMemoryWorkingSet64("[比較開始]", EventLogEntryType.Information, 110)

        Dim bln定数作成 As Boolean = False

        ' The comparison check items are prepared only when gdicPrm has no チェック_比較項目 entry yet. A
        ' later step splits that entry by commas.
        If gdicPrm.ContainsKey("チェック_比較項目") = False Then

            bln定数作成 = True

        End If

        ' dicCopy takes the destination first, so _dic定数 starts as a copy of _dicPrm. set_DicPrm
        ' then fills the per-side dictionaries, the 設計書 numbers and the output path from it.
        cDic_.dicCopy(_dic定数, _dicPrm)

        set_DicPrm(_dic定数, _dic定数_1, _dic定数_2,
            _intSekeisyoNo_1, _intSekeisyoNo_2, _strOutputPath)

        cDic_.ValueSet(_dic定数, "比較_発注図書", "発注図書")
        cDic_.ValueSet(_dic定数_1, "比較_発注図書", "発注図書")
        cDic_.ValueSet(_dic定数_2, "比較_発注図書", "発注図書")


        ' Both sides are forced to 設計モード 0 before anything reads them.
        cDic_.ValueSet(_dic定数_1, "設計モード", "0")
        cDic_.ValueSet(_dic定数_2, "設計モード", "0")

        If bln定数作成 = True Then
            Dim vmInnsatu As New Innsatu_ViewModel

            vmInnsatu.チェック項目準備(_dicPrm)
        End If

        RibbonCheckBox_比較項目_Set()

        ' _intKaishiF is 1 only while this method runs, because the Finally block sets it back to
        ' 0.
        _intKaishiF = 1

        Dim rc As New SkStringMath.SkStringData

        Dim clsAC As New Access

        ' The connection settings are read once from the combined dictionary and shared by both
        ' sides' connection strings.
        Dim strProvider As String = CStr(cDic_.ValueGet(_dic定数, "Global_Const.CT_MDB_PROVIDER", ""))
        Dim strSource As String = CStr(cDic_.ValueGet(_dic定数, "Global_Variable.Workgroup_FilePath", ""))
        Dim strSekkeisyoPs As String = CStr(cDic_.ValueGet(_dic定数, "Global_Const.CT_SEKKEISYO_TBL.PASSWORD", ""))
        Dim strSagyoPs As String = CStr(cDic_.ValueGet(_dic定数, "Global_Const.CT_SAGYO_TBL.PASSWORD", ""))
        Dim strUserid As String = CStr(cDic_.ValueGet(_dic定数, "Global_Const.CT_MDB_USERID", ""))
        Dim strPassword As String = CStr(cDic_.ValueGet(_dic定数, "Global_Const.CT_MDB_PASSWORD", ""))

        ' Program_Mode is passed later to SentakuSyuturyoku_設計書比較 for both grids.
        Dim lngMode As Integer = CInt(cDic_.ValueGet(_dic定数, "Global_Variable.Program_Mode", ""))

        Dim strCS_Sekkeisyo = ""
        Dim strCS_Sagyo = ""

        _dsSekkeisyo = New H2Classes.Model.DataSet_Sekkeisyo
        _dsSagyo = New H2Classes.Model.DataSet_Sagyo
        ' After every progress event, a gintEsc value of 2 ends the run early with True, and the
        ' Finally block still restores the window.
        Dim iPro As Integer = 0 : RaiseEvent ProgressBaer_changed(iPro, "開始   " & iPro & "%")
        If gintEsc = 2 Then Return True

        '設計書を読込

        If _dic定数_1.ContainsKey("基準枠") Then
            ' 基準枠 is set to 1 on side 1 before the copy below, so _dic定数 carries it into the read.
            _dic定数_1("基準枠") = 1
        Else
            _dic定数_1.Add("基準枠", 1)
        End If

        ' From here on, _dic定数 holds side 1's settings, and every call that takes _dic定数 works on
        ' side 1 until side 2 copies over it.
        cDic_.dicCopy(_dic定数, _dic定数_1)

        _intSekeisyoNo_1 = CInt(cDic_.ValueGet(_dic定数, "設計書No", 0))
        _intSekisanNo_1(0) = CInt(cDic_.ValueGet(_dic定数, "積算No", 0))

        Dim iSekkeisyoNo_1 As Integer = _intSekeisyoNo_1

        Dim strFileName As String = CStr(cDic_.ValueGet(_dic定数, "data", ""))
        ' The file extension alone picks the data kind, compared in lower case. For example,
        ' "X.TMP" means 設計書 data, and "X.mdb" means 作業 data.
        Dim Sekkeisyo_Data As Boolean = (Path.GetExtension(strFileName).ToLower = ".tmp")

        ' The global flag is set once per side, so after side 2 has been read it reflects side 2.
        TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable).Sekkeisyo_Data = Sekkeisyo_Data

        If Sekkeisyo_Data = True Then
            ' Only one connection string is built per side, so for side 1 the other local string
            ' stays empty when the data managers are created.
            strCS_Sekkeisyo = clsAC.Get_ConnectionString(strProvider, strFileName, strSource, strSekkeisyoPs, strUserid, strPassword)
            Global_Variable.CS_Sekkeisyo = strCS_Sekkeisyo
        Else
            strCS_Sagyo = clsAC.Get_ConnectionString(strProvider, strFileName, strSource, strSagyoPs, strUserid, strPassword)
            Global_Variable.CS_Sagyo = strCS_Sagyo
        End If

        Dim DM_Sekisan As New H2Classes.Model.DataManager_Sekkeisyo(strCS_Sekkeisyo)
        Dim DM_Sagyo As New H2Classes.Model.DataManager_Sagyo(strCS_Sagyo)

        ' A failed Fill only shows a message. The run continues, and SekeisyoYomikomi below
        ' decides whether to stop.
        If _H2_Insatu_ViewModel1.Read_Sekeisyo("印刷", iSekkeisyoNo_1, DM_Sekisan, DM_Sagyo, Sekkeisyo_Data,
                            _dsSekkeisyo, _dsSagyo) = False Then MessageBox.Show("設計書データの読み込み(Fill)に失敗しました。")

        ' If SekeisyoYomikomi fails, the method returns False without showing the later screens.
        If SekeisyoYomikomi(_intSekeisyoNo_1, _intSekisanNo_1, _recU030_Kijyun_00,
                          glstU000_U040_Kijyun_00, _lstU000_U040_Taisyo, _dsSekkeisyo, _dsSagyo,
                          _dic定数, _dic帳票, _パターンID, strCS_Sekkeisyo, strCS_Sagyo, Sekkeisyo_Data) = False Then Return False

        If Sekkeisyo_Data = True Then
            ' The null test looks at the first row of the dataset's table, while the shown title
            ' comes from the record that SekeisyoYomikomi filled.
            If _dsSekkeisyo.T030(0).IsA021_工事名1Null = True Then
                TextBlock_工事名1.Text = "工事名未登録"
            Else
                TextBlock_工事名1.Text = _recU030_Kijyun_00.A021_工事名1

            End If
        Else
            If _dsSagyo.U030(0).IsA021_工事名1Null = True Then
                TextBlock_工事名1.Text = "工事名未登録"
            Else
                TextBlock_工事名1.Text = _recU030_Kijyun_00.A021_工事名1
            End If
        End If

        iPro = 20 : RaiseEvent ProgressBaer_changed(iPro, "2/10  " & iPro & "%")
        If gintEsc = 2 Then Return True

        Dim dicParam = New Dictionary(Of String, Object)
        ' The passed-in empty dictionary is the default, so a missing priority-order entry still
        ' gives a usable dictionary.
        dicParam = CType(cDic_.ValueGet(_dic定数, "パラメータセンタ設定_優先順", dicParam), Dictionary(Of String, Object))

        ' M000_基本3 picks the renaming mode for each row. A blank value uses the 積上 names, a value
        ' containing する uses the pdf names, and any other value only shows an error.
        Dim M000_基本3 = cDic_.valueGet2(dicParam, "自動計上設定[,]自動計上テストモード", "")

        For i下 As Integer = 0 To glstU000_U040_Kijyun_00.Count - 1
            Dim Org_Code = _H2_Insatu_ViewModel1.比較コード取得(i下, glstU000_U040_Kijyun_00, "")

            ' OrgCode is written into each side 1 row before any renaming, whatever the mode, so
            ' the original code survives the name changes.
            glstU000_U040_Kijyun_00(i下).U040_M900_M_予備2 = rc.PrmSet(glstU000_U040_Kijyun_00(i下).U040_M900_M_予備2, "OrgCode=" & Org_Code)

            '比較_名称する 様式１　強制的にコード予備２の項目を付け替える
            If String.IsNullOrWhiteSpace(M000_基本3) = True Then
                ' The amount test uses the first row for every row. For example, if the first
                ' row's 金額 is 0, no side 1 row takes its 積上 name or spec.
                If glstU000_U040_Kijyun_00(0).U040_C012_金額 > 0 Then
                    If Not String.IsNullOrWhiteSpace(rc.PrmGet(glstU000_U040_Kijyun_00(i下).U040_M900_M_予備2, "積上名称")) Then
                        glstU000_U040_Kijyun_00(i下).U040_A011_名称 = rc.PrmGet(glstU000_U040_Kijyun_00(i下).U040_M900_M_予備2, "積上名称")
                        ' Each replaced value is also recorded in 予備1 as A011 or A012, so the
                        ' renamed field can be traced.
                        glstU000_U040_Kijyun_00(i下).U040_M032_M_予備1 = rc.PrmSet(glstU000_U040_Kijyun_00(i下).U040_M032_M_予備1, "A011=" & glstU000_U040_Kijyun_00(i下).U040_A011_名称)
                    End If

                    ' This test checks 積上名称, not 積上規格, so a row that has only a 積上規格 keeps its
                    ' original spec.
                    If Not String.IsNullOrWhiteSpace(rc.PrmGet(glstU000_U040_Kijyun_00(i下).U040_M900_M_予備2, "積上名称")) Then
                        glstU000_U040_Kijyun_00(i下).U040_A012_規格 = rc.PrmGet(glstU000_U040_Kijyun_00(i下).U040_M900_M_予備2, "積上規格")
                        glstU000_U040_Kijyun_00(i下).U040_M032_M_予備1 = rc.PrmSet(glstU000_U040_Kijyun_00(i下).U040_M032_M_予備1, "A012=" & glstU000_U040_Kijyun_00(i下).U040_A012_規格)
                    End If
                End If

            ElseIf M000_基本3.Contains("する") = True Then
                '比較_PDF名称する 様式１　pdf名称に付け替える
                glstU000_U040_Kijyun_00(i下).U040_A011_名称 = rc.PrmGet(glstU000_U040_Kijyun_00(i下).U040_M900_M_予備2, "pdf名称")
                glstU000_U040_Kijyun_00(i下).U040_M032_M_予備1 = rc.PrmSet(glstU000_U040_Kijyun_00(i下).U040_M032_M_予備1, "A011=" & glstU000_U040_Kijyun_00(i下).U040_A011_名称)

                glstU000_U040_Kijyun_00(i下).U040_A012_規格 = rc.PrmGet(glstU000_U040_Kijyun_00(i下).U040_M900_M_予備2, "pdf規格")
                glstU000_U040_Kijyun_00(i下).U040_M032_M_予備1 = rc.PrmSet(glstU000_U040_Kijyun_00(i下).U040_M032_M_予備1, "A012=" & glstU000_U040_Kijyun_00(i下).U040_A012_規格)

            Else
                ' This message appears once for each row, not once for the whole run.
                MessageBox.Show("名称比較_PDF名称  の　設定値が不正です->" & M000_基本3)
            End If

        Next

        _H2_Insatu1.Ribbon.SelectedIndex = 1

        コード付替(_dic定数_1, _dicL005, _recU030_Kijyun_00,
            glstU000_U040_Kijyun_00, _dsSagyo, _dsSekkeisyo)

        ' The table list and the 一覧 dictionary for side 1 are built from the rows already renamed
        ' above.
        If _H2_Insatu_ViewModel1.G2_SS_MakeHyoList(CheckBox_KisotankaHyoji.IsChecked, Nothing, glstZenhyoList_00,
            glstU000_U040_Kijyun_00, "コード:名称/規格", _dicItiranAll_00, _dic定数) = False Then

            MessageBox.Show("表の一覧作成に失敗しました。")

        End If

        If _H2_Insatu_ViewModel1.SentakuSyuturyoku_設計書比較(GcSS_00, lngMode) = False Then

            MessageBox.Show("表の一覧作成の表示に失敗しました。")

        End If

        Dim dic_hirumade_name_00 As New Dictionary(Of Decimal, String)
        Dim dic_code_00 As New Dictionary(Of String, String)

        Dim TukekaeCode = New H2_Insatu_ViewModelCodeTukekae
        Dim vm As New H2Classes.ViewModel.SeKeisyo
        ' MakeHyoList fills dic_hirumade_name_00, which CodeDouituCheck_Jyunbi then uses together
        ' with dic_code_00.
        vm.MakeHyoList(True, dic_hirumade_name_00, glstU000_U040_Kijyun_00, _dic定数)
        TukekaeCode.CodeDouituCheck_Jyunbi(glstU000_U040_Kijyun_00, dic_hirumade_name_00, dic_code_00)

        For i As Integer = 0 To glstU000_U040_Kijyun_00.Count - 1
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            '   最初から追加
            '----------------------------------------------------------

            If glstU000_U040_Kijyun_00(i).U000_L004_設計書階層親No >= 30 And
            glstU000_U040_Kijyun_00(i).U000_L004_設計書階層親No < 40 Then
                Continue For
            End If
            ' This maps each row's 階層カウントNo to its list index, skipping rows whose parent number
            ' is from 30 to 39. For example, 35 is skipped and 40 is kept. A repeated カウントNo makes
            ' Add throw, which ends the run through the Catch block with False.
            gdicID_RecNo_00.Add(CInt(glstU000_U040_Kijyun_00(i).U000_L002_設計書階層カウントNo), i)

        Next i

        ' The list is filtered through ZenhyoList_Tumiage_Select before the tree is built from it.
        glstZenhyoList_00 = _H2_Insatu_ViewModel1.ZenhyoList_Tumiage_Select(glstZenhyoList_00)
        Dim vm_insaku As Innsatu_ViewModel = New Innsatu_ViewModel
        If vm_insaku.TreeView_Make(
              "コード:名称/規格", 0, glstZenhyoList_00, 1,
              _tv_Model_00, _dicTreeExpand, _dicTreeCheck, TreeView00) = False Then

            MessageBox.Show("表の一覧から階層ツリーの作成に失敗しました。")

        End If

        ' The tree model that TreeView_Make filled is copied into a list, which later becomes
        ' TreeView00's ItemsSource.
        glstTreeView_Model_00 = _tv_Model_00.ToList
        iPro = 40 : RaiseEvent ProgressBaer_changed(iPro, "4/10  " & iPro & "%")
        If gintEsc = 2 Then Return True

        '設計書を読込

        If _dic定数_2.ContainsKey("基準枠") Then
            ' Side 2 repeats the side 1 steps with its own dictionary and reuses _dic定数, which now
            ' loses side 1's values.
            _dic定数_2("基準枠") = 1
        Else
            _dic定数_2.Add("基準枠", 1)
        End If

        cDic_.dicCopy(_dic定数, _dic定数_2)

        _intSekeisyoNo_2 = CInt(cDic_.ValueGet(_dic定数, "設計書No", 0))
        _intSekisanNo_2(0) = CInt(cDic_.ValueGet(_dic定数, "積算No", 0))

        Dim iSekkeisyoNo_2 As Integer = _intSekeisyoNo_2

        strFileName = CStr(cDic_.ValueGet(_dic定数, "data", ""))
        Sekkeisyo_Data = (Path.GetExtension(strFileName).ToLower = ".tmp")

        TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable).Sekkeisyo_Data = Sekkeisyo_Data

        If Sekkeisyo_Data = True Then
            strCS_Sekkeisyo = clsAC.Get_ConnectionString(strProvider, strFileName, strSource, strSekkeisyoPs, strUserid, strPassword)
            Global_Variable.CS_Sekkeisyo = strCS_Sekkeisyo
        Else
            strCS_Sagyo = clsAC.Get_ConnectionString(strProvider, strFileName, strSource, strSagyoPs, strUserid, strPassword)
            Global_Variable.CS_Sagyo = strCS_Sagyo
        End If

        ' These data managers take the global strings. For the data kind that side 2 does not
        ' rebuild, the string still holds whatever side 1 stored.
        Dim DM_Sekisan2 As New H2Classes.Model.DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)
        Dim DM_Sagyo2 As New H2Classes.Model.DataManager_Sagyo(Global_Variable.CS_Sagyo)

        ' The same datasets and the same _lstU000_U040_Taisyo are passed again, so side 2's read
        ' works on the objects that side 1 used.
        If _H2_Insatu_ViewModel1.Read_Sekeisyo("印刷", iSekkeisyoNo_2, DM_Sekisan2, DM_Sagyo2, Sekkeisyo_Data,
                            _dsSekkeisyo, _dsSagyo) = False Then MessageBox.Show("設計書データの読み込み(Fill)に失敗しました。")

        If SekeisyoYomikomi(_intSekeisyoNo_2, _intSekisanNo_2, _recU030_Kijyun_01,
                          glstU000_U040_Kijyun_01, _lstU000_U040_Taisyo, _dsSekkeisyo, _dsSagyo,
                          _dic定数, _dic帳票, _パターンID, strCS_Sekkeisyo, strCS_Sagyo, Sekkeisyo_Data) = False Then Return False

        Dim dicL005_01 = New Dictionary(Of String, String)
        If Sekkeisyo_Data = True Then

            If _dsSekkeisyo.T030(0).IsA021_工事名1Null = True Then
                TextBlock_工事名2.Text = "工事名未登録"
            Else
                TextBlock_工事名2.Text = _recU030_Kijyun_01.A021_工事名1

            End If
        Else
            If _dsSagyo.U030(0).IsA021_工事名1Null = True Then
                TextBlock_工事名2.Text = "工事名未登録"
            Else
                TextBlock_工事名2.Text = _recU030_Kijyun_01.A021_工事名1
            End If
        End If

        iPro = 60 : RaiseEvent ProgressBaer_changed(iPro, "6/10  " & iPro & "%")
        If gintEsc = 2 Then Return True

        ' This side 2 loop differs from side 1: OrgCode is written only when M000_基本3 is blank,
        ' there is no first-row amount test, and an unknown setting shows no message.
        For i下 As Integer = 0 To glstU000_U040_Kijyun_01.Count - 1

            If String.IsNullOrWhiteSpace(M000_基本3) = True Then

                Dim Org_Code = _H2_Insatu_ViewModel1.比較コード取得(i下, glstU000_U040_Kijyun_01, "")

                glstU000_U040_Kijyun_01(i下).U040_M900_M_予備2 = rc.PrmSet(glstU000_U040_Kijyun_01(i下).U040_M900_M_予備2, "OrgCode=" & Org_Code)

                If Not String.IsNullOrWhiteSpace(rc.PrmGet(glstU000_U040_Kijyun_01(i下).U040_M900_M_予備2, "積上名称")) Then
                    glstU000_U040_Kijyun_01(i下).U040_A011_名称 = rc.PrmGet(glstU000_U040_Kijyun_01(i下).U040_M900_M_予備2, "積上名称")
                    glstU000_U040_Kijyun_01(i下).U040_M032_M_予備1 = rc.PrmSet(glstU000_U040_Kijyun_01(i下).U040_M032_M_予備1, "A011=" & glstU000_U040_Kijyun_01(i下).U040_A011_名称)
                End If

                If Not String.IsNullOrWhiteSpace(rc.PrmGet(glstU000_U040_Kijyun_01(i下).U040_M900_M_予備2, "積上名称")) Then
                    glstU000_U040_Kijyun_01(i下).U040_A012_規格 = rc.PrmGet(glstU000_U040_Kijyun_01(i下).U040_M900_M_予備2, "積上規格")
                    glstU000_U040_Kijyun_01(i下).U040_M032_M_予備1 = rc.PrmSet(glstU000_U040_Kijyun_01(i下).U040_M032_M_予備1, "A012=" & glstU000_U040_Kijyun_01(i下).U040_A012_規格)
                End If

            ElseIf M000_基本3.Contains("する") = True Then
                '比較_PDF名称する 様式１　pdf名称に付け替える
                glstU000_U040_Kijyun_01(i下).U040_A011_名称 = rc.PrmGet(glstU000_U040_Kijyun_01(i下).U040_M900_M_予備2, "pdf名称")
                glstU000_U040_Kijyun_01(i下).U040_M032_M_予備1 = rc.PrmSet(glstU000_U040_Kijyun_01(i下).U040_M032_M_予備1, "A011=" & glstU000_U040_Kijyun_01(i下).U040_A011_名称)

                glstU000_U040_Kijyun_01(i下).U040_A012_規格 = rc.PrmGet(glstU000_U040_Kijyun_01(i下).U040_M900_M_予備2, "pdf規格")
                glstU000_U040_Kijyun_01(i下).U040_M032_M_予備1 = rc.PrmSet(glstU000_U040_Kijyun_01(i下).U040_M032_M_予備1, "A012=" & glstU000_U040_Kijyun_01(i下).U040_A012_規格)

            End If

        Next


        コード付替(_dic定数_2, _dicL005, _recU030_Kijyun_01,
            glstU000_U040_Kijyun_01, _dsSagyo, _dsSekkeisyo)

        ' Side 2's table list is built from glstU000_U040_Kijyun_01 into glstZenhyoList_01 and
        ' _dicItiranAll_01.
        If _H2_Insatu_ViewModel1.G2_SS_MakeHyoList(CheckBox_KisotankaHyoji.IsChecked, Nothing, glstZenhyoList_01,
    glstU000_U040_Kijyun_01, "コード:名称/規格", _dicItiranAll_01, _dic定数) = False Then

            MessageBox.Show("表の一覧作成に失敗しました。")

        End If

        If _H2_Insatu_ViewModel1.SentakuSyuturyoku_設計書比較(GcSS_01, lngMode) = False Then

            MessageBox.Show("表の一覧作成の表示に失敗しました。")

        End If

        Dim dic_hirumade_name_01 As New Dictionary(Of Decimal, String)
        Dim dic_code_01 As New Dictionary(Of String, String)

        ' The same SeKeisyo and code-change helper objects from side 1 are reused here with side
        ' 2's own dictionaries.
        vm.MakeHyoList(True, dic_hirumade_name_01, glstU000_U040_Kijyun_01, _dic定数)
        TukekaeCode.CodeDouituCheck_Jyunbi(glstU000_U040_Kijyun_01, dic_hirumade_name_01, dic_code_01)

        For i As Integer = 0 To glstU000_U040_Kijyun_01.Count - 1
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            '   最初から追加
            '----------------------------------------------------------

            If glstU000_U040_Kijyun_01(i).U000_L004_設計書階層親No >= 30 And
            glstU000_U040_Kijyun_01(i).U000_L004_設計書階層親No < 40 Then
                Continue For
            End If

            ' The same skip rule for parent numbers 30 to 39 applies, and duplicate カウントNo values
            ' again end the run through the Catch block.
            gdicID_RecNo_01.Add(CInt(glstU000_U040_Kijyun_01(i).U000_L002_設計書階層カウントNo), i)

        Next i

        glstZenhyoList_01 = _H2_Insatu_ViewModel1.ZenhyoList_Tumiage_Select(glstZenhyoList_01)
        If vm_insaku.TreeView_Make(
              "コード:名称/規格", 0, glstZenhyoList_01, 1,
              _tv_Model_01, _dicTreeExpand, _dicTreeCheck, TreeView01) = False Then

            MessageBox.Show("表の一覧から階層ツリーの作成に失敗しました。")

        End If

        glstTreeView_Model_01 = _tv_Model_01.ToList

        If strMode <> "" Then
            ' A non-empty mode gets a leading underscore; for example, "A" becomes "_A", and an
            ' empty mode stays empty.
            strMode = "_" & strMode
        End If

        ' Both toggles are turned on after the lists are built, whatever their earlier state.
        Me.CheckBox_KisotankaHyoji.IsChecked = True
        Me.ToggleButton_Hyojikirikae.IsChecked = True

        '付替コードを入れる
        For Each mod00 In glstZenhyoList_00
            ' Each table entry's 付替コード is read from its strM900 parameter string under the key
            ' orgCode.
            mod00.付替コード = rc.PrmGet(mod00.strM900, "orgCode")
        Next

        For Each mod00 In glstZenhyoList_01
            mod00.付替コード = rc.PrmGet(mod00.strM900, "orgCode")
        Next

        ' The key prefix is "定数_積算" plus 積算No + 1. For example, 積算No 0 gives "定数_積算1". The
        ' loop below matches keys that start with the whole prefix and do not continue with
        ' another digit.
        Dim strSokutei01 As String = "定数_積算" & (_dic定数_1("積算No") + 1).ToString.Trim
        ' Side 2 uses its own 積算No, so values are paired by the text after the prefix. For
        ' example, 積算No 0 and 2 pair "定数_積算1経費" with "定数_積算3経費".
        Dim strSokutei02 As String = "定数_積算" & (_dic定数_2("積算No") + 1).ToString.Trim

        Dim dic_img = New Dictionary(Of String, String)

        ' The comparison list is cleared first, so a repeated run does not add rows twice.
        _lst基本_経費情報比較.Clear()
        Dim aitigaari_FLG As Boolean = False

        ' Only side 1's keys are visited, so a setting that exists only on side 2 never becomes a
        ' row.
        For Each pare In _dic定数_1

            ' The digit check matters when two numbers share leading digits. For example, with
            ' prefix "定数_積算1", the key "定数_積算10経費" belongs to 積算No 9 and is rejected.
            If pare.Key.Length > strSokutei01.Length AndAlso
                (pare.Key.StartsWith(strSokutei01, StringComparison.Ordinal) And
                Not Char.IsDigit(pare.Key(strSokutei01.Length)) And
                Not pare.Key.Contains("最終計算種類")) Then

                ' Only the leading prefix is removed. For
                ' example, "定数_積算1経費" becomes the display name "経費".
                Dim name As String = pare.Key.Substring(strSokutei01.Length)

                Dim key02 As String = strSokutei02 & name

                ' A pair is skipped only when both values are blank. For example, "" on side 1 and
                ' "5" on side 2 still gives a row and marks a difference.
                If (String.IsNullOrWhiteSpace(CType(pare.Value, String)) And
                    String.IsNullOrWhiteSpace(CType(cDic_.ValueGet(_dic定数_2, key02, ""), String))) Then
                Else

                    Dim kin = CType(pare.Value, String)
                    Dim kin02 = CType(cDic_.ValueGet(_dic定数_2, key02, ""), String)

                    ' The values are compared as text, so "1.0" and "1" count as a difference.
                    If kin <> kin02 Then
                        aitigaari_FLG = True
                    End If

                    ' Each row holds the name, both values and both values joined by a comma. The
                    ' leading 1, 1 and the trailing zeros are fixed.
                    _lst基本_経費情報比較.Add(
                                New cls_int_int_str_str_str_str_dec_dec(1, 1, name, kin, kin02, kin & "," & kin02, 0, 0))

                End If
            End If
        Next

        ' The panel and its message are shown only when at least one pair of values differed.
        If aitigaari_FLG = True Then
            Grid_基本_経費比較.Visibility = Visibility.Visible
            TextBlock_基本_経費比較.Text = "経費又は、基本情報の設定に相違があります。経費情報比較表示を閉じるには、左端のチェックボックスをチェック外すか、メニューの「経費情報閉る」ボタンをクリックしてください。"
        Else
            TextBlock_基本_経費比較.Text = ""
        End If

        CheckBox_基本情報_経費の比較.IsChecked = aitigaari_FLG

        基本情報_経費の比較_表示()

        ' Setting the source to an empty string first forces the grid to rebind, even though the
        ' same list instance is assigned again.
        ExDataGrid_基本情報_経費_1.ItemsSource = ""
        ExDataGrid_基本情報_経費_1.ItemsSource = _lst基本_経費情報比較

        ' The column headers are the two 工事名 titles, including "工事名未登録" when a title is missing.
        ExDataGrid_基本情報_経費_1.Columns(1).Header = TextBlock_工事名1.Text
        ExDataGrid_基本情報_経費_1.Columns(2).Header = TextBlock_工事名2.Text

        '設計書比較形式
        ' "1[,]パラメータセンタ設定_優先順[,]設計書比較設定[,]設計書条件選択情報登録機能フラグ"

        cDic_.valueGet2(gdicPrm, "", "")

        ' When the selection-registration flag is enabled, both 発注図書 checkboxes are cleared and
        ' the 積上 check items are forced.
        If cDic_.valueGet2(_dicPrm,
"1[,]パラメータセンタ設定_優先順[,]設計書比較設定[,]設計書条件選択情報登録機能フラグ", "") = "有効にする" Then

            '基本条件があったら単項目比較から発注図書指定
            Me.CheckBox_発注図書_1.IsChecked = False
            Me.TextBlock_発注図書1.Visibility = Visibility.Collapsed
            Me.CheckBox_発注図書_2.IsChecked = False
            Me.TextBlock_発注図書2.Visibility = Visibility.Collapsed

            '単項目比較は強制OFF
            Dim dc2 As New Dictionary(Of String, Object)

            ' The copy is what the loop walks, so gdicPrm can be assigned inside the loop without
            ' changing the collection being enumerated.
            cDic_.dicCopy(dc2, gdicPrm)

            For Each row In dc2
                If row.Key.StartsWith("チェック_積上") = True Then

                    ' Of the チェック_積上 keys, only 名規 stays on, and 条件選択 is then switched on as well.
                    If row.Key = "チェック_積上_名規" Then
                        gdicPrm(row.Key) = "True"
                    Else
                        gdicPrm(row.Key) = "False"
                    End If

                End If
            Next

            cDic_.ValueSet(gdicPrm, "チェック_積上_条件選択", "True")

        Else

            ' When the ribbon's 発注図書指定 is checked, the checkboxes keep whatever state they already
            ' had.
            If RibbonCheckBox_発注図書指定.IsChecked = False Then

                ' A side whose first row has a 金額 of 0 is treated as a 発注図書 side. For example,
                ' amounts of 0 and 1200 check only side 1.
                If glstU000_U040_Kijyun_00(0).U040_C012_金額 = 0 Then
                    Me.CheckBox_発注図書_1.IsChecked = True
                    Me.TextBlock_発注図書1.Visibility = Visibility.Visible
                Else
                    Me.CheckBox_発注図書_1.IsChecked = False
                    Me.TextBlock_発注図書1.Visibility = Visibility.Collapsed
                End If

                If glstU000_U040_Kijyun_01(0).U040_C012_金額 = 0 Then
                    Me.CheckBox_発注図書_2.IsChecked = True
                    Me.TextBlock_発注図書2.Visibility = Visibility.Visible
                Else
                    Me.CheckBox_発注図書_2.IsChecked = False
                    Me.TextBlock_発注図書2.Visibility = Visibility.Collapsed
                End If

            End If

        End If

        iPro = 80 : RaiseEvent ProgressBaer_changed(iPro, "8/10  " & iPro & "%")
        If gintEsc = 2 Then Return True

        ' Only when neither side is a 発注図書 side does the 積上 comparison run, and the 突合ID setting
        ' then comes from the 積上 ribbon checkbox.
        If CheckBox_発注図書_1.IsChecked = False And Me.CheckBox_発注図書_2.IsChecked = False Then

            Group01_01.Visibility = Visibility.Collapsed
            Group01_02.Visibility = Visibility.Visible

            gbln突合ID使用 = RibbonCheckBox_積上_突合ID使用.IsChecked
            比較_積上()
        Else

            Group01_01.Visibility = Visibility.Visible
            Group01_02.Visibility = Visibility.Collapsed
            gbln突合ID使用 = RibbonCheckBox_発注_突合ID使用.IsChecked
            比較_発注図書("")

        End If

        ' A 発注図書 side is placed in row 0. If both sides are checked, the first branch wins and
        ' side 2 goes on top.
        If CheckBox_発注図書_2.IsChecked = True Then
            Grid.SetRow(Grid_表1, 1)
            Grid.SetRow(Grid_表2, 0)
            Grid.SetRow(TreeView00, 1)
            Grid.SetRow(TreeView01, 0)
        ElseIf CheckBox_発注図書_1.IsChecked = True Then
            Grid.SetRow(Grid_表1, 0)
            Grid.SetRow(Grid_表2, 1)
            Grid.SetRow(TreeView00, 0)
            Grid.SetRow(TreeView01, 1)
        Else
            Grid.SetRow(Grid_表1, 0)
            Grid.SetRow(Grid_表2, 1)
            Grid.SetRow(TreeView00, 0)
            Grid.SetRow(TreeView01, 1)
        End If

        設計書色指定()

        ' Both trees are rebound through an empty source, so the same model lists are shown again.
        TreeView00.ItemsSource = ""
        TreeView00.ItemsSource = glstTreeView_Model_00
        TreeView01.ItemsSource = ""
        TreeView01.ItemsSource = glstTreeView_Model_01
        TabControl1.SelectedIndex = 0
        ' A minimized window is restored before it is made visible.
        If Me.WindowState = WindowState.Minimized Then
            Me.WindowState = WindowState.Normal
        End If
        Me.Visibility = Visibility.Visible

        ' Only the local references are cleared here, and side 2's data managers are left
        ' untouched.
        If Not DM_Sekisan Is Nothing Then
            DM_Sekisan = Nothing
        End If
        If Not DM_Sagyo Is Nothing Then
            DM_Sagyo = Nothing
        End If

        dic_img.Clear()
        dic_hirumade_name_01.Clear()
        dic_code_01.Clear()

        ' Selecting the first child of TreeView01's first root runs the usual selection handling,
        ' with gTreeView_Name set first.
        If TreeView01.Items.SourceCollection(0).children(0) IsNot Nothing Then
            gTreeView_Name = "TreeView01"
            TreeviewSelectedItemChanged(TreeView01, TreeView01.Items.SourceCollection(0).children(0))
        End If

        Dim tree_dic1_00 As New List(Of TreeView_Model)
        Dim tree_dic2_00 As New List(Of TreeView_Model)
        Dim err1_s As New Dictionary(Of Integer, String)
        Dim err2_s As New Dictionary(Of Integer, String)
        Dim u1_004_1 As New List(Of Row_U000_U040)
        Dim u1_004_2 As New List(Of Row_U000_U040)

        Dim strCodeMode As String = ""

        ' The side shown on top is processed first. Both loops pass the same code mode, "01" when
        ' side 2 is the 発注図書 side and "00" otherwise.
        If CheckBox_発注図書_2.IsChecked = True Then
            tree_dic1_00 = glstTreeView_Model_01
            tree_dic2_00 = glstTreeView_Model_00
            err1_s = _dicTreeview_Err_01
            err2_s = _dicTreeview_Err_00
            u1_004_1 = glstU000_U040_Kijyun_01
            u1_004_2 = glstU000_U040_Kijyun_00
            strCodeMode = "01"
        Else
            tree_dic1_00 = glstTreeView_Model_00
            tree_dic2_00 = glstTreeView_Model_01
            err1_s = _dicTreeview_Err_00
            err2_s = _dicTreeview_Err_01
            u1_004_1 = glstU000_U040_Kijyun_00
            u1_004_2 = glstU000_U040_Kijyun_01
            strCodeMode = "00"
        End If

        For i As Integer = 0 To tree_dic1_00.Count - 1
            Dim tree As TreeView_Model = tree_dic1_00(i)
            Dim strItr = i.ToString

            Dim recU004 = u1_004_1(tree.RecNo)

            ' Each top-level tree item is passed with its index and the error dictionary and row
            ' list of its own side.
            _H2_Insatu_ViewModel1.TreeViewItem_Dic_Sub(tree, i, err1_s, strCodeMode, strItr, u1_004_1)

        Next

        For i As Integer = 0 To tree_dic2_00.Count - 1
            Dim tree As TreeView_Model = tree_dic2_00(i)
            Dim strItr = i.ToString

            _H2_Insatu_ViewModel1.TreeViewItem_Dic_Sub(tree, i, err2_s, strCodeMode, strItr, u1_004_2)
        Next

        ' The stored check list is split by commas. For example, "A,B" applies PrmSet with "A="
        ' and then with "B=" to every tree item on both sides.
        Dim arrCheck As String() = Split(gdicPrm("チェック_比較項目"), ",")

        For Each str As String In arrCheck
            For Each mod00 In glstTreeView_Model_00
                mod00.Item = rc.PrmSet(mod00.Item, str & "=")
            Next
            For Each mod01 In glstTreeView_Model_01
                mod01.Item = rc.PrmSet(mod01.Item, str & "=")
            Next
        Next

        iPro = 100 : RaiseEvent ProgressBaer_changed(iPro, "10/10  " & iPro & "%")

        If Not myFilelog Is Nothing Then myFilelog.AppendWithMemoryWorkingSet64("[比較終了]", EventLogEntryType.Information, 110)

        Return True

    Catch ex As Exception
        ' Any exception is written to the event log and the file log and shown to the user, and
        ' the method returns False.
        myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
        myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        MessageBox.Show(ex.Message)
        Return False
    Finally
        ' The Finally block also runs on the early True returns after an escape, so the busy flag,
        ' panels, handler and enabled state are always restored.
        Me._intKaishiF = 0

        grid_設計書エリア.Visibility = Visibility.Visible
        Me.TextBlock_ProgressEscText.Visibility = Visibility.Collapsed
        ' The progress handler is removed again, so progress events raised outside this run do not
        ' reach Progress_Change.
        RemoveHandler ProgressBaer_changed, AddressOf Progress_Change

        Me.IsEnabled = True

    End Try

    End Function

#End Region


End Class

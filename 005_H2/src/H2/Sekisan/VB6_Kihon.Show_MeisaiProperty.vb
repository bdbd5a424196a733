' Public entry points let a host that passes a Scripting.Dictionary open calculation-setting
' dialogs and file or folder pickers, and read stored settings. The host also gets back the values
' the user chose. Most entries convert the host dictionary into a Dictionary(Of String, Object)
' and run startup. They then place the shared Global_Variable and a new DataSet_Sagyo in
' Application.Current.Properties and call a private Sub, which picks a connection string from the
' "data" path and shows a modal window. The results, or an "errormessage" entry, are converted
' back into the caller's ByRef dictionary. Show_PDFFilePaths branches on a "mode" key, and two
' helpers turn rows picked in a selection view into a key=value text.
Imports System.Data.OleDb
Imports H2Classes.Model
Imports H2Classes.Model.Global_Const
Imports H2.Kihon
Imports H2Classes.View
Imports System.Windows
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports H2.Select
Imports H2Classes.WPF.Design
Imports System.Printing
Imports System.Drawing.Printing
Imports H2.PDFConv
Imports SkClasses.WPF
Imports SkClasses.Common.SkLog
Imports Microsoft.Win32

Namespace H2.Sekisan
Partial Public Class VB6_Kihon
    Implements IDisposable
#Region "メンバー変数"

#End Region

#Region "選択ダイアログ戻り値の設定処理"
    ''' <summary>
    ''' Fills the shared parameter dictionary in place from a closed selection view: "button_result"
    ''' always, "return_value" only when the view has a SelectedItems list. It returns True on
    ''' success. On any exception it writes the message as a warning to the event log kept in
    ''' Application.Current.Properties("eventlog") and returns False.
    ''' </summary>
    Private Function select_View_戻り(ByRef gdicPrm As Dictionary(Of String, Object), select_View As [Select].Select_View_UserControl) As Boolean
        Try
            ' The key is overwritten when present, so a dictionary reused across calls does not
            ' make Add throw on this entry.
            If gdicPrm.ContainsKey("button_result") Then
                gdicPrm("button_result") = select_View.SelectedButton
            Else
                gdicPrm.Add("button_result", select_View.SelectedButton)
            End If
            ' When SelectedItems is Nothing, only "button_result" is written. An empty list still
            ' gets a "return_value" of "".
            If select_View.SelectedItems IsNot Nothing Then
                Dim lst検索結果 As List(Of Row_Select_検索結果)
                lst検索結果 = New List(Of Row_Select_検索結果)
                For Each item As Row_Select_Base In select_View.SelectedItems
                    Dim o検索結果 As Row_Select_検索結果
                    ' Rows whose obj is some other type come back as Nothing from TryCast and are
                    ' dropped before encoding.
                    o検索結果 = TryCast(item.obj, Row_Select_検索結果)
                    '構成合計行を除く
                    If o検索結果 IsNot Nothing Then
                        lst検索結果.Add(o検索結果)
                    End If
                Next

                Dim return_value As String
                ' Row order in the encoded text follows the order of SelectedItems.
                return_value = Me.setSelect_Row_戻り文字(lst検索結果, select_View.SelectedButton)
                gdicPrm.Add("return_value", return_value)
            End If
            Return True
        Catch ex As Exception
            DirectCast(System.Windows.Application.Current.Properties("eventlog"), SKEventLog).WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Encodes each row as a run of KEY=value; pairs and joins the rows with the literal token
    ''' "[改行]". Example: a row with ID "X1", Kubun "1", HyoujyunUser "0", Type "2", 単位 "m", 単価コード
    ''' "X1", no Kaisou_ID and no Name gives "A001=X1;A006=1;A007=0;A008=2;A014=m;". A second row is
    ''' appended after "[改行]". On an exception it logs and returns "".
    ''' </summary>
    Private Function setSelect_Row_戻り文字(lst検索結果 As List(Of Row_Select_検索結果), selectedButton_String As String) As String
        Try
            Dim StrPrm As String
            StrPrm = ""
            For Each o検索結果 As Row_Select_検索結果 In lst検索結果
                Dim o基礎単価部 As Row_Select_検索結果_基礎単価

                '改行文字を入れる
                If StrPrm <> "" Then
                    ' The separator goes before every row except the first. The first row is
                    ' detected by StrPrm still being empty.
                    StrPrm = StrPrm + "[改行]"
                End If
                '戻り値（文字）の設定
                If selectedButton_String = "階層を検索" AndAlso o検索結果 IsNot Nothing Then
                    '構成からデーターの検索Selectの戻り値の設定
                    If Not String.IsNullOrWhiteSpace(o検索結果.Kaisou_ID) Then
                        ' L001 and A004 are written only for the "階層を検索" button. L006 below is
                        ' written for any button, so under that button a Kaisou_ID appears twice,
                        ' under L001 and L006.
                        StrPrm = StrPrm + String.Concat("L001", "=", o検索結果.Kaisou_ID, ";")
                    End If
                    '単価コードの設定
                    If Not String.IsNullOrWhiteSpace(o検索結果.単価コード) Then
                        StrPrm = StrPrm + String.Concat("A004", "=", o検索結果.単価コード, ";")
                    End If
                End If
                '計算書の設定
                If Not o検索結果 Is Nothing Then
                    If Not String.IsNullOrWhiteSpace(o検索結果.Kaisou_ID) Then
                        StrPrm = StrPrm + String.Concat("L006", "=", o検索結果.Kaisou_ID, ";")
                    End If
                End If
                '工事の設定
                StrPrm = StrPrm + String.Concat("A001", "=", o検索結果.ID, ";")
                StrPrm = StrPrm + String.Concat("A006", "=", o検索結果.Kubun, ";")
                StrPrm = StrPrm + String.Concat("A007", "=", o検索結果.HyoujyunUser, ";")
                StrPrm = StrPrm + String.Concat("A008", "=", o検索結果.Type, ";")
                If o検索結果.Name IsNot Nothing Then
                    Dim stringArr As String()
                    ' Only the first two lines of Name are used, as name and spec. A one-line Name
                    ' adds neither key, and lines beyond the second are ignored. Trim removes
                    ' whitespace left at the line ends.
                    stringArr = o検索結果.Name.Split(vbCrLf)
                    If stringArr.Length >= 2 Then
                        StrPrm = StrPrm + String.Concat("対応名称", "=", stringArr(0).Trim, ";")
                        StrPrm = StrPrm + String.Concat("対応規格", "=", stringArr(1).Trim, ";")
                    End If
                End If
                StrPrm = StrPrm + String.Concat("A014", "=", o検索結果.単位, ";")
                '単価コードの設定
                If Not String.IsNullOrEmpty(o検索結果.単価コード) AndAlso o検索結果.ID <> o検索結果.単価コード Then
                    StrPrm = StrPrm + String.Concat("対応コード", "=", o検索結果.単価コード, ";")
                End If
                '基礎単価部の設定
                o基礎単価部 = TryCast(o検索結果, Row_Select_検索結果_基礎単価)
                If Not o基礎単価部 Is Nothing Then
                    If Not String.IsNullOrEmpty(o基礎単価部.特殊製品) Then
                        StrPrm = StrPrm + String.Concat("特殊製品", "=", o基礎単価部.特殊製品, ";")
                    End If
                    If Not String.IsNullOrEmpty(o基礎単価部.共通仮設費) Then
                        StrPrm = StrPrm + String.Concat("共通仮設費", "=", o基礎単価部.共通仮設費, ";")
                    End If
                    If Not String.IsNullOrEmpty(o基礎単価部.現場管理費) Then
                        StrPrm = StrPrm + String.Concat("現場管理費", "=", o基礎単価部.現場管理費, ";")
                    End If
                    If Not String.IsNullOrEmpty(o基礎単価部.一般管理費) Then
                        StrPrm = StrPrm + String.Concat("一般管理費", "=", o基礎単価部.一般管理費, ";")
                    End If
                    If Not String.IsNullOrEmpty(o基礎単価部.諸経費) Then
                        StrPrm = StrPrm + String.Concat("諸経費", "=", o基礎単価部.諸経費, ";")
                    End If
                End If
            Next
            Return StrPrm
        Catch ex As Exception
            DirectCast(System.Windows.Application.Current.Properties("eventlog"), SKEventLog).WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Return ""
        End Try
    End Function
#End Region

#Region "計算設定ウィンドウの表示"
    ''' <summary>
    ''' Entry for the calculation-setting window. Startup has to succeed before Global_Variable can
    ''' be read from the Application properties. A new DataSet_Sagyo is registered under
    ''' "dataset_sagyo" before the dialog runs. If startup fails, the result stays at its default of
    ''' False and "errormessage" carries the startup message. If an exception escapes, the caller's
    ''' dictionary is not rewritten.
    ''' </summary>
    Public Function Show_MeisaiProperty(ByRef sdicPrm As Scripting.Dictionary) As Boolean
        Try
            Dim sc_Dic As SkClasses.Common.Dictionary = New SkClasses.Common.Dictionary()
            Dim gdicPrm = sc_Dic.ConvertFromScriptingDictionary(sdicPrm)
            Dim dsExcelApp As ApplicationSub = New ApplicationSub()
            Dim bln起動 = dsExcelApp.VB6_Application_Startup()
            If bln起動 Then
                Global_Variable = DirectCast(Application.Current.Properties("variable"), Global_Variable)
                Dim dataset_Sagyo = New DataSet_Sagyo()
                Application.Current.Properties("dataset_sagyo") = dataset_Sagyo
                ' Assigning to the function name sets the return value and execution then
                ' continues to the write-back below.
                Show_MeisaiProperty = Show_MeisaiPropertySub(gdicPrm)
            Else
                sc_Dic.ValueSet(gdicPrm, "errormessage", dsExcelApp.StartupMessage)
            End If
            ' This runs on both branches, so the host receives either "meisaiproperty" or
            ' "errormessage". The caller's variable is replaced by the newly converted
            ' Scripting.Dictionary.
            sdicPrm = sc_Dic.ConvertToScriptingDictionary(gdicPrm)
        Catch ex As Exception
            Beep()
            ' TryCast leaves skLog_File as Nothing when no file log was registered, and logging is
            ' then skipped.
            Dim skLog_File As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)
            If skLog_File IsNot Nothing Then
                skLog_File.Append(ex.ToString(), EventLogEntryType.Error, 0)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the target database path and record numbers from the parameters, shows
    ''' Kihon_View_KeisanSettei modally and, on OK, stores the window's Tag under "meisaiproperty".
    ''' Errors are not logged here. They go into "errormessage" and the result is False.
    ''' </summary>
    Private Function Show_MeisaiPropertySub(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
        Dim skDic_Prm As SkClasses.Common.Dictionary = New SkClasses.Common.Dictionary()
        Try
            Dim blnRet = False
            Dim strDB_PATH = CStr(skDic_Prm.ValueGet(gdicPrm, "data", ""))
            '工事と設計書別々のデータ対応
            Global_Variable.Sekkeisyo_Data = (IO.Path.GetExtension(strDB_PATH).ToLower = ".tmp")
            ' A ".tmp" extension, in any letter case (for example "a.TMP"), sets only
            ' CS_Sekkeisyo. Any other path, including an empty one, sets only CS_Sagyo. The
            ' connection string that is not set keeps whatever value Global_Variable already held.
            If Global_Variable.Sekkeisyo_Data Then
                Global_Variable.CS_Sekkeisyo = skDBAccess.Get_ConnectionString("Microsoft.ACE.OLEDB.12.0", strDB_PATH,
                                                                                Global_Variable.Workgroup_FilePath, CT_SEKKEISYO_TBL.PASSWORD,
                                                                                "CTﾕｰｻﾞｰ", "WORKGROUP_PASSWORD")
            Else
                Global_Variable.CS_Sagyo = skDBAccess.Get_ConnectionString("Microsoft.ACE.OLEDB.12.0", strDB_PATH,
                                                                                Global_Variable.Workgroup_FilePath, CT_SAGYO_TBL.PASSWORD, "CTﾕｰｻﾞｰ", "WORKGROUP_PASSWORD")
            End If

            ' A missing key falls back to 0. A value that cannot be converted by CInt raises,
            ' which ends up in "errormessage".
            Dim intSekkeisyono = CInt(skDic_Prm.ValueGet(gdicPrm, "sekkeisyono", 0))
            Dim intSekisanno = CInt(skDic_Prm.ValueGet(gdicPrm, "sekisanno", 0))
            Dim intMeisaino = CInt(skDic_Prm.ValueGet(gdicPrm, "meisaino", 0))
            Dim strPro区分 As Integer = CInt(skDic_Prm.ValueGet(gdicPrm, "prokubun", 0))
            Dim str県別仕様区分 = CStr(skDic_Prm.ValueGet(gdicPrm, "県別仕様区分", ""))

            Dim wind設定 As New Kihon_View_KeisanSettei(intSekkeisyono, intSekisanno, intMeisaino)
            Dim dlgRet = wind設定.ShowDialog
            ' ShowDialog returns a nullable Boolean. Cancel or closing the window leaves
            ' "meisaiproperty" unset and the result False.
            If dlgRet = True Then
                Dim strProperty = ""
                ' Tag is Object and is converted implicitly to the String that is stored.
                strProperty = wind設定.Tag

                skDic_Prm.ValueSet(gdicPrm, "meisaiproperty", strProperty)
                blnRet = True
            End If
            Show_MeisaiPropertySub = blnRet
        Catch ex As Exception
            skDic_Prm.ValueSet(gdicPrm, "errormessage", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same startup and write-back sequence as Show_MeisaiProperty, but it runs the pop-up window
    ''' variant through Show_MeisaiPropertyPopUpSub.
    ''' </summary>
    Public Function Show_MeisaiPropertyPopUp(ByRef sdicPrm As Scripting.Dictionary) As Boolean
        Try
            Dim sc_Dic As SkClasses.Common.Dictionary = New SkClasses.Common.Dictionary()
            Dim gdicPrm = sc_Dic.ConvertFromScriptingDictionary(sdicPrm)
            Dim dsExcelApp As ApplicationSub = New ApplicationSub()
            Dim bln起動 = dsExcelApp.VB6_Application_Startup()
            If bln起動 Then
                Global_Variable = DirectCast(Application.Current.Properties("variable"), Global_Variable)
                Dim dataset_Sagyo = New DataSet_Sagyo()
                Application.Current.Properties("dataset_sagyo") = dataset_Sagyo
                Show_MeisaiPropertyPopUp = Show_MeisaiPropertyPopUpSub(gdicPrm)
            Else
                sc_Dic.ValueSet(gdicPrm, "errormessage", dsExcelApp.StartupMessage)
            End If
            sdicPrm = sc_Dic.ConvertToScriptingDictionary(gdicPrm)
        Catch ex As Exception
            Beep()
            Dim skLog_File As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)
            If skLog_File IsNot Nothing Then
                skLog_File.Append(ex.ToString(), EventLogEntryType.Error, 0)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Chooses the connection string in the same way as Show_MeisaiPropertySub. It then opens
    ''' Kihon_View_KeisanSettei_SubWindow, which also receives 県別仕様区分 (default ""). On OK it writes
    ''' four result keys into the parameters.
    ''' </summary>
    Private Function Show_MeisaiPropertyPopUpSub(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
        Dim skDic_Prm As SkClasses.Common.Dictionary = New SkClasses.Common.Dictionary()
        Try
            Dim blnRet = False
            Dim strDB_PATH = CStr(skDic_Prm.ValueGet(gdicPrm, "data", ""))
            '工事と設計書別々のデータ対応
            Global_Variable.Sekkeisyo_Data = (IO.Path.GetExtension(strDB_PATH).ToLower = ".tmp")
            If Global_Variable.Sekkeisyo_Data Then
                Global_Variable.CS_Sekkeisyo = skDBAccess.Get_ConnectionString("Microsoft.ACE.OLEDB.12.0", strDB_PATH,
                                                                                Global_Variable.Workgroup_FilePath, CT_SEKKEISYO_TBL.PASSWORD,
                                                                                "CTﾕｰｻﾞｰ", "WORKGROUP_PASSWORD")
            Else
                Global_Variable.CS_Sagyo = skDBAccess.Get_ConnectionString("Microsoft.ACE.OLEDB.12.0", strDB_PATH,
                                                                                Global_Variable.Workgroup_FilePath, CT_SAGYO_TBL.PASSWORD, "CTﾕｰｻﾞｰ", "WORKGROUP_PASSWORD")
            End If

            Dim intSekkeisyono = CInt(skDic_Prm.ValueGet(gdicPrm, "sekkeisyono", 0))
            Dim intSekisanno = CInt(skDic_Prm.ValueGet(gdicPrm, "sekisanno", 0))
            Dim intMeisaino = CInt(skDic_Prm.ValueGet(gdicPrm, "meisaino", 0))
            Dim intPro区分 = CInt(skDic_Prm.ValueGet(gdicPrm, "prokubun", 0))
            Dim str県別仕様区分 = CStr(skDic_Prm.ValueGet(gdicPrm, "県別仕様区分", ""))

            Dim wind設定 As New Kihon_View_KeisanSettei_SubWindow(intSekkeisyono, intSekisanno, intMeisaino, str県別仕様区分)
            Dim dlgRet = wind設定.ShowDialog
            If dlgRet = True Then
                Dim strProperty = wind設定.ViewModel_KeisainSettei_SubWindow.DataPropertyString
                strProperty = wind設定.DataPropertyString

                ' The host reads these four keys only after a True result. On cancel none of them
                ' is written.
                skDic_Prm.ValueSet(gdicPrm, "meisaiproperty", strProperty)
                skDic_Prm.ValueSet(gdicPrm, "再計算", wind設定.再計算範囲)
                skDic_Prm.ValueSet(gdicPrm, "労務一括割増", wind設定.ViewModel_KeisainSettei_SubWindow.Selected労務一括補正)
                skDic_Prm.ValueSet(gdicPrm, "明細ユーザー集計区分", wind設定.ViewModel_KeisainSettei_SubWindow.Selected明細ユーザー集計区分)
                blnRet = True
            End If
            Show_MeisaiPropertyPopUpSub = blnRet
        Catch ex As Exception
            skDic_Prm.ValueSet(gdicPrm, "errormessage", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unlike the dialog entries it does not run startup. Each call registers a new event log and a
    ''' new file log in the Application properties, replacing any earlier ones. It then passes the
    ''' converted parameters to KeisanSettei_LoadAndSave.Get設定値. Exceptions return False without an
    ''' "errormessage", and sdicPrm then keeps its original contents.
    ''' </summary>
    Public Function GetKeisanSetteiValue(ByRef sdicPrm As Scripting.Dictionary) As Boolean
        ' A host's first call finds no Application to keep the properties in: one is made, as the other entries do.
        ApplicationSub.VB6_Application_Create()
        Dim evtLog As SKEventLog = New SKEventLog()
        Application.Current.Properties("eventlog") = evtLog
        Dim skLog_File As SKFileLog = New SKFileLog()
        Application.Current.Properties("filelog") = skLog_File
        Try
            Dim loandsave As KeisanSettei_LoadAndSave = New KeisanSettei_LoadAndSave()
            Dim skDic_Prm As SkClasses.Common.Dictionary = New SkClasses.Common.Dictionary()
            Dim gdicPrm As Dictionary(Of String, Object) = skDic_Prm.ConvertFromScriptingDictionary(sdicPrm)
            Dim blnRet As Boolean = loandsave.Get設定値(gdicPrm)
            sdicPrm = skDic_Prm.ConvertToScriptingDictionary(gdicPrm)
            Return blnRet
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region
    'Add 2024/03 プロ区分により変更
    Public Function Show_PDFFilePaths(ByRef sdicPrm As Dictionary(Of String, Object)) As Boolean
        ' Overload for a host that passes a Dictionary(Of String, Object), which is edited in
        ' place. A "mode" of "自動読込定義自動選択" delegates to AutoSelectPDFConv. "フォルダ表示" opens the
        ' folder of the first stored path. An absent or blank mode falls through to the file-list
        ' dialog, and any other mode raises. Every exception is written to "errormessage" and the
        ' result is False.
        Dim pdfPatternAutoSet_ViewModel As AutoSelectPDFConv
        ' The file dialog reads the Application's properties: one is made on a host's first call, as the other entries do.
        ApplicationSub.VB6_Application_Create()
        Try
            If sdicPrm.ContainsKey("mode") Then
                Dim strMode As String = sdicPrm("mode")
                If String.IsNullOrWhiteSpace(strMode) Then
                    strMode = ""
                End If
                If strMode = "自動読込定義自動選択" Then
                    If pdfPatternAutoSet_ViewModel Is Nothing Then
                        pdfPatternAutoSet_ViewModel = New AutoSelectPDFConv()
                    End If
                    Return pdfPatternAutoSet_ViewModel.GetPDFPatternID(sdicPrm)
                ElseIf strMode = "フォルダ表示" Then
                    If sdicPrm.ContainsKey("data") Then
                        Dim str設計書 As String = sdicPrm("data")
                        Dim select_viewMode As [Select].Select_ViewModel_Files
                        select_viewMode = New [Select].Select_ViewModel_Files()
                        ' The stored "data" text is split into individual paths. Only the
                        ' directory of the first one is opened.
                        Dim strLstPDFPath() As String = select_viewMode.GetFilePathSplit(str設計書)
                        If strLstPDFPath Is Nothing OrElse strLstPDFPath.Length = 0 Then
                            Throw New ArgumentException("PDFファイルのパスデータがありません。")
                        Else
                            Dim strPath As String
                            strPath = IO.Path.GetDirectoryName(strLstPDFPath(0))
                            If IO.Directory.Exists(strPath) Then
                                ' Process.Start hands the directory path to the shell, which opens
                                ' it in a window. No dialog follows, and the method returns True.
                                Process.Start(strPath)
                            Else
                                Throw New ArgumentException(String.Concat("自動読込した設計書ファイルのフォルダ", vbCrLf, strPath, vbCrLf, "がありません。"))
                            End If
                        End If
                        Return True
                    Else
                        Throw New ArgumentException("PDFファイルのパスデータがありません。")
                    End If
                ElseIf strMode = "" Then
                Else
                    ' The message names the rejected mode, so the host can show which value was
                    ' not handled.
                    Throw New ArgumentException(String.Format("現在、モード：{0}に対応していません。[Show_PDFFilePaths]", strMode))
                End If
            End If

            Dim strバインド変数 = ""
            Dim blnRet As Boolean
            Dim select_View As Select_View_Files
            Dim strTitle As String
            If sdicPrm.ContainsKey("title") Then
                strTitle = sdicPrm("title")
            Else
                strTitle = "設計書自動読込のPDFファイルの参照設定"
            End If
            Dim iProgram_Kubu As Integer
            Dim variable As Global_Variable
            ' When startup never ran there is no registered Global_Variable. A local one is then
            ' built and its Program_Kubu taken from "prokubu". For example "3" gives 3, while
            ' "abc" or a missing key gives -1.
            Global_Variable = DirectCast(Application.Current.Properties("variable"), Global_Variable)
            If Global_Variable Is Nothing Then
                variable = New Global_Variable()
                If sdicPrm.ContainsKey("prokubu") Then
                    If IsNumeric(sdicPrm("prokubu")) Then
                        iProgram_Kubu = sdicPrm("prokubu")
                    Else
                        If Not Integer.TryParse(sdicPrm("prokubu"), iProgram_Kubu) Then
                            iProgram_Kubu = -1
                        End If
                    End If
                Else
                    iProgram_Kubu = -1
                End If
                variable.Program_Kubu = iProgram_Kubu
            Else
                variable = Global_Variable
                iProgram_Kubu = variable.Program_Kubu
            End If

            If sdicPrm.ContainsKey("data") Then
                strバインド変数 = sdicPrm("data")
                select_View = New [Select].Select_View_Files(strバインド変数, strTitle)
                ' A Program_Kubu of -1 keeps the window's default icon. Only non-negative values
                ' load the application icon resource.
                If iProgram_Kubu >= 0 Then
                    Dim rscManager As ResourceManager
                    rscManager = New ResourceManager()
                    select_View.Icon = rscManager.CreateBitmapSource(variable.ApplicationIconImageResourceName)
                End If
                ' The optional "cobris" path is shown as an extra labelled file in the same
                ' dialog.
                If sdicPrm.ContainsKey("cobris") Then
                    strバインド変数 = sdicPrm("cobris")
                    select_View.AddFile(strバインド変数, "ｺﾌﾞﾘｽ")
                End If
                ' On OK the chosen paths replace "data". An existing "cobris" key is overwritten
                ' even with an empty path, but a new one is added only when a non-blank path was
                ' chosen. Cancel returns False and changes nothing.
                If select_View.ShowDialog = True Then
                    sdicPrm("data") = select_View.FilesPath
                    If sdicPrm.ContainsKey("cobris") Then
                        strバインド変数 = select_View.GetFilePath("ｺﾌﾞﾘｽ")
                        sdicPrm("cobris") = strバインド変数
                    Else
                        strバインド変数 = select_View.GetFilePath("ｺﾌﾞﾘｽ")
                        If Not String.IsNullOrWhiteSpace(strバインド変数) Then
                            sdicPrm.Add("cobris", strバインド変数)
                        End If
                    End If
                    blnRet = True
                Else
                    blnRet = False
                End If
            Else
                blnRet = False
                ' A missing "data" key is raised so that the catch below records it in
                ' "errormessage".
                Throw New ArgumentException("PDFファイルのパスデータがありません。")
            End If
            Return blnRet
        Catch ex As Exception
            ' The key is overwritten or added, so a message from an earlier call is replaced.
            If sdicPrm.ContainsKey("errormessage") Then
                sdicPrm("errormessage") = ex.Message
            Else
                sdicPrm.Add("errormessage", ex.Message)
            End If
            Return False
        End Try
    End Function

    Public Function Show_PDFFilePaths(ByRef sdicPrm As Scripting.Dictionary) As Boolean
        ' Overload for a Scripting.Dictionary. It follows the same mode dispatch and dialog flow
        ' as the Dictionary overload, but it has no "cobris" handling. The caller's dictionary
        ' object is edited directly, using Exists in place of ContainsKey.
        Dim pdfPatternAutoSet_ViewModel As AutoSelectPDFConv
        ' The file dialog reads the Application's properties: one is made on a host's first call, as the other entries do.
        ApplicationSub.VB6_Application_Create()
        Try
            If sdicPrm.Exists("mode") Then
                Dim strMode As String = sdicPrm("mode")
                If String.IsNullOrWhiteSpace(strMode) Then
                    strMode = ""
                End If
                If strMode = "自動読込定義自動選択" Then
                    If pdfPatternAutoSet_ViewModel Is Nothing Then
                        pdfPatternAutoSet_ViewModel = New AutoSelectPDFConv()
                    End If
                    Return pdfPatternAutoSet_ViewModel.GetPDFPatternID(sdicPrm)
                ElseIf strMode = "フォルダ表示" Then
                    If sdicPrm.Exists("data") Then
                        Dim str設計書 As String = sdicPrm("data")
                        Dim select_viewMode As [Select].Select_ViewModel_Files
                        select_viewMode = New [Select].Select_ViewModel_Files()
                        Dim strLstPDFPath() As String = select_viewMode.GetFilePathSplit(str設計書)
                        If strLstPDFPath Is Nothing OrElse strLstPDFPath.Length = 0 Then
                            Throw New ArgumentException("PDFファイルのパスデータがありません。")
                        Else
                            Dim strPath As String
                            strPath = IO.Path.GetDirectoryName(strLstPDFPath(0))
                            If IO.Directory.Exists(strPath) Then
                                Process.Start(strPath)
                            Else
                                Throw New ArgumentException(String.Concat("自動読込した設計書ファイルのフォルダ", vbCrLf, strPath, vbCrLf, "がありません。"))
                            End If
                        End If
                        Return True
                    Else
                        Throw New ArgumentException("PDFファイルのパスデータがありません。")
                    End If
                ElseIf strMode = "" Then
                Else
                    Throw New ArgumentException(String.Format("現在、モード：{0}に対応していません。[Show_PDFFilePaths]", strMode))
                End If
            End If

            Dim strバインド変数 = ""
            Dim blnRet As Boolean
            Dim select_View As Select_View_Files
            Dim strTitle As String
            If sdicPrm.Exists("title") Then
                strTitle = sdicPrm("title")
            Else
                strTitle = "設計書自動読込のPDFファイルの参照設定"
            End If
            Dim iProgram_Kubu As Integer
            Dim variable As Global_Variable
            ' Same fallback as the other overload. Without a registered Global_Variable, "prokubu"
            ' decides Program_Kubu, and -1 is used when the value is missing or cannot be parsed.
            Global_Variable = DirectCast(Application.Current.Properties("variable"), Global_Variable)
            If Global_Variable Is Nothing Then
                variable = New Global_Variable()
                If sdicPrm.Exists("prokubu") Then
                    If IsNumeric(sdicPrm("prokubu")) Then
                        iProgram_Kubu = sdicPrm("prokubu")
                    Else
                        If Not Integer.TryParse(sdicPrm("prokubu"), iProgram_Kubu) Then
                            iProgram_Kubu = -1
                        End If
                    End If
                Else
                    iProgram_Kubu = -1
                End If
                variable.Program_Kubu = iProgram_Kubu
            Else
                variable = Global_Variable
                iProgram_Kubu = variable.Program_Kubu
            End If

            If sdicPrm.Exists("data") Then
                strバインド変数 = sdicPrm("data")
                select_View = New [Select].Select_View_Files(strバインド変数, strTitle)
                If iProgram_Kubu >= 0 Then
                    Dim rscManager As ResourceManager
                    rscManager = New ResourceManager()
                    select_View.Icon = rscManager.CreateBitmapSource(variable.ApplicationIconImageResourceName)
                End If
                If select_View.ShowDialog = True Then
                    ' Only "data" is written back, and only after OK.
                    sdicPrm("data") = select_View.FilesPath
                    blnRet = True
                Else
                    blnRet = False
                End If
            Else
                blnRet = False
                Throw New ArgumentException("PDFファイルのパスデータがありません。")
            End If
            Return blnRet
        Catch ex As Exception
            ' Errors land in "errormessage" on the caller's own dictionary object.
            If sdicPrm.Exists("errormessage") Then
                sdicPrm("errormessage") = ex.Message
            Else
                sdicPrm.Add("errormessage", ex.Message)
            End If
            Return False
        End Try
    End Function

    'Add 2021/06/28
    '施工パッケージの自動計算設定ウィンドウの表示
    Public Function Show_SekoPackageSettei(ByRef sdicPrm As Scripting.Dictionary) As Boolean
        ' Converts the host dictionary and delegates to the Dictionary overload of this method.
        ' The Finally block writes the results back on success and on failure, after the Return
        ' value has already been decided.
        Dim bln戻り値 As Boolean
        Dim skDic_Prm As SkClasses.Common.Dictionary = New SkClasses.Common.Dictionary()
        Dim gdicPrm As Dictionary(Of String, Object)

        bln戻り値 = False
        Try
            gdicPrm = skDic_Prm.ConvertFromScriptingDictionary(sdicPrm)
            bln戻り値 = Show_SekoPackageSettei(gdicPrm)
            Return bln戻り値
        Catch ex As Exception
            Return False
        Finally
            ' With captures the original Scripting.Dictionary at entry. After sdicPrm is pointed
            ' at the newly converted dictionary, .RemoveAll therefore clears the original object,
            ' not the one handed back. Any failure in this write-back, for example when conversion
            ' never produced gdicPrm, is swallowed by the inner Try.
            With sdicPrm
                Try
                    sdicPrm = skDic_Prm.ConvertToScriptingDictionary(gdicPrm)
                    .RemoveAll()
                Catch exRet As Exception
                End Try
            End With
        End Try
    End Function

End Class
End Namespace

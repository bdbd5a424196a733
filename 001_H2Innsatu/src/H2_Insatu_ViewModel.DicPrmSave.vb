' Persists print and calculation settings as serialized dictionary strings. The first DicPrmSave
' overload compares the incoming settings with sections rebuilt from the held string
' Global_Variable._strM015. It writes the design-document string through dicPrnSaveSekkei only
' when something changed, then hands the parts to a separate Innsatu_ViewModel for saving.
' Kubunbetuserialize filters the form and code-reassignment entries by their 分類1 value before
' serializing. The second overload writes the calculation settings into the design-document, user
' and standard datasets in that order. The remaining functions prepare comparison parameters, read
' T400 rows and walk tree views for the design-document comparison.
Imports H2.Kihon.ViewModel
Imports System.ComponentModel
Imports Microsoft.Win32
Imports SkClasses.Common
Imports System.Windows
Imports Common = SkClasses.Common
Imports Model = H2Classes.Model

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged, IDisposable


    ''' <summary>
    ''' Returns True from the non-print branch even when the design-document write fails, because
    ''' that failure is only reported in a message box. Any exception, including a duplicate key
    ''' while building the display-order maps, is logged and makes the result False.
    ''' </summary>
    Public Function DicPrmSave(strMode As String, _
                               dic帳票 As Dictionary(Of String, Object), _
                               dicコード付替 As Dictionary(Of String, Object), _
                               dic設定値 As Dictionary(Of String, Object), _
                               dic定数 As Dictionary(Of String, Object), _
                               dic広島内訳書 As Dictionary(Of String, Object), _
                               L000 As Integer, SekisanNo As Integer, _
                               ByRef dsSekkeisyo As Model.DataSet_Sekkeisyo, _
                               ByRef dsSagyo As Model.DataSet_Sagyo, _
                               ByRef dsHyoujyun As Model.DataSet_Hyoujyun, _
                               ByRef dsUser As Model.DataSet_User, _
                           ByRef blnSekkeisyo_Data As Boolean) As Boolean
        Try
            Dim H2_Insatu_ViewModel_Instance As New Innsatu_ViewModel
#Region "印刷設定値保存"
            Dim _Dictionary As New Common.Dictionary
            Dim Dic親 As New Dictionary(Of String, Object)
            Dim strPrm As String = ""

            Dim dic工事書 As New Dictionary(Of String, Object)

            Dim dic個別情報_old As New Dictionary(Of String, Object)
            Dim dic設定値_old As New Dictionary(Of String, Object)
            Dim dic広島内訳書_old As New Dictionary(Of String, Object)
            Dim dic基本情報_old As New Dictionary(Of String, Object)

            ' blnSave works as a first-save flag. When no held string exists yet, it becomes 1 and
            ' forces a write whatever the comparisons say.
            Dim blnSave As Integer = 0
            If Global_Variable._strM015 Is Nothing Then
                Global_Variable._strM015 = ""
                blnSave = 1
            End If
            ' The four _old dictionaries are filled from the held string and act as the baseline
            ' for every change check below.
            _Dictionary.DicReverse("dic個別情報", Global_Variable._strM015, dic個別情報_old)
            _Dictionary.DicReverse("dic設定値", Global_Variable._strM015, dic設定値_old)
            _Dictionary.DicReverse("dic広島内訳書", Global_Variable._strM015, dic広島内訳書_old)
            _Dictionary.DicReverse("dic基本情報", Global_Variable._strM015, dic基本情報_old)
            ' Any mode without 印刷 in its text takes this settings-only path. Only dic設定値 is
            ' compared here; the other sections are carried over unchanged from the held string.
            If Not strMode.Contains("印刷") Then

                _Dictionary.DicReverse("dic設定値", Global_Variable._strM015, dic設定値_old)

                If blnSave = 1 OrElse Not _Dictionary.DicCompare(dic設定値_old, dic設定値) Then
                    If Not dic工事書.ContainsKey("dic設定値") Then
                        dic工事書.Add("dic設定値", dic設定値)
                    Else
                        dic工事書("dic設定値") = dic設定値
                    End If
                    If Not dic工事書.ContainsKey("dic個別情報") Then
                        dic工事書.Add("dic個別情報", dic個別情報_old)
                    Else
                        dic工事書("dic個別情報") = dic個別情報_old
                    End If
                    If Not dic工事書.ContainsKey("dic広島内訳書") Then
                        ' Unlike dic設定値 and dic個別情報, these two sections are included only when the
                        ' held string had non-empty content for them.
                        If dic広島内訳書_old IsNot Nothing AndAlso dic広島内訳書_old.Count > 0 Then
                            dic工事書.Add("dic広島内訳書", dic広島内訳書_old)
                        End If
                    Else
                        dic工事書("dic広島内訳書") = dic広島内訳書_old
                    End If
                    If Not dic工事書.ContainsKey("dic基本情報") Then
                        If dic基本情報_old IsNot Nothing AndAlso dic基本情報_old.Count > 0 Then
                            dic工事書.Add("dic基本情報", dic基本情報_old)
                        End If
                    Else
                        dic工事書("dic基本情報") = dic基本情報_old
                    End If

                    ' dic工事書 is serialized into strPrm, and that string is what dicPrnSaveSekkei
                    ' stores.
                    _Dictionary.dicserialize(0, dic工事書, strPrm)
                    If Not dicPrnSaveSekkei(strPrm, dsSekkeisyo, dsSagyo, blnSekkeisyo_Data) Then
                        Beep()
                        MessageBox.Show("設計書　Dictionary の更新に失敗しました", "確認",
                   MessageBoxButton.OK,
                   MessageBoxImage.Error)
                    End If
                End If

                Return True
            End If
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":①-1")
            _Dictionary.ValueSet(Dic親, "dic帳票", dic帳票)
            _Dictionary.ValueSet(Dic親, "dicコード付替", dicコード付替)
            _Dictionary.ValueSet(Dic親, "dic設定値", dic設定値)
            ' Maps each form key to its 表示 value. The extra 分類1 entry means a form keyed 分類1 would
            ' make Add throw, so the whole call would return False.
            Dim dic表示順_帳票 As New Dictionary(Of String, Object)
            dic表示順_帳票.Add("分類1", "")
            For Each rec帳票 In Dic親("dic帳票")
                dic表示順_帳票.Add(rec帳票.Key, rec帳票.value("表示"))
            Next
            Dim dic表示順_コード付替 As New Dictionary(Of String, Object)
            For Each rec帳票 In Dic親("dicコード付替")
                dic表示順_コード付替.Add(rec帳票.Key, rec帳票.value("表示"))
            Next
            Dim dic帳票パターン As New Dictionary(Of String, Object)
            dic帳票パターン.Add("dic表示順_帳票", dic表示順_帳票)
            dic帳票パターン.Add("dic表示順_コード付替", dic表示順_コード付替)
            ' The selected pattern is embedded only when the ID exists in dic定数 and also names an
            ' existing form. Otherwise the section is simply absent.
            If dic定数.ContainsKey("パターンID") AndAlso dic帳票.ContainsKey(dic定数("パターンID")) Then
                dic帳票パターン.Add("dic帳票パターン", dic帳票(dic定数("パターンID")))
            End If

            If dic定数.ContainsKey("コード付替パターンID") AndAlso dicコード付替.ContainsKey(dic定数("コード付替パターンID")) Then
                dic帳票パターン.Add("dicコード付替パターン", dicコード付替(dic定数("コード付替パターンID")))
            End If

            dic帳票パターン.Add("dic定数", dic定数)
            ' dic定数 is the same object already stored in dic帳票パターン, so this default 分類1 entry also
            ' appears in the individual-information section.
            If Not dic定数.ContainsKey("分類1") Then dic定数.Add("分類1", "")
            _Dictionary.ValueSet(Dic親, "dic個別情報", dic帳票パターン)


            ' In print mode the old basic information is kept even when empty, whereas the
            ' settings-only path drops an empty one.
            If dic基本情報_old IsNot Nothing Then dic工事書.Add("dic基本情報", dic基本情報_old)

            dic工事書.Add("dic個別情報", dic帳票パターン)
            dic工事書.Add("dic設定値", dic設定値)

            ' A supplied Hiroshima breakdown replaces the held one. Without one, the held version
            ' is kept when it has entries.
            If dic広島内訳書 IsNot Nothing Then
                dic工事書.Add("dic広島内訳書", dic広島内訳書)
            ElseIf dic広島内訳書_old IsNot Nothing AndAlso dic広島内訳書_old.Count > 0 Then
                dic工事書.Add("dic広島内訳書", dic広島内訳書_old)
            End If

            '新旧の比較
            '旧(保持)
            _Dictionary.dicserialize(0, dic工事書, strPrm)
            Dim dic個別_New As New Dictionary(Of String, Object)
            If Not dic個別情報_old.ContainsKey("dic定数") Or Not dic帳票パターン.ContainsKey("dic定数") Then
                blnSave = 1
            Else
                ' dic定数 is stripped from both sides so that constants alone never count as a
                ' change. For example, if only a constant other than the pattern IDs differs, and
                ' the settings match, nothing is written.
                _Dictionary.dicCopy(dic個別_New, dic帳票パターン)
                dic個別_New.Remove("dic定数")
                dic個別情報_old.Remove("dic定数")
            End If
            ' Writes when this is a first save, when the individual information or settings
            ' differ, or when a supplied Hiroshima breakdown differs. An omitted breakdown is
            ' never compared.
            If blnSave = 1 OrElse Not _Dictionary.DicCompare(dic個別_New, dic個別情報_old) OrElse Not _Dictionary.DicCompare(dic設定値, dic設定値_old) OrElse (dic広島内訳書 IsNot Nothing AndAlso Not _Dictionary.DicCompare(dic広島内訳書, dic広島内訳書_old)) Then

                If Not dicPrnSaveSekkei(strPrm, dsSekkeisyo, dsSagyo, blnSekkeisyo_Data) Then
                    Beep()
                    MessageBox.Show("設計書　Dictionary の更新に失敗しました", "確認",
               MessageBoxButton.OK,
               MessageBoxImage.Error)
                End If
            End If

#End Region
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":①-2")


            ' strPrm is overwritten here with the user-filtered serialization, which keeps only
            ' entries whose 分類1 is ユーザー.
            If Not Kubunbetuserialize("ユーザー", strPrm, Dic親) Then
                MessageBox.Show("ユーザー　Dictionary の文字列化に失敗しました", "確認",
                   MessageBoxButton.OK,
                   MessageBoxImage.Error)
            End If
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":①-2-1")

            If Global_Variable.Program_Mode = Global_Variable.License_Mode.Eigyo Then
            End If
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":①-2-2")
            ' The three parts are passed in this order to a separate view model: code
            ' reassignments, then settings, then the individual-information pattern built above.
            H2_Insatu_ViewModel_Instance.Save_CodeTukekae(dicコード付替)
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":①-3")
            H2_Insatu_ViewModel_Instance.Save_Setteichi(dic設定値)
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":④")
            H2_Insatu_ViewModel_Instance.Save_KobetuJyouhou(dic帳票パターン)
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":⑤")

            DicPrmSave = True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            DicPrmSave = False
        End Try
    End Function
    ''' <summary>
    ''' Builds a reduced parent dictionary for one category and serializes it into strPrm. Returns
    ''' False, after logging, if any step throws.
    ''' </summary>
    Private Function Kubunbetuserialize(strKey As String, ByRef strPrm As String, dic親 As Dictionary(Of String, Object)) As Boolean
        Try
            Dim _Dictionary As New Common.Dictionary
            Dim dic親_New As New Dictionary(Of String, Object)
            Dim dic帳票_New As New Dictionary(Of String, Object)
            Dim dicコード付替_New As New Dictionary(Of String, Object)
            Dim dic個別情報 As New Dictionary(Of String, Object)
            If dic親.ContainsKey("dic帳票") Then
                For Each rec帳票 In dic親("dic帳票")
                    ' Entries without 分類1 fall back to an empty string, so they match no non-empty
                    ' category key. For example, with strKey ユーザー an entry whose 分類1 is 標準 is left
                    ' out.
                    Dim ItemKihon As Object = _Dictionary.ValueGet(rec帳票.Value, "分類1", "")
                    If ItemKihon = strKey Then
                        dic帳票_New.Add(rec帳票.Key, rec帳票.Value)
                    End If
                Next
            End If

            If dic親.ContainsKey("dicコード付替") Then
                For Each rec帳票 In dic親("dicコード付替")
                    Dim ItemKihon As Object = _Dictionary.ValueGet(rec帳票.Value, "分類1", "")
                    If ItemKihon = strKey Then
                        dicコード付替_New.Add(rec帳票.Key, rec帳票.Value)
                    End If
                Next
            End If

            dic親_New.Add("dic帳票", dic帳票_New)
            dic親_New.Add("dicコード付替", dicコード付替_New)
            ' The calculation settings are copied whole, without category filtering, for every
            ' key.
            If dic親.ContainsKey("dic計算設定") Then dic親_New.Add("dic計算設定", dic親("dic計算設定"))
            ' Settings and individual information go only into the design document and user
            ' strings. The standard string gets the filtered sections and the calculation settings only.
            If (strKey = "設計書" Or (strKey = "ユーザー")) AndAlso dic親.ContainsKey("dic設定値") Then
                dic親_New.Add("dic設定値", dic親("dic設定値"))
                ' Individual information is added only when settings are present as well.
                If dic親.ContainsKey("dic個別情報") Then dic親_New.Add("dic個別情報", dic親("dic個別情報"))
            End If
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":①-2-1-1")

            ' Both filtered maps are always added, even when empty, so the serialized string keeps
            ' the same top-level sections.
            _Dictionary.dicserialize(0, dic親_New, strPrm)
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":①-2-1-2")

            Kubunbetuserialize = True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Kubunbetuserialize = False
        End Try
    End Function


    ''' <summary>
    ''' Stores strPrm in the M015_M_予備1 column through SekkeisyoKihonkoumoku_Update_sub_Atai. False
    ''' from that call, or an exception, makes this return False.
    ''' </summary>
    Private Function dicPrnSaveSekkei(ByRef strPrm As String,
                                      ByRef dsSekkeisyo As Model.DataSet_Sekkeisyo,
                                      ByRef dsSagyo As Model.DataSet_Sagyo,
                                     ByVal blnSekkeisyo_Data As Boolean) As Boolean
        Try
            If SekkeisyoKihonkoumoku_Update_sub_Atai(strPrm, "M015_M_予備1", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) = False Then Return False
            Return True
        Catch e As Exception
            myEventlog.WriteEntry(e.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(e.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    Private Function dicPrnSaveHyojyun(ByRef strPrm As String, _
                                       ByRef dsHyoujyun As Model.DataSet_Hyoujyun, _
                                       ByVal L000 As Integer) As Boolean
        Try
            ' Selects standard rows with L001_ID 1 for the given L000. Only the first match is
            ' updated.
            Dim drsT130 = From rec In dsHyoujyun.T130 Where rec.L001_ID = 1 And rec.L000_ID = L000
            ' No matching row means nothing is written, yet the function still reports success.
            If drsT130.Count > 0 Then
                drsT130(0).M015_M_予備1 = strPrm
            End If
            Return True
        Catch e As Exception
            myEventlog.WriteEntry(e.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(e.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Same pattern as dicPrnSaveHyojyun, applied to user table T230.
    ''' </summary>
    Private Function dicPrnSaveUser(ByRef strPrm As String, ByRef dsUser As Model.DataSet_User, ByVal L000 As Integer) As Boolean
        Try
            Dim drsT230 = From rec In dsUser.T230 Where rec.L001_ID = 1 And rec.L000_ID = L000
            If drsT230.Count > 0 Then
                drsT230(0).M015_M_予備1 = strPrm
            End If
            Return True
        Catch e As Exception
            myEventlog.WriteEntry(e.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(e.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    Public Function get_lstT400(strA000 As String) As List(Of Model.DataSet_Sonota.T400Row)
        Try
            Dim dm As New Model.DataManager_Sonota(Global_Variable.CS_Sonota)
            Dim lst As New List(Of Model.DataSet_Sonota.T400Row)
            ' T400 is loaded from the database only while the cached table is empty, so later
            ' calls reuse the rows already in _dsSonota.
            If _dsSonota.T400.Count = 0 Then
                dm.T400_Fill(_dsSonota)
            End If
            dm.GetList_T400_Like_A000(_dsSonota, lst, strA000)
            ' On an exception the function result is never assigned, so the caller receives
            ' Nothing instead of an empty list.
            get_lstT400 = lst

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Function


    ''' <summary>
    ''' Writes only the calculation settings, one string per destination. Each failure is reported
    ''' in a message box and the next step still runs; True is returned unless something throws.
    ''' </summary>
    Public Function DicPrmSave(dic計算設定 As Dictionary(Of String, Object), L000 As Integer, SekisanNo As Integer, ByRef dsSekkeisyo As Model.DataSet_Sekkeisyo, ByRef dsSagyo As Model.DataSet_Sagyo, ByRef dsHyoujyun As Model.DataSet_Hyoujyun, ByRef dsUser As Model.DataSet_User, ByVal blnSekkeisyo_Data As Boolean) As Boolean
        Try
            Dim _Dictionary As New Common.Dictionary
            Dim Dic親 As New Dictionary(Of String, Object)
            ' Dic親 holds nothing but dic計算設定. Each filtered string therefore carries empty form
            ' and code-reassignment maps, and the standard string gets no settings or individual
            ' information.
            _Dictionary.ValueSet(Dic親, "dic計算設定", dic計算設定)

            Dim strPrm As String = ""
            If Not Kubunbetuserialize("設計書", strPrm, Dic親) Then
                MessageBox.Show("基本情報_設計書　Dictionary の文字列化に失敗しました", "確認",
                   MessageBoxButton.OK,
                   MessageBoxImage.Error)

            End If
            ' Takes the design-document data from the class fields and the global flag, not from
            ' the matching parameters.
            If Not dicPrnSaveSekkei(strPrm, _dsSekkeisyo, _dsSagyo, Global_Variable.Sekkeisyo_Data) Then
                Beep()
                MessageBox.Show("基本情報_設計書　Dictionary の更新に失敗しました", "確認",
           MessageBoxButton.OK,
           MessageBoxImage.Error)
            End If


            If Not Kubunbetuserialize("ユーザー", strPrm, Dic親) Then
                MessageBox.Show("基本情報_ユーザー　Dictionary の文字列化に失敗しました", "確認",
                   MessageBoxButton.OK,
                   MessageBoxImage.Error)
            End If
            ' The user string goes to the T230 row with L000_ID fixed at 1, not the L000 argument.
            If Not dicPrnSaveUser(strPrm, dsUser, 1) Then
                Beep()
                MessageBox.Show("基本情報_ユーザー　Dictionary の更新に失敗しました", "確認",
                   MessageBoxButton.OK,
                   MessageBoxImage.Error)
            End If
            If Not Kubunbetuserialize("標準", strPrm, Dic親) Then
                MessageBox.Show("基本情報_標準　Dictionary の文字列化に失敗しました", "確認",
                   MessageBoxButton.OK,
                   MessageBoxImage.Error)
            End If
            ' The standard string is likewise written to the T130 row with L000_ID 1.
            If Not dicPrnSaveHyojyun(strPrm, dsHyoujyun, 1) Then
                Beep()
                MessageBox.Show("基本情報_標準　Dictionary の更新に失敗しました", "確認",
                   MessageBoxButton.OK,
                   MessageBoxImage.Error)
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stores a fixed name/specification replacement table in dicPrm under 名称規格置換 and always
    ''' returns True.
    ''' </summary>
    Public Function 設計書比較_名称規格置換(ByRef dicPrm As Dictionary(Of String, Object)) As Boolean
        Dim _Dictionary As New Common.Dictionary
        Dim dic名称規格置換 As New Dictionary(Of String, String)
        ' Each key and its replacement join a name and a specification with [/]. Keys must be
        ' unique or Add throws.
        dic名称規格置換.Add("小型バックホウ運転[/]112_標準型排1 山積0.13m3(平積0.10m3)",
                            "小型ﾊﾞｯｸﾎｳ(ｸﾛｰﾗ型)[標準型･排対型(第1次基準値)]運転[/]T7h 標準ﾊﾞｹｯﾄ容量(山積0.13/平積0.10m3)")
        dic名称規格置換.Add("ダンプトラック運転[/]011_オンロードディーゼル 2t積級",
                            "ﾀﾞﾝﾌﾟﾄﾗｯｸ[ｵﾝﾛｰﾄﾞ･ﾃﾞｨｰｾﾞﾙ]運転[/]T5.9h 2t積級")
        dic名称規格置換.Add("<賃>小型バックホウ(クローラ型)[/]山積0.11m3(平積0.08) 排出ガス対策型(第1,2,3次基準値)低騒音",
                            "<賃>小型ﾊﾞｯｸﾎｳ(ｸﾛｰﾗ型)[/]山積0.11m3(平積0.08) 排出ｶﾞｽ対策型(第1､2次基準値)低騒音")
        dic名称規格置換.Add("<賃>バックホウ(クローラ型)[/]山積0.8m3(平積0.6) 排出ガス対策型(第1,2,3次基準値)低騒音",
                            "<賃>ﾊﾞｯｸﾎｳ(ｸﾛｰﾗ型)[/]山積0.8m3(平積0.6) 排出ｶﾞｽ対策型(第1､2次基準値)低騒音")
        _Dictionary.ValueSet(dicPrm, "名称規格置換", dic名称規格置換)
        Return True

    End Function
    ''' <summary>
    ''' Returns 未登録 when the null flag is True; otherwise returns the item value converted to a
    ''' string.
    ''' </summary>
    Public Function 基本情報取得(recT030_項目_isNull As [Object], _
                       recT030_項目 As [Object]) As String
        Dim 値 As String = ""

        If recT030_項目_isNull = True Then
            値 = "未登録"
        Else
            値 = recT030_項目
        End If
        基本情報取得 = 値
    End Function
    Public Function 設計書比較( _
            strMode As String, _
                  ByRef lstTreeview_00 As List(Of TreeView_Model), _
                  ByRef lstTreeview_01 As List(Of TreeView_Model), _
                  lstU000_U040_Kijyun_00 As List(Of Model.Row_U000_U040), _
                  lstU000_U040_Kijyun_01 As List(Of Model.Row_U000_U040), _
                      ByRef dicPrm As Dictionary(Of String, Object)) As Boolean

        Try
            Dim _Dictionary As New Common.Dictionary

            ' Only top-level nodes that have children are passed on, and each is compared against
            ' the whole second tree. Returns False after logging if any comparison throws.
            For Each child In lstTreeview_00
                If child.Children.Count > 0 Then
                    設計書比較_元_sub(strMode,
                                  child,
                                  lstTreeview_01,
                                  lstU000_U040_Kijyun_00,
                                  lstU000_U040_Kijyun_01,
                                        dicPrm)
                End If
            Next


            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function


End Class

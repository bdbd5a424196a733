' Holds helper routines for the unit-price table screens: opening the parameter-center
' detail-property dialog, merging old and new year condition data into revised tab-separated text,
' loading path settings from a config file, writing tab-separated auto-booking log rows, reading
' delimited Shift_JIS files, and copying DataGrid selections to the clipboard. The logging,
' protection, variable and culture objects are fetched from Application.Current.Properties when an
' instance is created and are shared by every method's Catch block. Most routines pass data as
' dictionaries or as tab/CrLf text, whose keyed values are read through SkStringData.PrmGet.
' Failures are logged to both the event log and the file log and usually shown in a MessageBox,
' and the routine then returns False, "" or Nothing.
Imports H2.Tankahyo.H2_SP_Yobidashi
Imports System.Windows.Controls
Imports H2Classes.ViewModel.パラメータセンタ
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports H2Classes.Model
Imports SkClasses.Common.SkFile
Imports System.IO

''' <summary>
''' 単価表ビューモデルクラス（仮置き中）　集計設計書、内訳書などの関連コードがモデル参照できないため変数の持ち込みの為一旦ここに
''' </summary>
Partial Public Class H2_ViewModelClass


    ''' <summary>
    ''' These fields are filled once per instance from the application-wide Properties bag; TryCast
    ''' yields Nothing when a key is missing or holds another type, so a Catch block that logs would
    ''' then itself throw.
    ''' </summary>
    Dim myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Dim myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
    Dim Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(System.Windows.Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Dim Global_Variable As H2Classes.Model.Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
    Dim Global_CultureInfo As System.Globalization.CultureInfo = TryCast(System.Windows.Application.Current.Properties("ci"), System.Globalization.CultureInfo)

    ''' <summary>
    ''' Instance-level string helper; パラメータセンター明細 uses this one, while the other methods declare
    ''' their own local skData that hides it.
    ''' </summary>
    Dim skData As New SkStringData


    Function 単価表名称のかぶせ(dic設定 As Dictionary(Of String, Object)) As String
        Dim skData As New SkClasses.Common.SkStringMath.SkStringData
        Dim strリスト As String = dic設定("明細種類リスト")

        Return Nothing
    End Function


    ''' <summary>
    ''' Returns True as soon as any one of the three expense-rate flags equals "対象にしない" or the user
    ''' aggregation class is non-blank; a key absent from dicPrm明細 is skipped rather than treated as
    ''' a match. Example: {"現場管理費率対象"="対象にしない"} gives True; {"共通仮設費率対象"="対象にする"} alone gives False.
    ''' </summary>
    Function 施工パッケージ明細集計_判定(dicPrm明細 As Dictionary(Of String, Object)) As Boolean

        If dicPrm明細.ContainsKey("共通仮設費率対象") = True Then
            If dicPrm明細("共通仮設費率対象") = "対象にしない" Then
                Return True
            End If
        End If

        If dicPrm明細.ContainsKey("現場管理費率対象") = True Then
            If dicPrm明細("現場管理費率対象") = "対象にしない" Then
                Return True
            End If
        End If

        If dicPrm明細.ContainsKey("一般管理費率対象") = True Then
            If dicPrm明細("一般管理費率対象") = "対象にしない" Then
                Return True
            End If
        End If

        If dicPrm明細.ContainsKey("明細ユーザー集計区分") = True Then
            If String.IsNullOrWhiteSpace(dicPrm明細("明細ユーザー集計区分")) = False Then
                Return True
            End If
        End If

        Return False
    End Function
    ''' <summary>Separator of a combo's item list in the parameter-center settings (the "[item]" list Kihon_View_SekoPackageSettei_UC.SetComboboxCellItem splits).</summary>
    Private Const 項目切り分け As String = "[item]"

    '''<summary>パラメータセンターの設定
    ''' </summary>
    Public Function パラメータセンター明細(ByRef dicPrm As Dictionary(Of String, Object), dic設定 As Dictionary(Of String, Object)) As Boolean

        ' dicPrm is serialized to text for the settings loader and is rebuilt from the dialog's
        ' saved text only when the user confirms, so on cancel or error the caller's dictionary is
        ' left as it was.
        Try
            Dim cls_dic As New SkClasses.Common.Dictionary
            Dim strPrm As String = ""
            cls_dic.dicserialize(0, dicPrm, strPrm)

            Dim ViewModel_パラメータセンタ設定一覧 As New H2Classes.ViewModel.ViewModel_パラメータセンタ設定一覧
            ViewModel_パラメータセンタ設定一覧.Loadパラメータセンタ設定_設定レベル別(strPrm, "")

            Dim cViewModel = ViewModel_パラメータセンタ設定一覧.ViewModel_明細プロパティ
            ' The property view model is set to the detail-kind settings level before the combo
            ' items and the hidden keys are applied.
            cViewModel.設定レベル = ViewModel_施工パッケージ設定.設定レベル_明細種類
            If dic設定.ContainsKey("明細ユーザー集計区分") = True Then
                Dim dicItemリスト As New Dictionary(Of String, Object)
                With dicItemリスト
                    .Clear()
                    ' When gblnEH公土研 is True, the combo list is fixed; otherwise the tab-separated
                    ' values from dic設定 become items, e.g. "A" & vbTab & "B" yields
                    ' "設定しない[item]A[item]B".
                    If gblnEH公土研 = True Then
                        .Add("明細ユーザー集計区分", "設定しない" & 項目切り分け & "支給品費")
                    Else
                        .Add("明細ユーザー集計区分", "設定しない" & 項目切り分け & skData.skReplace(dic設定("明細ユーザー集計区分"), vbTab, 項目切り分け))
                    End If
                End With
                cViewModel.設定項目ComboItemリスト = dicItemリスト
            End If

            ' Each feature flag hides its items unless it is exactly "表示する"; these flag keys are
            ' read without ContainsKey, so dic設定 must hold them or the lookup raises and the Catch
            ' path returns False.
            If gblnEH公土研 = False Then
                If dic設定("明細ユーザー集計区分機能使用フラグ") <> "表示する" Then cViewModel.Add非表示設定項目キーID("明細ユーザー集計区分")
            End If

            If dic設定("経費率対象設定機能使用フラグ") <> "表示する" Then
                cViewModel.Add非表示設定項目キーID("共通仮設費率対象")
                cViewModel.Add非表示設定項目キーID("現場管理費率対象")
                cViewModel.Add非表示設定項目キーID("一般管理費率対象")
            End If
            If dic設定("管理費区分設定機能使用フラグ") <> "表示する" Then
                cViewModel.Add非表示設定項目キーID("管理費区分")
            End If

            Dim dlg設定 As New H2.Kihon.Kihon_View_SekoPackageSettei(cViewModel) With {.Title = "明細プロパティ"}
            ' ShowDialog returns a nullable Boolean; only an explicit True counts as confirmation,
            ' and False or Nothing fall through to Return False.
            Dim R As Boolean? = dlg設定.ShowDialog
            If R = True Then
                strPrm = ViewModel_パラメータセンタ設定一覧.Get施工パッケージ設定値SaveValue
                dicPrm.Clear()
                ' dicPrm is cleared first so keys the dialog no longer saves do not survive from
                ' the old contents.
                cls_dic.dicserializeReverce(0, dicPrm, strPrm)
                Return True
            End If
            Return False

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, CType(Nothing, Short?), CType(Nothing, String), CType(Nothing, String))
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show(ex.Message, "パラメータセンター明細")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds revised condition text for a new year from the old and new CrLf-separated condition
    ''' texts and returns it as tab CSV lines; str改訂要素 receives the revision elements from the code
    ''' list, "改訂無" when the table is not listed and the counts match, or "改訂情報不正" on a count
    ''' mismatch or an exception.
    ''' </summary>
    Function 施工P年度改訂(ByVal str旧年度 As String, ByRef str新年度 As String, ByRef str改訂要素 As String) As String

        Try
            Dim cls_H2_SP_Data As New H2_SP_Data
            Dim 施工P年度改訂コードリスト = cls_H2_SP_Data.施工P年度改訂コードリスト_2016()


            Dim skData As New SkStringData
            Dim cls_H2_SP_Models As New H2Classes.Model.H2_SP_Models
            Dim Sp_Kagami As New H2Classes.Model.Sp_Kagami
            Dim lstSp_JyokenClass As New List(Of H2Classes.Model.JyokenClass)
            Dim lstSp_JyokenClass_Sp_Keisu As New List(Of H2Classes.Model.Sp_JyokenClass)
            Dim lstSP_KoseiClass As New List(Of H2Classes.Model.SP_KoseiClass)
            Dim lstSP_KoseihiClass As New List(Of H2Classes.Model.SP_KoseihiClass)
            Dim ViewModel_Jacic As New H2Classes.ViewModel.ViewModel_Jacic

            Dim cls_File As New SkClasses.Common.SkFile.SkFile
            Dim 旧スト = Split(str旧年度, vbCrLf)
            Dim 新スト = Split(str新年度, vbCrLf)
            '新旧条件を比較して変更の必要なものを設定
            'かつ、表題要素を比較して変更対象を取得する


            Dim Sp_Jyoken As New H2Classes.Model.JyokenClass
            Dim Sp_Jyoken_旧 As New List(Of H2Classes.Model.JyokenClass)
            Dim Sp_Jyoken_新 As New List(Of H2Classes.Model.JyokenClass)
            Dim Sp_Jyoken_新改 As New List(Of H2Classes.Model.JyokenClass)
            ' When the new-year text carries a "鏡" parameter it is passed, together with strTemp
            ' and the new list, to 変換正規化To物調_CSV; each non-blank line of strTemp is then parsed by
            ' Get_SP_keisu and appended to the same list.
            Dim strTemp = str新年度
            If String.IsNullOrWhiteSpace(skData.PrmGet(str新年度, "鏡")) = False Then
                ViewModel_Jacic.変換正規化To物調_CSV(strTemp, str新年度, Sp_Jyoken_新)
            End If
            For Each str As String In Split(strTemp, vbCrLf)
                If String.IsNullOrWhiteSpace(str) Then Continue For
                Sp_Jyoken_新.Add(cls_H2_SP_Models.Get_SP_keisu(str))
            Next
            ' The old-year text goes through the same conversion and per-line parsing into
            ' Sp_Jyoken_旧.
            strTemp = str旧年度
            If String.IsNullOrWhiteSpace(skData.PrmGet(str旧年度, "鏡")) = False Then
                ViewModel_Jacic.変換正規化To物調_CSV(strTemp, str旧年度, Sp_Jyoken_旧)
            End If
            For Each str As String In Split(strTemp, vbCrLf)
                If String.IsNullOrWhiteSpace(str) Then Continue For
                Sp_Jyoken_旧.Add(cls_H2_SP_Models.Get_SP_keisu(str))
            Next
            Dim result_strCsv = ""
            ' The table name is the first tab field of strTemp, which by now holds the old-year
            ' text, so the revision lookup is keyed by the old data.
            Dim str単価表名 = Split(strTemp, vbTab)(0)
            'ここではじめてデータにアクセスするので、例外をだすべし。
            If String.IsNullOrWhiteSpace(str単価表名) = False AndAlso 施工P年度改訂コードリスト.ContainsKey(str単価表名) = True Then
                str改訂要素 = skData.PrmGet(施工P年度改訂コードリスト(str単価表名), "改訂要素")

                ' When the revision elements contain neither "条" nor "構", entries are paired by
                ' index, so both lists must be the same length; otherwise the user is told and ""
                ' is returned.
                If str改訂要素.Contains("条") = False And str改訂要素.Contains("構") = False Then
                    If Sp_Jyoken_旧.Count <> Sp_Jyoken_新.Count Then
                        System.Windows.MessageBox.Show(str単価表名 & " 新旧件数不一致　処理できません。" & "str改訂要素:" & str改訂要素 & vbCrLf & "旧年度:" & Sp_Jyoken_旧.Count & "     新年度:" & Sp_Jyoken_新.Count)
                        str改訂要素 = "改訂情報不正"
                        Return ""
                    End If
                End If
                ' Without "鏡" in the elements, every new entry is cloned against the first old
                ' entry only, which also requires Sp_Jyoken_旧 to hold at least one entry.
                If str改訂要素.Contains("鏡") = False Then
                    For index1 = 0 To Sp_Jyoken_新.Count - 1
                        Sp_Jyoken_新(index1) = Sp_Jyoken.JyokenClassClone_年度改訂＿鏡(Sp_Jyoken_新(index1), Sp_Jyoken_旧(0))
                    Next
                End If
                ' The condition pass and the structure pass below both run only when neither "条"
                ' nor "構" is present, and they walk the old list's length, which the count check
                ' above has made equal to the new one.
                If (str改訂要素.Contains("条") = False And str改訂要素.Contains("構") = False) Then
                    For index1 = 0 To Sp_Jyoken_旧.Count - 1
                        Sp_Jyoken_新(index1) = Sp_Jyoken.JyokenClassClone_年度改訂_条件(Sp_Jyoken_新(index1), Sp_Jyoken_旧(index1))
                    Next
                End If
                If (str改訂要素.Contains("条") = False And str改訂要素.Contains("構") = False) Then
                    For index1 = 0 To Sp_Jyoken_旧.Count - 1
                        Sp_Jyoken_新(index1) = Sp_Jyoken.JyokenClassClone_年度改訂＿構成(Sp_Jyoken_新(index1), Sp_Jyoken_旧(index1))
                    Next
                End If
                Sp_Jyoken_新改 = Sp_Jyoken_新.ToList
            Else
                If Sp_Jyoken_旧.Count <> Sp_Jyoken_新.Count Then
                    System.Windows.MessageBox.Show(str単価表名 & " 新旧件数不一致　処理できません。" & "str改訂要素:" & str改訂要素 & vbCrLf & "旧年度:" & Sp_Jyoken_旧.Count & "     新年度:" & Sp_Jyoken_新.Count)
                    str改訂要素 = "改訂情報不正"
                Else
                    For index1 = 0 To Sp_Jyoken_旧.Count - 1
                        Sp_Jyoken_新改.Add(Sp_Jyoken.JyokenClassClone_年度改訂＿構成比(Sp_Jyoken_旧(index1), Sp_Jyoken_新(index1)))
                    Next
                    str改訂要素 = "改訂無"
                End If
            End If
            ' Lines are joined with CrLf and no trailing separator; e.g. two revised entries give
            ' "row1" & vbCrLf & "row2".
            For Each 条件 In Sp_Jyoken_新改
                If String.IsNullOrWhiteSpace(result_strCsv) = False Then result_strCsv = result_strCsv & vbCrLf
                result_strCsv = result_strCsv & Sp_Jyoken.JyokenClassToCsv_Tab_改訂(条件)
            Next

            Return result_strCsv

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, CType(Nothing, Short?), CType(Nothing, String), CType(Nothing, String))
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show(ex.Message, "施工P年度改訂　に失敗しました")
            str改訂要素 = "改訂情報不正"
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Parameters are untyped, so calls on them are late-bound; lstsp_Keisu is appended to in
    ''' place, which lets the caller see the parsed entries.
    ''' </summary>
    Function 正規化(ByVal Sp_Kagami, ByVal lstSp_JyokenClass, ByVal lstSP_KoseiClass, ByVal lstSP_KoseihiClass, ByVal lstsp_Keisu, ByVal strCsv) As Boolean

        Try
            Dim ViewModel_Jacic As New H2Classes.ViewModel.ViewModel_Jacic
            Dim skData As New SkStringData


            ' Parsing and conversion run only when strCsv has no "鏡" parameter; otherwise nothing
            ' is changed and True is still returned.
            If String.IsNullOrWhiteSpace(skData.PrmGet(strCsv, "鏡")) = True Then
                If String.IsNullOrWhiteSpace(skData.PrmGet(strCsv, "鏡")) = True Then
                    Dim strReader = Split(strCsv, vbCrLf)

                    Dim cls_H2_SP_Models As New H2Classes.Model.H2_SP_Models
                    For Each str As String In strReader
                        If String.IsNullOrWhiteSpace(str) Then Continue For
                        Dim Sp_Jyoken As New H2Classes.Model.JyokenClass
                        Sp_Jyoken = cls_H2_SP_Models.Get_SP_keisu(str)
                        lstsp_Keisu.Add(Sp_Jyoken)

                    Next
                    ' The conversion receives the freshly parsed lstsp_Keisu together with the
                    ' original strCsv.
                    ViewModel_Jacic.変換物調To正規化(Sp_Kagami, lstSp_JyokenClass, lstSP_KoseiClass, lstSP_KoseihiClass, lstsp_Keisu, strCsv)

                End If
            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, CType(Nothing, Short?), CType(Nothing, String), CType(Nothing, String))
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show(ex.Message, "正規化　に失敗しました")
            Return False
        End Try

    End Function

    '''<summary>
    ''' path取得です
    ''' </summary>
    ''' <returns></returns>
    Function path取得(dic設定 As Dictionary(Of String, Object)) As Boolean
        ' Settings found in 施工P保守_Config.txt beside the executable overwrite dic設定 entries
        ' trimmed, blank ones are ignored, and defaults fill whatever is still blank afterwards.
        Try
            Dim skData As New SkStringData
            Dim ファイル操作 As New SkClasses.Common.SkFile.SkFile
            Dim dicData As New Dictionary

            Dim strAppPath As String = GetAppPath()
            Dim strTemp As String = ""
            '----------------------------------------------------設定ファイル
            If File.Exists(Path.Combine(strAppPath, "施工P保守_Config.txt")) = True Then
                ファイル操作.Textfile_Input(Path.Combine(strAppPath, "施工P保守_Config.txt"), strTemp)
                If String.IsNullOrWhiteSpace(skData.PrmGet(strTemp, "検索結果パス")) = False Then dicData.ValueSet(dic設定, "検索結果パス", skData.PrmGet(strTemp, "検索結果パス").Trim)
                If String.IsNullOrWhiteSpace(skData.PrmGet(strTemp, "一覧定義パス")) = False Then dicData.ValueSet(dic設定, "一覧定義パス", skData.PrmGet(strTemp, "一覧定義パス").Trim)
                If String.IsNullOrWhiteSpace(skData.PrmGet(strTemp, "発注者階層パス")) = False Then dicData.ValueSet(dic設定, "発注者階層パス", skData.PrmGet(strTemp, "発注者階層パス").Trim)
                If String.IsNullOrWhiteSpace(skData.PrmGet(strTemp, "定義バージョン")) = False Then dicData.ValueSet(dic設定, "定義バージョン", skData.PrmGet(strTemp, "定義バージョン").Trim)

            End If
            ' For 検索結果パス and 一覧定義パス a trailing backslash is appended when missing, e.g. "D:\data"
            ' becomes "D:\data\"; 発注者階層パス gets the default but no such normalization.
            If String.IsNullOrWhiteSpace(dicData.ValueGet(dic設定, "検索結果パス", "")) Then dicData.ValueSet(dic設定, "検索結果パス", "C:\一覧定義保守Data\検索結果\")
            If dicData.ValueGet(dic設定, "検索結果パス", "").trim.Substring(dicData.ValueGet(dic設定, "検索結果パス", "").trim.Length - 1, 1) <> "\" Then
                dicData.ValueSet(dic設定, "検索結果パス", dicData.ValueGet(dic設定, "検索結果パス", "") & "\")
            End If

            If String.IsNullOrWhiteSpace(dicData.ValueGet(dic設定, "一覧定義パス", "")) Then dicData.ValueSet(dic設定, "一覧定義パス", "C:\一覧定義保守Data\一覧定義\")
            If String.IsNullOrWhiteSpace(dicData.ValueGet(dic設定, "発注者階層パス", "")) Then dicData.ValueSet(dic設定, "発注者階層パス", "C:\一覧定義保守Data\一覧定義\")

            If dicData.ValueGet(dic設定, "一覧定義パス", "").trim.Substring(dicData.ValueGet(dic設定, "一覧定義パス", "").trim.Length - 1, 1) <> "\" Then
                dicData.ValueSet(dic設定, "一覧定義パス", dicData.ValueGet(dic設定, "一覧定義パス", "") & "\")
            End If


            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, CType(Nothing, Short?), CType(Nothing, String), CType(Nothing, String))
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show(ex.Message, "path取得　に失敗しました")
            Return False
        End Try


    End Function

    '''<summary>
    ''' 初期起動の時のパス設定
    ''' </summary>
    ''' <returns></returns>
    Function GetAppPath() As String
        ' Location is the assembly file's full path, so its directory is where the config file and
        ' the log folder are looked for.
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Return System.IO.Path.GetDirectoryName(asm.Location)
    End Function
    ''' <summary>達人ログ専用　ログを取る場所
    ''' </summary>
    ''' <returns></returns>
    Public Function 条件照合ログ出力(strモード As String, str単価表コード As String, str単価表名 As String, ByRef str条件タイトル As String, ByRef str自動確定ログ As String, strタイトル As String, strファイル名 As String) As Boolean
        Try
            ' Outside gblnH2Mode nothing is written, and True is returned without touching the
            ' ByRef strings.
            If gblnH2Mode = False Then Return True '２０２３２２１７達人実行ログ
            Dim cls_File As New SkClasses.Common.SkFile.SkFile
            Dim strフォルダ = Path.Combine(GetAppPath(), "自動計上log")
            If Not Directory.Exists(strフォルダ) Then
                Directory.CreateDirectory(strフォルダ)
            End If

            ' One tab-separated row: mode, table code, table name, then str条件タイトル and str自動確定ログ
            ' joined with no separator between them.
            Dim strCsv As String = strモード & vbTab & str単価表コード & vbTab & str単価表名 & vbTab & str条件タイトル & str自動確定ログ


            ' The header row is written only when the file does not exist yet, so later appends
            ' add data rows alone.
            If Not File.Exists(Path.Combine(strフォルダ, strファイル名)) Then
                'タイトル行
                cls_File.Textfile_Append(Path.Combine(strフォルダ, strファイル名), "モード" & vbTab & "単価表コード" & vbTab & "単価表名" & vbTab & strタイトル & vbCrLf)
            End If
            cls_File.Textfile_Append(Path.Combine(strフォルダ, strファイル名), strCsv & vbCrLf)
            ' The ByRef buffers are emptied after a successful write so the caller starts the next
            ' row from nothing; on an exception they keep their contents.
            str条件タイトル = ""
            str自動確定ログ = ""
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, CType(Nothing, Short?), CType(Nothing, String), CType(Nothing, String))
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    '''<summary>TextFieldParserから応用して作成
    ''' </summary>
    ''' <param name="strDelimita">デリミタ</param>
    ''' <returns></returns>
    Public Function TextFieldRead(strFileFullPath As String, strDelimita As String) As String
        ' Each record's parsed fields are rejoined with tabs and records with CrLf, so quoting is
        ' removed, e.g. the comma line a,"b,c" becomes "a" & vbTab & "b,c"; an empty file returns
        ' "" and a failure returns Nothing.
        Try

            Dim str As String
            ' The file is decoded as Shift_JIS whatever its actual encoding.
            Using cTextFieldParser As New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileFullPath, System.Text.Encoding.GetEncoding("Shift_JIS"))

                cTextFieldParser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
                cTextFieldParser.SetDelimiters(strDelimita)

                str = ""
                While cTextFieldParser.EndOfData = False
                    Dim cols As String() = cTextFieldParser.ReadFields()
                    If str = "" Then
                        str &= Join(cols, vbTab)
                    Else
                        str &= vbCrLf & Join(cols, vbTab)
                    End If

                End While
                Return str
            End Using

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, CType(Nothing, Short?), CType(Nothing, String), CType(Nothing, String))
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show(ex.Message, "TextFieldRead_err")
            Return Nothing
        End Try

    End Function
    ''' <summary>物価資料設定リスト用
    ''' </summary>
    ''' <param name="DataGrid1"></param>
    Public Sub DatagridClipBordCopy(ByVal DataGrid1 As DataGrid, Alllist As List(Of Tankahyou_Hensu))
        Dim strDelimita = vbTab

        Dim OutBuffer As String = Nothing
        Dim testtemp As String = Nothing
        Dim intOld As Integer

        Try
            Dim intX As Long
            Dim intY As Long
            System.Windows.Clipboard.Clear()
            ' Cells are emitted in SelectedCells order: a cell on the same row as the previous
            ' cell is appended after a tab, a cell on another row starts a new line; e.g. cells
            ' (row 2, col 0), (row 2, col 2), (row 3, col 1) give 行 & vbTab & 値 & vbCrLf & 変数.
            If DataGrid1.SelectedCells.Count Then

                For Each li As DataGridCellInfo In DataGrid1.SelectedCells
                    intX = li.Column.DisplayIndex
                    ' The row index is read late-bound from the row item's intGyoNo and used
                    ' directly as an index into Alllist, so the two must stay aligned.
                    intY = li.Item.intGyoNo
                    ' Only display positions 0 to 3 map to properties; any other column
                    ' contributes Nothing to the output.
                    Select Case intX
                        Case 0
                            testtemp = Alllist.Item(intY).行
                        Case 1
                            testtemp = Alllist.Item(intY).変数
                        Case 2
                            testtemp = Alllist.Item(intY).値
                        Case 3
                            testtemp = Alllist.Item(intY).端数処理

                    End Select

                    If Len(OutBuffer) = 0 Then
                        OutBuffer = testtemp
                    Else
                        If intY = intOld Then
                            OutBuffer = OutBuffer & vbTab & testtemp
                        Else
                            OutBuffer = OutBuffer & vbCrLf & testtemp
                        End If
                    End If
                    intOld = intY
                    testtemp = Nothing
                Next li
            End If
            System.Windows.Clipboard.SetText(OutBuffer)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, CType(Nothing, Short?), CType(Nothing, String), CType(Nothing, String))
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    ''' <summary>
    ''' Linear search for the first entry whose M900 "SPkubun" parameter equals strSPkubun; returns
    ''' its index and fills the three ByRef codes from that entry, or returns -1 and leaves them
    ''' unchanged when there is no match or the list is empty.
    ''' </summary>
    Public Function getTankahyoMeisai_SPKubun(ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByVal strSPkubun As String, ByRef strSPKijyun_Code As String, ByRef strSPKijyun_DCode As String, ByRef strSPKijyun_KCode As String) As Integer
        Dim I As Integer = 0
        Dim cnt = -1
        Dim skData As New SkStringData
        For Each Meisai As Tankahyou_Meisai In lstTankahyoMeisai
            If skData.PrmGet(Meisai.M900, "SPkubun") = strSPkubun Then
                cnt = I
                Exit For
            End If
            I += 1
        Next
        If cnt = -1 Then Return cnt
        strSPKijyun_Code = skData.PrmGet(lstTankahyoMeisai.Item(cnt).M900, "SPKijyun_Code")
        strSPKijyun_DCode = skData.PrmGet(lstTankahyoMeisai.Item(cnt).M900, "SPKijyun_DCode")
        strSPKijyun_KCode = skData.PrmGet(lstTankahyoMeisai.Item(cnt).M900, "SPKijyun_KCode")


        Return cnt

    End Function

End Class

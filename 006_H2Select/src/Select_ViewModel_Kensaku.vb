' Searches the unit-price masters for a keyword row and turns the hits into scored result rows for
' the selection screens. 検索開始 prepares the data and the hierarchy filter. 検索エンジン呼出し then maps the
' master code to its hierarchy map and can retry with generated keywords. The
' keyword-decomposition method builds one settings dictionary, then either looks the code up
' directly or hands the settings to Kiniri_ViewModel. 登録単価_マスター照合 re-weights the ポイント of the hits
' by words in the keyword and picks a row only when the choice is unambiguous, and get_T116単価
' fills prices, price kinds, areas and comparison prices on basic-price rows. The caches held in
' the instance fields go into Kiniri_ViewModel and come back out on every search, so consecutive
' searches on one instance share them; ViewModel_Data must be set before any search.
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports System.ComponentModel
Imports System.Text
Imports H2.Kiniri.Kiniri_ViewModel
Imports System.Windows
Imports SkClasses
Imports System.Collections.ObjectModel
Imports H2Classes
Imports H2.Kiniri
Imports SkClasses.Common.SkStringMath
Public Class Select_ViewModel_Kensaku
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' The logging, protection, culture and global-variable objects are fetched from
    ''' Application.Current.Properties when the instance is created. TryCast leaves a field Nothing
    ''' when its entry is missing or of another type, whereas the CType on Global_Variable throws
    ''' for an entry of another type.
    ''' </summary>
    Protected myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Protected myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
    ''' <summary>
    ''' The ProKubu of this protection object is sent to the search engine as a setting, and
    ''' Global_CultureInfo formats 単価年月 in get_T116単価.
    ''' </summary>
    Protected Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Protected Global_CultureInfo As System.Globalization.CultureInfo = TryCast(Application.Current.Properties("ci"), System.Globalization.CultureInfo)
    Dim Global_Variable As H2Classes.Model.Global_Variable = CType(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
    ''' <summary>
    ''' Search helper used by blnコード検索完全一致 and for converting Kiniri rows into Row_Select_検索結果; it
    ''' has to be non-Nothing before either is used.
    ''' </summary>
    Protected ViewModel_マスター検索1 As H2Classes.ViewModel.ViewModel_マスター検索

    ''' <summary>
    ''' Cache state shared with Kiniri_ViewModel: the keyword-decomposition search copies each of
    ''' these fields into a new Kiniri_ViewModel before Yobidashi_Shiborikomi and copies them back
    ''' afterwards, so what Kiniri loads during one search is reused by the next search on this
    ''' instance.
    ''' </summary>
    Private _lstTankahyoItiran As System.Collections.Generic.List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
    Private _lstTankahyoItiran_Master As System.Collections.Generic.List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
    Private _str発注者 As String
    Private _str発注者_Master As String
    Private _str発注者_表示用 As String
    Private _int条件自動設定 As Integer
    Private _dic工種 As System.Collections.Generic.Dictionary(Of String, Boolean)
    Private _DicKaisoAll As System.Collections.Generic.Dictionary(Of String, Object)
    Private _DicHyoAll As System.Collections.Generic.Dictionary(Of String, Object)
    Private _Dic検索 As System.Collections.Generic.Dictionary(Of String, Object)
    Private _Dic設計書情報 As System.Collections.Generic.Dictionary(Of String, Object)
    Private _dicTankahyoItiran_Taio As System.Collections.Generic.Dictionary(Of String, Integer)
    Private _gOpenPDFInfo As String
    Private _intProgram_Mode As Integer

    ''' <summary>
    ''' A new instance starts with empty caches, a 検索範囲 of 優先低も含める, timing logs off, the re-search
    ''' counter at 1 and _bln検索後単価取得 True.
    ''' </summary>
    Public Sub New()
        _検索範囲 = "優先低も含める"
        _lstTankahyoItiran = New System.Collections.Generic.List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
        _lstTankahyoItiran_Master = New System.Collections.Generic.List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
        _dic工種 = New System.Collections.Generic.Dictionary(Of String, Boolean)
        _DicKaisoAll = New System.Collections.Generic.Dictionary(Of String, Object)
        _DicHyoAll = New System.Collections.Generic.Dictionary(Of String, Object)
        _Dic検索 = New System.Collections.Generic.Dictionary(Of String, Object)
        _Dic設計書情報 = New System.Collections.Generic.Dictionary(Of String, Object)()
        _dicTankahyoItiran_Taio = New System.Collections.Generic.Dictionary(Of String, Integer)
        _gOpenPDFInfo = ""
        bln速度チェックログ書出し = False
        _再検索実行回数 = 1
        _bln検索後単価取得 = True
    End Sub
    ''' <summary>
    ''' Raises PropertyChanged for SP_KijunTankaCollection, but that getter rebuilds its collection
    ''' only when _SP_検索結果DataCollection is Nothing, so code that replaced _lst_SP_検索結果Data must
    ''' clear that field first for bindings to see the new list.
    ''' </summary>
    Public Sub RefreshSP_KijunTanka2()

        OnPropertyChanged("SP_KijunTankaCollection")

    End Sub
    ''' <summary>
    ''' Data view model that every search reads: its item source, 積算ID, 歩掛年月日, hierarchy list and
    ''' design-document instance are all dereferenced. If it is Nothing, 検索開始 ends in its exception
    ''' handler and returns an empty list.
    ''' </summary>
    Public Property ViewModel_Data As Select_ViewModel_Base
    ''' <summary>
    ''' Sent to the engine as 検索範囲 in the Kiniri branch; the constructor sets 優先低も含める.
    ''' </summary>
    Friend Property _検索範囲 As String
    ''' <summary>
    ''' Reads and writes go straight through to ViewModel_マスター検索1, so that helper must be set before
    ''' this property is touched.
    ''' </summary>
    Public Property blnコード検索完全一致 As Boolean
        Get
            Return ViewModel_マスター検索1.blnコード検索完全一致
        End Get
        Set(value As Boolean)
            ViewModel_マスター検索1.blnコード検索完全一致 = value
        End Set
    End Property
    ''' <summary>
    ''' Raised with the current 名称_規格 when 検索開始 begins, and again each time the back-cut re-search
    ''' replaces the keyword.
    ''' </summary>
    Friend Event 検索キーワードの変化(変化した検索キーワード As String)
    ''' <summary>
    ''' Selects what 検索エンジン呼出し does when a search returns nothing: 自動再検索_後ろからカットモード retries with a
    ''' generated keyword, and any other value returns the empty list. 登録単価_マスター照合 clears it, so
    ''' that method never retries.
    ''' </summary>
    Friend Property _自動再検索モード As String
    Friend Property _検索結果返却モード As String
    ''' <summary>
    ''' Optional extra settings of which only the 検索データ entry is read; a non-blank value switches
    ''' master code B to the 検索データ target.
    ''' </summary>
    Friend Property _dicprm As Dictionary(Of String, Object)
    ''' <summary>
    ''' 検索結果から単価決定
    ''' </summary>
    ''' <param name="row_検索キーワード"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function 複数コード名称取得(ByVal row_検索キーワード As H2Classes.Model.Row_Select_検索キーワード) As H2Classes.Model.Row_Select_検索結果
        ' Runs the search and, when 検索後処理 accepts the hits, returns the single hit with the
        ' highest ポイント. Nothing is returned when there are no hits, when 検索後処理 returns False, or
        ' on any exception, which is logged by message only.
        Try

            Dim lst検索結果 As System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)

            lst検索結果 = Me.検索開始(row_検索キーワード)

            ' Timing lines go to CT<n>.log in the working directory, written in Shift_JIS. n is
            ' Weekday(Today), 1 to 7, so each weekday has its own file, and that file is appended
            ' to week after week.
            Dim sjisEnc As Encoding = Encoding.GetEncoding("shift_jis")
            If bln速度チェックログ書出し Then

                System.IO.File.AppendAllText("CT" & Weekday(Today).ToString & ".log", Now.ToString("HH:mm:ss:") & Now.Millisecond & " 検索完了 " & Environment.NewLine, sjisEnc)

            End If
            If lst検索結果.Count > 0 Then
                ' _bln検索後単価取得 is False while 検索後処理 runs. It returns to True only when the hits are
                ' accepted and stays False when they are rejected.
                _bln検索後単価取得 = False
                If Me.検索後処理(lst検索結果) Then
                    If bln速度チェックログ書出し Then

                        System.IO.File.AppendAllText("CT" & Weekday(Today).ToString & ".log", Now.ToString("HH:mm:ss:") & Now.Millisecond & " 検索後処理　完了 " & Environment.NewLine, sjisEnc)

                    End If
                    _bln検索後単価取得 = True
                    ' The result is the first row after a descending sort, and LINQ's OrderBy is
                    ' stable, so among equal top scores the hit that came first from the engine
                    ' wins.
                    Return (From a In lst検索結果 Order By a.ポイント Descending).First
                End If
            End If

            Return Nothing
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' 検索結果一覧取得　ウィンドウが表示されている時に実行する
    ''' </summary>
    ''' <param name="row_検索キーワード"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function 一覧取得(ByVal row_検索キーワード As H2Classes.Model.Row_Select_検索キーワード) As System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)
        ' Same flow as 複数コード名称取得, but every hit is returned, sorted by ポイント descending. Nothing
        ' rather than an empty list comes back for no hits, rejected hits or an exception, so
        ' callers must test for Nothing.
        Try

            Dim lst検索結果 As System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)
            lst検索結果 = Me.検索開始(row_検索キーワード)
            If lst検索結果.Count > 0 Then
                _bln検索後単価取得 = False
                If Me.検索後処理(lst検索結果) Then
                    _bln検索後単価取得 = True
                    Return (From a In lst検索結果 Order By a.ポイント Descending).ToList
                End If
            End If

            Return Nothing
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Set True by the constructor; 複数コード名称取得 and 一覧取得 make it False while 検索後処理 runs on their
    ''' hits.
    ''' </summary>
    Protected Property _bln検索後単価取得 As Boolean
    ''' <summary>
    ''' Optional diagnostic log; when it is set, 登録単価_マスター照合 and the keyword-decomposition search
    ''' write their hit lists and decisions to it.
    ''' </summary>
    Public Property testfilelog As SkClasses.Common.SkLog.SKFileLog
    Private Sub LogFileInitialize()
        Try
            If testfilelog Is Nothing Then
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 検索結果から登録単価照合
    ''' </summary>
    ''' <param name="row_検索キーワード"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function 登録単価_マスター照合(ByVal row_検索キーワード As H2Classes.Model.Row_Select_検索キーワード) As H2Classes.Model.Row_Select_検索結果
        ' Helper for name normalisation and unit checks, created the first time a step in this
        ' method needs it and then reused.
        Dim ViewModel_Kensaku1 As H2Classes.ViewModel.ViewModel_Kensaku = Nothing
        ' The candidate result. It becomes the first qualifying hit and is reset to Nothing when a
        ' hit with a different code ties with it, so Nothing also means the match was ambiguous.
        Dim Row_Select_検索結果_基礎単価1 As H2Classes.Model.Row_Select_検索結果_基礎単価 = Nothing
        Try


            ' With an empty mode, 検索エンジン呼出し returns an empty result as it is instead of
            ' re-searching with generated keywords.
            Me._自動再検索モード = ""

            '検索結果が返らなかったのではなく名称_規格を全角/半角のカナに変更した為に返らないと考えられ元の文字列でもう一度検索をかけたい

            If String.IsNullOrEmpty(row_検索キーワード.名称_規格_元) Then
                ' The text and code are saved before this method rewrites 名称_規格, unless the caller
                ' has already set them. The engine receives them as A004元 and A011元 and compares
                ' them with the current values to choose キーワード登録方法.
                row_検索キーワード.名称_規格_元 = row_検索キーワード.名称_規格
            End If
            If String.IsNullOrEmpty(row_検索キーワード.コード_元) Then
                row_検索キーワード.コード_元 = row_検索キーワード.コード
            End If


            ' The name is rebuilt word by word after full-width spaces become half-width. A word
            ' longer than four characters whose text after its first character is an integer is
            ' dropped: A12345 (Substring(1) = 12345) goes, while ABC and A123 stay. Every kept
            ' word gets a leading space, so the result starts with a space, and the empty words
            ' left by doubled spaces survive as extra spaces.
            Dim str再構成 = ""
            Dim ary単語 = row_検索キーワード.名称_規格.Replace("　", " ").Split(" "c)
            For Each 単語 In ary単語
                If 単語.Length > 4 Then

                    If Integer.TryParse(単語.Substring(1), Nothing) = True Then
                    Else
                        str再構成 &= " " & 単語
                    End If
                Else

                    str再構成 &= " " & 単語
                End If
            Next
            ' 処分費 is replaced by a space after the rebuild, so a word such as 残土処分費 becomes 残土
            ' followed by a space.
            row_検索キーワード.名称_規格 = Replace(str再構成, "処分費", " ")
            ' The search runs only when the rewritten name or the code has non-blank text;
            ' otherwise the method returns Nothing without searching.
            If Not String.IsNullOrWhiteSpace(row_検索キーワード.名称_規格) Or Not String.IsNullOrWhiteSpace(row_検索キーワード.コード) Then
                Dim lst検索結果 As System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)
                lst検索結果 = Me.検索開始(row_検索キーワード)

                If lst検索結果.Count > 0 Then

                    ' When a diagnostic log is attached, the keyword variants and every hit (code,
                    ' name, standard, points, hierarchy) are dumped before any re-weighting. This
                    ' dump and the decision lines below are written as Error entries with event ID
                    ' 0.
                    If testfilelog IsNot Nothing Then
                        Dim backText As New System.Text.StringBuilder
                        backText.Clear()
                        backText.AppendLine("[登録単価_マスター照合]" & "結果リスト")
                        backText.Append("検索名称/規格＝")
                        backText.Append(row_検索キーワード.名称_規格)
                        backText.Append(" /_変換前＝")
                        backText.Append(row_検索キーワード.名称_規格_変換前)
                        backText.Append(" /_検索使用文字列＝")
                        backText.Append(row_検索キーワード.名称_規格_検索使用文字列)
                        backText.Append(" /発注者名＝")
                        backText.AppendLine(row_検索キーワード.発注者名)

                        For Each rowchk In lst検索結果
                            backText.Append("コード＝")
                            backText.Append(rowchk.単価コード)
                            backText.Append("　名称/規格＝")
                            backText.Append(rowchk.Name)
                            backText.Append("[:]")
                            backText.Append(rowchk.Kikaku)
                            backText.Append("　ポイント＝")
                            backText.Append(rowchk.ポイント)
                            backText.Append("　階層＝")
                            backText.AppendLine(rowchk.階層名)

                        Next
                        testfilelog.Append(backText.ToString, EventLogEntryType.Error, 0)
                    End If

                    ' Keyword-driven re-weighting: each block runs only when there are two or more
                    ' hits, and it moves matching hits up or down by 50. The first of the 粗粒, 密粒,
                    ' ハンドホール, ベンチ, 浮島 and 砂 blocks whose word occurs in the keyword applies and
                    ' then jumps to Start1, so a keyword containing both 粗粒 and 砂 gets only the 粗粒
                    ' adjustment. Example: keyword 粗粒度アスコン with hits 粗粒度… at 100 and 密粒度… at 100
                    ' ends with 150 and 50.
                    If lst検索結果.Count > 1 Then
                        If row_検索キーワード.名称_規格.Contains("粗粒") Then

                            For Each row In lst検索結果

                                If row.Name.Contains("粗粒") Then
                                    row.ポイント += 50

                                ElseIf row.Name.Contains("密粒") Then
                                    row.ポイント -= 50
                                End If
                            Next
                            GoTo Start1
                        End If
                    End If

                    If lst検索結果.Count > 1 Then
                        If row_検索キーワード.名称_規格.Contains("密粒") Then

                            For Each row In lst検索結果

                                If row.Name.Contains("粗粒") Then
                                    row.ポイント -= 50

                                ElseIf row.Name.Contains("密粒") Then
                                    row.ポイント += 50
                                End If
                            Next
                            GoTo Start1
                        End If
                    End If

                    If lst検索結果.Count > 1 Then
                        ' Either the full-width or the half-width katakana spelling triggers this
                        ' block. The keyword and each hit name (with its CRLFs removed) are
                        ' normalised by MojiSeiri_Itigenka, and a hit gains 50 only when both
                        ' normalised strings are equal.
                        If row_検索キーワード.名称_規格.Contains("ハンドホール") Or row_検索キーワード.名称_規格.Contains("ﾊﾝﾄﾞﾎｰﾙ") Then
                            If ViewModel_Kensaku1 Is Nothing Then
                                ViewModel_Kensaku1 = New H2Classes.ViewModel.ViewModel_Kensaku
                            End If
                            Dim 整理後A = row_検索キーワード.名称_規格
                            整理後A = ViewModel_Kensaku1.MojiSeiri_Itigenka(row_検索キーワード.名称_規格, "単位")
                            For Each row In lst検索結果

                                Dim 整理後B = ViewModel_Kensaku1.MojiSeiri_Itigenka(row.Name.Replace(vbCrLf, ""), "単位")
                                If 整理後A = 整理後B Then
                                    row.ポイント += 50
                                End If
                            Next
                            GoTo Start1
                        End If
                    End If
                    If lst検索結果.Count > 1 Then
                        ' In the bench block the back check (背無/背付) and the armrest check
                        ' (肘掛無/肘掛有) are independent, so one hit can move by up to 100 in total. A
                        ' keyword that names neither leaves every hit unchanged.
                        If row_検索キーワード.名称_規格.Contains("ベンチ") Or row_検索キーワード.名称_規格.Contains("ﾍﾞﾝﾁ") Then

                            For Each row In lst検索結果
                                If row_検索キーワード.名称_規格.Contains("背無") Then
                                    If row.Name.Contains("背付") Then
                                        row.ポイント -= 50

                                    ElseIf row.Name.Contains("背無") Then
                                        row.ポイント += 50
                                    End If

                                ElseIf row_検索キーワード.名称_規格.Contains("背付") Then

                                    If row.Name.Contains("背無") Then
                                        row.ポイント -= 50

                                    ElseIf row.Name.Contains("背付") Then
                                        row.ポイント += 50
                                    End If
                                End If
                                If row_検索キーワード.名称_規格.Contains("肘掛無") Then
                                    If row.Name.Contains("肘掛有") Then
                                        row.ポイント -= 50

                                    ElseIf row.Name.Contains("肘掛無") Then
                                        row.ポイント += 50
                                    End If

                                ElseIf row_検索キーワード.名称_規格.Contains("肘掛有") Then

                                    If row.Name.Contains("肘掛無") Then
                                        row.ポイント -= 50

                                    ElseIf row.Name.Contains("肘掛有") Then
                                        row.ポイント += 50
                                    End If
                                End If

                            Next
                            GoTo Start1
                        End If
                    End If

                    If lst検索結果.Count > 1 Then
                        ' For 浮島, the keyword's mention of 年度 decides the direction. With 年度 in
                        ' the keyword, hits naming 年度 gain 50 and the rest lose 50; without it the
                        ' signs are reversed.
                        If row_検索キーワード.名称_規格.Contains("浮島") Then

                            For Each row In lst検索結果
                                If row_検索キーワード.名称_規格.Contains("年度") Then
                                    If Not row.Name.Contains("年度") Then
                                        row.ポイント -= 50


                                    ElseIf row.Name.Contains("年度") Then
                                        row.ポイント += 50
                                    End If

                                Else
                                    If Not row.Name.Contains("年度") Then
                                        row.ポイント += 50
                                    ElseIf row.Name.Contains("年度") Then
                                        row.ポイント -= 50
                                    End If
                                End If


                            Next
                            GoTo Start1
                        End If
                    End If

                    If lst検索結果.Count > 1 Then
                        ' Any keyword containing 砂 raises hits containing 砂 by 50 and lowers every
                        ' other hit by 50.
                        If row_検索キーワード.名称_規格.Contains("砂") Then

                            For Each row In lst検索結果
                                If Not row.Name.Contains("砂") Then
                                    row.ポイント -= 50


                                ElseIf row.Name.Contains("砂") Then
                                    row.ポイント += 50
                                End If


                            Next
                            GoTo Start1
                        End If
                    End If

' Time-of-day adjustment, applied after whichever category block ran. 昼間 in the keyword lowers
' hits naming 夜, raises hits naming 昼 and then skips the 夜間 block; 夜間 does the opposite. A hit
' naming both 夜 and 昼 loses 50 in either case, because the penalty test comes first.
Start1:
                    If lst検索結果.Count > 1 Then
                        If row_検索キーワード.名称_規格.Contains("昼間") Then

                            For Each row In lst検索結果
                                If row.Name.Contains("夜") Then
                                    row.ポイント -= 50


                                ElseIf row.Name.Contains("昼") Then
                                    row.ポイント += 50
                                End If


                            Next
                            GoTo Start2
                        End If
                    End If

                    If lst検索結果.Count > 1 Then
                        If row_検索キーワード.名称_規格.Contains("夜間") Then

                            For Each row In lst検索結果
                                If row.Name.Contains("昼") Then
                                    row.ポイント -= 50


                                ElseIf row.Name.Contains("夜") Then
                                    row.ポイント += 50
                                End If


                            Next
                        End If
                    End If

Start2:
                    ' A result is chosen only when 検索後処理 accepts the hits; otherwise the method
                    ' returns Nothing.
                    If Me.検索後処理(lst検索結果) Then
                        '名称_規格から単価決定

                        '探査結果から確定単価を決定する
                        If ViewModel_Kensaku1 Is Nothing Then
                            ViewModel_Kensaku1 = New H2Classes.ViewModel.ViewModel_Kensaku
                        End If
                        '単位が合致と表示はしているが、ポイント一致の判定において確定とならない場合に一致とする
                        Dim bln単位チェックB As Boolean = False
                        ' 個 and 組 count as the same unit here: when the keyword unit is exactly
                        ' one of them, a hit whose unit is exactly 個 or 組 still qualifies in the
                        ' no-price path even if 単位チェック rejects it.
                        bln単位チェックB = System.Text.RegularExpressions.Regex.IsMatch(row_検索キーワード.単位, "^個$|^組$")

                        ' Score and code of the first qualifying hit. They are recorded at the
                        ' label below once a candidate exists, and later qualifying hits are
                        ' compared against them.
                        Dim intポイント確定値 As Integer? = Nothing
                        Dim str単価コード確定値 As String = ""
                        ' Walks the hits from the highest ポイント down and stops at the second
                        ' qualifying hit, or at the end of the list. A hit qualifies when its unit
                        ' passes (or the 個/組 rule applies when no price is given) and, if the
                        ' keyword has a price, the two prices are equal. The second qualifying hit
                        ' decides: a lower score keeps the candidate, a tie with another code
                        ' clears it, and a tie with the same code is skipped. So (A,120),(B,120)
                        ' give Nothing, and (A,120),(B,90) give A.
                        For Each row In (From a In lst検索結果 Order By a.ポイント Descending)
                            Dim row_基礎 As H2Classes.Model.Row_Select_検索結果_基礎単価 = TryCast(row, H2Classes.Model.Row_Select_検索結果_基礎単価)

                            If row_検索キーワード.単価 Is Nothing Then
                                '単価情報なし
                                If ViewModel_Kensaku1.単位チェック(row_基礎.単位, row_検索キーワード.単位) Then
                                    If intポイント確定値.HasValue Then
                                        If row_基礎.ポイント = intポイント確定値 Then
                                            '同点の場合、先に見つけた単価コードと同じ場合は上書きする
                                            If row_基礎.単価コード = str単価コード確定値 Then
                                                ' A hit with the same code at the same score cannot
                                                ' decide anything, so it is skipped and the search
                                                ' for a deciding hit goes on.
                                                GoTo 同点時の単価コード一致
                                            End If

                                            If testfilelog IsNot Nothing Then
                                                testfilelog.Append(String.Format("1：{0} ,{1} ,{2}", Row_Select_検索結果_基礎単価1.単価コード, Row_Select_検索結果_基礎単価1.ポイント, Row_Select_検索結果_基礎単価1.Name), EventLogEntryType.Error, 0)

                                                testfilelog.Append(String.Format("重複：{0} ,{1} ,{2}", row_基礎.単価コード, row_基礎.ポイント, row_基礎.Name), EventLogEntryType.Error, 0)

                                            End If


                                            ' Two different codes share the top qualifying score,
                                            ' so no single price can be chosen and the method
                                            ' returns Nothing.
                                            Row_Select_検索結果_基礎単価1 = Nothing
                                            Exit For
                                        Else
                                            If testfilelog IsNot Nothing Then
                                                testfilelog.Append(String.Format("確定：{0} ,{1} ,{2}", Row_Select_検索結果_基礎単価1.単価コード, Row_Select_検索結果_基礎単価1.ポイント, Row_Select_検索結果_基礎単価1.Name), EventLogEntryType.Error, 0)

                                                testfilelog.Append(String.Format("次点：{0} ,{1} ,{2}", row_基礎.単価コード, row_基礎.ポイント, row_基礎.Name), EventLogEntryType.Error, 0)

                                            End If
                                            ' This hit scores below the candidate, and every later
                                            ' hit scores no higher, so the candidate stands and
                                            ' the loop can stop.
                                            Exit For
                                        End If
                                    Else
                                        ' The first qualifying hit becomes the candidate, and the
                                        ' label below then records its score and code.
                                        Row_Select_検索結果_基礎単価1 = row_基礎
                                    End If
                                Else
                                    If bln単位チェックB Then
                                        If System.Text.RegularExpressions.Regex.IsMatch(row_基礎.単位, "^個$|^組$") Then
                                            If intポイント確定値.HasValue Then
                                                If row_基礎.ポイント = intポイント確定値 Then
                                                    If row_基礎.単価コード = str単価コード確定値 Then
                                                        GoTo 同点時の単価コード一致
                                                    End If
                                                    Row_Select_検索結果_基礎単価1 = Nothing
                                                    Exit For
                                                Else
                                                    If testfilelog IsNot Nothing Then
                                                        testfilelog.Append(String.Format("確定：{0} ,{1} ,{2}", Row_Select_検索結果_基礎単価1.単価コード, Row_Select_検索結果_基礎単価1.ポイント, Row_Select_検索結果_基礎単価1.Name), EventLogEntryType.Error, 0)

                                                        testfilelog.Append(String.Format("次点：{0} ,{1} ,{2}", row_基礎.単価コード, row_基礎.ポイント, row_基礎.Name), EventLogEntryType.Error, 0)
                                                    End If
                                                    Exit For
                                                End If
                                            Else
                                                Row_Select_検索結果_基礎単価1 = row_基礎
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                '単価情報あり
                                If ViewModel_Kensaku1.単位チェック(row_基礎.単位, row_検索キーワード.単位) Then

                                    '単価一致するか？
                                    If row_基礎.単価 = row_検索キーワード.単価 Then '　単価が入力されている場合抽出表示されている単価と一致しているか確認する
                                        ' With a price in the keyword, the hit's price must match
                                        ' exactly, and the same tie-or-lower decision then applies
                                        ' as in the no-price path.
                                        If intポイント確定値.HasValue Then
                                            If row_基礎.ポイント = intポイント確定値 Then
                                                If row_基礎.単価コード = str単価コード確定値 Then
                                                    GoTo 同点時の単価コード一致
                                                End If

                                                Row_Select_検索結果_基礎単価1 = Nothing
                                                Exit For
                                            Else
                                                If testfilelog IsNot Nothing Then
                                                    testfilelog.Append(String.Format("確定：{0} ,{1} ,{2}", Row_Select_検索結果_基礎単価1.単価コード, Row_Select_検索結果_基礎単価1.ポイント, Row_Select_検索結果_基礎単価1.Name), EventLogEntryType.Error, 0)

                                                    testfilelog.Append(String.Format("次点：{0} ,{1} ,{2}", row_基礎.単価コード, row_基礎.ポイント, row_基礎.Name), EventLogEntryType.Error, 0)

                                                End If
                                                Exit For
                                            End If
                                        Else
                                            Row_Select_検索結果_基礎単価1 = row_基礎

                                        End If
                                    End If
                                End If
                            End If
同点時の単価コード一致:
                            ' This runs for every hit, including those that jump here, but it
                            ' records score and code only the first time a candidate exists.
                            If Not intポイント確定値.HasValue AndAlso Not Row_Select_検索結果_基礎単価1 Is Nothing Then
                                intポイント確定値 = Row_Select_検索結果_基礎単価1.ポイント
                                str単価コード確定値 = Row_Select_検索結果_基礎単価1.単価コード
                            End If
                        Next

                    End If
                End If

            End If


            ' Nothing when there were no hits, the keyword was blank, post-processing refused, no
            ' hit qualified or the top qualifying hits tied.
            Return Row_Select_検索結果_基礎単価1
        Catch ex As Exception
            ' Unlike the other handlers, this one logs the stack trace instead of the message,
            ' then returns Nothing.
            myEventlog.WriteEntry(ex.StackTrace, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.StackTrace, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Prepares and runs one search. It resets the re-search counter, announces the keyword and
    ''' refreshes the data view model's items, may pass user basic prices to T214データ追加, and fills 階層
    ''' from the checked hierarchy nodes before calling 検索エンジン呼出し. An exception here yields an empty
    ''' list.
    ''' </summary>
    Friend Function 検索開始(ByVal row_検索キーワード As H2Classes.Model.Row_Select_検索キーワード) As System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)
        Try


            If Me.myFilelog IsNot Nothing Then
                Me.myFilelog.Append(String.Format("[検索開始]", row_検索キーワード.名称_規格), EventLogEntryType.Error, 0)
            End If
            ' Reset before every search, so the back-cut re-search in 検索エンジン呼出し asks for keywords
            ' starting from step 2.
            _再検索実行回数 = 1
            Dim ViewModel_Kensaku1 As H2Classes.ViewModel.ViewModel_Kensaku = New H2Classes.ViewModel.ViewModel_Kensaku
            RaiseEvent 検索キーワードの変化(row_検索キーワード.名称_規格)

            Me.ViewModel_Data.getItemsSource_Meisai()
            ' Only the basic-price data view does this step. When ユーザー基礎T214検索機能使用フラグ resolves to
            ' 有効にする for this document's orderer and estimate settings, the shared T116_基礎単価_明細
            ' list and its hierarchy map go to T214データ追加 together with the current 歩掛年月.
            If TypeOf Me.ViewModel_Data Is Select_ViewModel_Data_基礎単価 Then
                Dim dicprm As New Dictionary(Of String, Object)

                dicprm.Add("設定_発注者", Me.ViewModel_Data.T030_設計書インスタンス._T030_設計書.T030_M900_パラメータセンタ設定)
                Dim myStringData As New SkStringData
                ' The estimate-level setting is the パラメータセンタ設定 entry of the 予備8 parameter string
                ' on the row for the current 積算ID.
                dicprm.Add("設定_積算", myStringData.PrmGet(Me.ViewModel_Data.T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算(Me.ViewModel_Data.積算ID).T031_M900_M_予備8, "パラメータセンタ設定"))
                dicprm.Add("種類", "検索機能設定")
                dicprm.Add("設定項目名", "ユーザー基礎T214検索機能使用フラグ")
                Dim ViewModel_パラメータセンタ = New H2Classes.ViewModel.ViewModel_パラメータセンタ設定一覧
                Dim 設定値 = ViewModel_パラメータセンタ.Getパラメータセンタ設定値優先ForParameterStringBuilder(dicprm)
                If 設定値 = "有効にする" Then


                    ' The list and hierarchy map come from Application.Current.Properties; nothing
                    ' happens when the list is missing.
                    Dim lst検索対象 As System.Collections.Generic.List(Of H2Classes.Model.検索対象) = TryCast(Application.Current.Properties("T116_基礎単価_明細"), System.Collections.Generic.List(Of H2Classes.Model.検索対象))


                    If lst検索対象 IsNot Nothing Then
                        Dim dic設定 As New Dictionary(Of String, Object)
                        dic設定.Add("歩掛年月", Me.ViewModel_Data.歩掛年月日)

                        Dim ViewModel_Kensaku2 As New H2Classes.ViewModel.ViewModel_Kensaku
                        ViewModel_Kensaku2.dic設定 = dic設定
                        Dim dic階層All = TryCast(Application.Current.Properties("T116_基礎単価_明細_dic階層"), System.Collections.Generic.Dictionary(Of Integer, String))
                        ViewModel_Kensaku2.T214データ追加(lst検索対象, dic階層All)

                    End If

                End If

            End If

            ' When a hierarchy tree exists, the names of its checked nodes, joined by single
            ' spaces, become the keyword's 階層 filter; without a tree, any 階層 set by the caller
            ' stays.
            If Me.ViewModel_Data.lstKaisou IsNot Nothing Then
                Dim TreeView_Model_List = New SkClasses.Model.Collections.TreeView_Model_List

                ' The tree helper writes its log to the same file as myFilelog.
                TreeView_Model_List.logFilePath = myFilelog.strLogFile

                Dim s = TreeView_Model_List.get_IsCheckBoxSelected階層名(Me.ViewModel_Data.lstKaisou)
                row_検索キーワード.階層 = String.Join(" ", s)
            End If

            検索開始 = 検索エンジン呼出し(row_検索キーワード)


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 9)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 9)
            Return New System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)
        End Try
    End Function

    ''' <summary>
    ''' Picks the hierarchy map for the keyword's master code and runs the search. When nothing is
    ''' found in back-cut mode, it calls itself again with a keyword from 検索キーワードの生成, which receives
    ''' the running counter (2 on the first retry). The recursion ends when the generator returns
    ''' blank text or the unchanged keyword; 名称_規格 is then cleared and the empty list returned.
    ''' </summary>
    Private Function 検索エンジン呼出し(ByRef row_検索キーワード As H2Classes.Model.Row_Select_検索キーワード) As System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)
        Dim lst検索結果_Local As System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果) = New System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)

        Try


            Dim Select_ViewModel_Kisotanka1 As Select_ViewModel_Data_基礎単価 = TryCast(Me.ViewModel_Data, Select_ViewModel_Data_基礎単価)
            Dim str階層 = ""


            ' Master codes map to the Application.Current.Properties keys of their hierarchy maps.
            ' DZ maps to the T214 map, D to T116, B to T156, J to T154 and H to T124, and any
            ' other code leaves the key empty.
            If row_検索キーワード.マスター区分 = "DZ" Then
                str階層 = "T214_基礎単価User_明細_dic階層"
            ElseIf row_検索キーワード.マスター区分 = "D" Then
                str階層 = "T116_基礎単価_明細_dic階層"
            ElseIf row_検索キーワード.マスター区分 = "B" Then
                str階層 = "T156_単価表_明細_dic階層"
            ElseIf row_検索キーワード.マスター区分 = "J" Then
                str階層 = "T154_単価表_機械運転_明細_dic階層"
            ElseIf row_検索キーワード.マスター区分 = "H" Then
                str階層 = "T124_損料単価_明細_dic階層"
            End If

            ' TryCast gives Nothing when the entry is not an Integer-to-String dictionary, and
            ' that Nothing is passed on to the search.
            Dim dic階層All = TryCast(Application.Current.Properties(str階層), Dictionary(Of Integer, String))

            ' HK_検索_sub forwards only the keyword and the hierarchy map to the
            ' keyword-decomposition search; the other arguments are fresh empty values.
            lst検索結果_Local = HK_検索_sub(row_検索キーワード, Select_ViewModel_Kisotanka1, New System.Collections.Generic.List(Of H2Classes.Model.DataSet_Hyoujyun.T116Row), New Dictionary(Of String, String), False, row_検索キーワード.階層, Me.ViewModel_Data.歩掛年月日, dic階層All)

            '再検索-----

            If lst検索結果_Local.Count < 1 Then
                ' The counter rises on every empty result, even when no retry mode is active.
                _再検索実行回数 += 1
                Select Case Me._自動再検索モード
                    Case "自動再検索_後ろからカットモード"


                        Dim 新キーワード As String = ""
                        Dim viekensaku1 As New H2Classes.ViewModel.ViewModel_Kensaku
                        新キーワード = viekensaku1.検索キーワードの生成(row_検索キーワード.名称_規格, _再検索実行回数, row_検索キーワード)
                        If String.IsNullOrWhiteSpace(新キーワード) Or 新キーワード = row_検索キーワード.名称_規格 Then
                            row_検索キーワード.名称_規格 = ""
                            Return lst検索結果_Local
                        End If


                        row_検索キーワード.名称_規格 = 新キーワード
                        RaiseEvent 検索キーワードの変化(row_検索キーワード.名称_規格)

                        Return 検索エンジン呼出し(row_検索キーワード)
                    ' No action for キーワード分解モード: control leaves the Select and the empty result is
                    ' returned at the end.
                    Case "自動再検索_キーワード分解モード"

                    Case Else
                        Return lst検索結果_Local

                End Select

            Else
                Return lst検索結果_Local
            End If


        Catch ex As Exception
            myEventlog.WriteEntry(ex.StackTrace, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.StackTrace, EventLogEntryType.Warning, 1)
        End Try
        Return lst検索結果_Local
    End Function
    ''' <summary>
    ''' Builds one settings dictionary (dicyuusen_All) from the parameter center, the keyword row
    ''' and the instance state. With 検索モード 複数コード名称取得 it then resolves the code directly from the
    ''' target table; otherwise it runs the Kiniri narrowing search and converts at most 5000 of the
    ''' displayed rows into result rows. An exception anywhere yields an empty list.
    ''' </summary>
    Private Function 検索エンジン呼出し_自動再検索_キーワード分解モード(ByRef row_検索キーワード As H2Classes.Model.Row_Select_検索キーワード, dic階層All As Dictionary(Of Integer, String)) As System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)
        Try
            Dim dictionary As New SkClasses.Common.Dictionary
            Dim kihon_ViewModel1 As New H2Classes.ViewModel.Kihon_ViewModel
            Dim ViewModel_Kensaku1 As New H2Classes.ViewModel.ViewModel_Kensaku
            Dim sjisEnc As Encoding = Encoding.GetEncoding("shift_jis")

            Dim dicyuusen_All As New Dictionary(Of String, Object)
            Dim myStringData As New SkStringData
            Dim strProName As String = ""

            Me.LogFileInitialize()
            If testfilelog IsNot Nothing Then
                testfilelog.Append(String.Format("[検索エンジン呼出し_自動再検索_キーワード分解モード], 検索モード＝{0}, 名称_規格＝{1}, 発注者名＝{2}, 階層＝{3}", row_検索キーワード.検索モード, row_検索キーワード.名称_規格, row_検索キーワード.発注者名, row_検索キーワード.階層), EventLogEntryType.Error, 0)
            End If


            'パラメータセンタ設定の読込
            Dim ViewModel_パラメータセンタ設定一覧1 = New H2Classes.ViewModel.ViewModel_パラメータセンタ設定一覧

            ViewModel_パラメータセンタ設定一覧1.Loadパラメータセンタ設定_設定レベル別(strProName, "")

            'パラメータセンタの単価表や基礎単価取得の設定読込
            Dim dicprm As New Dictionary(Of String, Object)
            dicprm.Add("設定_発注者", Me.ViewModel_Data.T030_設計書インスタンス._T030_設計書.T030_M900_パラメータセンタ設定)
            dicprm.Add("設定_積算", myStringData.PrmGet(Me.ViewModel_Data.T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算(Me.ViewModel_Data.積算ID).T031_M900_M_予備8, "パラメータセンタ設定"))


            Dim ViewModel_パラメータセンタ設定一覧2 = New H2Classes.ViewModel.ViewModel_パラメータセンタ設定一覧
            Dim myFilelog1 = Application.Current.Properties("filelog")

            Dim lstPyour1 As New List(Of H2Classes.Model.H2Classes_Classes.PropertyCenter)
            ' All parameter-center values for the orderer and estimate settings are requested for
            ' dicprm; the loop below reads dicprm's entries afterwards.
            ViewModel_パラメータセンタ設定一覧2.Getパラメータセンタ設定値優先_AllForParameterStringBuilder(dicprm, lstPyour1)

            '単価優先順を振り分ける
            Dim dic優先順 As New Dictionary(Of String, Object)
            ' Each dicprm entry whose key starts with Dic_ holds a serialized dictionary. It is
            ' deserialized and filed in dic優先順 under the key without the prefix, so Dic_単価表機能設定
            ' becomes 単価表機能設定, which 検索対象データ読込 reads for 階層優先順.
            For Each row In dicprm
                If Not String.IsNullOrWhiteSpace(row.Key) Then
                    If row.Key.StartsWith("Dic_") Then
                        Dim dic = New Dictionary(Of String, Object)
                        dictionary.dicserializeReverce(0, dic, dicprm(row.Key))

                        dic優先順.Add(myStringData.skReplace(row.Key, "Dic_", ""), dic)
                    End If
                End If
            Next
            strProName = ""
            ' dic優先順 is serialized into a single string and stored as パラメータセンタ設定_優先順; the Kiniri
            ' branch deserializes it again to read 自動計上設定.
            dictionary.dicserialize(0, dic優先順, strProName)
            dicyuusen_All.Add("パラメータセンタ設定_優先順", strProName)
            If Not String.IsNullOrWhiteSpace(Me.ViewModel_Data._ユーザー階層優先順_パラメータセンター) Then
                dicyuusen_All.Add("階層", Me.ViewModel_Data._ユーザー階層優先順_パラメータセンター)
            End If

            ' 検索データ comes from _dicprm when that is set and is empty otherwise; for master code B
            ' a non-blank value switches the target from 単価表 to 検索データ.
            If Me._dicprm Is Nothing Then
                dictionary.ValueSet(dicyuusen_All, "検索データ", "")
            Else
                dictionary.ValueSet(dicyuusen_All, "検索データ", dictionary.ValueGet(Me._dicprm, "検索データ", ""))
            End If
            dictionary.ValueSet(dicyuusen_All, "ProKubu", Me.Global_Protect.ProKubu)
            dictionary.ValueSet(dicyuusen_All, "発注者", row_検索キーワード.発注者名)

            ' Keyword fields are stored under the engine's column names: A004 is the code, A011
            ' the name and standard, and A014 the unit. The 元 variants carry the values saved
            ' before rewriting, and A012 is always sent empty.
            dictionary.ValueSet(dicyuusen_All, "A004", row_検索キーワード.コード)
            dictionary.ValueSet(dicyuusen_All, "A014", row_検索キーワード.単位)
            dictionary.ValueSet(dicyuusen_All, "A004元", row_検索キーワード.コード_元)
            dictionary.ValueSet(dicyuusen_All, "A011元", row_検索キーワード.名称_規格_元)
            dictionary.ValueSet(dicyuusen_All, "A012元", "")
            dictionary.ValueSet(dicyuusen_All, "A014元", row_検索キーワード.単位_元)


            dictionary.ValueSet(dicyuusen_All, "マスター区分", row_検索キーワード.マスター区分)

            dictionary.ValueSet(dicyuusen_All, "A011", row_検索キーワード.名称_規格)
            dictionary.ValueSet(dicyuusen_All, "A012", "")
            dictionary.ValueSet(dicyuusen_All, "M900", row_検索キーワード.M900)
            dictionary.ValueSet(dicyuusen_All, "一覧定義名", If(row_検索キーワード.一覧定義名, ""))

            dictionary.ValueSet(dicyuusen_All, "検索方法", "キーワード分解")

            dictionary.ValueSet(dicyuusen_All, "検索画面", "新検索")

            ' The master code chooses both the engine's 対象データ label and the table name for
            ' 検索対象データ読込: D gives T116, B gives T156 or 検索データ, J gives T154 and H gives T124. Other
            ' codes, such as DZ, leave str対象データ empty; in 複数コード名称取得 mode that name, like 検索データ,
            ' reaches the message box in 検索対象データ読込.
            Dim str対象データ = ""
            Select Case row_検索キーワード.マスター区分
                Case "D"
                    dictionary.ValueSet(dicyuusen_All, "対象データ", "基礎単価")
                    str対象データ = "T116"
                Case "B"

                    If Not String.IsNullOrWhiteSpace(dictionary.ValueGet(dicyuusen_All, "検索データ", "")) Then
                        dictionary.ValueSet(dicyuusen_All, "対象データ", "検索データ")
                        str対象データ = "検索データ"
                    Else
                        dictionary.ValueSet(dicyuusen_All, "対象データ", "単価表")
                        str対象データ = "T156"
                    End If

                    Exit Select
                Case "J"

                    dictionary.ValueSet(dicyuusen_All, "対象データ", "機械運転")
                    str対象データ = "T154"
                    Exit Select
                Case "H"
                    dictionary.ValueSet(dicyuusen_All, "対象データ", "損料単価")
                    str対象データ = "T124"
                    Exit Select
            End Select

            Dim lst検索対象 As New System.Collections.Generic.List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
            Dim lstRow_Select_検索結果 As New System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)

            ' Code lookup: every candidate of the target table is loaded, narrowed by binary
            ' search on the keyword code, converted with hierarchy names and then turned into
            ' result rows; Kiniri is not involved.
            If row_検索キーワード.検索モード = "複数コード名称取得" Then


                Dim lst全項目検索対象 As New System.Collections.Generic.List(Of H2Classes.Model.検索対象)
                Dim lst確定単価検索対象 As New System.Collections.Generic.List(Of H2Classes.Model.検索対象)
                Dim dic集計_工種 As New System.Collections.Generic.Dictionary(Of String, Integer)

                lst全項目検索対象 = 検索対象データ読込(str対象データ, row_検索キーワード, dicyuusen_All, dic優先順)

                lst確定単価検索対象 = ViewModel_Kensaku1.二分探索による検索(row_検索キーワード.コード, lst全項目検索対象, dicyuusen_All, dic階層All, row_検索キーワード)

                lst検索対象 = ViewModel_Kensaku1.lst検索対象_to_lstKensakuTaisyoMeisai_階層変換対応版(lst確定単価検索対象, dic階層All)

                lstRow_Select_検索結果 = lst検索対象_to_lstRow_検索結果(lst検索対象)

                Return lstRow_Select_検索結果
            Else

                ' ユーザー優先 is taken from the keyword row unless the dictionary already has that
                ' entry.
                If dicyuusen_All.ContainsKey("ユーザー優先") Then
                Else
                    dictionary.ValueSet(dicyuusen_All, "ユーザー優先", row_検索キーワード.ユーザー優先)
                End If

                ' The construction-package standard name comes from the document's display
                ' settings and the 歩掛年月日 of the current estimate. It selects the list that is
                ' stored as 施工P一覧 while Kiniri runs.
                Dim pro_name As String = kihon_ViewModel1.get施工パッケージ基準名(Me.ViewModel_Data.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定, Me.ViewModel_Data.T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算(Me.ViewModel_Data.積算ID).T031_D000_歩掛年月日, "")

                '市場単価一覧取得
                Dim dic積算K_0 As New Dictionary(Of String, Object)
                Dim dic施工P一覧 = ViewModel_Kensaku1.施工P_市場単価_一覧(pro_name, "", dic積算K_0, dicyuusen_All)

                dictionary.ValueSet(dicyuusen_All, "施工P一覧", dic施工P一覧)

                dicyuusen_All.Add("歩掛年月", Me.ViewModel_Data.歩掛年月日)

                dicyuusen_All.Add("検索範囲", _検索範囲)

                ' キーワード登録方法 is 手入力 when the code or the trimmed name differs from the saved
                ' originals, for example after 登録単価_マスター照合 removed 処分費. It is 発注図書 when both
                ' match, and the leading space added by that method's rebuild is removed by the
                ' Trim.
                If row_検索キーワード.コード <> row_検索キーワード.コード_元 OrElse row_検索キーワード.名称_規格.Trim <> row_検索キーワード.名称_規格_元.Trim Then
                    dicyuusen_All.Add("キーワード登録方法", "手入力")
                Else
                    dicyuusen_All.Add("キーワード登録方法", "発注図書")
                End If

                If bln速度チェックログ書出し Then

                    System.IO.File.AppendAllText("CT" & Weekday(Today).ToString & ".log", Now.ToString("HH: mm:ss:") & Now.Millisecond & " 検索エンジンMain　開始 " & Environment.NewLine, sjisEnc)

                End If

                ' インデックスの再作成 defaults to 0 when the dictionary has no such entry.
                If Not dicyuusen_All.ContainsKey("インデックスの再作成") Then
                    dicyuusen_All.Add("インデックスの再作成", 0)
                End If

                ' Kiniri receives this same dictionary object as dic設定, so the removals after the
                ' call also affect its dic設定.
                Dim Kiniri_ViewModel1 As New Kiniri_ViewModel
                Kiniri_ViewModel1.dic設定 = dicyuusen_All




                Dim dicPara As New Dictionary(Of String, Object)
                If dicyuusen_All.ContainsKey("パラメータセンタ設定_優先順") Then
                    dictionary.dicserializeReverce(0, dicPara, dicyuusen_All("パラメータセンタ設定_優先順"))
                End If

                ' 自動計上設定 comes from the serialized priority settings when present; otherwise the
                ' dictionary that 施工P_市場単価_一覧 received is used. 引継ぎによる自動計上フラグ defaults to "1", and
                ' every value is trimmed into a second dictionary, which dicCopy receives along
                ' with dic積算K_0 before the result goes to Kiniri.
                If dicPara.ContainsKey("自動計上設定") Then

                    dic積算K_0 = CType(dicPara("自動計上設定"), Dictionary(Of String, Object))
                End If
                If dic積算K_0.ContainsKey("引継ぎによる自動計上フラグ") Then

                Else
                    dic積算K_0.Add("引継ぎによる自動計上フラグ", "1")
                End If
                Dim dicTrim自動計上設定 = New Dictionary(Of String, Object)
                For Each row In dic積算K_0

                    dicTrim自動計上設定.Add(row.Key, Trim(row.Value))
                Next
                dictionary.dicCopy(dic積算K_0, dicTrim自動計上設定)
                dicPara("自動計上設定") = dic積算K_0
                Kiniri_ViewModel1.dic自動計上設定 = CType(dicPara("自動計上設定"), Dictionary(Of String, Object))
                ' The keyword columns are read back from dicyuusen_All, and missing ones become
                ' empty strings.
                Kiniri_ViewModel1.A004 = dictionary.ValueGet(dicyuusen_All, "A004", "")
                Kiniri_ViewModel1.A011 = dictionary.ValueGet(dicyuusen_All, "A011", "")
                Kiniri_ViewModel1.A012 = dictionary.ValueGet(dicyuusen_All, "A012", "")
                Kiniri_ViewModel1.A014 = dictionary.ValueGet(dicyuusen_All, "A014", "")
                Kiniri_ViewModel1.M900 = dictionary.ValueGet(dicyuusen_All, "M900", "")

                ' The instance caches are handed to Kiniri, so it starts from whatever an earlier
                ' search on this instance left in them.
                Kiniri_ViewModel1.lstTankahyoItiran_金入DB = Me._lstTankahyoItiran
                Kiniri_ViewModel1.lstTankahyoItiran_Master = Me._lstTankahyoItiran_Master


                Kiniri_ViewModel1.str発注者 = Me._str発注者
                Kiniri_ViewModel1.str発注者_Master = Me._str発注者_Master
                Kiniri_ViewModel1.str発注者_表示用 = Me._str発注者_表示用
                Kiniri_ViewModel1.dic工種 = Me._dic工種
                Kiniri_ViewModel1.DicKaisoAll = Me._DicKaisoAll
                Kiniri_ViewModel1.DicHyoAll = Me._DicHyoAll

                Kiniri_ViewModel1.dic検索 = Me._Dic検索
                Kiniri_ViewModel1.dic設計書情報 = Me._Dic設計書情報
                Kiniri_ViewModel1.dicTankahyoItiran_Taio = Me._dicTankahyoItiran_Taio

                Kiniri_ViewModel1._gOpenPDFInfo = Me._gOpenPDFInfo

                Kiniri_ViewModel1.intProgram_Mode = Me._intProgram_Mode

                dictionary.ValueSet(dicyuusen_All, "モード", "設計書自動読込")
                ' モード is set just above, so this test passes and Yobidashi_Shiborikomi runs on
                ' every call that reaches this branch. A timestamp line is first appended to a
                ' file that has the global log file's name but sits in the working directory.
                If dicyuusen_All.ContainsKey("モード") AndAlso dicyuusen_All("モード").trim = "設計書自動読込" Or dicyuusen_All("モード").trim = "自動積み上げ" Then
                    System.IO.File.AppendAllText(System.IO.Path.GetFileName(Global_Variable.GetLogFilePath), Now.ToString("HH:mm:ss:") & Now.Millisecond & " kiniri 呼び出し " & Environment.NewLine, sjisEnc)
                    Kiniri_ViewModel1.Yobidashi_Shiborikomi()
                End If

                ' 施工P一覧 and 市場単価一覧 are removed once Kiniri has run, so they do not stay in the
                ' settings dictionary it shares.
                If dicyuusen_All.ContainsKey("施工P一覧") Then
                    dicyuusen_All.Remove("施工P一覧")
                End If
                If dicyuusen_All.ContainsKey("市場単価一覧") Then
                    dicyuusen_All.Remove("市場単価一覧")
                End If


                ' The caches are copied back, including any that Kiniri replaced, and the next
                ' search on this instance starts from them.
                Me._lstTankahyoItiran = Kiniri_ViewModel1.lstTankahyoItiran_金入DB
                Me._lstTankahyoItiran_Master = Kiniri_ViewModel1.lstTankahyoItiran_Master

                Me._str発注者 = Kiniri_ViewModel1.str発注者
                Me._str発注者_Master = Kiniri_ViewModel1.str発注者_Master
                Me._str発注者_表示用 = Kiniri_ViewModel1.str発注者_表示用
                Me._dic工種 = Kiniri_ViewModel1.dic工種
                Me._DicKaisoAll = Kiniri_ViewModel1.DicKaisoAll
                Me._DicHyoAll = Kiniri_ViewModel1.DicHyoAll


                Me._Dic検索 = Kiniri_ViewModel1.dic検索

                Me._Dic設計書情報 = Kiniri_ViewModel1.dic設計書情報

                Me._dicTankahyoItiran_Taio = Kiniri_ViewModel1.dicTankahyoItiran_Taio

                Me._gOpenPDFInfo = Kiniri_ViewModel.gOpenPDFInfo
                Me._intProgram_Mode = Kiniri_ViewModel1.intProgram_Mode
                ' The displayed rows are taken before Kiniri_ViewModel1 is disposed.
                lst検索対象 = Kiniri_ViewModel1.lstTankahyoItiran_Hyoji_All


                Kiniri_ViewModel1.Dispose()

                ' At most the first 5000 rows, in Kiniri's order, become results; each row's A010
                ' is overwritten with A001 before conversion.
                For Each row In lst検索対象.Take(5000)

                    row.A010 = row.A001

                    Dim row_基礎単価 As H2Classes.Model.Row_Select_検索結果 = ViewModel_マスター検索1.KensakuTaisyoMeisai_Model_To_Row_Select_検索結果(row)
                    lstRow_Select_検索結果.Add(row_基礎単価)
                Next
            End If


            Return lstRow_Select_検索結果


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
        Return New System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)
    End Function

    ''' <summary>
    ''' Converts rows of the search-target model into basic-price result rows by reading their M900
    ''' parameter string. Rows whose M900 is Nothing are dropped, so the output can be shorter than
    ''' the input. The name turns [:] into CRLF before KeywordHenkanToKey, then [改行] into CRLF and
    ''' [タブ] into a tab, and always ends with CRLF; this is why the ハンドホール comparison strips CRLFs.
    ''' An exception returns an empty list.
    ''' </summary>
    Public Function lst検索対象_to_lstRow_検索結果(ByVal lst_検索結果 As System.Collections.Generic.List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)) As System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)
        Try
            Dim myStringData As New SkStringData
            Dim lstRow_Select_検索結果 As New System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)

            For Each row In lst_検索結果
                Dim row_基礎単価 As New H2Classes.Model.Row_Select_検索結果_基礎単価
                If Not IsNothing(row.M900) Then
                    row_基礎単価.単価コード = myStringData.PrmGet(row.M900, "コード")
                    ' L001 becomes Kaisou_ID and A010 becomes ID; get_T116単価 later looks up the
                    ' price by this ID.
                    row_基礎単価.Kaisou_ID = row.L001
                    row_基礎単価.ID = row.A010
                    row_基礎単価.Kubun = row.A006
                    row_基礎単価.HyoujyunUser = row.A007
                    row_基礎単価.Type = row.A008
                    row_基礎単価.Name = myStringData.KeywordHenkanToKey(myStringData.PrmGet(row.M900, "名称_規格").Replace("[:]", vbCrLf))
                    row_基礎単価.Name = myStringData.skReplace(myStringData.skReplace(row_基礎単価.Name, "[改行]", vbCrLf), "[タブ]", vbTab) & vbCrLf
                    row_基礎単価.単位 = myStringData.PrmGet(row.M900, "単位")
                    row_基礎単価.特殊製品 = myStringData.PrmGet(row.M900, "特殊製品")
                    row_基礎単価.共通仮設費 = myStringData.PrmGet(row.M900, "共通仮設費")
                    row_基礎単価.現場管理費 = myStringData.PrmGet(row.M900, "現場管理費")
                    row_基礎単価.一般管理費 = myStringData.PrmGet(row.M900, "一般管理費")
                    row_基礎単価.諸経費 = myStringData.PrmGet(row.M900, "諸経費")
                    lstRow_Select_検索結果.Add(row_基礎単価)
                End If
            Next

            Return lstRow_Select_検索結果

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return New System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)
        End Try
    End Function

    ''' <summary>
    ''' Loads the full search list of one master table and adjusts the keyword and settings for it.
    ''' For each table it sets マスター区分 and, where the table has one, takes the hierarchy priority
    ''' from the parameter center. It widens 検索範囲 to 優先低も含める,全て unless that priority contains 優先,
    ''' and for some tables it merges 名称 and 規格 into 名称_規格. Unknown table names show a message and
    ''' return an empty list, as an exception does.
    ''' </summary>
    Protected Function 検索対象データ読込(strTable As String, Row_Select_検索キーワード1 As H2Classes.Model.Row_Select_検索キーワード, dic設定 As System.Collections.Generic.Dictionary(Of String, Object), dicパラメータセンタ設定 As System.Collections.Generic.Dictionary(Of String, Object)) As System.Collections.Generic.List(Of H2Classes.Model.検索対象)

        Try

            Dim 階層優先 As String = ""
            Dim dictionary As New SkClasses.Common.Dictionary
            Dim myStringData As New SkClasses.Common.SkStringMath.SkStringData
            Dim ViewModel_Kensaku1 As New H2Classes.ViewModel.ViewModel_Kensaku
            Dim lst検索対象_Local As New System.Collections.Generic.List(Of H2Classes.Model.検索対象)
            Select Case strTable
                Case "T214"
                    Row_Select_検索キーワード1.マスター区分 = "DZ"
                    階層優先 = ""
                    ' T214, T124 and T154 have an empty priority, so their 検索範囲 is always widened;
                    ' the T214 list is read by マスターテキスト読込 instead of from
                    ' Application.Current.Properties.
                    If Not 階層優先.Contains("優先") Then
                        dictionary.ValueSet(dic設定, "検索範囲", "優先低も含める,全て")
                    End If
                    Row_Select_検索キーワード1.階層 = 階層優先
                    Row_Select_検索キーワード1.名称_規格 = Row_Select_検索キーワード1.名称 & " " & Row_Select_検索キーワード1.規格
                    Row_Select_検索キーワード1.規格 = ""


                    lst検索対象_Local = ViewModel_Kensaku1.マスターテキスト読込(strTable, lst検索対象_Local)

                    Dim dic階層 = Application.Current.Properties("T214_基礎単価User_明細_dic階層")

                Case "T156"  '単価表

                    Row_Select_検索キーワード1.マスター区分 = "B"
                    階層優先 = dictionary.ValueGet(dictionary.ValueGet(dicパラメータセンタ設定, "単価表機能設定", ""), "階層優先順", "")
                    dictionary.ValueSet(dic設定, "階層", myStringData.KeywordHenkanToKey(階層優先))

                    If Not 階層優先.Contains("優先") Then
                        dictionary.ValueSet(dic設定, "検索範囲", "優先低も含める,全て")
                    End If


                    Row_Select_検索キーワード1.階層 = 階層優先
                    Dim ViewModel_Data_単価表1 As New Select_ViewModel_Data_単価表
                    ViewModel_Data_単価表1.getItemsSource_Meisai_テキスト対応版()
                    ' The data view model loads the table first, and the list is then read from
                    ' Application.Current.Properties; TryCast gives Nothing if the entry is not a
                    ' list of 検索対象.
                    lst検索対象_Local = TryCast(Application.Current.Properties("T156_単価表_明細"), System.Collections.Generic.List(Of H2Classes.Model.検索対象))
                    Dim dic階層 = Application.Current.Properties("T156_単価表_明細_dic階層")

                Case "T116"  '基礎単価

                    Row_Select_検索キーワード1.マスター区分 = "D"


                    階層優先 = dictionary.ValueGet(dictionary.ValueGet(dicパラメータセンタ設定, "基礎単価機能設定", ""), "県単価階層優先順", "")

                    dictionary.ValueSet(dic設定, "階層", myStringData.KeywordHenkanToKey(階層優先))

                    If Not 階層優先.Contains("優先") Then
                        dictionary.ValueSet(dic設定, "検索範囲", "優先低も含める,全て")
                    End If


                    Row_Select_検索キーワード1.階層 = 階層優先

                    ' For T214, T116, T116_T214 and T154, 名称 and 規格 are joined by a space into
                    ' 名称_規格 and 規格 is cleared; T156 and T124 leave these fields as they are.
                    Row_Select_検索キーワード1.名称_規格 = Row_Select_検索キーワード1.名称 & " " & Row_Select_検索キーワード1.規格
                    Row_Select_検索キーワード1.規格 = ""
                    Dim ViewModel_Data_基礎単価1 As New Select_ViewModel_Data_基礎単価
                    ViewModel_Data_基礎単価1.getItemsSource_Meisai_テキスト対応版()
                    lst検索対象_Local = TryCast(Application.Current.Properties("T116_基礎単価_明細"), System.Collections.Generic.List(Of H2Classes.Model.検索対象))

                    Dim dic階層 = Application.Current.Properties("T116_基礎単価_明細_dic階層")

                    ' The plain T116 target drops rows whose A010 starts with DZ, while T116_T214
                    ' below keeps them and passes the list to T214データ追加.
                    lst検索対象_Local = (From a In lst検索対象_Local Where a.A010.StartsWith("DZ") = False).ToList

                Case "T116_T214"  'DZを入れる

                    Row_Select_検索キーワード1.マスター区分 = "D"

                    階層優先 = dictionary.ValueGet(dictionary.ValueGet(dicパラメータセンタ設定, "基礎単価機能設定", ""), "県単価階層優先順", "")
                    dictionary.ValueSet(dic設定, "階層", myStringData.KeywordHenkanToKey(階層優先))

                    If Not 階層優先.Contains("優先") Then
                        dictionary.ValueSet(dic設定, "検索範囲", "優先低も含める,全て")
                    End If


                    Row_Select_検索キーワード1.階層 = 階層優先

                    Row_Select_検索キーワード1.名称_規格 = Row_Select_検索キーワード1.名称 & " " & Row_Select_検索キーワード1.規格

                    Row_Select_検索キーワード1.規格 = ""
                    Dim ViewModel_Data_基礎単価1 As New Select_ViewModel_Data_基礎単価
                    ViewModel_Data_基礎単価1.getItemsSource_Meisai_テキスト対応版()


                    lst検索対象_Local = TryCast(Application.Current.Properties("T116_基礎単価_明細"), System.Collections.Generic.List(Of H2Classes.Model.検索対象))
                    Dim dic階層 = TryCast(Application.Current.Properties("T116_基礎単価_明細_dic階層"), System.Collections.Generic.Dictionary(Of Integer, String))
                    ViewModel_Kensaku1.T214データ追加(lst検索対象_Local, dic階層)

                ' T124 leaves the keyword's 階層 and 名称_規格 unchanged.
                Case "T124"  '損料単価
                    Row_Select_検索キーワード1.マスター区分 = "H"
                    階層優先 = ""
                    If Not 階層優先.Contains("優先") Then
                        dictionary.ValueSet(dic設定, "検索範囲", "優先低も含める,全て")
                    End If

                    Dim ViewModel_Data_損料単価1 As New Select_ViewModel_Data_損料単価
                    ViewModel_Data_損料単価1.getItemsSource_Meisai_テキスト対応版()

                    lst検索対象_Local = TryCast(Application.Current.Properties("T124_損料単価_明細"), System.Collections.Generic.List(Of H2Classes.Model.検索対象))
                    Dim dic階層 = Application.Current.Properties("T124_損料単価_明細_dic階層")
                Case "T154" '機械運転
                    Row_Select_検索キーワード1.マスター区分 = "J"
                    階層優先 = ""
                    If Not 階層優先.Contains("優先") Then
                        dictionary.ValueSet(dic設定, "検索範囲", "優先低も含める,全て")
                    End If
                    Row_Select_検索キーワード1.階層 = 階層優先
                    Row_Select_検索キーワード1.名称_規格 = Row_Select_検索キーワード1.名称 & " " & Row_Select_検索キーワード1.規格

                    Row_Select_検索キーワード1.規格 = ""
                    Dim ViewModel_Data_単価表_機械運転1 As New Select_ViewModel_Data_単価表_機械運転
                    ViewModel_Data_単価表_機械運転1.getItemsSource_Meisai_テキスト対応版()

                    lst検索対象_Local = TryCast(Application.Current.Properties("T154_単価表_機械運転_明細"), System.Collections.Generic.List(Of H2Classes.Model.検索対象))
                    Dim dic階層 = Application.Current.Properties("T154_単価表_機械運転_明細_dic階層")
                Case Else

                    MessageBox.Show("対象データ指定が正しくありません。" & strTable)


            End Select
            Return lst検索対象_Local

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
        Return New System.Collections.Generic.List(Of H2Classes.Model.検索対象)

    End Function

    Private Function 検索キーワード分解検索(row_検索キーワード As H2Classes.Model.Row_Select_検索キーワード, arglstRow_Select_検索結果 As System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)) As Boolean

    End Function

    ''' <summary>
    ''' Runs the keyword-decomposition search and copies the keyword's 階層 into str階層_OLD; only the
    ''' keyword and the hierarchy map are forwarded. An exception shows a message box and returns
    ''' Nothing rather than an empty list.
    ''' </summary>
    Private Function HK_検索_sub(ByRef row_検索キーワード As H2Classes.Model.Row_Select_検索キーワード, ByRef Select_ViewModel_Kisotanka1 As Select_ViewModel_Data_基礎単価, ByRef lstT116_w_Old As System.Collections.Generic.List(Of H2Classes.Model.DataSet_Hyoujyun.T116Row), ByRef dicKeyWord_Old As Dictionary(Of String, String), bln前回ページ検索有り As Boolean, ByRef str階層_OLD As String, Selected歩掛年月日 As Date, dic階層All As Dictionary(Of Integer, String)) As System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)
        Try

            Dim lst検索結果_Local As System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果) = New System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)

            lst検索結果_Local = Me.検索エンジン呼出し_自動再検索_キーワード分解モード(row_検索キーワード, dic階層All)

            str階層_OLD = row_検索キーワード.階層
            Return lst検索結果_Local

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show("検索に失敗しました。 " & vbCrLf & ex.Message)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 検索後処理　諸経費対象判定
    ''' </summary>
    ''' <remarks></remarks>
    Friend Overridable Function 検索後処理(ByVal lst検索結果 As System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果)) As Boolean
        ' Hits are accepted only when this instance is one of the 基礎単価, 単価表, 損料単価 or 単価表_機械運転
        ' search classes. An instance of this class itself gets False unless a derived class
        ' overrides the method, which makes 複数コード名称取得, 一覧取得 and 登録単価_マスター照合 return Nothing.
        Try


            Select Case True
                Case TypeOf Me Is Select_ViewModel_Kensaku_基礎単価, TypeOf Me Is Select_ViewModel_Kensaku_単価表, TypeOf Me Is Select_ViewModel_Kensaku_損料単価, TypeOf Me Is Select_ViewModel_Kensaku_単価表_機械運転


                    Return True
                Case Else
                    Return False
            End Select

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
    Friend Overridable Function 単価適用日の切り替え(selected単価適用日 As H2Classes.Model.Kihon_Model.row_単価適用日_ComboBox) As Boolean

    End Function


    ''' <summary>
    ''' When a 物調 or 経調 page is given, it collects the standard IDs of T110 rows whose 予備1 contains
    ''' 建設物価_P&lt;page&gt; and/or 積算資料_P&lt;page&gt;; with both pages given, a row must match both.
    ''' If matches exist, lstT116_w_Old is cleared and refilled with the T116 detail rows (L004 = 1)
    ''' that are valid at the keyword's 歩掛年月日 and whose 基礎単価ID is among those IDs. Returns True in
    ''' every case.
    ''' </summary>
    Private Function Page検索(ByVal row_検索キーワード As H2Classes.Model.Row_Select_検索キーワード, ByVal Select_ViewModel_Kisotanka1 As Select_ViewModel_Data_基礎単価, ByRef lstT116_w_Old As System.Collections.Generic.List(Of H2Classes.Model.DataSet_Hyoujyun.T116Row)) As Boolean
        Try


            Dim 基礎単価標準IDList As System.Collections.Generic.List(Of String)
            Dim lstT116_110 As IEnumerable(Of H2Classes.Model.DataSet_Hyoujyun.T116Row)


            If Not String.IsNullOrEmpty(row_検索キーワード.物調Page) Or Not String.IsNullOrEmpty(row_検索キーワード.経調Page) Then
                If Select_ViewModel_Kisotanka1._TankaName IsNot Nothing Then
                    Dim ViewModel_KisoTanka1 = New H2Classes.ViewModel.ViewModel_KisoTanka
                    ViewModel_KisoTanka1.Fill_KisoTanka(Select_ViewModel_Kisotanka1._dsKisotanka, Select_ViewModel_Kisotanka1._TankaName)
                End If


                If Not Select_ViewModel_Kisotanka1 Is Nothing AndAlso Not Select_ViewModel_Kisotanka1._dsKisotanka Is Nothing Then

                    ' Only T110 rows with a 予備1 text take part. Contains is a substring test, so
                    ' page 12 also matches 建設物価_P123.
                    Dim lstT110 = From a In Select_ViewModel_Kisotanka1._dsKisotanka.T110 Where a.IsM900_M_予備1Null = False


                    If Not String.IsNullOrEmpty(row_検索キーワード.物調Page) Then
                        lstT110 = From a In lstT110 Where a.M900_M_予備1.Contains("建設物価_P" & row_検索キーワード.物調Page)
                    End If

                    If Not String.IsNullOrEmpty(row_検索キーワード.経調Page) Then
                        lstT110 = From a In lstT110 Where a.M900_M_予備1.Contains("積算資料_P" & row_検索キーワード.経調Page)
                    End If

                    基礎単価標準IDList = (From a In lstT110 Select a.A000_基礎単価標準ID).ToList

                    If 基礎単価標準IDList.Count > 0 Then

                        lstT116_110 = From a In TryCast(Application.Current.Properties("dataset_hyoujyun"), H2Classes.Model.DataSet_Hyoujyun).T116 Where a.L004_0階層1明細 = 1 AndAlso a.IsM900_M_予備1Null = False AndAlso a.D000_運用開始年月 <= row_検索キーワード.歩掛年月日 And row_検索キーワード.歩掛年月日 <= a.D001_有効終了年月 AndAlso a.IsA010_基礎単価IDNull = False
                        ' The list is cleared only when valid T116 rows exist, so it stays
                        ' unchanged when no page or no valid row matches.
                        If lstT116_110.Count > 0 Then
                            lstT116_w_Old.Clear()
                            For Each rowT116 In lstT116_110.ToList
                                If (基礎単価標準IDList.Contains(rowT116.A010_基礎単価ID)) Then

                                    lstT116_w_Old.Add(rowT116)


                                End If
                            Next
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
        Return True
    End Function
    ''' <summary>
    ''' 前回検索結果から単価取得
    ''' </summary>
    ''' <param name="設計書ID"></param>
    ''' <param name="積算ID"></param>
    ''' <param name="HK前回検索結果"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function get_HK前回検索結果_単価(ByVal 設計書ID As Integer, 積算ID As Integer, ByVal HK前回検索結果 As System.Collections.Generic.List(Of H2Classes.Model.Row_Select_検索結果_基礎単価), dsSonota As H2Classes.Model.DataSet_Sonota, ByVal vm_Select_ViewModel_Kisotanka As Select_ViewModel_Data_基礎単価, ByRef int_検索結果count As Integer, ViewModel_歩掛年月日 As System.DateTime) As Boolean

        ' Fills prices on each previous hit by calling get_T116単価 on a fresh 基礎単価 search instance.
        ' The calls share the priority dictionaries, the price-name and price-kind lists from
        ' Application.Current.Properties, and a table of the T400 rows whose 名称_区分 is 県コード.
        ' int_検索結果count rises once per hit and the caller sees the new value. get_T116単価 catches
        ' its own exceptions and its result is ignored, so one failing row does not stop the loop.
        Try
            Dim ViewModel_KisoTanka1 As New H2Classes.ViewModel.ViewModel_KisoTanka
            Dim ViewModel_Tanka1 As New H2Classes.ViewModel.ViewModel_Tanka
            Dim myStringData As New SkStringData
            Dim ViewModel_単価詳細設定1 As New H2Classes.ViewModel.ViewModel_単価詳細設定
            Dim lstTankaName_Work As New List(Of H2Classes.Model.Row_TankaName)
            Dim dicKisoTanka_Yuusenjyun_Dataset As Dictionary(Of String, Integer) = TryCast(Application.Current.Properties("dic_sekkeisyo_kisotanka_yuusenjun_dataset0"), Dictionary(Of String, Integer))
            Dim dicKisoTanka_Yuusenjyun_TankaName As Dictionary(Of String, Integer) = TryCast(Application.Current.Properties("dic_sekkeisyo_kisotanka_yuusenjun_tankaname0"), Dictionary(Of String, Integer))
            Dim lstTankaSyurui As List(Of H2Classes.Model.Row_TankaSyurui) = TryCast(Application.Current.Properties("lst_tankasyurui"), List(Of H2Classes.Model.Row_TankaSyurui))
            Dim rowTankaSyurui As H2Classes.Model.Row_TankaSyurui = Nothing
            Dim lstTankaName = TryCast(Application.Current.Properties("lst_tankaname"), System.Collections.Generic.List(Of H2Classes.Model.Row_TankaName))
            Dim rowTankaName As H2Classes.Model.Row_TankaName = Nothing

            Dim q県文字 As IEnumerable(Of H2Classes.Model.DataSet_Sonota.T400Row) = From a In dsSonota.T400 Where a.A000_名称_区分 = "県コード"
            Dim tbl県文字 As New H2Classes.Model.DataSet_Sonota.T400DataTable
            For Each rowSonota In q県文字
                tbl県文字.ImportRow(rowSonota)
            Next
            Dim Select_ViewModel_Kensaku_基礎単価1 As New Select_ViewModel_Kensaku_基礎単価

            For Each Row_基礎単価 As H2Classes.Model.Row_Select_検索結果_基礎単価 In HK前回検索結果

                Select_ViewModel_Kensaku_基礎単価1.get_T116単価(Row_基礎単価, vm_Select_ViewModel_Kisotanka, 設計書ID, 積算ID, ViewModel_歩掛年月日, dicKisoTanka_Yuusenjyun_Dataset, dicKisoTanka_Yuusenjyun_TankaName, lstTankaName, rowTankaName, rowTankaSyurui, lstTankaSyurui, tbl県文字)
                Dim Num1 As Integer = int_検索結果count / HK前回検索結果.Count * 100
                int_検索結果count += 1

            Next


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Resets the row's price to 0 and its kind to 見積単価, then asks Get_KisoTanka_Tanka which price
    ''' applies to the row's ID in this document and estimate. Only when that call succeeds and sets
    ''' its user flag are the price, source, kind, area, table month and comparison price filled;
    ''' otherwise the reset values stay. Returns True without touching the row when no data view
    ''' model is given, and False after logging an exception.
    ''' </summary>
    Public Function get_T116単価(ByRef Row As H2Classes.Model.Row_Select_検索結果_基礎単価, vm_Select_ViewModel_Kisotanka As Select_ViewModel_Data_基礎単価, 設計書ID As Integer, 積算ID As Integer, ViewModel_歩掛年月日 As Date, dicKisoTanka_Yuusenjyun_Dataset As Dictionary(Of String, Integer), dicKisoTanka_Yuusenjyun_TankaName As Dictionary(Of String, Integer), lstTankaName As List(Of H2Classes.Model.Row_TankaName), rowTankaName As H2Classes.Model.Row_TankaName, ByRef rowTankaSyurui As H2Classes.Model.Row_TankaSyurui, ByVal lstTankaSyurui As List(Of H2Classes.Model.Row_TankaSyurui), ByRef q県文字 As H2Classes.Model.DataSet_Sonota.T400DataTable) As Boolean
        Try
            Dim str資料名 As String
            Dim ViewModel_KisoTanka1 As New H2Classes.ViewModel.ViewModel_KisoTanka
            Dim ViewModel_Tanka1 As New H2Classes.ViewModel.ViewModel_Tanka
            Dim kihon_ViewModel_単価詳細設定1 As New H2Classes.ViewModel.Kihon_ViewModel_単価詳細設定
            Dim myStringData As New SkStringData
            If vm_Select_ViewModel_Kisotanka Is Nothing Then
                Return True
            End If

            Dim dec単価 As Decimal = 0
            Dim int_単価Order As Integer
            Dim int_単価Shubetu As Integer
            Dim int_単価Dataset_No As Integer
            Dim int_単価Data_Index As Integer
            Dim blnKisotanka_User As Boolean
            Row.単価 = 0
            Row.単価種類 = "見積単価"


            If ViewModel_KisoTanka1.Get_KisoTanka_Tanka(設計書ID, 積算ID, -1, Row.ID, int_単価Order, int_単価Shubetu, int_単価Dataset_No, int_単価Data_Index, blnKisotanka_User) Then
                If blnKisotanka_User Then

                    ' The kind, dataset number and index that were found are stored in the shared
                    ' dic_calc_data, adding or overwriting each key.
                    Dim dic_calc_data As Dictionary(Of String, Integer)
                    dic_calc_data = TryCast(Application.Current.Properties("dic_calc_data"), Dictionary(Of String, Integer))
                    If dic_calc_data IsNot Nothing Then

                        If dic_calc_data.ContainsKey("Kisotanka_Tanka_Senyou_Hyoujyun_User") = False Then
                            dic_calc_data.Add("Kisotanka_Tanka_Senyou_Hyoujyun_User", int_単価Shubetu)
                        Else
                            dic_calc_data("Kisotanka_Tanka_Senyou_Hyoujyun_User") = int_単価Shubetu
                        End If
                        If dic_calc_data.ContainsKey("Kisotanka_Tanka_Dataset_No") = False Then
                            dic_calc_data.Add("Kisotanka_Tanka_Dataset_No", int_単価Dataset_No)
                        Else
                            dic_calc_data("Kisotanka_Tanka_Dataset_No") = int_単価Dataset_No
                        End If
                        If dic_calc_data.ContainsKey("Kisotanka_Tanka_Data_Index") = False Then
                            dic_calc_data.Add("Kisotanka_Tanka_Data_Index", int_単価Data_Index)
                        Else
                            dic_calc_data("Kisotanka_Tanka_Data_Index") = int_単価Data_Index
                        End If
                    End If

                    ' A per-document index dictionary, under a key that ends with the document ID,
                    ' is created if missing before ViewModel_Calc is built for that document.
                    If TryCast(Application.Current.Properties("dic_sekkeisyo_index_t042_l001_l002_i000_a001" & 設計書ID), Dictionary(Of String, Integer)) Is Nothing Then
                        Application.Current.Properties.Add("dic_sekkeisyo_index_t042_l001_l002_i000_a001" & 設計書ID, New Dictionary(Of String, Integer))
                    End If
                    Dim ViewModel_Calc1 = New H2Classes.ViewModel.ViewModel_Calc(設計書ID)
                    ' Kind 0 has no price, kind 1 reads the standard basic-price row T110 at the
                    ' given dataset and index, and kind 2 reads the user row T210.
                    Select Case int_単価Shubetu
                        Case 0
                            '単価無し
                        Case 1
                            '初期状態の基礎単価参照

                            Dim rowT110 As H2Classes.Model.DataSet_Hyoujyun_KisoTanka.T110Row = TryCast(Application.Current.Properties("dataset_hyoujyun_kisotanka" & int_単価Dataset_No.ToString), H2Classes.Model.DataSet_Hyoujyun_KisoTanka).T110(int_単価Data_Index)

                            Dim bln単価取得済 As Boolean = False
                            Dim str単価_文字 As String = ""
                            ' A non-empty unit conversion formula goes through
                            ' ViewModel_Calc.Calc; if Calc succeeds, the string is parsed as a
                            ' decimal, and only a successful parse sets the price. Otherwise, or
                            ' when there is no formula, C010_単価 is used when it is not null.
                            If rowT110.IsM020_単位換算式Null = False Then
                                str単価_文字 = rowT110.M020_単位換算式
                                If Not String.IsNullOrEmpty(str単価_文字) Then
                                    Dim strsyosai As String = ""
                                    If ViewModel_Calc1.Calc(101, 256, 設計書ID, 積算ID, 0, 0, "", ViewModel_歩掛年月日, 0, str単価_文字, strsyosai) Then
                                        Dim decResult As Decimal = 0
                                        If Decimal.TryParse(str単価_文字, decResult) Then
                                            dec単価 = decResult
                                            Row.単価 = decResult
                                            bln単価取得済 = True
                                        End If

                                    End If
                                End If

                            End If
                            If bln単価取得済 = False Then
                                If rowT110.IsC010_単価Null = False Then
                                    dec単価 = rowT110.C010_単価
                                    Row.単価 = rowT110.C010_単価
                                End If
                            End If

                            If rowT110.IsM900_M_予備1Null = False Then
                                Row.資料名 = myStringData.PrmGet(rowT110.M900_M_予備1, "資料")
                                Dim str作元 As String = myStringData.PrmGet(rowT110.M900_M_予備1, "作元")
                                Dim decWork As Decimal
                                ' When the source names both 建設物価 and 積算資料, 作元 holds two prices
                                ' separated by a half-width middle dot, so 1200･1250 gives 物調単価
                                ' 1200 and 経調単価 1250. Any other part count leaves both unset, and
                                ' with only one source the whole 作元 goes to that source's price.
                                If Row.資料名.Contains("建設物価") And Row.資料名.Contains("積算資料") Then
                                    Dim ary As String() = str作元.Split("･"c)
                                    If ary.Length = 2 Then
                                        If Decimal.TryParse(ary(0), decWork) Then
                                            Row.物調単価 = decWork
                                        End If
                                        If Decimal.TryParse(ary(1), decWork) Then
                                            Row.経調単価 = decWork
                                        End If
                                    End If
                                Else
                                    If Row.資料名.Contains("建設物価") Then
                                        If Decimal.TryParse(str作元, decWork) Then
                                            Row.物調単価 = decWork
                                        End If
                                    ElseIf Row.資料名.Contains("積算資料") Then
                                        If Decimal.TryParse(str作元, decWork) Then
                                            Row.経調単価 = decWork
                                        End If
                                    End If

                                End If

                            End If


                        Case 2
                            Dim rowT210 As H2Classes.Model.DataSet_User_KisoTanka.T210Row = TryCast(Application.Current.Properties("dataset_user_kisotanka" & int_単価Dataset_No.ToString), H2Classes.Model.DataSet_User_KisoTanka).T210(int_単価Data_Index)

                            If rowT210.IsC010_単価Null = False Then
                                dec単価 = rowT210.C010_単価
                                Row.単価 = rowT210.C010_単価
                            End If
                            If rowT210.IsM900_M_予備1Null = False Then
                                Row.資料名 = myStringData.PrmGet(rowT210.M900_M_予備1, "資料")
                            End If
                    End Select

                    ' The price-name key is the estimate ID, a carriage return and the two-digit
                    ' order, so estimate 3 with order 5 gives 3, CR, 05. Without that key only the
                    ' price and the source are filled.
                    If dicKisoTanka_Yuusenjyun_TankaName.ContainsKey(積算ID & vbCr & int_単価Order.ToString("00")) Then
                        rowTankaName = lstTankaName(dicKisoTanka_Yuusenjyun_TankaName(積算ID & vbCr & int_単価Order.ToString("00")))

                        If ViewModel_Tanka1.GetRow_TankaSyurui_From_TankaSyuruiNo(rowTankaSyurui, lstTankaSyurui, rowTankaName.TankaSyuruiNo) Then
                            Row.単価種類 = rowTankaSyurui.TankaSyuruiName

                            If rowTankaName Is Nothing = False Then

                                Row.採用単価名 = rowTankaName.TankaName
                                Dim rowTankaSyurui2 As H2Classes.Model.Row_TankaSyurui = Nothing

                                For Each rowSyurui In lstTankaSyurui
                                    If rowSyurui.TankaSyuruiNo = rowTankaName.TankaSyuruiNo Then
                                        rowTankaSyurui2 = rowSyurui
                                        Exit For
                                    End If
                                Next

                                If rowTankaSyurui2 Is Nothing = False Then
                                    ' For the two prefecture kinds, the kind becomes the first
                                    ' space-separated word of the area name plus 土木単価 or 農林単価, but
                                    ' only when the name has at least two words. Basic kinds are
                                    ' named after the sources in 資料名: 両調査会 for both, otherwise
                                    ' 建設物価, 積算資料 or 見積単価. Any other kind keeps its own name.
                                    Select Case rowTankaSyurui2.TankaSyuruiName
                                        Case "県土木部単価"
                                            Dim ary As String() = rowTankaName.ChikuName.Split(" "c)
                                            If ary.Length > 1 Then
                                                Row.単価種類 = ary(0) & "土木単価"
                                            End If
                                        Case "県農林部単価"
                                            Dim ary As String() = rowTankaName.ChikuName.Split(" "c)
                                            If ary.Length > 1 Then
                                                Row.単価種類 = ary(0) & "農林単価"
                                            End If
                                        Case "基本単価", "基本単価(建築)"
                                            If Row.資料名.Contains("建設物価") And Row.資料名.Contains("積算資料") Then
                                                Row.単価種類 = "両調査会"
                                            ElseIf Row.資料名.Contains("建設物価") Then
                                                Row.単価種類 = "建設物価"
                                            ElseIf Row.資料名.Contains("積算資料") Then
                                                Row.単価種類 = "積算資料"
                                            Else
                                                Row.単価種類 = "見積単価"
                                            End If
                                        Case Else
                                            Row.単価種類 = rowTankaSyurui2.TankaSyuruiName
                                    End Select
                                End If
                            End If
                            Dim str県文字 As String = ""

                            ' The prefecture text is the A010_リストデータ of the 県コード row whose L003_行
                            ' equals the first two digits of the area code, so area code 05123
                            ' matches row 5.
                            For Each rowSonota In q県文字
                                Dim int_県コード値 As Integer
                                If rowTankaName.TableName_地区コード.Length >= 2 AndAlso Integer.TryParse(rowTankaName.TableName_地区コード.Substring(0, 2), int_県コード値) AndAlso rowSonota.L003_行 = int_県コード値 Then
                                    str県文字 = rowSonota.A010_リストデータ
                                    Exit For
                                End If
                            Next
                            ' The prefecture text is removed from the area name and the rest
                            ' trimmed, so prefecture P with area P North gives North. When the
                            ' prefecture text is empty, the area name is empty, or the two are
                            ' equal, the area name is used unchanged.
                            If str県文字 = rowTankaName.ChikuName OrElse String.IsNullOrEmpty(str県文字) OrElse String.IsNullOrEmpty(rowTankaName.ChikuName) Then
                                Row.単価地区 = rowTankaName.ChikuName
                            Else
                                Row.単価地区 = rowTankaName.ChikuName.Replace(str県文字, "").Trim
                            End If

                            Row.単価区分 = rowTankaName.TableName_単価区分_文字
                            ' Only a six-digit 年月 value is turned into the first day of that month
                            ' and shown as era, year and month through Global_CultureInfo; values
                            ' of any other length leave 単価年月 unset.
                            If rowTankaName.TableName_年月.ToString.Length = 6 Then
                                Row.単価年月 = CType(Format(rowTankaName.TableName_年月, "0000/00/'01'"), Date).ToString("ggyy年MM月", Global_CultureInfo)
                            End If

                            Dim ViewModel_Tanka2 As New H2Classes.ViewModel.ViewModel_Tanka

                            Dim str単価基準Table As String = ""
                            ' The standard table comes from the first basic-price detail setting
                            ' whose Order equals the applied order. Without one, or when
                            ' Add_DataSet_Yuusenjyun_Tanka fails for that table, no comparison
                            ' price is filled.
                            For Each row単価詳細設定 As H2Classes.Model.row_単価詳細設定 In kihon_ViewModel_単価詳細設定1._clt単価詳細設定_基礎
                                If row単価詳細設定.Order = int_単価Order Then
                                    str単価基準Table = row単価詳細設定.TankaKijyunTable
                                    Exit For
                                End If
                            Next

                            Dim int_優先順位_Dataset_No As Integer
                            Dim int_優先順位_Index As Integer

                            If String.IsNullOrEmpty(str単価基準Table) OrElse ViewModel_Tanka2.Add_DataSet_Yuusenjyun_Tanka(str単価基準Table & ":", int_単価Dataset_No, int_優先順位_Dataset_No, int_優先順位_Index) = False Then
                            Else

                                Dim blnKisotanka_User2 As Boolean = False

                                ' The comparison lookup uses master code D and the row ID, and the
                                ' kind in int_単価Shubetu after this call selects T110 or T210 as
                                ' above.
                                If ViewModel_Tanka2.Get_Yuusenjyun_Tanka(設計書ID, 積算ID, "D", Row.ID, int_単価Shubetu, int_単価Dataset_No, int_単価Data_Index, blnKisotanka_User2) Then
                                    If blnKisotanka_User2 Then
                                        Select Case int_単価Shubetu
                                            Case 0
                                                '単価無し
                                            Case 1
                                                Dim rowT110 As H2Classes.Model.DataSet_Hyoujyun_KisoTanka.T110Row = TryCast(Application.Current.Properties("dataset_hyoujyun_kisotanka" & int_単価Dataset_No.ToString), H2Classes.Model.DataSet_Hyoujyun_KisoTanka).T110(int_単価Data_Index)

                                                Dim decAgo As Decimal = 0

                                                If rowT110.IsC010_単価Null = False Then
                                                    decAgo = rowT110.C010_単価
                                                    Row.単価2 = rowT110.C010_単価
                                                    ' The difference is the current price minus the
                                                    ' comparison price, formatted with #,###.###: 1,250
                                                    ' against 1,200 gives +50, a fall shows a minus
                                                    ' sign, equal prices give 0, and 0.5 shows as +.5.
                                                    ' It is skipped when the current price is 0, and a
                                                    ' user (kind 2) comparison price gets no difference
                                                    ' at all.
                                                    If dec単価 <> 0 Then
                                                        Dim decSa As Decimal = dec単価 - decAgo
                                                        If decSa > 0 Then
                                                            Row.単価の差 = "+" & decSa.ToString("#,###.###")
                                                        ElseIf decSa = 0 Then
                                                            Row.単価の差 = "0"
                                                        Else
                                                            Row.単価の差 = decSa.ToString("#,###.###")
                                                        End If

                                                    End If
                                                End If
                                            Case 2
                                                Dim rowT210 As H2Classes.Model.DataSet_User_KisoTanka.T210Row = TryCast(Application.Current.Properties("dataset_user_kisotanka" & int_単価Dataset_No.ToString), H2Classes.Model.DataSet_User_KisoTanka).T210(int_単価Data_Index)

                                                If rowT210.IsC010_単価Null = False Then

                                                    Row.単価2 = rowT210.C010_単価
                                                End If
                                        End Select
                                    End If
                                End If

                            End If
                        End If
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Built once from _lst_SP_検索結果Data on the first read while _SP_検索結果DataCollection is Nothing.
    ''' Later reads return that same collection even if the list has changed, until the field is
    ''' cleared, and the getter returns Nothing while the list is Nothing.
    ''' </summary>
    Public ReadOnly Property SP_KijunTankaCollection As ObservableCollection(Of H2Classes.Model.Row_Select_Base)
        Get
            If _SP_検索結果DataCollection Is Nothing AndAlso _lst_SP_検索結果Data IsNot Nothing Then
                _SP_検索結果DataCollection = New ObservableCollection(Of H2Classes.Model.Row_Select_Base)(_lst_SP_検索結果Data)
            End If
            Return _SP_検索結果DataCollection
        End Get

    End Property

    ''' <summary>
    ''' 以降INotifyPropertyChanged Events
    ''' </summary>
    ''' <param name="ChangedPropertyName"></param>
    ''' <remarks></remarks>
    Protected Sub OnPropertyChanged(ByVal ChangedPropertyName As String)
        ' RefreshSP_KijunTanka2 calls this to make bindings read SP_KijunTankaCollection again.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(ChangedPropertyName))
    End Sub

    ''' <summary>
    ''' Source list and cached observable copy behind SP_KijunTankaCollection.
    ''' </summary>
    Protected _lst_SP_検索結果Data As System.Collections.Generic.List(Of H2Classes.Model.Row_Select_Base)
    Protected _SP_検索結果DataCollection As ObservableCollection(Of H2Classes.Model.Row_Select_Base)

    ''' <summary>
    ''' When True, the searches append timing lines to CT&lt;weekday&gt;.log in Shift_JIS.
    ''' </summary>
    Protected bln速度チェックログ書出し As Boolean

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Re-search step count: reset to 1 in 検索開始, raised once per empty result in 検索エンジン呼出し, and
    ''' passed from there to 検索キーワードの生成.
    ''' </summary>
    Private _再検索実行回数 As Integer


End Class

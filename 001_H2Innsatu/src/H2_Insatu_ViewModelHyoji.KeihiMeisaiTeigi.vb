' Chooses which expense detail form definition to print for a design document and loads its
' settings into the shared constant dictionary dic定数. 経費明細帳票定義差し替え gets a category name from
' 経費明細帳票定義名取得. It then has 経費明細帳票dic定数設定 clear keys left by any category and write the chosen
' category's replacement and level values. Last, it copies out the heading (dicKaiso) and list
' (dicItiran) layouts for that category. Each lookup falls back to the "帳票テンプレート" entry when the
' category has none. A separate helper wraps selection text into LF-separated lines of at most 75
' characters.
Option Strict Off
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, INotifyPropertyChanged

    ''' <summary>
    ''' 経費計上資料の帳票定義を入れ替える
    ''' </summary>
    Private Function 経費明細帳票定義差し替え(intSekkeiNo As Integer, ByRef dicKaiso As Dictionary(Of Decimal, String),
                                       ByRef dicItiran As Dictionary(Of Decimal, String), ByRef dic定数 As Dictionary(Of String, Object)) As Boolean

        Try
            Dim prmData As New SkClasses.Common.SkStringMath.SkStringData
            Dim dicData As New SkClasses.Common.Dictionary

            '経費明細書の一覧表の機能を設計書のコンボで設定する
            Dim SekkeiNo As Integer = intSekkeiNo
            ' Design number 50 is the combined document; it borrows document 1's category setting,
            ' and "_合算" is added to the name further down.
            If intSekkeiNo = 50 Then
                SekkeiNo = 1
            End If

            '経費区分備考
            If IsNumeric(dic定数("基準積算")) Then
                Dim strSpeacialKey As String = "定数_積算" & CInt((dic定数("基準積算") + 1)).ToString.Trim & "設計書" & SekkeiNo.ToString & "経費区分備考"
            End If

            '経費区分名
            Dim str経費区分名 As String = 経費明細帳票定義名取得(SekkeiNo, dic定数)


            '合算設計書の処理。
            ' すでに帳票定義が決まっている区分に「_合算」をつけて帳票定義を探します。
            ' 以降は通常どおり↓のdic定数に区分名として「飯場_合算」を使うので通常どおりです。
            ' dic定数との紐づけを保持している dic経費置換情報 の修正はもっと先でします。
            If intSekkeiNo = 50 Then
                ' The suffixed name must exist as its own key in the dictionaries below, otherwise
                ' the template entry is used instead.
                str経費区分名 += "_合算"
                経費明細帳票dic定数設定(str経費区分名, dic定数)
            Else
                経費明細帳票dic定数設定(str経費区分名, dic定数)
            End If

            '大綱
            Dim dic大綱 As New Dictionary(Of Decimal, String)
            ' The category's own layout wins; the template layout is the fallback, and if neither
            ' exists dicKaiso is replaced by an empty dictionary.
            If dic定数.ContainsKey("dicKaiso") AndAlso CBool(dic定数.Item("dicKaiso").containskey(str経費区分名)) Then
                '経費設計書欄項目情報の上書き
                dicData.dicCopy(dic大綱, dic定数.Item("dicKaiso")(str経費区分名))
            ElseIf dic定数.ContainsKey("dicKaiso") AndAlso dic定数.Item("dicKaiso").containskey("帳票テンプレート") Then
                '経費明細帳票（一覧表）の項目情報の上書き
                dicData.dicCopy(dic大綱, dic定数.Item("dicKaiso")("帳票テンプレート"))
            End If
            'データの上書き
            dicKaiso = dic大綱

            '一覧表
            Dim dic一覧表 As New Dictionary(Of Decimal, String)
            If dic定数.ContainsKey("dicItiran") AndAlso CBool(dic定数.Item("dicItiran").containskey(str経費区分名)) Then
                '経費設計書欄項目情報の上書き
                dicData.dicCopy(dic一覧表, dic定数.Item("dicItiran")(str経費区分名))
            ElseIf dic定数.ContainsKey("dicItiran") AndAlso dic定数.Item("dicItiran").containskey("帳票テンプレート") Then
                '経費明細帳票（一覧表）の項目情報の上書き
                dicData.dicCopy(dic一覧表, dic定数.Item("dicItiran")("帳票テンプレート"))
            End If
            'データの上書き
            dicItiran = dic一覧表
            ' Any exception, including a missing "基準積算" key read in the name lookup, is logged to
            ' both the event log and the file log, and the ref outputs keep their prior values.
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' 経費明細帳票置換対象情報設定
    ''' <param name="str経費区分名">印刷する経費区分名</param>
    ''' <param name="dic定数">辞書データ</param>
    ''' <returns>処理結果 True:処理成功 False:処理失敗</returns>
    Private Function 経費明細帳票dic定数設定(str経費区分名 As String, ByRef dic定数 As Dictionary(Of String, Object)) As Boolean

        Try
            Dim prmData As New SkClasses.Common.SkStringMath.SkStringData
            Dim dicData As New SkClasses.Common.Dictionary

            Dim dic置換情報_設定値 As New Dictionary(Of String, String)
            Dim dicレベル情報 As New Dictionary(Of String, String)
            '不要な定数を削除する
            If dic定数.ContainsKey("dic経費置換情報") Then
                ' Every key named under any category is removed first, so values from a previously
                ' printed category cannot survive into this one.
                For Each item In dic定数.Item("dic経費置換情報")
                    For Each data1 In dic定数.Item("dic経費置換情報")(item.key)
                        If dic定数.ContainsKey(data1.key) Then
                            dic定数.remove(data1.key)
                        End If
                    Next
                Next
            End If

            dic置換情報_設定値.Clear()
            ' A blank name skips this lookup and goes straight to the template fallback below.
            If Not String.IsNullOrWhiteSpace(str経費区分名) AndAlso dic定数.ContainsKey("dic経費置換情報") Then
                If dic定数.Item("dic経費置換情報").ContainsKey(str経費区分名) = True Then
                    dicData.dicCopy(dic置換情報_設定値, dic定数.Item("dic経費置換情報")(str経費区分名))
                End If
            End If
            ' The template is used when the category is missing or its entry is empty.
            If dic置換情報_設定値.Count = 0 AndAlso dic定数.ContainsKey("dic経費置換情報") AndAlso
               (dic定数.Item("dic経費置換情報").ContainsKey("帳票テンプレート") = True) Then
                dic置換情報_設定値 = dic定数.Item("dic経費置換情報")("帳票テンプレート")
            End If

            '経費設計書帳票の置換情報の上書き
            For Each data1 In dic置換情報_設定値
                ' Writes each replacement key and value into dic定数, which the later layout and
                ' printing steps read.
                dicData.ValueSet(dic定数, data1.Key, data1.Value)
            Next

            '経費設計書置換変数の前で定義しなくてはいけない「レベル情報」定数を更新する
            '不要なレベル情報の削除
            If dic定数.ContainsKey("dicレベル情報") Then
                ' Level keys of all categories are removed in the same way before the chosen set
                ' is written.
                For Each item In dic定数.Item("dicレベル情報")
                    For Each data1 In dic定数.Item("dicレベル情報")(item.key)
                        If dic定数.ContainsKey(data1.key) Then
                            dic定数.remove(data1.key)
                        End If
                    Next
                Next
            End If

            If dic定数.ContainsKey("dicレベル情報") AndAlso dic定数.Item("dicレベル情報").ContainsKey(str経費区分名) = True Then
                dicレベル情報 = dic定数.Item("dicレベル情報")(str経費区分名)
            ElseIf dic定数.ContainsKey("dicレベル情報") AndAlso dic定数.Item("dicレベル情報").ContainsKey("帳票テンプレート") = True Then
                dicレベル情報 = dic定数.Item("dicレベル情報")("帳票テンプレート")
            End If

            For Each data1 In dicレベル情報
                dicData.ValueSet(dic定数, data1.Key, data1.Value)
            Next

            Return True
        Catch ex As Exception
            ' Failures here return False without logging; the caller ignores this result.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 経費帳票指定から印刷する経費区分名を取得する
    ''' </summary>
    ''' <param name="intSekkeiNo">設計書番号</param>
    ''' <param name="dic定数">辞書データ</param>
    ''' <returns>経費区分名 見つからないときは空文字</returns>
    Private Function 経費明細帳票定義名取得(intSekkeiNo As Integer, ByRef dic定数 As Dictionary(Of String, Object)) As String
        Dim prmData As New SkClasses.Common.SkStringMath.SkStringData
        Dim dicData As New SkClasses.Common.Dictionary

        '経費区分備考
        Dim strSpeacialKey As String = ""
        If IsNumeric(dic定数("基準積算")) Then
            ' With 基準積算 = 2 and design 1, the key is "定数_積算3設計書1経費区分備考"; the key is built only
            ' when 基準積算 is numeric.
            strSpeacialKey = "定数_積算" & CInt((dic定数("基準積算") + 1)).ToString.Trim & "設計書" & intSekkeiNo.ToString & "経費区分備考"
        End If

        Dim str経費区分名 As String = ""
        Dim dic置換情報 As New Dictionary(Of String, String)
        Dim dicレベル情報 As New Dictionary(Of String, String)
        ' The generic key without the design number is tried only when the design-specific key
        ' exists but its "経費帳票指定" value is blank.
        If dic定数.ContainsKey(strSpeacialKey) Then
            str経費区分名 = prmData.PrmGet(CStr(dic定数(strSpeacialKey)), "経費帳票指定")
            If String.IsNullOrWhiteSpace(str経費区分名) Then
                strSpeacialKey = "定数_積算" & CInt((dic定数("基準積算") + 1)).ToString.Trim & "経費区分備考"
                If dic定数.ContainsKey(strSpeacialKey) Then
                    str経費区分名 = prmData.PrmGet(CStr(dic定数(strSpeacialKey)), "経費帳票指定")
                End If
            End If

            ' The setting may list several comma-separated names; the first one that has an entry
            ' in dic経費置換情報 is returned.
            For Each str区分名 As String In Split(str経費区分名, ",")
                If Not String.IsNullOrWhiteSpace(str区分名) AndAlso dic定数.ContainsKey("dic経費置換情報") Then
                    If dic定数.Item("dic経費置換情報").ContainsKey(str区分名) = True Then
                        Return str区分名
                    End If
                End If
            Next
        End If

        ' An empty result makes the setup method use the "帳票テンプレート" entries.
        Return ""
    End Function

    ''' <summary>
    ''' 選択テキストをCR直前に分割する対応
    ''' </summary>
    Private Function get_SentakuText_WithDelimiter(ByRef strSentakuText As String) As String
        Try
            If strSentakuText = "" Then
                Return ""
            End If

            Dim i1Len As Integer = 75
            Dim strWork As String = ""
            '　CRの置換
            strSentakuText = Replace(strSentakuText, vbCrLf, vbLf)
            strSentakuText = Replace(strSentakuText, vbCr, vbLf)

            For Each strText As String In Split(strSentakuText, vbLf)
                If strText.Length > i1Len Then
                    'CRがないときに区切る
                    Dim i1stLen As Integer = i1Len
                    ' Break positions are counted in the growing string, so after the first break
                    ' each later piece is one shorter: a 160-character line becomes pieces of 75,
                    ' 74 and 11.
                    Do Until (strText.Length <= i1stLen)
                        strText = strText.Insert(i1stLen, vbLf)
                        i1stLen += i1Len
                    Loop
                End If
                ' Every line, the last included, is followed by LF, so non-empty output always
                ' ends with LF.
                strWork &= strText & vbLf
            Next

            Return strWork
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' On failure the caller gets the text with only its line endings normalized.
            Return strSentakuText
        End Try
    End Function
End Class

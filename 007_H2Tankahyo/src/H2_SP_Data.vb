' Holds fixed, code-keyed lookup tables written as delimited text and parsed into dictionaries on
' each call, plus one routine that rewrites a condition dictionary with them. In get条件置換,
' get条件置換_sub is called twice, once for title lines and once for option lines; each builds its
' text through 条件置換_タイトル or 条件置換_選択項目 and keeps only the lines whose first field matches the given
' code. The renamed keys and values are then applied to a copy of the caller's dictionary. The
' other public functions each parse their own literal independently, so they can be called in any
' order. The only shared state is the logger fields, which every catch block uses.
Option Explicit On

Imports System.Globalization
Imports System.Windows
Imports SkClasses.Common.SkLog
Imports SkProtection.SkProtection

Public Class H2_SP_Data

    ''' <summary>
    ''' Taken from Application.Current.Properties when the instance is built, so the "eventlog" and
    ''' "filelog" entries must be set before construction. TryCast yields Nothing when an entry is
    ''' absent or of another type, and a catch block would then throw a NullReferenceException
    ''' instead of logging.
    ''' </summary>
    Private myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
    Private myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)
    Private Global_Protect As SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection_GI)
    Private Global_CultureInfo As CultureInfo = TryCast(Application.Current.Properties("ci"), CultureInfo)

    ''' <summary>
    ''' 条件置換
    ''' </summary>
    Public Function get条件置換(ByRef dicHikitugiJoken As Dictionary(Of String, String), ByVal strコード As String, ByVal dic設定 As Dictionary(Of String, Object)) As Boolean

        ' The caller's dictionary is only replaced after the whole loop succeeds, so on any
        ' exception it is left exactly as it came in and False is returned.
        Try
            ' A parseable 歩掛年月 earlier than 2015/04/01 returns True with no renaming at all. A
            ' missing or non-date value falls through to the renaming.
            If dic設定.ContainsKey("歩掛年月") AndAlso IsDate(dic設定("歩掛年月")) AndAlso CDate(dic設定("歩掛年月")) < CDate("2015/04/01") Then
                Return True
            End If

            Dim myCommon As New SkClasses.Common.Dictionary()
            Dim copy As New Dictionary(Of String, String)
            Dim dic条件置換_タイトル As New Dictionary(Of String, String)
            Dim dic条件置換_選択 As New Dictionary(Of String, String)

            ' Both tables are keyed by field 1 of a line (the old title or old option text), and
            ' each stores the whole raw line, which is split again below. get条件置換_sub's return
            ' value is ignored, so a table that was only partly filled before an error is still
            ' used.
            get条件置換_sub("タイトル", dic条件置換_タイトル, strコード)
            get条件置換_sub("選択項目", dic条件置換_選択, strコード)

            ' All edits go to copy, not to the dictionary being enumerated, because changing
            ' dicHikitugiJoken inside the For Each would break the enumeration.
            myCommon.dicCopy(copy, dicHikitugiJoken)

            For Each kvp In dicHikitugiJoken
                If dic条件置換_タイトル.ContainsKey(kvp.Key) Then
                    copy.Remove(kvp.Key)
                    ' The whole line is trimmed before splitting to drop the trailing space each
                    ' table line carries, so field 2 comes out clean. Example: code
                    ' B3K00002-226310-00 with key 生ｺﾝｸﾘｰﾄ規格 moves its value to key ｺﾝｸﾘｰﾄ規格. If
                    ' the new key is already present, Add throws, and the method returns False
                    ' with the input unchanged.
                    copy.Add(Split(dic条件置換_タイトル(kvp.Key).Trim, "[,]")(2), kvp.Value)
                End If
                If kvp.Value IsNot Nothing AndAlso dic条件置換_選択.ContainsKey(kvp.Value) Then
                    ' Option entries are looked up by the incoming value, and that entry's value in
                    ' the copy (under its renamed key, if any) is overwritten with field 2, trimmed.
                    Dim strKey As String = kvp.Key
                    ' The renamed key must be recomputed here because the title step above has
                    ' already moved the entry. Writing under the old key would re-add it. Example:
                    ' code B3K00002-223920-00 with value f＜400kN(40.8t) becomes f＜400kN.
                    If dic条件置換_タイトル.ContainsKey(kvp.Key) Then
                        strKey = Split(dic条件置換_タイトル(kvp.Key).Trim, "[,]")(2)
                    End If
                    copy(strKey) = Split(dic条件置換_選択(kvp.Value), "[,]")(2).Trim
                End If
            Next

            ' Replacing the ByRef argument is how the result reaches the caller. The caller ends
            ' up holding copy, not its own original object.
            dicHikitugiJoken = copy
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fills dic条件置換 (ByRef) with the lines for strコード, keyed by field 1, with the untrimmed line
    ''' as the value. The Boolean result carries no meaning for the caller, who reads only the
    ''' dictionary.
    ''' </summary>
    Private Function get条件置換_sub(ByVal strKey As String, ByRef dic条件置換 As Dictionary(Of String, String), ByVal strコード As String) As Boolean

        Try

            Dim mojiretu As String = ""

            ' 条件置換_タイトル and 条件置換_選択項目 append to mojiretu, which is why it starts empty. Any other
            ' strKey shows a message and leaves the string empty, so no entries are added.
            If strKey = "タイトル" Then
                条件置換_タイトル(mojiretu)
            ElseIf strKey = "選択項目" Then
                条件置換_選択項目(mojiretu)
            Else
                MessageBox.Show("キーが不正です")
            End If

            ' Lines are separated by vbCrLf, and VB's Split treats "[,]" as one three-character
            ' delimiter, not as a set of characters.
            For Each item In Split(mojiretu, vbCrLf)
                ' Blank lines and lines with fewer than three fields are skipped silently, so the
                ' index 2 used later in get条件置換 is always present.
                If Not String.IsNullOrWhiteSpace(item) AndAlso Split(item, "[,]").Count >= 3 Then
                    ' Both sides are trimmed, so stray spaces around the code in either the table
                    ' or the argument still match.
                    If Split(item, "[,]")(0).Trim = strコード.Trim Then
                        ' The message box only warns. Execution continues to the Add below
                        ' regardless of which condition fired.
                        If String.IsNullOrWhiteSpace(Split(item, "[,]")(0)) OrElse _
                            String.IsNullOrWhiteSpace(Split(item, "[,]")(1)) OrElse _
                            dic条件置換.ContainsKey(Split(item, "[,]")(0) + "_" + Split(item, "[,]")(1)) Then
                            MessageBox.Show("データが不正です　" + strKey)
                        End If
                        ' If two lines for the same code share field 1, this Add throws an
                        ' ArgumentException. The catch then logs it, and entries added earlier
                        ' stay in the dictionary.
                        dic条件置換.Add(Split(item, "[,]")(1), item)
                    End If
                End If
            Next

            Dim mojiretu2 As String = ""
            条件置換_タイトル(mojiretu2)


            Return False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Appends one line per renamed title in the form code[,]old title[,]new title, each ending in
    ''' a space and vbCrLf. It uses &amp;= and does not clear the string first.
    ''' </summary>
    Private Function 条件置換_タイトル(ByRef strMojiretu As String) As Boolean

        Try

            ' One code may have several lines (for example B3K00001-211310-00 has two), but within
            ' a code the field 1 values must differ, because they become dictionary keys in
            ' get条件置換_sub.
            strMojiretu &= "B3K00001-210100-00[,]破砕除去の有無[,]破砕片除去の有無 " + vbCrLf
            strMojiretu &= "B3K00002-221130-00[,]敷並べ間隙充填材料(東京地区)[,]敷並べ間隙充填材料 " + vbCrLf
            strMojiretu &= "B3K00001-211310-00[,]ﾍﾞﾙｺﾝ据付状態[,]ﾍﾞﾙﾄｺﾝﾍﾞﾔ据付状態 " + vbCrLf
            strMojiretu &= "B3K00001-211310-00[,]ﾍﾞﾙｺﾝ使用台数[,]ﾍﾞﾙﾄｺﾝﾍﾞﾔ使用台数 " + vbCrLf
            strMojiretu &= "B3K00001-211320-00[,]ﾍﾞﾙｺﾝ据付状態[,]ﾍﾞﾙﾄｺﾝﾍﾞﾔ据付状態 " + vbCrLf
            strMojiretu &= "B3K00001-211320-00[,]ﾍﾞﾙｺﾝ使用台数[,]ﾍﾞﾙﾄｺﾝﾍﾞﾔ使用台数 " + vbCrLf
            strMojiretu &= "B3K00002-226310-00[,]生ｺﾝｸﾘｰﾄ規格[,]ｺﾝｸﾘｰﾄ規格 " + vbCrLf
            strMojiretu &= "B3K00002-226330-00[,]生ｺﾝｸﾘｰﾄ規格[,]ｺﾝｸﾘｰﾄ規格 " + vbCrLf
            strMojiretu &= "B3K00002-226340-00[,]生ｺﾝｸﾘｰﾄ規格[,]ｺﾝｸﾘｰﾄ規格 " + vbCrLf
            strMojiretu &= "B3K00002-226350-00[,]生ｺﾝｸﾘｰﾄ規格[,]ｺﾝｸﾘｰﾄ規格 " + vbCrLf
            strMojiretu &= "B3K00007-322140-00[,]生ｺﾝｸﾘｰﾄ規格[,]ｺﾝｸﾘｰﾄ規格 " + vbCrLf
            strMojiretu &= "B3K00010-410010-00[,]補足材料(東京地区)[,]補足材料 " + vbCrLf
            strMojiretu &= "B3K00010-410030-00[,]材料(東京地区)[,]材料 " + vbCrLf
            strMojiretu &= "B3K00010-410031-00[,]材料(東京地区)[,]材料 " + vbCrLf
            strMojiretu &= "B3K00010-410040-00[,]材料(東京地区)[,]材料 " + vbCrLf
            strMojiretu &= "B3K00010-410041-00[,]材料(東京地区)[,]材料 " + vbCrLf
            strMojiretu &= "B3K00010-410240-00[,]材料(東京地区)[,]材料 " + vbCrLf
            strMojiretu &= "B3K00010-410241-00[,]材料(東京地区)[,]材料 " + vbCrLf
            strMojiretu &= "B3K00010-410250-00[,]材料(東京地区)[,]材料 " + vbCrLf
            strMojiretu &= "B3K00010-410251-00[,]材料(東京地区)[,]材料 " + vbCrLf
            strMojiretu &= "B3K00010-410260-00[,]材料(東京地区)[,]材料 " + vbCrLf
            strMojiretu &= "B3K00010-410261-00[,]材料(東京地区)[,]材料 " + vbCrLf
            strMojiretu &= "B3K00010-410330-00[,]材料(東京地区)[,]材料 " + vbCrLf
            strMojiretu &= "B3K00010-410510-00[,]材料(東京地区)[,]材料 " + vbCrLf

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same three-field format as 条件置換_タイトル, but field 1 is an option value that get条件置換 matches
    ''' against the dictionary's values, not its keys.
    ''' </summary>
    Private Function 条件置換_選択項目(ByRef strMojiretu As String) As Boolean

        Try

            ' Field 2 keeps its trailing space here; get条件置換 trims it after splitting.
            strMojiretu &= "B3K00001-210100-00[,]1箇所100m3以下(標準)[,]標準 " + vbCrLf
            strMojiretu &= "B3K00001-210100-00[,]1箇所100m3以下(標準以外)[,]標準以外 " + vbCrLf
            strMojiretu &= "B3K00002-221110-00[,]2.5cm以上7.5cm以下[,]7.5cm以下 " + vbCrLf
            strMojiretu &= "B3K00002-221130-00[,]12.5cm超17.5cm以下[,]17.5cm以下 " + vbCrLf
            strMojiretu &= "B3K00002-222780-00[,]再生ｸﾗｯｼｬﾗﾝ RC40[,]再生ｸﾗｯｼｬﾗﾝ  RC-40 " + vbCrLf
            strMojiretu &= "B3K00002-223920-00[,]f＜400kN(40.8t)[,]f＜400kN " + vbCrLf
            strMojiretu &= "B3K00002-223920-00[,]400(40.8t)≦f＜1300kN(132.7t)[,]400≦f＜1300kN " + vbCrLf
            strMojiretu &= "B3K00002-223920-00[,]1300(132.7t)≦f＜2000kN(204.1t)[,]1300≦f＜2000kN " + vbCrLf
            strMojiretu &= "B3K00002-225210-00[,]ﾗﾌﾃﾚｰﾝｸﾚ-ﾝ油圧伸縮ｼﾞﾌﾞ型 16t吊[,]ﾗﾌﾃﾚｰﾝｸﾚｰﾝ油圧伸縮ｼﾞﾌﾞ型 16t吊 " + vbCrLf
            strMojiretu &= "B3K00002-225210-00[,]ﾗﾌﾃﾚｰﾝｸﾚ-ﾝ油圧伸縮ｼﾞﾌﾞ型 20t吊[,]ﾗﾌﾃﾚｰﾝｸﾚｰﾝ油圧伸縮ｼﾞﾌﾞ型 20t吊 " + vbCrLf
            strMojiretu &= "B3K00002-225210-00[,]ﾗﾌﾃﾚｰﾝｸﾚ-ﾝ油圧伸縮ｼﾞﾌﾞ型 25t吊[,]ﾗﾌﾃﾚｰﾝｸﾚｰﾝ油圧伸縮ｼﾞﾌﾞ型 25t吊 " + vbCrLf
            strMojiretu &= "B3K00002-225210-00[,]ﾗﾌﾃﾚｰﾝｸﾚ-ﾝ油圧伸縮ｼﾞﾌﾞ型 35t吊[,]ﾗﾌﾃﾚｰﾝｸﾚｰﾝ油圧伸縮ｼﾞﾌﾞ型 35t吊 " + vbCrLf
            strMojiretu &= "B3K00002-225210-00[,]ﾗﾌﾃﾚｰﾝｸﾚ-ﾝ油圧伸縮ｼﾞﾌﾞ型 45t吊[,]ﾗﾌﾃﾚｰﾝｸﾚｰﾝ油圧伸縮ｼﾞﾌﾞ型 45t吊 " + vbCrLf
            strMojiretu &= "B3K00002-225210-00[,]ﾗﾌﾃﾚｰﾝｸﾚ-ﾝ油圧伸縮ｼﾞﾌﾞ型 50t吊[,]ﾗﾌﾃﾚｰﾝｸﾚｰﾝ油圧伸縮ｼﾞﾌﾞ型 50t吊 " + vbCrLf
            strMojiretu &= "B3K00002-225220-00[,]ﾗﾌﾃﾚｰﾝｸﾚ-ﾝ油圧伸縮ｼﾞﾌﾞ型 16t吊[,]ﾗﾌﾃﾚｰﾝｸﾚｰﾝ油圧伸縮ｼﾞﾌﾞ型 16t吊 " + vbCrLf
            strMojiretu &= "B3K00002-225220-00[,]ﾗﾌﾃﾚｰﾝｸﾚ-ﾝ油圧伸縮ｼﾞﾌﾞ型 20t吊[,]ﾗﾌﾃﾚｰﾝｸﾚｰﾝ油圧伸縮ｼﾞﾌﾞ型 20t吊 " + vbCrLf
            strMojiretu &= "B3K00002-225220-00[,]ﾗﾌﾃﾚｰﾝｸﾚ-ﾝ油圧伸縮ｼﾞﾌﾞ型 25t吊[,]ﾗﾌﾃﾚｰﾝｸﾚｰﾝ油圧伸縮ｼﾞﾌﾞ型 25t吊 " + vbCrLf
            strMojiretu &= "B3K00002-225220-00[,]ﾗﾌﾃﾚｰﾝｸﾚ-ﾝ油圧伸縮ｼﾞﾌﾞ型 35t吊[,]ﾗﾌﾃﾚｰﾝｸﾚｰﾝ油圧伸縮ｼﾞﾌﾞ型 35t吊 " + vbCrLf
            strMojiretu &= "B3K00002-225220-00[,]ﾗﾌﾃﾚｰﾝｸﾚ-ﾝ油圧伸縮ｼﾞﾌﾞ型 45t吊[,]ﾗﾌﾃﾚｰﾝｸﾚｰﾝ油圧伸縮ｼﾞﾌﾞ型 45t吊 " + vbCrLf
            strMojiretu &= "B3K00002-225220-00[,]ﾗﾌﾃﾚｰﾝｸﾚ-ﾝ油圧伸縮ｼﾞﾌﾞ型 50t吊[,]ﾗﾌﾃﾚｰﾝｸﾚｰﾝ油圧伸縮ｼﾞﾌﾞ型 50t吊 " + vbCrLf
            strMojiretu &= "B3K00002-226020-00[,]0.1m3を超え0.5m3以下[,]0.1m3以上0.5m3以下 " + vbCrLf
            strMojiretu &= "B3K00007-321510-00[,]0.5m3を超え1.0m3以下[,]0.5m3以上1.0m3以下 " + vbCrLf
            strMojiretu &= "B3K00007-321530-00[,]0.5m3を超え1.0m3以下[,]0.5m3以上1.0m3以下 " + vbCrLf
            strMojiretu &= "B3K00010-410030-00[,]75mm超125mm以下[,]75mm以上125mm以下 " + vbCrLf
            strMojiretu &= "B3K00010-410031-00[,]25mm超75mm以下[,]25mm以上75mm以下 " + vbCrLf
            strMojiretu &= "B3K00010-410041-00[,]75mm超125mm以下[,]75mm以上125mm以下 " + vbCrLf

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns code → raw second field, for example B3K00001-210100-00 → 名称=掘削;改訂要素=条構. The value's
    ''' inner ; and = parts are left for the caller to parse.
    ''' </summary>
    Public Function 施工P年度改訂コードリスト_2016() As Dictionary(Of String, String)

        Dim ret As New Dictionary(Of String, String)

        Try

            Dim moj As String = ""

            ' The last line has no trailing vbCrLf, but Split still returns it as the final
            ' element, so it is included.
            moj &= "" _
            & "B3K00001-210100-00[,]名称=掘削;改訂要素=条構" & vbCrLf _
            & "B3K00001-210020-00[,]名称=積込(ﾙｰｽﾞ);改訂要素=条" & vbCrLf _
            & "B3K00002-221130-00[,]名称=基礎栗石;改訂要素=構" & vbCrLf _
            & "B3K00002-226020-00[,]名称=間知ﾌﾞﾛｯｸ張;改訂要素=条構" & vbCrLf _
            & "B3K00002-226030-00[,]名称=平ブロック張;改訂要素=条構" & vbCrLf _
            & "B3K00002-226050-00[,]名称=緑化ブロック積;改訂要素=構" & vbCrLf _
            & "B3K00002-226170-00[,]名称=現場打基礎コンクリート;改訂要素=条構" & vbCrLf _
            & "B3K00002-222860-00[,]名称=ヒューム管（Ｂ形管）;改訂要素=構" & vbCrLf _
            & "B3K00002-222760-00[,]名称=ＰＣ管;改訂要素=構" & vbCrLf _
            & "B3K00002-222940-00[,]名称=現場打ち水路（本体）;改訂要素=構" & vbCrLf _
            & "B3K00002-222950-00[,]名称=現場打ち集水桝・街渠桝（本体）;改訂要素=構" & vbCrLf _
            & "B3K00002-223110-00[,]名称=粉体噴射撹拌;改訂要素=条" & vbCrLf _
            & "B3K00002-225010-00[,]名称=じゃかご;改訂要素=構" & vbCrLf _
            & "B3K00002-225030-00[,]名称=ふとんかご;改訂要素=構" & vbCrLf _
            & "B3K00002-225410-00[,]名称=函渠;改訂要素=構" & vbCrLf _
            & "B3K00004-240010-00[,]名称=コンクリート;改訂要素=条" & vbCrLf _
            & "B3K00006-310040-00[,]名称=消波根固めブロック運搬;改訂要素=条" & vbCrLf _
            & "B3K00006-310210-00[,]名称=根固めブロック撤去;改訂要素=条" & vbCrLf _
            & "B3K00006-310010-00[,]名称=消波根固めブロック製作;改訂要素=条構" & vbCrLf _
            & "B3K00006-310070-00[,]名称=消波根固めブロック据付;改訂要素=構" & vbCrLf _
            & "B3K00007-321520-00[,]名称=巨石張（空）;改訂要素=構" & vbCrLf _
            & "B3K00007-321530-00[,]名称=巨石積（練）;改訂要素=構" & vbCrLf _
            & "B3K00007-322120-00[,]名称=プレキャスト基礎;改訂要素=条構" & vbCrLf _
            & "B3K00007-322210-00[,]名称=かごマット設置;改訂要素=鏡条" & vbCrLf _
            & "B3K00007-322430-00[,]名称=袋詰玉石;改訂要素=条" & vbCrLf _
            & "B3K00010-410010-00[,]名称=不陸整正;改訂要素=条" & vbCrLf _
            & "B3K00010-410030-00[,]名称=下層路盤(車道・路肩部);改訂要素=条" & vbCrLf _
            & "B3K00010-410031-00[,]名称=下層路盤(歩道部);改訂要素=条" & vbCrLf _
            & "B3K00010-410040-00[,]名称=上層路盤(車道・路肩部);改訂要素=条" & vbCrLf _
            & "B3K00010-410041-00[,]名称=上層路盤(歩道部);改訂要素=条" & vbCrLf _
            & "B3K00010-411010-00[,]名称=踏掛版;改訂要素=構" & vbCrLf _
            & "B3K00011-422510-00[,]名称=歩車道境界ブロック;改訂要素=条構" & vbCrLf _
            & "B3K00011-422520-00[,]名称=地先境界ブロック;改訂要素=条構" & vbCrLf _
            & "B3K00015-473320-00[,]名称=排水管;改訂要素=鏡"

            For Each item In Split(moj, vbCrLf)

                If Not String.IsNullOrWhiteSpace(item) Then

                    ' The duplicate check runs before the field count check, so a later line with
                    ' the same code is reported and skipped, and the first one wins.
                    If ret.ContainsKey(Split(item, "[,]")(0)) Then
                        MessageBox.Show("コードが重複しています。→" + item)
                    ElseIf Split(item, "[,]").Count < 2 Then
                        MessageBox.Show("コードの書式が不正です。→" + item)
                    Else
                        ret.Add(Split(item, "[,]")(0), Split(item, "[,]")(1))
                    End If

                End If

            Next

            Return ret
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' On an exception the entries parsed so far are returned rather than Nothing or an
            ' empty dictionary.
            Return ret
        End Try

    End Function

    ''' <summary>
    ''' 2017年度版
    ''' </summary>
    Public Function 施工P１日未満補正コードリスト_2017(ByVal dic設定 As Dictionary(Of String, Object)) As Dictionary(Of String, String)

        ' Returns code → "number_label" for entries whose second field is numeric, and code → ""
        ' otherwise. An exception, such as a missing 適用基準単価 key, logs and returns Nothing, unlike
        ' the functions around it.
        Try
            Dim moji As String = ""

            ' dic設定 holds Object values, so this is a late-bound comparison. Only the codes
            ' B3K00001-210030-00 and B3K00001-210410-00 differ between the two branches.
            If dic設定("適用基準単価") = "広島市" OrElse
                dic設定("適用基準単価") = "広島県" Then
                ' Empty second and third fields make these codes map to "" below.
                moji &= ";B3K00001-210030-00,,"
                moji &= ";B3K00001-210410-00,,"
            Else
                ' For example this entry becomes B3K00001-210030-00 → 2_上記以外(小規模).
                moji &= ";B3K00001-210030-00,2,上記以外(小規模)"
                moji &= ";B3K00001-210410-00,1,上記以外(小規模)"
            End If

            moji &= ";B3K00001-210720-00,,"

            moji &= ";B3K00001-210450-00,,"

            moji &= ";B3K00002-220010-00,,"

            moji &= ";B3K00002-221110-00,,"

            moji &= ";B3K00002-221120-00,,"

            moji &= ";B3K00002-221130-00,,"

            moji &= ";B3K00002-221140-00,,"

            moji &= ";B3K00002-221150-00,,"

            moji &= ";B3K00002-222860-00,,"

            moji &= ";B3K00002-222880-00,,"

            moji &= ";B3K00002-222770-00,,"

            moji &= ";B3K00002-222780-00,,"

            moji &= ";B3K00002-222790-00,,"

            moji &= ";B3K00002-222800-00,,"

            moji &= ";B3K00002-222850-00,,"

            moji &= ";B3K00002-222710-00,,"

            moji &= ";B3K00002-222840-00,,"

            moji &= ";B3K00002-222760-00,,"

            moji &= ";B3K00002-222890-00,,"

            moji &= ";B3K00002-222830-00,,"

            moji &= ";B3K00002-224240-00,,"

            moji &= ";B3K00002-224250-00,,"

            moji &= ";B3K00002-224260-00,,"

            moji &= ";B3K00002-227010-00,,"

            moji &= ";B3K00004-240010-00,,"

            moji &= ";B3K00004-240010-EH,,"

            moji &= ";B3K00004-240060-00,,"

            moji &= ";B3K00004-240210-00,,"

            moji &= ";B3K00002-226360-00,,"

            moji &= ";B3K00007-320010-00,,"

            moji &= ";B3K00007-320030-00,,"

            moji &= ";B3K00007-320090-00,,"

            moji &= ";B3K00007-320040-00,,"

            moji &= ";B3K00007-320050-00,,"

            moji &= ";B3K00007-320070-00,,"

            moji &= ";B3K00007-320080-00,,"

            moji &= ";B3K00007-320210-00,,"

            moji &= ";B3K00007-320320-00,,"

            moji &= ";B3K00007-320310-00,,"

            moji &= ";B3K00007-320510-00,,"

            moji &= ";B3K00007-320530-00,,"

            moji &= ";B3K00007-320540-00,,"

            moji &= ";B3K00007-320560-00,,"

            moji &= ";B3K00007-320550-00,,"

            moji &= ";B3K00007-320570-00,,"

            moji &= ";B3K00007-320580-00,,"

            moji &= ";B3K00007-320590-00,,"

            moji &= ";B3K00007-320710-00,,"

            moji &= ";B3K00007-320720-00,,"

            moji &= ";B3K00007-320730-00,,"

            moji &= ";B3K00007-321410-00,,"

            moji &= ";B3K00007-321420-00,,"

            moji &= ";B3K00007-321510-00,,"

            moji &= ";B3K00007-321520-00,,"

            moji &= ";B3K00007-321530-00,,"

            moji &= ";B3K00007-321570-00,,"

            moji &= ";B3K00007-321710-00,,"

            moji &= ";B3K00007-322120-00,,"

            moji &= ";B3K00007-322150-00,,"

            moji &= ";B3K00007-322140-00,,"

            moji &= ";B3K00007-322210-00,,"

            moji &= ";B3K00007-322310-00,,"

            moji &= ";B3K00007-322320-00,,"

            moji &= ";B3K00007-322330-00,,"

            moji &= ";B3K00007-322430-00,,"

            moji &= ";B3K00007-322910-00,,"

            moji &= ";B3K00007-322510-00,,"

            moji &= ";B3K00007-322520-00,,"

            moji &= ";B3K00007-322710-00,,"

            moji &= ";B3K00007-322720-00,,"

            moji &= ";B3K00007-322780-00,,"

            moji &= ";B3K00007-322800-00,,"

            moji &= ";B3K00007-322810-00,,"

            moji &= ";B3K00010-410010-00,,"

            moji &= ";B3K00010-410030-00,,"

            moji &= ";B3K00010-410040-00,,"

            moji &= ";B3K00010-410031-00,,"

            moji &= ";B3K00010-410041-00,,"

            moji &= ";B3K00010-410240-00,,"

            moji &= ";B3K00010-410250-00,,"

            moji &= ";B3K00010-410260-00,,"

            moji &= ";B3K00010-410241-00,,"

            moji &= ";B3K00010-410251-00,,"

            moji &= ";B3K00010-410261-00,,"

            moji &= ";B3K00010-410330-00,,"

            moji &= ";B3K00011-420820-00,,"

            moji &= ";B3K00011-420840-00,,"

            moji &= ";B3K00011-420830-00,,"

            moji &= ";B3K00011-420910-00,,"

            moji &= ";B3K00011-422910-00,,"

            moji &= ";B3K00012-430010-00,,"

            moji &= ";B3K00012-430020-00,,"

            moji &= ";B3K00012-430310-00,,"

            moji &= ";B3K00012-430510-00,,"

            moji &= ";B3K00012-430920-00,,"

            moji &= ";B3K00012-430930-00,,"

            moji &= ";B3K00012-431010-00,,"

            moji &= ";B3K00012-431020-00,,"

            moji &= ";B3K00012-431120-00,,"

            moji &= ";B3K00012-431710-00,,"

            moji &= ";B3K00012-431720-00,,"

            moji &= ";B3K00012-431730-00,,"

            moji &= ";B3K00012-431910-00,,"

            moji &= ";B3K00012-435910-00,,"

            moji &= ";B3K00012-435920-00,,"

            moji &= ";B3K00012-435930-00,,"

            moji &= ";B3K00012-435940-00,,"

            moji &= ";B3K00012-435950-00,,"

            moji &= ";B3K00012-432110-00,,"

            moji &= ";B3K00012-432140-00,,"

            moji &= ";B3K00012-432150-00,,"

            moji &= ";B3K00012-432160-00,,"

            moji &= ";B3K00012-432180-00,,"

            moji &= ";B3K00012-432170-00,,"

            moji &= ";B3K00012-432190-00,,"

            moji &= ";B3K00012-432510-00,,"

            moji &= ";B3K00012-432520-00,,"

            moji &= ";B3K00012-432810-00,,"

            moji &= ";B3K00012-433510-00,,"

            moji &= ";B3K00012-433710-00,,"

            moji &= ";B3K00012-434010-00,,"

            moji &= ";B3K00012-434030-00,,"

            moji &= ";B3K00012-434210-00,,"

            moji &= ";B3K00012-434220-00,,"

            moji &= ";B3K00012-434320-00,,"

            moji &= ";B3K00012-434330-00,,"

            moji &= ";B3K00012-434350-00,,"

            moji &= ";B3K00012-434360-00,,"

            moji &= ";B3K00012-434370-00,,"

            moji &= ";B3K00012-434810-00,,"

            moji &= ";B3K00012-435010-00,,"

            moji &= ";B3K00012-435011-00,,"

            moji &= ";B3K00004-CD240010-00,,"

            moji &= ";B3K00003-230960-00,,"

            moji &= ";B3K00011-420850-00,,"

            moji &= ";B3K00012-434230-00,,"

            moji &= ";B3K00012-434240-00,,"

            moji &= ";B3K00012-434250-00,,"

            moji &= ";B3K00012-431860-00,,"

            moji &= ";B3K00011-420860-00,,"

            Dim dic As New Dictionary(Of String, String)

            ' Every entry begins with ";", so the first split element is an empty string. It has
            ' one comma field, and the check below drops it.
            For Each item In Split(moji, ";")
                If Split(item, ",").Count >= 3 Then
                    ' IsNumeric("") is False, so every ",," entry stores an empty string. A
                    ' non-empty, non-numeric second field also stores "", discarding the label.
                    If Not IsNumeric(Split(item, ",")(1)) Then
                        ' A code appearing twice in moji would make Add throw, and the whole call
                        ' would return Nothing.
                        dic.Add(Split(item, ",")(0), "")
                    Else
                        dic.Add(Split(item, ",")(0), Split(item, ",")(1) + "_" + Split(item, ",")(2))
                    End If
                End If
            Next

            Return dic

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns keys of the form code_mixture name mapped to the density text, for example
    ''' B3K00010-410240-00_細粒度ｱｽﾌｧﾙﾄ混合物(13) → 2.3. The layer name in field 1 is dropped.
    ''' </summary>
    Public Function 施工P2017_締固め後密度() As Dictionary(Of String, String)

        Try
            Dim dic As New Dictionary(Of String, String)

            ' No line may be blank or have fewer than four fields; the literal has no trailing
            ' vbCrLf for this reason. A trailing vbCrLf would produce an empty item whose index 2
            ' throws, and the whole result would then be empty.
            For Each item In Split("" _
            & "B3K00010-410240-00,基層（車道・路肩部）,再生粗粒度ｱｽﾌｧﾙﾄ混合物(20),2.35" & vbCrLf _
            & "B3K00010-410240-00,基層（車道・路肩部）,細粒度ｱｽﾌｧﾙﾄ混合物(13),2.3" & vbCrLf _
            & "B3K00010-410240-00,基層（車道・路肩部）,開粒度ｱｽﾌｧﾙﾄ混合物(13),1.94" & vbCrLf _
            & "B3K00010-410250-00,中間層（車道・路肩部）,再生粗粒度ｱｽﾌｧﾙﾄ混合物(20),2.35" & vbCrLf _
            & "B3K00010-410250-00,中間層（車道・路肩部）,細粒度ｱｽﾌｧﾙﾄ混合物(13),2.3" & vbCrLf _
            & "B3K00010-410250-00,中間層（車道・路肩部）,開粒度ｱｽﾌｧﾙﾄ混合物(13),1.94" & vbCrLf _
            & "B3K00010-410260-00,表層(車道・路肩部),密粒度ｱｽﾌｧﾙﾄ混合物(20),2.35" & vbCrLf _
            & "B3K00010-410260-00,表層(車道・路肩部),細粒度ｱｽﾌｧﾙﾄ混合物(13),2.3" & vbCrLf _
            & "B3K00010-410260-00,表層(車道・路肩部),開粒度ｱｽﾌｧﾙﾄ混合物(13),1.94" & vbCrLf _
            & "B3K00010-410241-00,基層(歩道部),再生粗粒度ｱｽﾌｧﾙﾄ混合物(20),2.2" & vbCrLf _
            & "B3K00010-410241-00,基層(歩道部),細粒度ｱｽﾌｧﾙﾄ混合物(13),2.15" & vbCrLf _
            & "B3K00010-410251-00,中間層(歩道部),再生粗粒度ｱｽﾌｧﾙﾄ混合物(20),2.2" & vbCrLf _
            & "B3K00010-410251-00,中間層(歩道部),細粒度ｱｽﾌｧﾙﾄ混合物(13),2.15" & vbCrLf _
            & "B3K00010-410261-00,表層(歩道部),再生密粒度ｱｽﾌｧﾙﾄ混合物(13),2.2" & vbCrLf _
            & "B3K00010-410261-00,表層(歩道部),細粒度ｱｽﾌｧﾙﾄ混合物(13),2.15" & vbCrLf _
            & "B3K00010-410510-00,排水性舗装・表層(車道・路肩部),ｱｽﾌｧﾙﾄ混合物 ﾎﾟｰﾗｽｱｽﾌｧﾙﾄ混合物(13),2" & vbCrLf _
            & "B3K00010-410660-00,透水性アスファルト舗装,開粒度ｱｽﾌｧﾙﾄ混合物(13),2.05", vbCrLf)
                ' The density stays a string, so no culture-dependent number parsing happens here.
                ' A repeated code and mixture pair would throw on Add.
                dic.Add(Split(item, ",")(0) + "_" + Split(item, ",")(2), Split(item, ",")(3))
            Next

            Return dic

        Catch ex As Exception
            ' Errors here are not logged. Any bad line turns the whole result into an empty
            ' dictionary, never a partial one.
            Return New Dictionary(Of String, String)()
        End Try

    End Function


End Class

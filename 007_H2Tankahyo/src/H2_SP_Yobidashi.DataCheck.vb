' Fills in missing calculation arguments with defaults, normalises parameter entries, and presets
' settings when running in development mode. dicDataCheck seeds fixed keisan_ keys into the shared
' gdicKeisan dictionary through dicCheck, which adds any absent key and tells the user which
' default it used. ParaCheck does the same for a caller's parameter dictionary without a message.
' テストモード初期値 writes fixed values into the shared gdic設定 settings.
Imports System.Windows.Forms
Imports SkClasses.Common.SkLog


Partial Public Class H2_SP_Yobidashi : Implements IDisposable
    'member宣言
#Region "member"

#End Region 'member

#Region "dicDataCheck（辞書データ引数チェック）"

    ''' <summary>
    ''' Returns True both when gdicKeisan is left alone and after defaults are filled; only an
    ''' exception gives False.
    ''' </summary>
    Private Function dicDataCheck(ByRef dicWork As Dictionary(Of String, Object)) As Boolean
        Try
            dicDataCheck = False
            Dim strLog As String = ""
            ' Without keisan_1 the dictionary is treated as not yet populated, so no defaults are
            ' added at all.
            If gdicKeisan.ContainsKey("keisan_1") = False Then
                Return True
            End If
            ' Integer 0 is stored as the string "0" because dicCheck converts with CStr before
            ' adding.
            dicCheck("keisan_1", 0, gdicKeisan)
            dicCheck("keisan_2", 0, gdicKeisan)
            dicCheck("keisan_3", 0, gdicKeisan)
            dicCheck("keisan_4", 0, gdicKeisan)
            dicCheck("keisan_5", 0, gdicKeisan)
            dicCheck("keisan_6", 0, gdicKeisan)
            dicCheck("keisan_7", 0, gdicKeisan)
            dicCheck("keisan_26", 0, gdicKeisan)
            dicCheck("keisan_27", 0, gdicKeisan)
            dicCheck("keisan_28", 0, gdicKeisan)
            ' i runs 0 to 8, so the keys are keisan_8 through keisan_16.
            For i = 0 To 8
                dicCheck("keisan_" + (8 + i).ToString, "0", gdicKeisan)
            Next
            ' i runs 0 to 8, so the keys are keisan_17 through keisan_25.
            For i = 0 To 8
                dicCheck("keisan_" + (17 + i).ToString, "0", gdicKeisan)
            Next
            ' Keys keisan_30 through keisan_37 default to an empty string rather than "0".
            For i = 30 To 37
                dicCheck("keisan_" + i.ToString, "", gdicKeisan)
            Next
            If strLog <> "新規変更" Then
                If strLog <> "再計算" Then
                End If
            End If

            ' The Boolean results of the dicCheck calls are not examined here.
            Return True
        Catch ex As Exception
            ' Errors go to the event log, the file log and the message log, all at Warning level
            ' with id 1.
            myEventlog.WriteEntry(ex.Message,
                EventLogEntryType.Warning,
                1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            myMessagelog.Show(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Existing keys keep their values; only a missing key is added, after a modal message naming
    ''' the key and its default.
    ''' </summary>
    Private Function dicCheck(strKey As String, objValue As Object, ByRef dicKeisan As Dictionary(Of String, String)) As Boolean
        Try
            If dicKeisan.ContainsKey(strKey) = False Then
                MessageBox.Show("引数データ [" & strKey & "]がありません、[" & objValue.ToString & "]で登録しました。", "確認")
                dicKeisan.Add(strKey, CStr(objValue))
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message,
                EventLogEntryType.Warning,
                1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            myMessagelog.Show(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' A missing key gets strSyokiti; a key holding Nothing gets "", not strSyokiti.
    ''' </summary>
    Private Function ParaCheck(strKeyWord As String, strSyokiti As String, ByRef dicパラメータ As Dictionary(Of String, Object)) As Boolean
        Try


            If Not dicパラメータ.ContainsKey(strKeyWord) Then
                dicパラメータ.Add(strKeyWord, strSyokiti)
            Else
                'キーあり
                If dicパラメータ(strKeyWord) Is Nothing Then
                    dicパラメータ(strKeyWord) = ""
                End If
            End If
            Return True
        Catch ex As Exception
            ' Unlike the two methods above, a failure here is returned as False without being
            ' logged.
            Return False
        End Try

    End Function

#End Region 'dicDataCheck（辞書データ引数チェック）

#Region "テストモード初期値"

    ''' <summary>
    ''' Nothing changes unless gstrKaihatuMoe is exactly "開発モード"; in that case each listed setting
    ''' is overwritten with a fixed string.
    ''' </summary>
    Private Sub テストモード初期値() '#4011
        If gstrKaihatuMoe = "開発モード" Then
            gdic設定("条件自動設定機能使用フラグ") = "1"
            gdic設定("自動積算権限優先フラグ") = "1"
            gdic設定("条件自動設定") = "1"
            gdic設定("発注明細による明細自動チェック及び自動置換機能使用フラグ") = "1"
            gdic設定("条件指定による明細自動置換機能使用フラグ") = "1"


            ' Some flags take "1"/"0" while others take words such as "しない" or "有効にしない", so each
            ' key keeps its own value format.
            gdic設定("自動積み上げ") = "しない"
            gdic設定("条件設定チェックフラグ") = "しない"
            gdic設定("ＩＣＴ活用フラグ") = "1"
            gdic設定("子単価表自動詳細機能使用フラグ") = "0"

            gdic設定("夜間割増自動設定機能使用フラグ") = "有効にしない"
            gdic設定("小型車割増自動設定機能使用フラグ") = "有効にしない"
            gdic設定("冬季割増自動設定機能使用フラグ") = "有効にしない"
            gdic設定("山岳割増自動設定機能使用フラグ") = "有効にしない"
            gdic設定("賃料補正自動設定機能使用フラグ") = "有効にする"
            gdic設定("賃料長期補正自動設定機能使用フラグ") = "有効にしない"
            gdic設定("損率補正自動設定機能使用フラグ") = "有効にしない"
            gdic設定("タイヤ損耗費自動設定機能使用フラグ") = "1"
            gdic設定("施工量補正自動設定機能使用フラグ") = "大都市"
            gdic設定("夜間割増引継フラグ") = "引継しない"
            gdic設定("ｱｽﾌｧﾙﾄ夜間割増初期値") = "なし"
            gdic設定("生ｺﾝ夜間割増初期値") = "なし"
            gdic設定("ｱｽﾌｧﾙﾄ小型車割増初期値") = "なし"
            gdic設定("生ｺﾝ小型車割増初期値") = "なし"
            gdic設定("砕石小型車割増初期値") = "なし"
            gdic設定("生ｺﾝ冬季割増初期値") = "なし"
            gdic設定("生ｺﾝ山岳割増初期値") = "なし"
            gdic設定("タイヤ損耗費初期値") = ""
            gdic設定("タイヤ損耗費選択機能使用フラグ") = ""

            ' The four 引継フラグ values set here: only タイヤ損耗費 is "1".
            gdic設定("賃料補正引継フラグ") = "0"
            gdic設定("賃料長期補正引継フラグ") = "0"
            gdic設定("損率補正引継フラグ") = "0"
            gdic設定("タイヤ損耗費引継フラグ") = "1"

            gdic設定("夜間割増引継") = "なし"

            gdic設定("賃料補正引継") = "なし"
            gdic設定("賃料長期補正引継") = "なし"
            gdic設定("損率補正引継") = "なし"
            gdic設定("タイヤ損耗費引継") = "なし"

        End If

    End Sub

#End Region 'テストモード初期値

End Class

' Loads a tab-separated condition-name file into a dictionary keyed by system code, and writes
' per-row validation errors to a companion error file. The loader groups consecutive rows that
' share a system code into one tab-joined value, and each row in that value holds five fields
' joined by "[,]". A second routine seeds gdicHikitugiJyoken from learned data, but only when the
' learning setting is enabled and that dictionary exists and is empty. It relies on the shared
' fields gdic設定, gdicSelectedJoken and gintgakusyujoken, and the class also keeps the disposal
' pattern around the disposedValue flag.
Imports SkClasses.Common
Imports H2.Tankahyo.SekisanCommon

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable

#Region "条件名読込"
    ''' <summary>
    ''' Returns an empty dictionary when the input file is missing, when either file is in use, or
    ''' when any exception occurs; the first two cases are also reported in a message box.
    ''' </summary>
    Private Function EH_条件名称データ取り込み(ByVal strFilePath As String) As Dictionary(Of String, String)
        Try
            ' These defaults are used only when the caller passes a blank path; otherwise the
            ' error path is the input path with ".txt" replaced by "_err.txt".
            Dim path As String = "C:\CT_EH_施工P\2018\条件名読込_19081100.txt"
            Dim strErrFilePath As String = "C:\CT_EH_施工P\2018\条件名読込_19081100_err.txt"

            If Not String.IsNullOrWhiteSpace(strFilePath) Then
                path = strFilePath
                strErrFilePath = skData.skReplace(strFilePath, ".txt", "_err.txt")
            End If

            Dim skFile As New SkClasses.Common.SkFile.SkFile
            Dim strBuff() As String = {}
            Dim strErrBuff As String = ""

            Dim dic_WorkListCode As New Dictionary(Of String, String)
            Dim wkジョイントコード As String = "開始"
            Dim wk書込 As String = ""
            Dim W_iKEY As String = ""

            If Not FileIO.FileSystem.FileExists(path) Then
                MessageBox.Show("[" & path & "]がありません。")
                Return New Dictionary(Of String, String)
            End If

            If skFile.CheckFileUsing(path) = True Then
                MessageBox.Show("[" & path & "]使用中です。")
                Return New Dictionary(Of String, String)
            End If

            ' The error file is checked before reading because it is written at the end of every
            ' completed run.
            If skFile.CheckFileUsing(strErrFilePath) = True Then
                MessageBox.Show("[" & strErrFilePath & "]使用中です。")
                Return New Dictionary(Of String, String)
            End If

            skFile.Textfile_Input(path, strBuff)

            Dim dicKey As New Dictionary(Of String, Integer)

            ' Error lines are tagged with the zero-based row index ii.
            For ii = 0 To strBuff.Count - 1
                Dim retArgs() As String = Split(strBuff(ii), vbTab)

                'チェック項目
                '  行：各行７項目あるかのチェック
                '  条件度名称：その属性にあった文字列かのチェック
                '  開発ユーザー：?
                '  開発ユーザーコード：その属性にあった文字列かのこちぇっく
                '  削除■：?
                '  :コード：コード重複チェック

                '7項目ある
                '   システムコード
                '   単位　ブロック　条件名称　名番　開発ユーザー　開発ユーザーコード　削除■

                W_iKEY = ""

                ' Colons in the condition name become "[:]" before validation and storage, unless
                ' the name already contains "[:]", in which case it is left unchanged.
                If retArgs.Count > 2 AndAlso Not String.IsNullOrWhiteSpace(retArgs(2)) Then
                    If Not retArgs(2).Contains("[:]") Then
                        If retArgs(2).Contains(":") Then
                            retArgs(2) = skData.skReplace(retArgs(2), ":", "[:]")
                        End If
                    End If
                End If

                ' Only rows with exactly six fields are checked or stored; any other row is
                ' skipped and produces no error entry.
                If retArgs.Count = 6 Then

                    '必須チェック

                    If retArgs(0).Trim.StartsWith("B") = False Then
                        ' Messages for one row accumulate in W_iKEY, joined by ':'.
                        W_iKEY = "システムコードが正しくありません。->" & retArgs(0).Trim
                    End If
                    If retArgs(1).Trim.StartsWith("SP") = False Then
                        If Not String.IsNullOrWhiteSpace(W_iKEY) Then
                            W_iKEY &= ":"
                        End If
                        W_iKEY &= "東京都コードが正しくありません。->" & retArgs(1).Trim
                    End If

                    '名称
                    '     SP(数字) _ (名称)
                    If retArgs(2).Trim.Length < 3 OrElse skData.Isアルファベット(retArgs(2).Trim.Substring(0, 1)) = False Then
                        If Not String.IsNullOrWhiteSpace(W_iKEY) Then
                            W_iKEY &= ":"
                        End If
                        W_iKEY &= "　条件名が正しくありません。->" & retArgs(2).Trim
                    End If

                    If String.IsNullOrWhiteSpace(W_iKEY) = True Then

                        ' "開始" marks that no group has started yet; the first valid row's system
                        ' code opens the first group.
                        If wkジョイントコード = "開始" Then
                            wkジョイントコード = retArgs(0).Trim
                        End If

                        ' A change of system code stores the current group and starts a new one
                        ' from this row. A code seen earlier is reported as a duplicate and the
                        ' row is dropped, so each code's rows must be contiguous: for example,
                        ' B1,B1,B2 gives two entries, while B1,B2,B1 flags the third row.
                        If wkジョイントコード <> retArgs(0).Trim Then
                            If dic_WorkListCode.ContainsKey(retArgs(0).Trim) = False Then
                                dic_WorkListCode.Add(wkジョイントコード, wk書込)
                                wkジョイントコード = retArgs(0).Trim

                                wk書込 = retArgs(1).Trim & "[,]" & retArgs(2).Trim & "[,]" & retArgs(3).Trim & "[,]" & retArgs(4).Trim & "[,]" & retArgs(5).Trim
                            Else

                                If Not String.IsNullOrWhiteSpace(W_iKEY) Then
                                    W_iKEY &= ":"
                                End If
                                W_iKEY &= "システムコードが重複しています。->" & retArgs(0).Trim
                            End If
                        Else
                            If Not String.IsNullOrWhiteSpace(wk書込) Then
                                wk書込 &= vbTab
                            End If

                            ' For example, valid rows "B01 SP1 A_x 1 u c" and "B01 SP2 A_y 2 u c"
                            ' yield B01 -> "SP1[,]A_x[,]1[,]u[,]c", a tab, then
                            ' "SP2[,]A_y[,]2[,]u[,]c".
                            wk書込 &= retArgs(1).Trim & "[,]" & retArgs(2).Trim & "[,]" & retArgs(3).Trim & "[,]" & retArgs(4).Trim & "[,]" & retArgs(5).Trim
                        End If

                    End If

                    ' The duplicate key combines the system code with the parts of field 2 and
                    ' field 3 before '_', with double quotes removed. The name part is blanked
                    ' when Isアルファベット rejects it, and the field 3 part is blanked when its first
                    ' space-separated token is not numeric. This check also runs for rows that
                    ' failed validation.
                    Dim wk As String = skData.skReplace(Split(retArgs(2), "_")(0), Chr(&H22), "")
                    If String.IsNullOrWhiteSpace(retArgs(2)) OrElse skData.Isアルファベット(Split(retArgs(2), "_")(0)) = False Then
                        wk = ""
                    End If
                    Dim wk2 As String = skData.skReplace(Split(retArgs(3), "_")(0), Chr(&H22), "")
                    If String.IsNullOrWhiteSpace(wk2) OrElse IsNumeric(Split(wk2, " ")(0)) = False Then
                        wk2 = ""
                    End If
                    'キーで重複チェック
                    If dicKey.ContainsKey(retArgs(0) & " " & wk & " " & wk2) Then
                        W_iKEY &= "　データが重複しています。->" & retArgs(0) & " " & retArgs(1) & " " & retArgs(2) & " " & retArgs(3)
                    Else
                        dicKey.Add(retArgs(0) & " " & wk & " " & wk2, ii)
                    End If

                    ' Error lines for different rows are separated by newlines, and nothing is
                    ' added for rows without errors.
                    If Not String.IsNullOrWhiteSpace(strErrBuff) Then
                        If Not String.IsNullOrWhiteSpace(W_iKEY) Then
                            strErrBuff &= vbNewLine
                        End If
                    End If
                    If Not String.IsNullOrWhiteSpace(W_iKEY) Then
                        strErrBuff &= ii.ToString & ":" & W_iKEY
                    End If
                End If
            Next

            ' Stores the last open group, because the loop only stores a group when the system
            ' code changes.
            If Not String.IsNullOrWhiteSpace(wk書込) Then
                If dic_WorkListCode.ContainsKey(wkジョイントコード) Then
                    If Not String.IsNullOrWhiteSpace(W_iKEY) Then
                        W_iKEY &= ":"
                    End If
                    W_iKEY &= "システムコードが重複しています。->" & wkジョイントコード.Trim
                Else
                    dic_WorkListCode.Add(wkジョイントコード, wk書込)
                End If
            End If

            If Not String.IsNullOrWhiteSpace(strErrBuff) Then
                If Not String.IsNullOrWhiteSpace(W_iKEY) Then
                    strErrBuff &= vbNewLine
                End If
            End If
            If Not String.IsNullOrWhiteSpace(W_iKEY) Then
                strErrBuff &= (strBuff.Count - 1.ToString) & ":" & W_iKEY
            End If

            ' Written on every run that gets this far, with empty text when all rows passed.
            skFile.Textfile_Output(strErrFilePath, strErrBuff)

            If Not String.IsNullOrWhiteSpace(strErrBuff) Then
                MessageBox.Show("データに不正な情報がありました。->" & strErrFilePath)
            End If

            Return dic_WorkListCode

        Catch ex As Exception
        End Try
        ' Reached only through the empty Catch, so a failure while reading, parsing or writing
        ' returns an empty dictionary with no message.
        Return New Dictionary(Of String, String)
    End Function
#End Region

#Region " IDisposable Support "

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposing is checked, but neither branch releases anything, and the flag is set either
        ' way.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Visual Basic によって追加されたコード
    ' このコードは、破棄可能なパターンを正しく実装できるようにするために追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Does nothing unless the 条件学習機能使用フラグ setting equals "有効にする" and gdicHikitugiJyoken exists and
    ''' is empty, so existing entries are never replaced; when it proceeds, it sets gintgakusyujoken
    ''' to -1.
    ''' </summary>
    Private Sub CreatHikitugiFromGakusyuData(strGaku As String)
        Dim objdic As New SkClasses.Common.Dictionary

        Dim W_Name As String
        Dim W_Value As String
        If Not (gdic設定.ContainsKey("条件学習機能使用フラグ") = True AndAlso gdic設定.Item("条件学習機能使用フラグ") = "有効にする") Then
            '何もしない
        Else
            If gdicHikitugiJyoken IsNot Nothing AndAlso gdicHikitugiJyoken.Count = 0 Then
                gintgakusyujoken = -1
                If Not String.IsNullOrWhiteSpace(strGaku) = True Then
                    ' strGaku holds name=value entries separated by "[改行]"; when it is blank, the
                    ' entries of gdicSelectedJoken are copied instead.
                    Dim strgakusyu() As String = Split(strGaku, "[改行]")
                    '[改行]区分けデータをリストに取り込む
                    For Each W_strData In strgakusyu
                        W_Value = skData.KeywordHenkanToKey(W_strData)
                        ' The name is cut from the raw entry at the position of the first '=' in
                        ' the text returned by KeywordHenkanToKey, and the value is that converted
                        ' text after the name's length plus one. If an entry has no '=', IndexOf
                        ' returns -1, Substring throws, and no handler here catches it.
                        W_Name = W_strData.Substring(0, W_Value.IndexOf("="))
                        W_Value = W_Value.Substring(W_Name.Length + 1)
                        objdic.ValueSet(gdicHikitugiJyoken, W_Name.Trim, W_Value.Trim)
                    Next
                Else
                    If gdicSelectedJoken IsNot Nothing AndAlso gdicSelectedJoken.Count > 0 Then
                        For Each item In gdicSelectedJoken
                            objdic.ValueSet(gdicHikitugiJyoken, item.Key, item.Value)
                        Next
                    End If
                End If
            End If
        End If
    End Sub

    Public Enum TorokuTankaHyoji
        標準
        広島非表示
        広島見積単価
        土研見積単価
    End Enum

End Class

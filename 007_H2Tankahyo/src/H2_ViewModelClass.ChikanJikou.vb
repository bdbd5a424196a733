' Two routines that work on tab-separated parameter strings, read and written through
' SkStringData. chikan_jikou_判定 scans a T421 dictionary and reports replacement mode. It also
' moves entries that both start a replacement and open a level to the end, ordered by title, after
' cleaning their titles. T421_dicGakusyu_削除 removes entries tied to one code from the
' H2_SP_Yobidashi dictionaries and passes matching detail rows to T040_編集_削除_sub. Both routines
' log exceptions and return a failure value instead of throwing.
Option Explicit On
Option Strict On
Imports SkClasses
Imports SkClasses.Common

Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' resultMode comes back unchanged unless some entry's A010 contains 置換開始, in which case it
    ''' becomes "chikan". dicT421 is replaced only when at least one entry also has 階層を開く in M010.
    ''' </summary>
    Public Function chikan_jikou_判定(ByRef dicT421 As Dictionary(Of String, String),
                                      resultMode As String) As String
        Try
            Dim skData As New SkClasses.Common.SkStringMath.SkStringData
            Dim dicTitle As New SortedDictionary(Of String, String)
            Dim dicT421_2 As New Dictionary(Of String, String)

            Dim i As Integer = 0

            For Each pair421 As KeyValuePair(Of String, String) In dicT421
                If skData.PrmGet(pair421.Value, "A010", vbTab).Contains("置換開始") Then
                    resultMode = "chikan"
                End If
                ' Entries with both markers are set aside in dicTitle, keyed by their title, or by
                ' the running counter i when the title is blank. All other entries go straight
                ' into dicT421_2 in their original order. A repeated title makes Add throw, so the
                ' method returns "" and dicT421 stays as it was.
                If skData.PrmGet(pair421.Value, "A010", vbTab).Contains("置換開始") _
                    AndAlso skData.PrmGet(pair421.Value, "M010", vbTab).Contains("階層を開く") Then
                    i += 1
                    If String.IsNullOrWhiteSpace(skData.PrmGet(pair421.Value, "タイトル", vbTab)) Then
                        dicTitle.Add(i.ToString, pair421.Key)
                    Else
                        dicTitle.Add(skData.PrmGet(pair421.Value, "タイトル", vbTab), pair421.Key)
                    End If
                Else
                    dicT421_2.Add(pair421.Key, pair421.Value)
                End If
            Next

            If dicTitle.Count > 0 Then
                ' The set-aside entries are appended in the SortedDictionary's key order, so they
                ' follow every unmarked entry.
                For Each pair421 As KeyValuePair(Of String, String) In dicTitle
                    dicT421_2.Add(pair421.Value, dicT421(pair421.Value))
                    Dim title As String = skData.PrmGet(dicT421(pair421.Value), "タイトル", vbTab)
                    ' A numeric prefix is removed, so "01_舗装" becomes "舗装".
                    If Split(title, "_").Count > 1 AndAlso IsNumeric(Split(title, "_")(0)) Then
                        title = title.Substring(title.IndexOf("_") + 1)
                    End If

                    ' A prefix starting with Z is removed, and so is "の一覧". For example,
                    ' "Z1_材料の一覧" becomes "材料".
                    If Split(title, "_").Count > 1 AndAlso Split(title, "_")(0).Substring(0, 1) = "Z" Then
                        title = title.Substring(title.IndexOf("_") + 1)
                        title = skData.skReplace(title, "の一覧", "")
                    End If
                    If title.Contains("材料") And pair421.Value.Contains("B0K00000-CB000000-02") Then
                        title = "アスファルト混合物"
                    End If

                    ' The cleaned title is written into the copy in dicT421_2. The caller's entry
                    ' is left as it was.
                    dicT421_2(pair421.Value) = skData.PrmSet(dicT421_2(pair421.Value), "タイトル=" & title, vbTab)

                Next

                ' Because dicT421 is ByRef, the caller's variable now holds the reordered
                ' dictionary.
                dicT421 = dicT421_2

            End If

            Return resultMode


        Catch ex As Exception
            ' On failure the routine logs the error, shows a message box and returns an empty
            ' string. Callers cannot tell this apart from a real mode.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show("chikan_jikou_判定に失敗しました " & vbCrLf & ex.Message)
            Return ""
        End Try


    End Function

    Public Function T421_dicGakusyu_削除(ByVal strSPKijyun_Code As String, ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai)) As Boolean
        Try

            ' A code shorter than three characters removes nothing and still counts as success.
            If strSPKijyun_Code.Length < 3 Then Return True

            Dim dic421 As New Dictionary(Of String, String)
            Dim dicGakusyu421 As New Dictionary(Of String, String)
            Dim skDt As New SkClasses.Common.SkStringMath.SkStringData

            Dim sk As New SkClasses.Common.Dictionary

            ' The loops enumerate the copies made by dicCopy while removing from the
            ' H2_SP_Yobidashi dictionaries. Removing from a Dictionary while enumerating that same
            ' Dictionary would throw.
            sk.dicCopy(dic421, H2_SP_Yobidashi.gdict421)
            sk.dicCopy(dicGakusyu421, H2_SP_Yobidashi.gdicGakusyu)

            ' Removes every gdict421 entry whose A011 contains the code after コード_先頭3バイト削除 has
            ' processed it.
            For Each pair As KeyValuePair(Of String, String) In dic421
                If strSPKijyun_Code.Length > 2 AndAlso skDt.PrmGet(pair.Value, "A011", vbTab).Contains(コード_先頭3バイト削除(strSPKijyun_Code)) Then
                    H2_SP_Yobidashi.gdict421.Remove(pair.Key)
                End If
            Next

            For Each pair As KeyValuePair(Of String, String) In dic421
                If strSPKijyun_Code.Length > 2 AndAlso pair.Key.Contains("T421_" & コード_先頭3バイト削除(strSPKijyun_Code)) Then
                    H2_SP_Yobidashi.gdict421.Remove(pair.Key)
                End If
            Next

            ' Each matching key also sends every detail row whose M900 SPKijyun_Code equals the
            ' full code to T040_編集_削除_sub. When several keys match, the same rows are sent again.
            For Each pair As KeyValuePair(Of String, String) In dicGakusyu421
                If strSPKijyun_Code.Length > 2 AndAlso pair.Key.Contains("T421_" & コード_先頭3バイト削除(strSPKijyun_Code)) Then
                    H2_SP_Yobidashi.gdicGakusyu.Remove(pair.Key)
                    For Each Meisai As Tankahyou_Meisai In lstTankahyoMeisai
                        If strSPKijyun_Code = skDt.PrmGet(Meisai.M900, "SPKijyun_Code") Then
                            T040_編集_削除_sub(Meisai)
                        End If
                    Next
                End If
            Next

            For Each pair As KeyValuePair(Of String, String) In dicGakusyu421
                ' An entry matches on any one of three tests. Its A011 contains the processed
                ' code, or its processed key equals the processed code, or its processed key
                ' equals the processed code plus "_置換".
                If (strSPKijyun_Code.Length > 2 AndAlso skDt.PrmGet(pair.Value, "A011", vbTab).Contains(コード_先頭3バイト削除(strSPKijyun_Code))) Or
                   (pair.Key.Length > 3 AndAlso コード_先頭3バイト削除(pair.Key) = コード_先頭3バイト削除(strSPKijyun_Code)) Or
                   (pair.Key.Length > 3 AndAlso コード_先頭3バイト削除(pair.Key) = コード_先頭3バイト削除(strSPKijyun_Code) & "_置換") Then
                    H2_SP_Yobidashi.gdicGakusyu.Remove(pair.Key)
                    For Each Meisai As Tankahyou_Meisai In lstTankahyoMeisai
                        If strSPKijyun_Code = skDt.PrmGet(Meisai.M900, "SPKijyun_Code") Then
                            T040_編集_削除_sub(Meisai)
                        End If
                    Next
                End If
            Next

            Return True

        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' False means an exception occurred. Any removals made before it stay in effect.
            Return False
        End Try

    End Function
End Class

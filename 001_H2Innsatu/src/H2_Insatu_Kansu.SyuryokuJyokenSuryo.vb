' Decides, for each detail row, whether a field is printed; every public function writes that
' decision into the ByRef bolSyuturyokuF and returns True, or logs the exception and returns
' False. Callers should check the return value before trusting the flag, because a failure can
' leave the flag as it was passed in. Most functions pick the row through 印刷変数_枠(): the value 1
' selects rec, and any other value selects rec_2. Several rules first match on the trimmed unit
' and then fall back to a rule on 集計区分 and 区分. The last function narrows the result of
' 出力条件_標準_明細数量_枠1_枠2.
Option Explicit On
Option Strict On

Imports H2Classes.Model
Imports SkClasses.Common.SkLog

Partial Public Class H2_Insatu_Kansu
  Implements IDisposable

  ''' <summary>
  ''' Output is suppressed only when 備考 is exactly "割", so values such as "割増" or " 割" still print.
  ''' </summary>
  Public Function 出力条件_標準_明細備考_割以外(rec As Row_U000_U040, rec_2 As Row_U000_U040, ByRef bolSyuturyokuF As Boolean, 枠1と枠2が異なる時のみ出力する As Boolean, recTemplateProperty As TemplateProperty) As Boolean

    Try
      Dim rec_row As Row_U000_U040 = New Row_U000_U040

      If 印刷変数_枠() = 1 Then
        rec_row = rec
      Else
        rec_row = rec_2
      End If

      ' VB's = treats Nothing as "", so a Nothing 備考 compares unequal to "割" and the flag becomes
      ' True.
      Dim 内容 As String = rec_row.U040_A013_備考
      If 内容 = "割" Then
        bolSyuturyokuF = False
      Else
        bolSyuturyokuF = True
      End If


      Return True

    Catch ex As Exception
      ' The exception message is written as a warning with id 1 to both myEventlog and myFilelog,
      ' and False is returned instead of rethrowing.
      myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
      myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
      Return False
    End Try

  End Function

  Public Function 出力条件_標準_明細備考_先頭が割以外(rec As Row_U000_U040, rec_2 As Row_U000_U040, ByRef bolSyuturyokuF As Boolean, 枠1と枠2が異なる時のみ出力する As Boolean) As Boolean

    Try

      ' In frame 2 with the option set, matching 備考 on both rows suppresses output and returns
      ' True at once, skipping the prefix check below.
      If 印刷変数_枠() = 2 Then '２枠目のとき
        If 枠1と枠2が異なる時のみ出力する Then
          If rec.U040_A013_備考 = rec_2.U040_A013_備考 Then
            bolSyuturyokuF = False
            Return True
          End If
        End If
      End If

      Dim rec_row As Row_U000_U040 = New Row_U000_U040

      If 印刷変数_枠() = 1 Then
        rec_row = rec
      Else
        rec_row = rec_2
      End If

      ' The blank check must run first, because StartsWith on Nothing would throw and send control
      ' to the Catch.
      If String.IsNullOrWhiteSpace(rec_row.U040_A013_備考) Then
        'NULLまたはブランクの場合、出力する
        bolSyuturyokuF = True
      Else
        ' Only the first character counts: "割増" is suppressed, while "一割" prints.
        If rec_row.U040_A013_備考.StartsWith("割") Then
          bolSyuturyokuF = False '先頭が「割」なら、出力しない
        Else
          bolSyuturyokuF = True
        End If
      End If

      Return True

    Catch ex As Exception
      myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
      myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Ignores the frame and accepts a Nothing row, which counts as "". For example, rec Nothing and
  ''' rec_2 備考 "" are equal, so nothing is printed.
  ''' </summary>
  Public Function 出力条件_標準_明細備考_同値出力判定(rec As Row_U000_U040, rec_2 As Row_U000_U040, ByRef bolSyuturyokuF As Boolean) As Boolean

    Try

      Dim str1 = ""
      If Not rec Is Nothing Then
        str1 = rec.U040_A013_備考
      End If

      Dim str2 = ""
      If Not rec_2 Is Nothing Then
        str2 = rec_2.U040_A013_備考
      End If

      If str1 = str2 Then
        bolSyuturyokuF = False
      Else
        bolSyuturyokuF = True
      End If

      Return True

    Catch ex As Exception
      myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
      myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Quantity prints only when it has a value and either the row passes メモ行出力判定 with an empty item
  ''' name or M900 "経費明細" reads "自動計上". Because Or does not short-circuit, both operands are
  ''' evaluated.
  ''' </summary>
  Public Function 出力条件_標準_明細数量_枠1_枠2(rec As Row_U000_U040, rec_2 As Row_U000_U040, ByRef bolSyuturyokuF As Boolean) As Boolean

    Try

      If 印刷変数_枠() = 1 Then
        Dim str経費明細 As String = M900から値の取り出し(rec, "経費明細", "")
        If rec.U040_C010_数量.HasValue AndAlso (メモ行出力判定(rec, "") Or str経費明細 = "自動計上") Then
          bolSyuturyokuF = True
        Else
          bolSyuturyokuF = False
        End If
      Else
        Dim str経費明細 As String = M900から値の取り出し(rec_2, "経費明細", "")
        If rec_2.U040_C010_数量.HasValue AndAlso (メモ行出力判定(rec_2, "") Or str経費明細 = "自動計上") Then
          bolSyuturyokuF = True
        Else
          bolSyuturyokuF = False
        End If
      End If

      Return True

    Catch ex As Exception
      myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
      myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Non-"W" rows always pass. For "W" rows, a blank 小計区分 fails, a 小計区分 equal to 項目名 passes, and
  ''' "労務" or "材料" pass only for 項目名 "金額". With 項目名 "" as passed above, no "W" row can pass.
  ''' </summary>
  Private Function メモ行出力判定(rec As Row_U000_U040, 項目名 As String) As Boolean
    If rec.U040_A006_区分 = "W" Then
      Dim str小計区分 As String = M900から値の取り出し(rec, "小計区分", "")
      If String.IsNullOrWhiteSpace(str小計区分) Then
        Return False
      ElseIf 項目名 = str小計区分 Then
        Return True
      Else
        If str小計区分 = "労務" OrElse str小計区分 = "材料" Then
          If 項目名 = "金額" Then
            Return True
          End If
        End If
        Return False
      End If
    Else
      Return True
    End If

  End Function

  ''' <summary>
  ''' The trimmed unit decides first, and only units not listed fall through to the 集計区分 rule.
  ''' </summary>
  Public Function 出力条件_標準_明細数量_単位_式_l_m3_t_材料_市場単価_機械運転以外表示(rec As Row_U000_U040, rec_2 As Row_U000_U040, ByRef bolSyuturyokuF As Boolean) As Boolean

    Try

      Dim rec_row As Row_U000_U040 = New Row_U000_U040

      If 印刷変数_枠() = 1 Then
        rec_row = rec
      Else
        rec_row = rec_2
      End If

      '単位　（式　ｌ　ｍ３　ｔ）、集計工事項目　（材料費：市場単価　建設機械使用料：市場単価）
      '出力あり
      '単位　（人　日　供用日　ｈ）
      '出力なし

      Select Case rec_row.U040_A014_単位.Trim
        ' With VB's default binary comparison, full-width spellings such as "ｌ" or "ｍ３" do not
        ' match these cases and fall to Case Else.
        Case "式", "l", "m3", "t"
          bolSyuturyokuF = True
        Case "人", "日", "供用日", "h"
          bolSyuturyokuF = False
        Case Else

          '市場単価以外、内訳書（区分がJ）では、出力しない
          If (rec_row.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 0 Or rec_row.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 4) And rec_row.U040_A006_区分 <> "J" Then
            bolSyuturyokuF = True
          Else
            bolSyuturyokuF = False
          End If

      End Select

      Return True

    Catch ex As Exception
      myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
      myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
      Return False
    End Try

  End Function

  ''' <summary>
  ''' This differs from the previous rule in three ways: an empty unit is suppressed, "人" depends on
  ''' 名称, and "l" prints unless the 明細ID is one of the two listed. "式", "m3" and "t" still print.
  ''' </summary>
  Public Function 出力条件_標準_明細数量_単位_人_交通誘導含む時のみ__l_軽油_GS以外__式_m3_t_材料費_市場単価_出力する(rec As Row_U000_U040, rec_2 As Row_U000_U040, ByRef bolSyuturyokuF As Boolean) As Boolean

    Try

      Dim rec_row As Row_U000_U040 = New Row_U000_U040

      If 印刷変数_枠() = 1 Then
        rec_row = rec
      Else
        rec_row = rec_2
      End If

      '単位　（軽油　ＧＳ　GS　Ｌ　L）、集計工事項目　（材料費：市場単価）、名称に交通誘導を含む
      '出力あり
      '単位　（式　ｍ３　ｔ）
      '出力あり
      '単位　（人)
      '出力なし

      Select Case rec_row.U040_A014_単位.Trim
        Case "", "供用日", "h"
          bolSyuturyokuF = False
        Case "式", "m3", "t"
          bolSyuturyokuF = True
        Case "人"
          ' A Nothing 名称 makes Contains throw, so the function logs and returns False.
          bolSyuturyokuF = rec_row.U040_A011_名称.Contains("交通誘導")
        Case "l"
          ' The ID match is exact and whole-string; every other "l" row prints.
          Select Case rec_row.U040_A001_明細ID
            'D009330300001000000000
            'D009330100001000000000
            Case "D009330300001000000000", "D009330100001000000000"
              bolSyuturyokuF = False
            Case Else
              bolSyuturyokuF = True
          End Select
        Case Else

          '市場単価以外、内訳書（区分がJ）では、出力しない
          If (rec_row.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 0 Or rec_row.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 4) And rec_row.U040_A006_区分 <> "J" Then
            bolSyuturyokuF = True
          Else
            bolSyuturyokuF = False
          End If

      End Select

      Return True

    Catch ex As Exception
      myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
      myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Same as the previous rule except that "日" is suppressed. For example, unit "日" with 集計区分 0
  ''' prints there through Case Else but not here.
  ''' </summary>
  Public Function 出力条件_標準_明細数量_単位_人_交通誘導含む時のみ__l_軽油_GS以外__式_m3_t_材料費_市場単価_出力する_日_出力しない(rec As Row_U000_U040, rec_2 As Row_U000_U040, ByRef bolSyuturyokuF As Boolean) As Boolean

    Try

      Dim rec_row As Row_U000_U040 = New Row_U000_U040

      If 印刷変数_枠() = 1 Then
        rec_row = rec
      Else
        rec_row = rec_2
      End If

      '単位　（軽油　ＧＳ　GS　Ｌ　L）、集計工事項目　（材料費：市場単価）、名称に交通誘導を含む
      '出力あり
      '単位　（式　ｍ３　ｔ）
      '出力あり
      '単位　（人)
      '出力なし

      Select Case rec_row.U040_A014_単位.Trim
        Case "", "供用日", "h", "日"
          bolSyuturyokuF = False
        Case "式", "m3", "t"
          bolSyuturyokuF = True
        Case "人"
          bolSyuturyokuF = rec_row.U040_A011_名称.Contains("交通誘導")
        Case "l"
          Select Case rec_row.U040_A001_明細ID
            'D009330300001000000000
            'D009330100001000000000
            Case "D009330300001000000000", "D009330100001000000000"
              bolSyuturyokuF = False
            Case Else
              bolSyuturyokuF = True
          End Select
        Case Else

          '市場単価以外、内訳書（区分がJ）では、出力しない
          If (rec_row.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 0 Or rec_row.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 4) And rec_row.U040_A006_区分 <> "J" Then
            bolSyuturyokuF = True
          Else
            bolSyuturyokuF = False
          End If

      End Select

      Return True

    Catch ex As Exception
      myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
      myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
      Return False
    End Try

  End Function

  Public Function 出力条件_標準_明細数量_材料費_機械運転_出力する(rec As Row_U000_U040, rec_2 As Row_U000_U040, ByRef bolSyuturyokuF As Boolean) As Boolean

    Try

      Dim rec_row As Row_U000_U040 = New Row_U000_U040

      If 印刷変数_枠() = 1 Then
        rec_row = rec
      Else
        rec_row = rec_2
      End If

      ' The unit is ignored here: only 集計区分 0 prints, and every other value, including 4, does
      ' not.
      If rec_row.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 0 Then
        bolSyuturyokuF = True
      Else
        bolSyuturyokuF = False
      End If

      Return True

    Catch ex As Exception
      myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
      myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Starts from the 枠1_枠2 result and can only turn True into False.
  ''' </summary>
  Public Function 出力条件_標準_明細数量_機械運転以外は材料or損料or_労務費and単位_式表示(rec As Row_U000_U040, rec_2 As Row_U000_U040, ByRef bolSyuturyokuF As Boolean) As Boolean

    Try

      出力条件_標準_明細数量_枠1_枠2(rec, rec_2, bolSyuturyokuF)

      If bolSyuturyokuF = True Then

        Dim rec_row As Row_U000_U040 = New Row_U000_U040

        If 印刷変数_枠() = 1 Then
          rec_row = rec
        Else
          rec_row = rec_2
        End If

        '内訳書（区分がJ）の場合は出力しない
        If rec_row.U040_A006_区分 = "J" Then
          bolSyuturyokuF = False
        Else

          ' 0 or 3 prints, while 1 prints only with a unit of exactly "式". Unlike the Select Case
          ' rules, the unit is not trimmed here, so "式 " with 集計区分 1 gives False.
          If rec_row.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 0 Or
           (rec_row.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 3) Or (rec_row.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 1 And rec_row.U040_A014_単位 = "式") Then
            bolSyuturyokuF = True
          Else
            bolSyuturyokuF = False
          End If

        End If

      End If

      Return True

    Catch ex As Exception
      myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
      myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
      Return False
    End Try

  End Function

End Class

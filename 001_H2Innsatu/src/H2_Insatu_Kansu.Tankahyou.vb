' Loads unit-price table data into shared print datasets, maps printable field names to row
' property names, and checks whether a matched pair of detail rows differs. Get_Tankahyou uses the
' report kind code to choose between the standard tables (T151 to T154) and the user tables (T251
' to T254). It fills the header table for a standard ID and date, then uses the first header row's
' count ID to fill the three child tables. Each child table gets an Innsatu_Global_Data dictionary
' that maps a key to a row position. Shared dates remember the last header load so repeated calls
' can skip reloading, and the loader and the comparer log exceptions and return False.
Option Explicit On
Option Strict On
Imports SkClasses.Common.SkLog

Imports SkClasses.Common

Imports System.Linq
Imports System.Windows
Imports SkClasses
Imports System.Collections.Generic
Imports H2Classes.Model

Partial Public Class H2_Insatu_Kansu
    Implements IDisposable

#Region "class member"

    ''' <summary>
    ''' Shared by all instances. It is set only after a successful T154 fill. Together with the
    ''' first T154 row's standard ID, it lets branch "0" skip reloading.
    ''' </summary>
    Private Shared _datT154読込基準日 As Date? = Nothing
    ''' <summary>
    ''' The user-table counterpart of _datT154読込基準日, used by branch "Z" with the first T254 row.
    ''' </summary>
    Private Shared _datT254読込基準日 As Date? = Nothing



#End Region

#Region "フィールド内のテーブル上の表示用に条件等が設定されている行数を集計する"

    ''' <summary>
    ''' Returns False only when an exception was caught and logged. It returns True on a cache hit,
    ''' after a load even if a fill returned False, and for any strA007 other than "0" or "Z", which
    ''' loads nothing.
    ''' </summary>
    Private Function Get_Tankahyou(ByVal strA007 As String, ByVal strA001 As String, ByVal datD000 As Date) As Boolean

        Try
            Dim strA000_単価表カウントID As String = ""
            Dim cntRows As Integer
            '帳票区分
            Select Case strA007
                Case "0" 'ｸﾞﾘｯﾄﾞの内容は違うが帳票が同じ
                    ' Reload is skipped when the first loaded T154 row already has this standard
                    ' ID and the table was loaded for the same datD000.
                    If Innsatu_Global_Data._dsHyoujyun.T154.Count > 0 AndAlso
                        strA001 = Innsatu_Global_Data._dsHyoujyun.T154(0).A004_単価表標準ID AndAlso
                        _datT154読込基準日.HasValue AndAlso _datT154読込基準日.Value = datD000 Then
                        Return True
                    End If
                    ' A new data manager is built on the standard connection string for each call
                    ' that gets past the cache check.
                    Dim _DM_単価 As New H2Classes.Model.DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
                    ' The standard ID is passed, with datD000 for both date arguments. If this
                    ' fill returns False, the cached date and all three dictionaries keep their
                    ' previous contents.
                    If _DM_単価.T154_Fill_L000_A004_AND_UNDER_D000_AND_ORVER_D001(Innsatu_Global_Data._dsHyoujyun, 0, strA001, datD000, datD000) Then
                        ' Only row 0's count ID is used, and it becomes the key for all three
                        ' child fills.
                        strA000_単価表カウントID = Innsatu_Global_Data._dsHyoujyun.T154(0).A000_単価表カウントID
                        ' The date is recorded right after the header fill, before any child fill
                        ' runs. A later exception therefore still leaves the cache marked as
                        ' loaded for this date.
                        _datT154読込基準日 = datD000
                        ' The arguments 0, 11 and 0 are passed through unchanged to the T151 fill.
                        If _DM_単価.T151_FillBy_L000_A000_L003_I000_I001(Innsatu_Global_Data._dsHyoujyun, 0, strA000_単価表カウントID, 0, 11, 0) Then
                            ' The dictionary is cleared only when the matching fill succeeded, so
                            ' row indexes always refer to the rows just loaded.
                            Innsatu_Global_Data._dicT151.Clear()
                            cntRows = 0
                            For Each r As H2Classes.Model.DataSet_Hyoujyun.T151Row In Innsatu_Global_Data._dsHyoujyun.T151
                                ' For a duplicate Key1 the first row's index is kept, but cntRows
                                ' still advances on every row. For keys A, A, B this gives A→0 and
                                ' B→2.
                                If Not Innsatu_Global_Data._dicT151.ContainsKey(r.A001_Key1) Then
                                    Innsatu_Global_Data._dicT151.Add(r.A001_Key1, cntRows)
                                End If
                                cntRows += 1
                            Next
                        End If
                        If _DM_単価.T152_Fill_L000_A000(Innsatu_Global_Data._dsHyoujyun, 0, strA000_単価表カウントID) Then
                            Innsatu_Global_Data._dicT152.Clear()
                            cntRows = 0
                            For Each r As H2Classes.Model.DataSet_Hyoujyun.T152Row In Innsatu_Global_Data._dsHyoujyun.T152
                                ' Dictionary.Add throws on a repeated condition count ID. The
                                ' Catch below then returns False, leaving T152 only partly
                                ' indexed.
                                Innsatu_Global_Data._dicT152.Add(r.L003_条件表カウントID.ToString, cntRows)
                                cntRows += 1
                            Next
                        End If
                        If _DM_単価.T153_Fill_L000_A000(Innsatu_Global_Data._dsHyoujyun, 0, strA000_単価表カウントID) Then
                            Innsatu_Global_Data._dicT153.Clear()
                            cntRows = 0
                            For Each r As H2Classes.Model.DataSet_Hyoujyun.T153Row In Innsatu_Global_Data._dsHyoujyun.T153
                                ' The key joins four fields with vbCr. For example, division 3,
                                ' parent 10, row 2 and child 15 give "3" vbCr "10" vbCr "2" vbCr
                                ' "15", which maps to the row position. An identical combination
                                ' throws in Add.
                                Innsatu_Global_Data._dicT153.Add(r.I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位.ToString & vbCr &
                                                                        r.L010_親ID.ToString & vbCr &
                                                                        r.L003_行.ToString & vbCr &
                                                                        r.L011_子ID.ToString, cntRows)
                                cntRows += 1
                            Next
                        End If

                    End If
                    ' Branch "0" returns True whether or not any fill succeeded.
                    Return True
                Case "Z" 'ｸﾞﾘｯﾄﾞの内容は違うが帳票が同じ
                    ' Mirrors branch "0" on the user dataset, _dicT251 to _dicT253 and
                    ' _datT254読込基準日.
                    If Innsatu_Global_Data._dsUser.T254.Count > 0 AndAlso
                                strA001 = Innsatu_Global_Data._dsUser.T254(0).A004_単価表標準ID AndAlso
                                _datT254読込基準日.HasValue AndAlso _datT254読込基準日.Value = datD000 Then
                        Return True
                    End If
                    ' Uses the user connection string in place of the standard one.
                    Dim _DM_User As New H2Classes.Model.DataManager_User(Global_Variable.CS_User)
                    If _DM_User.T254_Fill_L000_A004_AND_UNDER_D000_AND_ORVER_D001(Innsatu_Global_Data._dsUser,
                                               0, strA001, datD000, datD000) Then
                        ' As in branch "0", only the first T254 row supplies the count ID for the
                        ' three child fills.
                        strA000_単価表カウントID = Innsatu_Global_Data._dsUser.T254(0).A000_単価表カウントID
                        _datT254読込基準日 = datD000
                        If _DM_User.T251_FillBy_L000_A000_L003_I000_I001(Innsatu_Global_Data._dsUser, 0, strA000_単価表カウントID, 0, 11, 0) Then
                            Innsatu_Global_Data._dicT251.Clear()
                            cntRows = 0
                            For Each r As H2Classes.Model.DataSet_User.T251Row In Innsatu_Global_Data._dsUser.T251
                                ' Same duplicate rule as T151: the first index wins and row
                                ' positions are kept.
                                If Not Innsatu_Global_Data._dicT251.ContainsKey(r.A001_Key1) Then
                                    Innsatu_Global_Data._dicT251.Add(r.A001_Key1, cntRows)
                                End If
                                cntRows += 1
                            Next
                        End If
                        If _DM_User.T252_Fill_L000_A000(Innsatu_Global_Data._dsUser, 0, strA000_単価表カウントID) Then
                            Innsatu_Global_Data._dicT252.Clear()
                            cntRows = 0
                            For Each r As H2Classes.Model.DataSet_User.T252Row In Innsatu_Global_Data._dsUser.T252
                                ' A duplicate condition count ID throws here and ends the call
                                ' with False.
                                Innsatu_Global_Data._dicT252.Add(r.L003_条件表カウントID.ToString, cntRows)
                                cntRows += 1
                            Next
                        End If
                        If _DM_User.T253_Fill_L000_A000(Innsatu_Global_Data._dsUser, 0, strA000_単価表カウントID) Then
                            Innsatu_Global_Data._dicT253.Clear()
                            cntRows = 0
                            For Each r As H2Classes.Model.DataSet_User.T253Row In Innsatu_Global_Data._dsUser.T253
                                ' Same four-part vbCr key as T153. Duplicates throw.
                                Innsatu_Global_Data._dicT253.Add(r.I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位.ToString & vbCr &
                                                                r.L010_親ID.ToString & vbCr &
                                                                r.L003_行.ToString & vbCr &
                                                                r.L011_子ID.ToString, cntRows)
                                cntRows += 1
                            Next
                        End If
                    End If
            End Select

            ' Reached by branch "Z" after its loads and by any unmatched strA007.
            Return True

        Catch ex As Exception
            ' Each failure is written to both the event log and the file log as a warning before
            ' returning False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


#End Region

    ''' <summary>
    ''' The input is converted to full-width lower case before matching, so half-width and
    ''' full-width forms and letter case all compare equal. An unknown name returns "" after a
    ''' message, and any table other than 230 or 240 returns Nothing with no message.
    ''' </summary>
    Public Function FieldNameHenkan(ByVal strfieldName As String, ByVal intTableNo As Integer) As String


        ' The instance is used only as the target of NameOf, which yields property names as
        ' strings without reading any value.
        Dim _sub As New H2Classes.Model.Row_U000_U040

        Select Case intTableNo
            Case 230
                ' This warning appears for every table 230 call, including calls whose name maps
                ' successfully.
                MessageBox.Show("T030項目は使用しないでください。⇒" & LCase(StrConv(strfieldName, VbStrConv.Wide)))
                Select Case LCase(StrConv(strfieldName, VbStrConv.Wide)).Trim
                    Case LCase(StrConv("工事名1", VbStrConv.Wide))
                        Return "A021_工事名1"
                    Case LCase(StrConv("工事名2", VbStrConv.Wide))
                        Return "A022_工事名2"
                    Case LCase(StrConv("工事場所1", VbStrConv.Wide))
                        Return "A023_工事場所1"
                    Case LCase(StrConv("工事場所2", VbStrConv.Wide))
                        Return "A024_工事場所2"
                    Case LCase(StrConv("発注者名", VbStrConv.Wide))
                        Return "A025_発注者名"
                    Case Else
                        MessageBox.Show("項目名の変換テーブルに登録がありません ⇒" & intTableNo & " " & strfieldName)
                        Return ""
                End Select
            Case 240
                ' Only the text before the first full-width underscore is matched. Because the
                ' conversion to wide runs first, a half-width "_" also splits: "単価_1" becomes
                ' "単価＿１", leaving "単価", which maps to the unit-price property.
                Select Case Split(LCase(StrConv(strfieldName, VbStrConv.Wide)), "＿")(0).Trim
                    Case LCase(StrConv("名称", VbStrConv.Wide))
                        Return NameOf(_sub.U040_A011_名称)
                    Case LCase(StrConv("規格", VbStrConv.Wide))
                        Return NameOf(_sub.U040_A012_規格)
                    Case LCase(StrConv("単価", VbStrConv.Wide))
                        Return NameOf(_sub.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる)
                    Case LCase(StrConv("金額", VbStrConv.Wide))
                        Return NameOf(_sub.U040_C012_金額)
                    Case LCase(StrConv("単位", VbStrConv.Wide))
                        Return NameOf(_sub.U040_A014_単位)
                    Case LCase(StrConv("数量", VbStrConv.Wide))
                        Return NameOf(_sub.U040_C010_数量)
                    ' The title quantity, and below it the title total, map to the same properties
                    ' as 数量 and 金額.
                    Case LCase(StrConv("表題数量", VbStrConv.Wide))
                        Return NameOf(_sub.U040_C010_数量)
                    Case LCase(StrConv("表題合計", VbStrConv.Wide))
                        Return NameOf(_sub.U040_C012_金額)
                    ' Either spelling returns the user ID property name.
                    Case LCase(StrConv("ユーザーID", VbStrConv.Wide)), LCase(StrConv("コード", VbStrConv.Wide))
                        Return NameOf(_sub.U040_A004_ユーザーID)
                    Case LCase(StrConv("備考", VbStrConv.Wide))
                        Return NameOf(_sub.U040_A013_備考)
                    Case LCase(StrConv("表題単位当", VbStrConv.Wide))
                        Return NameOf(_sub.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる)
                    Case Else
                        MessageBox.Show("項目名の変換テーブルに登録がありません ⇒" & intTableNo & " " & strfieldName)
                        Return ""
                End Select
        End Select

        ' Reached only when intTableNo is neither 230 nor 240.
        Return Nothing
    End Function


    ''' <summary>
    ''' Each key is an index into the base list and each value an index into the target list. bln出力
    ''' is set True on the first difference in name, spec, unit or unit price. The return value
    ''' reports only whether the check ran without an exception.
    ''' </summary>
    Public Function 変更設計変更の有無チェック(ByVal dic明細RecNo As Dictionary(Of Decimal, Integer),
                                          ByVal lstU000_U040_Kijyun As List(Of H2Classes.Model.Row_U000_U040), ByVal lstU000_U040_Taisyo As List(Of H2Classes.Model.Row_U000_U040), ByVal dicL002_L003 As Dictionary(Of Integer, Integer), ByRef bln出力 As Boolean) As Boolean
        Try
            For Each kvp As KeyValuePair(Of Decimal, Integer) In dic明細RecNo
                ' A -1 in either key or value ends the loop before bln出力 is touched, so the
                ' caller's value stands. An empty dictionary behaves the same way.
                If kvp.Key = -1 OrElse kvp.Value = -1 Then
                    Exit For
                Else
                    ' Reset before comparing, so a pair with no difference reports False.
                    bln出力 = False
                    ' CInt rounds a fractional Decimal key to the nearest even integer, for
                    ' example 2.5 becomes 2, and an out-of-range index throws.
                    Dim str名称基準 As String = lstU000_U040_Kijyun(CInt(kvp.Key)).U040_A011_名称
                    Dim str名称対象 As String = lstU000_U040_Taisyo(kvp.Value).U040_A011_名称
                    If str名称基準 <> str名称対象 Then
                        bln出力 = True
                        Return True
                    End If
                    Dim str規格基準 As String = lstU000_U040_Kijyun(CInt(kvp.Key)).U040_A012_規格
                    Dim str規格対象 As String = lstU000_U040_Taisyo(kvp.Value).U040_A012_規格
                    If str規格基準 <> str規格対象 Then
                        bln出力 = True
                        Return True
                    End If
                    Dim str単位基準 As String = lstU000_U040_Kijyun(CInt(kvp.Key)).U040_A014_単位
                    Dim str単位対象 As String = lstU000_U040_Taisyo(kvp.Value).U040_A014_単位
                    If str単位基準 <> str単位対象 Then
                        bln出力 = True
                        Return True
                    End If
                    ' A null unit price on either side makes .Value throw. The Catch then returns
                    ' False, leaving bln出力 False.
                    Dim dec単価基準 As Decimal = lstU000_U040_Kijyun(CInt(kvp.Key)).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.Value
                    Dim dec単価対象 As Decimal = lstU000_U040_Taisyo(kvp.Value).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.Value
                    If dec単価基準 <> dec単価対象 Then
                        bln出力 = True
                        Return True
                    End If
                    ' After one pair with no difference the loop ends, so only the first
                    ' dictionary entry is ever compared.
                    Exit For

                End If

            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


#Region "IDisposable Support"

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' No managed or unmanaged resources are released here. Only the flag changes.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        ' Skips finalization, since Dispose(True) has already run.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

' Builds, saves and reads back the report-pattern and report-definition data used for printing.
' set帳票 walks the standard tables (T180/T184) and then the user tables (T280/T284) filled for a
' work-rate month, groups template rows under their pattern header and records each pattern in
' dic帳票. Definition details (経費明細情報, 設定情報) round-trip through the M015_M_予備1 column of one U030
' row whose four key columns are all "0": set帳票名称U030 writes them as [定義]…[区切]…[定義] records and
' set帳票定義 reads them back by 定義ID. Kubunbetuserialize cuts a parent dictionary down to one 分類1 and
' serializes it into a parameter string.
Imports System.Windows
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Common.H1common
Imports SkClasses.Protection
Imports SkClasses.WPF
Imports SkClasses.WPF.SkWPFCommon
Imports SkClasses.WPF.SkWPFControlClass

Namespace H2.Sekisan
Partial Public Class VB6_Innsatu
#Region "Kubun別にシリアライズする(工事原価、事前査定など)"
    ''' <summary>
    ''' Filters dic帳票, dicコード付替 and dicその他 of dic親 down to entries whose 分類1 equals strKey, bundles
    ''' them into one dictionary and serializes it into strPrm. A section missing from dic親 becomes
    ''' an empty one. Returns False instead of throwing if any step fails.
    ''' </summary>
    Private Function Kubunbetuserialize(strKey As String, ByRef strPrm As String,
                    dic親 As Dictionary(Of String, Object)) As Boolean
        Try
            Dim ob As New SkClasses.Common.Dictionary
            Dim dic99 As New Dictionary(Of String, Object) '集計結果用
            Dim dic帳票 As New Dictionary(Of String, Object)
            Dim dicコード付替 As New Dictionary(Of String, Object)
            Dim dicその他 As New Dictionary(Of String, Object)
            If dic親.ContainsKey("dic帳票") Then
                For Each dataItem In dic親("dic帳票") '分類を元にTrueを絞る処理
                    ' ValueGet is given "" as the fallback, so an entry without 分類1 is simply not
                    ' copied.
                    If ob.ValueGet(dataItem.Value, "分類1", "") = strKey Then
                        dic帳票.Add(dataItem.Key, dataItem.Value)
                    End If
                Next
            End If
            If dic親.ContainsKey("dicコード付替") Then
                For Each dataItem In dic親("dicコード付替") '分類を元にTrueを絞る処理
                    If ob.ValueGet(dataItem.Value, "分類1", "") = strKey Then
                        dicコード付替.Add(dataItem.Key, dataItem.Value)
                    End If
                Next
            End If
            If dic親.ContainsKey("dicその他") Then
                For Each dataItem In dic親("dicその他") '分類を元にTrueを絞る処理
                    ' Unlike the two loops above, 分類1 is read by a direct late-bound index, so an
                    ' entry lacking it raises and the whole call returns False.
                    If dataItem.Value("分類1") = strKey Then
                        dicその他.Add(dataItem.Key, dataItem.Value)
                    End If
                Next
            End If

            dic99.Add("dic帳票", dic帳票)
            dic99.Add("dicコード付替", dicコード付替)
            dic99.Add("dicその他", dicその他)
            ' Only the 設計書 division carries the shared setting values; other divisions serialize
            ' just the three filtered sections.
            If strKey = "設計書" Then
                If dic親.ContainsKey("dic設定値") Then
                    dic99.Add("dic設定値", dic親("dic設定値"))
                End If
            End If
            ' The caller receives the result only through the ByRef strPrm; the return value only
            ' signals success.
            ob.dicserialize(0, dic99, strPrm)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region
#Region "帳票パターンコードの変換"
    ''' <summary>
    ''' Returns the stored name of a report pattern, falling back to PatternID itself. The second
    ''' character picks the table: "Z" means a user pattern in T280, anything else a standard
    ''' pattern in T180. A value is taken only when exactly one row matches with output ID "0". For
    ''' example, "AZ10" is looked up in T280 and "A010" in T180. PatternID needs at least two
    ''' characters for Substring(1, 1).
    ''' </summary>
    Private Function 帳票パターンコード変換(PatternID As String, BukakariNengetu As Date) As String
        帳票パターンコード変換 = PatternID
        Dim ds帳票 = TryCast(Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
        Dim manager帳票 = New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
        Dim dsuser = TryCast(Application.Current.Properties("dataset_user"), DataSet_User)
        Dim manageruser = New DataManager_User(Global_Variable.CS_User)
        If (PatternID.Substring(1, 1) = "Z") Then
            If (manageruser.T280_Fill_UNDER_D000_AND_ORVER_D001(dsuser, BukakariNengetu, BukakariNengetu)) Then
                Dim r_row = dsuser.T280.Where(Function(x) x.A001_帳票標準ID = PatternID And
                                         x.A004_出力帳票ユーザーID = "0")
                If (r_row.Count = 1) Then
                    帳票パターンコード変換 = r_row(0).A011_名称
                End If
            End If
        Else
            If (manager帳票.T180_Fill_UNDER_D000_AND_ORVER_D001(ds帳票, BukakariNengetu, BukakariNengetu)) Then
                Dim r_row = ds帳票.T180.Where(Function(x) x.A001_帳票標準ID = PatternID And
                                         x.A004_出力帳票標準ID = "0")
                If (r_row.Count = 1) Then
                    帳票パターンコード変換 = r_row(0).A011_名称
                End If
            End If
        End If

    End Function
#End Region
#Region "帳票選択パネル領域"
    ''' <param name="dic帳票">パラメータの項目追加</param>
    Public Sub set帳票(ByRef dic帳票 As Dictionary(Of String, Object), dat歩掛年月 As Date, L000 As Integer)
        ' Fills dic帳票 with one entry per report pattern, first from the standard tables and then
        ' from the user tables. Each table lists a header row (行No 0) carrying the pattern name,
        ' followed by its template rows. Definitions are collected in strTeigi until the next
        ' header flushes them through set帳票パターン.
        Dim ob As New SkClasses.Common.Dictionary
        Dim ls As New SkStringMath.SkStringData
        Dim tmpdic As New Dictionary(Of String, Object)
        Dim ds帳票 = TryCast(Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
        Dim manager帳票 = New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
        Dim dsuser = TryCast(Application.Current.Properties("dataset_user"), DataSet_User)
        Dim manageruser = New DataManager_User(Global_Variable.CS_User)
        Dim strテンプレートID As String
        Dim str帳票標準ID As String = ""
        Dim strTeigi() As String
        Dim intTeigi As Integer = 0
        Dim sw As New Stopwatch
        If manager帳票.T180_Fill_UNDER_D000_AND_ORVER_D001(ds帳票, dat歩掛年月, dat歩掛年月) Then

            For Each row帳票 As DataSet_Hyoujyun.T180Row In ds帳票.T180

                ' The grouping relies on a header row coming before its template rows, since
                ' strTeigi is only allocated here.
                If row帳票.L003_行No = 0 Then
                    If intTeigi > 0 Then
                        Call set帳票パターン(dic帳票, strTeigi, str帳票標準ID, L000)
                    End If

                    ' Resets the buffer to one slot. set帳票名称 writes at index intTeigi and then
                    ' grows the array, so it always keeps one spare slot.
                    ReDim strTeigi(0)
                    intTeigi = 0
                    str帳票標準ID = row帳票.A011_名称
                Else
                    If Not row帳票.IsM900_M_予備1Null Then
                        ' Template rows name their template in M900_M_予備1 as a key=value
                        ' parameter; rows with no テンプレートID are skipped.
                        strテンプレートID = ls.PrmGet(row帳票.M900_M_予備1, "テンプレートID")
                        If strテンプレートID.Length > 0 Then
                            Call set帳票名称(strTeigi, intTeigi, dat歩掛年月, row帳票.A001_帳票標準ID, strテンプレートID)
                        End If
                    End If
                End If
            Next
        End If

        ' Flushes the last standard pattern, which has no following header to trigger it.
        If intTeigi > 0 Then
            Call set帳票パターン(dic帳票, strTeigi, str帳票標準ID, L000)
        End If
        ' Reset before the user pass so that standard definitions don't leak into the first user
        ' pattern.
        ReDim strTeigi(0)
        intTeigi = 0
        str帳票標準ID = ""
        ' The user pass mirrors the standard one on T280. It runs only when both T280 and T284
        ' load, T284 being the name table that set帳票名称 falls back to.
        If manageruser.T280_Fill_UNDER_D000_AND_ORVER_D001(dsuser, dat歩掛年月, dat歩掛年月) Then
            If manageruser.T284_Fill_UNDER_D000_AND_ORVER_D001(dsuser, dat歩掛年月, dat歩掛年月) Then
                For Each row帳票 As DataSet_User.T280Row In dsuser.T280
                    If row帳票.L003_行No = 0 Then
                        If intTeigi > 0 Then
                            Call set帳票パターン(dic帳票, strTeigi, str帳票標準ID, L000)
                        End If

                        ReDim strTeigi(0)
                        intTeigi = 0
                        str帳票標準ID = row帳票.A011_名称
                    Else
                        If Not row帳票.IsM900_M_予備1Null Then
                            strテンプレートID = ls.PrmGet(row帳票.M900_M_予備1, "テンプレートID")
                            If strテンプレートID.Length > 0 Then
                                Call set帳票名称(strTeigi, intTeigi, dat歩掛年月, row帳票.A001_帳票標準ID, strテンプレートID)
                            End If
                        End If
                    End If
                Next
            End If
        End If

        ' Flushes the last user pattern.
        If intTeigi > 0 Then
            Call set帳票パターン(dic帳票, strTeigi, str帳票標準ID, L000)
        End If
    End Sub
    ''' <summary>
    ''' Called only when at least one definition was collected for the pattern (intTeigi &gt; 0).
    ''' </summary>
    Public Sub set帳票パターン(ByRef dic帳票 As Dictionary(Of String, Object), strTeigi() As String,
                    strPattanName As String, L000 As Integer)
        Dim ob As New SkClasses.Common.Dictionary
        Dim ls As New SkStringMath.SkStringData
        Dim tmpdic As New Dictionary(Of String, Object)
        For introop = 0 To UBound(strTeigi) - 1
            If IsNothing(strTeigi(introop)) Then
                Continue For
            End If
        Next

        ' Keyed by the pattern name, so a user pattern whose 名称 matches a standard one targets the
        ' same key.
        ob.ValueSet(dic帳票, strPattanName, tmpdic)
    End Sub
    ''' <summary>
    ''' Adds one definition to dic帳票パターン, keyed by 定義ID, from a ;-separated parameter string like
    ''' those built by set帳票名称. 経費明細情報 and 設定情報 are replaced by values saved earlier through
    ''' set帳票名称U030 when a saved record has the same 定義ID.
    ''' </summary>
    Public Sub set帳票定義(ByRef dic帳票パターン As Dictionary(Of String, Object), strMoji As String, L000 As Integer)
        Dim ob As New SkClasses.Common.Dictionary
        Dim ls As New SkStringMath.SkStringData
        Dim tmpdic As New Dictionary(Of String, Object)
        Dim ds作業 = TryCast(Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
        Dim manage作業 = New DataManager_Sekkeisyo(Global_Variable.CS_Sagyo)
        Dim strM015_M_予備1 As String = ""
        Dim str定義ID As String = ls.PrmGet(strMoji, "定義ID")
        Dim str経費明細情報 As String = ls.PrmGet(strMoji, "経費明細情報")
        Dim str設定情報 As String = ls.PrmGet(strMoji, "設定情報")
        Dim str定義名 As String = ls.PrmGet(strMoji, "定義名")

        ' The saved definitions live in a single U030 row whose four key columns are all "0".
        ' Without that row, or when its column is null, the values parsed from strMoji are kept.
        Dim rows = ds作業.U030.Where(Function(x) x.A001_帳票パターンコード = "0" And
                                        x.A004_帳票区分 = "0" And
                                        x.A011_出力帳票ID = "0" And
                                        x.A012_出力帳票定義ID = "0")
        If rows.Count > 0 Then
            If Not rows(0).IsM015_M_予備1Null Then
                strM015_M_予備1 = rows(0).M015_M_予備1
            End If
        End If
        ' Records are written as [定義]pattern[区切]定義ID[区切]定義名[区切]経費明細情報[区切]設定情報[定義]. For example,
        ' "[定義]P[区切]T1[区切]N[区切]E[区切]S[定義]" splits into "", "P[区切]T1[区切]N[区切]E[区切]S" and "", and
        ' only the middle chunk is parsed.
        Dim Splitdata() As String = Split(strM015_M_予備1, "[定義]")
        For Each dataItem In Splitdata
            If dataItem.Length = 0 Then
                Continue For
            End If
            ' Field 1 is the 定義ID. Field 0, the pattern name, is not compared, so when several
            ' saved records share an ID the last one wins.
            If Split(dataItem, "[区切]")(1) = str定義ID Then
                str経費明細情報 = Split(dataItem, "[区切]")(3)
                str設定情報 = Split(dataItem, "[区切]")(4)
            End If
        Next

        ' 定義名 always comes from strMoji; only the two info fields can be overridden.
        ob.ValueSet(tmpdic, "定義名", str定義名)
        ob.ValueSet(tmpdic, "経費明細情報", str経費明細情報)
        ob.ValueSet(tmpdic, "設定情報", str設定情報)
        ob.ValueSet(dic帳票パターン, str定義ID, tmpdic)
    End Sub
    ''' <summary>
    ''' Looks up the display name for strCyuHyouID, first in standard T184 and then in user T284,
    ''' and writes a definition string at strTeigi(intTeigi). Only the first match is used. With no
    ''' match, nothing is added and intTeigi is unchanged.
    ''' </summary>
    Public Sub set帳票名称(ByRef strTeigi() As String, ByRef intTeigi As Integer,
                                dat歩掛年月 As Date,
                                strCyuHyouID As String, strTemplateID As String)
        Dim ds帳票 = TryCast(Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
        Dim manager帳票 = New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
        Dim dsuser = TryCast(Application.Current.Properties("dataset_user"), DataSet_User)
        Dim manageruser = New DataManager_User(Global_Variable.CS_User)
        Dim str帳票名称 As String
        Dim str経費明細情報 As String = ""
        Dim str設定情報 As String = ""
        If manager帳票.T184_Fill_UNDER_D000_AND_ORVER_D001(ds帳票, dat歩掛年月, dat歩掛年月) Then
            For Each row帳票 As DataSet_Hyoujyun.T184Row In ds帳票.T184
                If strCyuHyouID = row帳票.A004_出力帳票標準ID Then
                    str帳票名称 = row帳票.A011_名称
                    ' 経費明細情報 and 設定情報 are still empty at this point; set帳票定義 fills them from saved
                    ' U030 data. The pattern-name field is a fixed text.
                    strTeigi(intTeigi) = "定義ID=" & strTemplateID & ";" & "定義名=" & str帳票名称 & ";" &
                            "帳票パターン名=" & "帳票定義00001" & ";" &
                            "経費明細情報=" & str経費明細情報 & ";" &
                            "設定情報=" & str設定情報
                    ' Writes, then counts, then grows. With intTeigi 0 and one slot, index 0 is
                    ' written, intTeigi becomes 1 and the array grows to two slots, keeping the
                    ' spare slot for the next call.
                    intTeigi = intTeigi + 1
                    ReDim Preserve strTeigi(intTeigi)
                    Exit Sub
                End If
            Next
        End If

        If manageruser.T284_Fill_UNDER_D000_AND_ORVER_D001(dsuser, dat歩掛年月, dat歩掛年月) Then
            For Each row帳票 As DataSet_User.T284Row In dsuser.T284
                If strCyuHyouID = row帳票.A004_出力帳票ユーザーID Then
                    str帳票名称 = row帳票.A011_名称
                    ' The user-table string ends at 経費明細情報 and has no 設定情報 key.
                    strTeigi(intTeigi) = "定義ID=" & strTemplateID & ";" & "定義名=" & str帳票名称 & ";" &
                            "帳票パターン名=" & "帳票定義00001" & ";" &
                            "経費明細情報=" & str経費明細情報
                    intTeigi = intTeigi + 1
                    ReDim Preserve strTeigi(intTeigi)
                    Exit Sub
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Serializes every definition in dic帳票 (pattern name → 定義ID → settings) into the marker format
    ''' that set帳票定義 parses, and stores it in the shared U030 row. Definitions with neither 経費明細情報
    ''' nor 設定情報 are left out. Returns False on any exception.
    ''' </summary>
    Public Function set帳票名称U030(dic帳票 As Dictionary(Of String, Object), L000 As Integer) As Boolean
        Try
            Dim ob As New SkClasses.Common.SkStringMath.SkStringMath
            Dim ob2 As New SkClasses.Common.SkStringMath.SkStringData
            Dim ob3 As New SkClasses.Common.Dictionary
            Dim PatternName As String
            Dim str設定値 As New Dictionary(Of String, Object)
            Dim str定義 As String = ""
            Dim str定義名 As String
            Dim str経費明細情報 As String = ""
            Dim str設定情報 As String = ""
            Dim key As String
            Dim dicdef As New Dictionary(Of String, Object)
            ' An empty dic帳票 only shows a message. The loop then does nothing, nothing is written,
            ' and True is still returned.
            If dic帳票.Count = 0 Then
                MessageBox.Show("帳票定義情報がありません")
            End If
            For Each pattan In dic帳票
                PatternName = pattan.Key
                dicdef = ob3.ValueGet(dic帳票, PatternName, "")
                For Each def In dicdef
                    key = def.Key
                    str設定値 = ob3.ValueGet(dicdef, key, "")
                    str定義名 = ob3.ValueGet(str設定値, "定義名", "")
                    str経費明細情報 = ob3.ValueGet(str設定値, "経費明細情報", "")
                    str設定情報 = ob3.ValueGet(str設定値, "設定情報", "")
                    ' For example, pattern "P", key "T1", name "N", 経費明細情報 "E" and empty 設定情報
                    ' append "[定義]P[区切]T1[区切]N[区切]E[区切][定義]".
                    If str経費明細情報.Length > 0 Or str設定情報.Length > 0 Then
                        str定義 = str定義 + "[定義]" +
                                PatternName + "[区切]" +
                                key + "[区切]" +
                                str定義名 + "[区切]" +
                            str経費明細情報 + "[区切]" +
                            str設定情報 + "[定義]"
                    End If
                Next
            Next
            ' When no definition qualifies, the stored column is left as it is rather than
            ' cleared, so earlier saved definitions remain.
            If str定義.Length > 0 Then
                Dim dsU = TryCast(Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
                Dim managerU = New DataManager_Sekkeisyo(Global_Variable.CS_Sagyo)
                Dim r_U = dsU.U030.Where(Function(x) x.A001_帳票パターンコード = "0" And
                                         x.A004_帳票区分 = "0" And
                                         x.A011_出力帳票ID = "0" And
                                         x.A012_出力帳票定義ID = "0")
                If r_U.Count > 0 Then
                    ' Only the in-memory dataset row changes here; this method writes nothing back
                    ' to the database.
                    r_U(0).M015_M_予備1 = str定義
                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
#End Region
End Class
End Namespace

Imports System.Reflection
Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath

''' <summary>
''' Members of H2_Insatu_ViewModel that the statement builders call and no file held: the design unit prices
''' (設計単価) of the unit-price tables, the dedicated prices (専用単価) of a design document, the labour prices of
''' the basic-price master (T114) and the lines of the level-unit check built from the parameters the main program
''' hands over.
''' </summary>
Partial Public Class H2_Insatu_ViewModel

    ''' <summary>The value of the first column of row whose name starts with the code (e.g. "M900"), or Nothing.</summary>
    Private Shared Function ColumnValue(ByVal row As DataRow, ByVal strCode As String) As Object
        For Each c As DataColumn In row.Table.Columns
            If c.ColumnName = strCode OrElse c.ColumnName.StartsWith(strCode & "_") Then
                Return If(row.IsNull(c), Nothing, row(c))
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The design unit price of a code in the unit-price table named str採用単価名 (the newest table of that name in
    ''' the application's list of unit-price tables). Prices already read are kept per table and code
    ''' (_dic労務設計単価). False when the table or the code is not found.
    ''' </summary>
    Public Function Get設計Tanka(ByVal str採用単価名 As String, ByVal strCode As String, ByRef dec単価 As Decimal) As Boolean
        Try
            If String.IsNullOrWhiteSpace(str採用単価名) OrElse String.IsNullOrWhiteSpace(strCode) Then Return False
            If _dic労務設計単価 Is Nothing Then _dic労務設計単価 = New Dictionary(Of String, Decimal)
            Dim strKey As String = str採用単価名 & vbCr & strCode
            If _dic労務設計単価.ContainsKey(strKey) Then
                dec単価 = _dic労務設計単価(strKey)
                Return True
            End If
            If _dic労務設計単価.ContainsKey(str採用単価名 & vbCr) Then Return False   ' table read before, code not in it

            Dim lstNames = TryCast(If(System.Windows.Application.Current Is Nothing, Nothing, System.Windows.Application.Current.Properties("lst_tankaname")), List(Of Row_TankaName))
            Dim rowName As Row_TankaName = Nothing
            If lstNames IsNot Nothing Then
                rowName = lstNames.Where(Function(n) n.TankaName = str採用単価名).OrderByDescending(Function(n) n.TableName_年月).FirstOrDefault()
            End If
            If rowName Is Nothing Then Return False
            Dim vm As New H2Classes.ViewModel.ViewModel_KisoTanka
            vm.lstTankaName = lstNames
            Dim lst As List(Of Row_Select_検索結果) = Nothing
            Dim rowFound As Row_TankaName = Nothing
            If Not vm.GetLst単価取得_テーブル名指定(rowName.TableName, lst, rowFound) Then Return False
            _dic労務設計単価(str採用単価名 & vbCr) = 0
            For Each k In lst.OfType(Of Row_Select_検索結果_基礎単価)()
                If k.ID Is Nothing Then Continue For
                _dic労務設計単価(str採用単価名 & vbCr & k.ID) = k.単価
            Next
            If Not _dic労務設計単価.ContainsKey(strKey) Then Return False
            dec単価 = _dic労務設計単価(strKey)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The dedicated price (専用単価) of a code in design document int設計書No: the document's common basic prices
    ''' (T041 / U041 rows of 区分 5, parameters ｺｰﾄﾞ or コード and 単価 in M010_データ4), read once a document and kept in
    ''' _dic専用単価. False when the document holds none for the code.
    ''' </summary>
    Public Function Get専用単価(ByVal int設計書No As Integer, ByVal strCode As String, ByRef dec単価 As Decimal) As Boolean
        Try
            If String.IsNullOrWhiteSpace(strCode) Then Return False
            If _dic専用単価 Is Nothing Then _dic専用単価 = New Dictionary(Of String, Decimal)
            Dim strDoc As String = int設計書No.ToString & vbCr
            If Not _dic専用単価.ContainsKey(strDoc) Then
                _dic専用単価(strDoc) = 0
                Dim table As DataTable
                If Global_Variable.Sekkeisyo_Data Then
                    Dim ds As New DataSet_Sekkeisyo
                    Call New DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo).T041_FillBy_L000(ds, int設計書No)
                    table = ds.T041
                Else
                    Dim ds As New DataSet_Sagyo
                    Call New DataManager_Sagyo(Global_Variable.CS_Sagyo).U041_FillBy_L000(ds, int設計書No)
                    table = ds.U041
                End If
                Dim sd As New SkStringData
                For Each r As DataRow In table.Rows
                    If CInt(If(ColumnValue(r, "I000"), -1)) <> 5 Then Continue For
                    Dim strData As String = CStr(If(ColumnValue(r, "M010"), ""))
                    Dim strC As String = sd.PrmGet(strData, "ｺｰﾄﾞ")
                    If strC = "" Then strC = sd.PrmGet(strData, "コード")
                    Dim decT As Decimal
                    If strC <> "" AndAlso Decimal.TryParse(sd.PrmGet(strData, "単価"), decT) Then _dic専用単価(strDoc & strC) = decT
                Next
            End If
            If Not _dic専用単価.ContainsKey(strDoc & strCode) Then Return False
            dec単価 = _dic専用単価(strDoc & strCode)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The labour prices of the basic-price master in force at dt (T114 rows whose 運用開始年月 is not later and whose
    ''' 有効終了年月, when set, not earlier; of 集計区分 労務費 when the table has that column) into lstRecRoumuT114,
    ''' for the Hiroshima labour-wage sheet.
    ''' </summary>
    Public Function GetT114Roumu(ByVal dt As DateTime, ByRef lstRecRoumuT114 As List(Of Row_T114),
                                 ByVal dmHyo As DataManager_Hyoujyun, ByVal dmUser As DataManager_User, ByVal dmSonota As DataManager_Sonota,
                                 ByVal objOption As Object, ByVal 帳票種類 As Object) As Boolean
        Try
            If lstRecRoumuT114 Is Nothing Then lstRecRoumuT114 = New List(Of Row_T114)
            Dim ds As New DataSet_Hyoujyun
            If Not dmHyo.T114_Fill(ds) Then Return False
            For Each r As DataRow In ds.T114.Rows
                Dim d0 = ColumnValue(r, "D000"), d1 = ColumnValue(r, "D001")
                If d0 IsNot Nothing AndAlso CDate(d0) > dt Then Continue For
                If d1 IsNot Nothing AndAlso CDate(d1) < dt Then Continue For
                Dim i010 = ColumnValue(r, "I010")
                If i010 IsNot Nothing AndAlso CInt(i010) <> 1 Then Continue For
                Dim rec As New Row_T114
                rec.A004_基礎単価標準ID = CStr(If(ColumnValue(r, "A004"), ""))
                rec.A011_名称 = CStr(If(ColumnValue(r, "A011"), ""))
                rec.A015_キーワード = CStr(If(ColumnValue(r, "A015"), ""))
                rec.A020_ユーザー集計区分 = CStr(If(ColumnValue(r, "A020"), ""))
                rec.M900_M_予備1 = CStr(If(ColumnValue(r, "M900"), ""))
                rec.L000_設計書No = CInt(If(ColumnValue(r, "L000"), 0))
                rec.I010_集計区分_0_材料費_1_労務費_2_経費_3_損料_4_市場単価 = CInt(If(i010, 1))
                lstRecRoumuT114.Add(rec)
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' One line from a parameter text "name=value;..." whose names are those of Row_U000_U040 (U000_L002_設計書階層カウントNo,
    ''' U040_A011_名称 ...), or their column part after the table prefix (A011_名称; a U040 column wins over a U000 one of
    ''' the same name). Values that do not convert are left empty.
    ''' </summary>
    Private Shared Function Row_U000_U040_FromPrm(ByVal strLine As String) As Row_U000_U040
        Dim sd As New SkStringData
        Dim rec As New Row_U000_U040
        Dim props = GetType(Row_U000_U040).GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.CanWrite).ToList()
        Dim blnAny As Boolean = False
        For Each strItem As String In Split(strLine, ";")
            Dim intEq As Integer = strItem.IndexOf("="c)
            If intEq < 1 Then Continue For
            Dim strName As String = strItem.Substring(0, intEq).Trim
            Dim strValue As String = strItem.Substring(intEq + 1)
            Dim p As PropertyInfo = props.FirstOrDefault(Function(x) x.Name = strName)
            If p Is Nothing Then p = props.FirstOrDefault(Function(x) x.Name = "U040_" & strName)
            If p Is Nothing Then p = props.FirstOrDefault(Function(x) x.Name = "U000_" & strName)
            If p Is Nothing Then Continue For
            Dim t As Type = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
            Try
                If t Is GetType(String) Then
                    p.SetValue(rec, strValue)
                ElseIf strValue.Trim <> "" Then
                    p.SetValue(rec, Convert.ChangeType(strValue.Trim, t, Globalization.CultureInfo.InvariantCulture))
                End If
                blnAny = True
            Catch ex As FormatException
            Catch ex As OverflowException
            End Try
        Next
        Return If(blnAny, rec, Nothing)
    End Function

    ''' <summary>
    ''' The lines of the order document (発注図書) for the level-unit check: one line per entry of the parameters
    ''' handed over as Pdf明細 (each a parameter text of Row_U000_U040 names, see Row_U000_U040_FromPrm), in key order,
    ''' appended to lst.
    ''' </summary>
    Public Function 階層単位チェックデータ準備_発注図書(ByVal dicPdf明細 As Dictionary(Of String, Object), ByVal lst As List(Of Row_U000_U040)) As List(Of Row_U000_U040)
        If lst Is Nothing Then lst = New List(Of Row_U000_U040)
        If dicPdf明細 Is Nothing Then Return lst
        For Each kv In dicPdf明細
            Dim strLine As String
            Dim dicSub = TryCast(kv.Value, Dictionary(Of String, Object))
            If dicSub IsNot Nothing Then
                strLine = String.Join(";", dicSub.Select(Function(a) a.Key & "=" & CStr(If(a.Value, ""))))
            Else
                strLine = CStr(If(kv.Value, ""))
            End If
            Dim rec = Row_U000_U040_FromPrm(strLine)
            If rec IsNot Nothing Then lst.Add(rec)
        Next
        Return lst
    End Function

    ''' <summary>
    ''' The lines of the estimate result (積算結果) for the level-unit check: one line per text line (CR LF) of the
    ''' 明細 parameter handed over, each a parameter text of Row_U000_U040 names, appended to lst.
    ''' </summary>
    Public Function 階層単位チェックデータ準備_積算結果(ByVal str明細 As String, ByVal lst As List(Of Row_U000_U040)) As List(Of Row_U000_U040)
        If lst Is Nothing Then lst = New List(Of Row_U000_U040)
        For Each strLine As String In Split(If(str明細, ""), vbCrLf)
            If String.IsNullOrWhiteSpace(strLine) Then Continue For
            Dim rec = Row_U000_U040_FromPrm(strLine)
            If rec IsNot Nothing Then lst.Add(rec)
        Next
        Return lst
    End Function

End Class

''' <summary>
''' Sheet names by 工事名 for a split (点在) estimate: when the pattern's 定義情報 says 工事の点在=する and
''' 工事の点在Excelシート名=工事名 (h2_innsatu_ExecelOutPut.Kaishi), the sheets named "<テンプレート名>【工事N】"
''' (the naming of Innsatu_View_Excel's sheet sort) take the name of their work, _dic定数("点在設計_工事名_N").
''' </summary>
Partial Class h2_innsatu_ExecelOutPut

    ''' <summary>
    ''' Old sheet name -> new sheet name for every sheet of lstSheetName that carries "【工事N】" and whose work N has
    ''' a name in dic定数 ("点在設計_工事名_N"). The new name passes AdjustExcelSheet工事名. A name already in the
    ''' book or already handed out is not given twice: that sheet keeps its name (no entry).
    ''' </summary>
    Public Shared Function CheckAndCreate工事名ExcelSheetNameDictionary(ByVal lstSheetName As List(Of String),
                                                                    ByVal dic定数 As Dictionary(Of String, Object)) As Dictionary(Of String, String)
        Dim dicResult As New Dictionary(Of String, String)
        If lstSheetName Is Nothing OrElse dic定数 Is Nothing Then Return dicResult
        Dim used As New HashSet(Of String)(lstSheetName, StringComparer.OrdinalIgnoreCase)
        Dim rx As New System.Text.RegularExpressions.Regex("【工事(\d+)】")
        For Each strSheetName As String In lstSheetName
            If strSheetName Is Nothing OrElse dicResult.ContainsKey(strSheetName) Then Continue For
            Dim m = rx.Match(strSheetName)
            If Not m.Success Then Continue For
            Dim strKey As String = "点在設計_工事名_" & m.Groups(1).Value
            If Not dic定数.ContainsKey(strKey) OrElse dic定数(strKey) Is Nothing Then Continue For
            Dim strNewName As String = AdjustExcelSheet工事名(CStr(dic定数(strKey)))
            If strNewName = "" OrElse used.Contains(strNewName) Then Continue For
            dicResult.Add(strSheetName, strNewName)
            used.Add(strNewName)
        Next
        Return dicResult
    End Function

    ''' <summary>Renames the form's sheets (FpSpread1) by CheckAndCreate工事名ExcelSheetNameDictionary; other sheets keep their names.</summary>
    Private Sub Set工事名ToExcelSheetName()
        Dim lstSheetName As New List(Of String)
        For Each sheet As FarPoint.Win.Spread.SheetView In FpSpread1.Sheets
            lstSheetName.Add(sheet.SheetName)
        Next
        Dim dicName = CheckAndCreate工事名ExcelSheetNameDictionary(lstSheetName, _dic定数)
        For Each sheet As FarPoint.Win.Spread.SheetView In FpSpread1.Sheets
            If dicName.ContainsKey(sheet.SheetName) Then sheet.SheetName = dicName(sheet.SheetName)
        Next
    End Sub

End Class

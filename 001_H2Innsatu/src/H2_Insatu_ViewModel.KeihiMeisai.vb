Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model

''' <summary>
''' Members of H2_Insatu_ViewModel that its pieces call and no file held: the expense-detail settings of a template
''' applied to the table list, the comparison mark of a tree node, and the cell writes of the Excel output array.
''' </summary>
Partial Public Class H2_Insatu_ViewModel

    ''' <summary>
    ''' Applies a template's 経費明細情報 to the expense-detail rows (明細種別 "経費明細") of lstZenhyoList. The text
    ''' holds one record per "[改行]", each "項目名=..;出力=..;明細種別=..;階層の深さ=..;コード_編集=..;名称編集=..;
    ''' 規格編集=..;数量編集=..;単位編集=..;出力順=.." (the H2_HiroshimaUtiwake / H2_Insatu.HiroshimaTemplate builders); a row takes the
    ''' record whose 項目名 is its key名称. Rows without a record keep their values.
    ''' </summary>
    Public Function ZenhyoList_KeihiMeisai_Set(ByRef GcSS_00 As GcSpreadGrid,
                                               ByVal 経費明細情報 As String,
                                               ByRef lstZenhyoList As List(Of ZenhyoList),
                                               ByVal 定義情報 As String,
                                               ByRef lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                               ByVal dic定数 As Dictionary(Of String, Object)) As Boolean
        Try
            If lstZenhyoList Is Nothing OrElse String.IsNullOrWhiteSpace(経費明細情報) Then Return True
            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            Dim dicRec As New Dictionary(Of String, String)
            For Each strRec As String In Split(経費明細情報, "[改行]")
                Dim str項目名 As String = sd.PrmGet(strRec, "項目名")
                If String.IsNullOrEmpty(str項目名) Then Continue For
                dicRec(str項目名) = strRec
            Next
            For Each rec As ZenhyoList In lstZenhyoList
                If rec.明細種別 <> "経費明細" Then Continue For
                Dim strRec As String = Nothing
                If Not dicRec.TryGetValue(If(rec.key名称, ""), strRec) AndAlso
                   Not dicRec.TryGetValue(Trim(If(rec.key名称, "")), strRec) Then Continue For
                Dim str出力 As String = sd.PrmGet(strRec, "出力")
                If str出力 <> "" Then rec.出力 = CBool(str出力)
                rec.コード_編集 = sd.PrmGet(strRec, "コード_編集")
                rec.名称編集 = sd.PrmGet(strRec, "名称編集")
                rec.規格編集 = sd.PrmGet(strRec, "規格編集")
                rec.数量編集 = sd.PrmGet(strRec, "数量編集")
                rec.単位編集 = sd.PrmGet(strRec, "単位編集")
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The comparison result of one tree node for TreeViewItem_Dic_Sub: the number of items the design-document
    ''' comparison marked as different in its Item text ("項目=×:a⇔b", 設計書比較_先_sub_相違箇所); 0 when none.
    ''' </summary>
    Public Function TreeViewItem_Dic_Sub_相違明細検索_相違チェック(ByVal recTreeView_Model As TreeView_Model) As Integer
        If recTreeView_Model Is Nothing OrElse String.IsNullOrEmpty(recTreeView_Model.Item) Then Return 0
        Dim intCount As Integer = 0
        Dim intPos As Integer = recTreeView_Model.Item.IndexOf("=×")
        While intPos > -1
            intCount += 1
            intPos = recTreeView_Model.Item.IndexOf("=×", intPos + 2)
        End While
        Return intCount
    End Function

    ''' <summary>Puts one item's value into the output array at its RowTop/Col (1-based); the caller checked the bounds.</summary>
    Private Sub Excel配列に値を登録(ByRef data As Object, ByVal item As String, ByVal strWrite As String,
                                ByVal intRowTop As Integer, ByVal intCol As Integer, ByVal dic定数 As Dictionary(Of String, Object))
        data(intRowTop - 1, intCol - 1) = strWrite
    End Sub

    ''' <summary>
    ''' Writes the page-number items (フィールド名 "ページ番号") last, so that no other item written to the same cell
    ''' covers them. Items outside the array are skipped.
    ''' </summary>
    Private Sub Execlページ番号処理(ByRef data As Object, ByVal strKomokuArray As IEnumerable(Of String))
        If data Is Nothing OrElse strKomokuArray Is Nothing Then Exit Sub
        Dim ks As New SkClasses.Common.SkStringMath.SkStringData
        For Each item As String In strKomokuArray
            If ks.PrmGet(item, "フィールド名", "[;]") <> "ページ番号" Then Continue For
            Dim strRowTop As String = ks.PrmGet(item, "RowTop", "[;]")
            Dim strCol As String = ks.PrmGet(item, "Col", "[;]")
            If Not IsNumeric(strRowTop) OrElse Not IsNumeric(strCol) Then Continue For
            Dim r As Integer = CInt(strRowTop) - 1
            Dim c As Integer = CInt(strCol) - 1
            If r < 0 OrElse c < 0 OrElse r > data.GetUpperBound(0) OrElse c > data.GetUpperBound(1) Then Continue For
            data(r, c) = ks.PrmGet(item, "値", "[;]")
        Next
    End Sub

    ''' <summary>
    ''' Deletes the text files a template's page data was saved to (H2_Insatu's work folder gstrWorkExcelFileFullPath:
    ''' "<ID>.txt", "複数単価表ページ番号_<ID>.txt", "調整ページ番号_<ID>.txt", "調整行高さ_<ID>.txt"), where they exist.
    ''' </summary>
    Public Sub dicPageKomokuAll_テキスト削除(ByVal strテンプレートID As String)
        For Each strPrefix As String In {"", "複数単価表ページ番号_", "調整ページ番号_", "調整行高さ_"}
            Dim strPath As String = IO.Path.Combine(H2_Insatu.gstrWorkExcelFileFullPath, strPrefix & strテンプレートID & ".txt")
            If IO.File.Exists(strPath) Then IO.File.Delete(strPath)
        Next
    End Sub

    ''' <summary>
    ''' Saves the finished workbook to strPath (the work file d.最終エクセル出力 goes on to show) without Excel's
    ''' overwrite question. Closing the book and quitting Excel are left to the caller.
    ''' </summary>
    Public Sub ExcelClose(ByVal oXls As Object, ByVal oBook As Object, ByVal strPath As String)
        oXls.DisplayAlerts = False
        Try
            oBook.SaveAs(strPath)
        Finally
            oXls.DisplayAlerts = True
        End Try
    End Sub

    ''' <summary>
    ''' Reads the edited expense-detail rows of the table list GcSS_00 back into the template (the reverse of
    ''' ZenhyoList_KeihiMeisai_Set): each "[改行]" record of recTemplateProperty.経費明細情報 whose 項目名 is the key名称 of a
    ''' 経費明細 row takes that row's 出力 and edited texts; other records stay as they are. The 経費明細表示順機能 flag is
    ''' kept as strPRM. The text also goes to the pattern's entry of the template (Objパターン(テンプレートID)("経費明細情報")),
    ''' which the caller then stores.
    ''' </summary>
    Public Function ZenhyoList_KeihiMeisai_Get(ByVal strPRM As String, ByRef GcSS_00 As GcSpreadGrid,
                                               ByRef recTemplateProperty As TemplateProperty,
                                               ByRef Objパターン As Dictionary(Of String, Object),
                                               ByVal dic定数 As Dictionary(Of String, Object)) As Boolean
        Try
            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            Dim dicRow As New Dictionary(Of String, Integer)
            For i As Integer = 0 To GcSS_00.RowCount - 1
                If CStr(GcSS_00(i, "明細種別").Value) <> "経費明細" Then Continue For
                Dim strKey As String = Trim(CStr(GcSS_00(i, "key名称").Value))
                If strKey <> "" AndAlso Not dicRow.ContainsKey(strKey) Then dicRow.Add(strKey, i)
            Next

            Dim lstRec As New List(Of String)
            For Each strRec As String In Split(If(recTemplateProperty.経費明細情報, ""), "[改行]")
                Dim str項目名 As String = Trim(sd.PrmGet(strRec, "項目名"))
                If dicRow.ContainsKey(str項目名) Then
                    Dim i As Integer = dicRow(str項目名)
                    strRec = sd.PrmSet(strRec, "出力=" & CStr(GcSS_00(i, "出力").Value))
                    For Each strCol As String In {"コード_編集", "名称編集", "規格編集", "数量編集", "単位編集"}
                        strRec = sd.PrmSet(strRec, strCol & "=" & CStr(GcSS_00(i, strCol).Value))
                    Next
                End If
                lstRec.Add(strRec)
            Next
            Dim str経費明細情報 As String = String.Join("[改行]", lstRec)
            str経費明細情報 = sd.PrmSet(str経費明細情報, "経費明細表示順機能=" & strPRM)
            recTemplateProperty.経費明細情報 = str経費明細情報

            If Objパターン IsNot Nothing AndAlso Objパターン.ContainsKey(recTemplateProperty.テンプレートID) Then
                Dim dicTemplate = TryCast(Objパターン(recTemplateProperty.テンプレートID), Dictionary(Of String, Object))
                If dicTemplate IsNot Nothing Then dicTemplate("経費明細情報") = str経費明細情報
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

End Class

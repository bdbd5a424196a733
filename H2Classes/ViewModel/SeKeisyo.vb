Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' Output keys of a design document (設計書) for the printing part: the list of its lines (MakeHyoList), the
    ''' lines chosen in the table-list grid (MakeDicItiran) and, from those, the per-line hierarchy entries and the
    ''' tables with the lines each holds (MakeKaiso). Every dictionary is keyed by the line's index in the line list
    ''' (lstU000_U040_Kijyun); a value is a parameter string "階層の深さ=..;設計番号=..;明細種別=..;親レコードID=..;
    ''' カウントID=..;レベル名称=..". 階層の深さ is 0 for a line directly under a root (1x 直工 of design number x+1,
    ''' 2x 共通費 = 経費明細, 3x 経費); 親レコードID is the parent line's index, or the root number for a top line.
    ''' </summary>
    Public Class SeKeisyo

        ''' <summary>
        ''' The depth of line i: the number of steps from its 設計書階層カウントNo up the parent numbers to a root number
        ''' (below 100); intRoot gets that root. A root line itself has depth 0, a line directly under a root 1.
        ''' </summary>
        Public Shared Function LineDepth(ByVal lst As List(Of Row_U000_U040), ByVal dicIdx As Dictionary(Of Integer, Integer),
                                         ByVal i As Integer, ByRef intRoot As Integer) As Integer
            Dim intDepth As Integer = 0
            Dim intCur As Integer = lst(i).U000_L002_設計書階層カウントNo.GetValueOrDefault
            Dim intParent As Integer = lst(i).U000_L004_設計書階層親No.GetValueOrDefault
            While intCur >= 100 AndAlso intDepth < 1000
                intDepth += 1
                intCur = intParent
                intParent = If(dicIdx.ContainsKey(intCur), lst(dicIdx(intCur)).U000_L004_設計書階層親No.GetValueOrDefault, 0)
            End While
            intRoot = intCur
            Return intDepth
        End Function

        ''' <summary>The index of each line by its 設計書階層カウントNo (the first line of a number).</summary>
        Public Shared Function IndexByCount(ByVal lst As List(Of Row_U000_U040)) As Dictionary(Of Integer, Integer)
            Dim dicIdx As New Dictionary(Of Integer, Integer)
            For i As Integer = 0 To lst.Count - 1
                Dim no = lst(i).U000_L002_設計書階層カウントNo
                If no.HasValue AndAlso Not dicIdx.ContainsKey(no.Value) Then dicIdx.Add(no.Value, i)
            Next
            Return dicIdx
        End Function

        ''' <summary>The 明細種別 of the lines under a root number: 1x 直工積上, 2x 経費明細 (共通費), 3x 経費積上.</summary>
        Public Shared Function RootKind(ByVal intRoot As Integer) As String
            Select Case intRoot \ 10
                Case 2 : Return "経費明細"
                Case 3 : Return "経費積上"
                Case Else : Return "直工積上"
            End Select
        End Function

        ''' <summary>The design number of a root: x+1 for 1x, 50 for the 共通費 (2x), 31 for the 経費 (3x), else 0.</summary>
        Public Shared Function RootSekkeiNo(ByVal intRoot As Integer) As Integer
            Select Case intRoot \ 10
                Case 1 : Return intRoot Mod 10 + 1
                Case 2 : Return 50
                Case 3 : Return 31
                Case Else : Return 0
            End Select
        End Function

        ''' <summary>The entry of one line (see the class).</summary>
        Private Shared Function LineEntry(ByVal lst As List(Of Row_U000_U040), ByVal dicIdx As Dictionary(Of Integer, Integer), ByVal i As Integer) As String
            Dim r As Row_U000_U040 = lst(i)
            Dim intRoot As Integer
            Dim intDepth As Integer = LineDepth(lst, dicIdx, i, intRoot)
            Dim intParent As Integer = r.U000_L004_設計書階層親No.GetValueOrDefault
            Dim strParent As String = If(dicIdx.ContainsKey(intParent), dicIdx(intParent).ToString, intParent.ToString)
            Dim sd As New SkStringData
            Return "階層の深さ=" & intDepth.ToString & ";設計番号=" & RootSekkeiNo(intRoot).ToString & ";明細種別=" & RootKind(intRoot) &
                   ";親レコードID=" & strParent & ";カウントID=" & r.U000_L002_設計書階層カウントNo.GetValueOrDefault.ToString &
                   ";明細種類=" & sd.PrmGet(r.U040_M900_M_予備2, "明細種類") & ";レベル名称=" & If(r.U040_A011_名称, "")
        End Function

        ''' <summary>
        ''' Every line of the design document into dicHyo; unless blnMode is set only lines whose 区分 is one of A/B/C/I
        ''' (the table lines, no base-price lines).
        ''' </summary>
        Public Function MakeHyoList(ByVal blnMode As Boolean, ByRef dicHyo As Dictionary(Of Decimal, String),
                                    ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                    ByVal dic定数 As Dictionary(Of String, Object)) As Boolean
            Try
                If dicHyo Is Nothing Then dicHyo = New Dictionary(Of Decimal, String)
                If lstU000_U040_Kijyun Is Nothing Then Return True
                Dim dicIdx = IndexByCount(lstU000_U040_Kijyun)
                For i As Integer = 0 To lstU000_U040_Kijyun.Count - 1
                    If Not lstU000_U040_Kijyun(i).U000_L002_設計書階層カウントNo.HasValue Then Continue For
                    If Not blnMode AndAlso Not "ABCI".Contains(If(lstU000_U040_Kijyun(i).U040_A006_区分, "").Trim) Then Continue For
                    dicHyo(i) = LineEntry(lstU000_U040_Kijyun, dicIdx, i)
                Next
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The lines chosen for output in the table-list grid (column 出力 set; レコードID is the line index, several
        ''' comma-separated IDs name the first) into dicItiran, with the grid's page numbers and edited texts. With
        ''' 経費明細金額0円行の出力=出力しない in str定義情報, 経費明細 lines whose 金額 is 0 are left out. dicL002_L003 gives the
        ''' compared document's line (対象レコードID, -1 when none) when lstU000_U040_Taisyo holds lines.
        ''' </summary>
        Public Function MakeDicItiran(ByRef dicItiran As Dictionary(Of Decimal, String),
                                      ByVal gcSS As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
                                      ByVal str定義情報 As String,
                                      ByVal dicL002_L003 As Dictionary(Of Integer, Integer),
                                      ByVal lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                      ByVal dic定数 As Dictionary(Of String, Object)) As Boolean
            Try
                If dicItiran Is Nothing Then dicItiran = New Dictionary(Of Decimal, String)
                dicItiran.Clear()
                Dim sd As New SkStringData
                Dim bln0円除外 As Boolean = sd.PrmGet(If(str定義情報, ""), "経費明細金額0円行の出力") = "出力しない"
                For i As Integer = 0 To gcSS.RowCount - 1
                    Dim strRec As String = CStr(If(gcSS.Cells(i, "レコードID").Value, ""))
                    Dim intRec As Integer
                    If Not Integer.TryParse(Split(strRec, ",")(0), intRec) OrElse intRec < 0 Then Continue For
                    Dim obj出力 As Object = gcSS.Cells(i, "出力").Value
                    If obj出力 IsNot Nothing AndAlso Not CBool(obj出力) Then Continue For
                    Dim str明細種別 As String = CStr(If(gcSS.Cells(i, "明細種別").Value, ""))
                    Dim dec金額 As Decimal = 0
                    Decimal.TryParse(CStr(If(gcSS.Cells(i, "金額").Value, "0")), dec金額)
                    If bln0円除外 AndAlso str明細種別 = "経費明細" AndAlso dec金額 = 0 Then Continue For
                    If dicItiran.ContainsKey(intRec) Then Continue For

                    Dim strVal As String = "階層の深さ=" & CStr(If(gcSS.Cells(i, "レベル").Value, "")) & ";明細種別=" & str明細種別 &
                                           ";設計番号=" & CStr(If(gcSS.Cells(i, "設計番号").Value, "")) &
                                           ";カウントID=" & CStr(If(gcSS.Cells(i, "ID").Value, "")) &
                                           ";ページ番号=" & CStr(If(gcSS.Cells(i, "ページ番号").Value, "")) &
                                           ";表示ページ番号=" & CStr(If(gcSS.Cells(i, "表示ページ番号").Value, "")) &
                                           ";累積ページ番号=" & CStr(If(gcSS.Cells(i, "累積ページ番号").Value, ""))
                    For Each strCol As String In {"コード_編集", "名称編集", "規格編集", "数量編集", "単位編集"}
                        strVal &= ";" & strCol & "=" & CStr(If(gcSS.Cells(i, strCol).Value, ""))
                    Next
                    If lstU000_U040_Taisyo IsNot Nothing AndAlso lstU000_U040_Taisyo.Count > 0 AndAlso dicL002_L003 IsNot Nothing Then
                        strVal &= ";対象レコードID=" & If(dicL002_L003.ContainsKey(intRec), dicL002_L003(intRec), -1).ToString
                    End If
                    dicItiran.Add(intRec, strVal)
                Next

                ' 親レコードID: the nearest chosen line above (by the grid's ParentID chain), else the root number.
                Dim dicIDRec As New Dictionary(Of String, Integer)
                Dim dicParent As New Dictionary(Of Integer, String)
                For i As Integer = 0 To gcSS.RowCount - 1
                    Dim intRec As Integer
                    If Not Integer.TryParse(Split(CStr(If(gcSS.Cells(i, "レコードID").Value, "")), ",")(0), intRec) Then Continue For
                    Dim strID As String = CStr(If(gcSS.Cells(i, "ID").Value, ""))
                    If intRec >= 0 AndAlso Not dicIDRec.ContainsKey(strID) Then dicIDRec.Add(strID, intRec)
                    If intRec >= 0 AndAlso Not dicParent.ContainsKey(intRec) Then dicParent.Add(intRec, CStr(If(gcSS.Cells(i, "ParentID").Value, "")))
                Next
                For Each key As Decimal In dicItiran.Keys.ToList()
                    Dim strParent As String = If(dicParent.ContainsKey(CInt(key)), dicParent(CInt(key)), "")
                    Dim intGuard As Integer = 0
                    While dicIDRec.ContainsKey(strParent) AndAlso Not dicItiran.ContainsKey(dicIDRec(strParent)) AndAlso intGuard < 1000
                        strParent = If(dicParent.ContainsKey(dicIDRec(strParent)), dicParent(dicIDRec(strParent)), "")
                        intGuard += 1
                    End While
                    Dim strOya As String = If(dicIDRec.ContainsKey(strParent), dicIDRec(strParent).ToString, strParent)
                    dicItiran(key) = sd.PrmSet(dicItiran(key), "親レコードID=" & strOya)
                Next
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' From the chosen lines (dicItiran): dicKaiso gets each line at depth intKaisoStart or deeper with its
        ''' レベル名称 (and 最終階層=True when no chosen line hangs below it); dicHyo gets, for each chosen line that holds
        ''' chosen lines, "明細レコード番号=a:b:..;明細数=n" in line order. The keys are built alike for every report kind
        ''' (int帳票種類) and tree mode (blnMode). Returns False when a key is no line index.
        ''' </summary>
        Public Function MakeKaiso(ByVal blnMode As Boolean,
                                  ByRef dicKaiso As Dictionary(Of Decimal, String),
                                  ByRef dicHyo As Dictionary(Of Decimal, String),
                                  ByVal dicItiran As Dictionary(Of Decimal, String),
                                  ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                  ByVal intKaisoStart As Integer,
                                  ByVal int帳票種類 As Integer,
                                  ByVal dic定数 As Dictionary(Of String, Object)) As Boolean
            Try
                If dicKaiso Is Nothing Then dicKaiso = New Dictionary(Of Decimal, String)
                If dicHyo Is Nothing Then dicHyo = New Dictionary(Of Decimal, String)
                If dicItiran Is Nothing Then Return True
                Dim sd As New SkStringData
                Dim dicChildren As New Dictionary(Of String, List(Of Decimal))
                For Each kv In dicItiran.OrderBy(Function(a) a.Key)
                    Dim strOya As String = sd.PrmGet(kv.Value, "親レコードID")
                    If Not dicChildren.ContainsKey(strOya) Then dicChildren.Add(strOya, New List(Of Decimal))
                    dicChildren(strOya).Add(kv.Key)
                Next
                For Each kv In dicItiran.OrderBy(Function(a) a.Key)
                    If kv.Key < 0 OrElse kv.Key >= lstU000_U040_Kijyun.Count Then Return False
                    Dim rec As Row_U000_U040 = lstU000_U040_Kijyun(CInt(kv.Key))
                    Dim intDepth As Integer
                    If Integer.TryParse(sd.PrmGet(kv.Value, "階層の深さ").Trim, intDepth) AndAlso intDepth < intKaisoStart Then Continue For
                    Dim strVal As String = kv.Value
                    If sd.PrmGet(strVal, "レベル名称") = "" Then strVal = sd.PrmSet(strVal, "レベル名称=" & If(rec.U040_A011_名称, ""))
                    If sd.PrmGet(strVal, "明細種類") = "" Then strVal = sd.PrmSet(strVal, "明細種類=" & sd.PrmGet(rec.U040_M900_M_予備2, "明細種類"))
                    Dim strKey As String = CInt(kv.Key).ToString
                    strVal = sd.PrmSet(strVal, "最終階層=" & (Not dicChildren.ContainsKey(strKey)).ToString)
                    dicKaiso(kv.Key) = strVal
                    If dicChildren.ContainsKey(strKey) Then
                        dicHyo(kv.Key) = "明細レコード番号=" & String.Join(":", dicChildren(strKey).Select(Function(a) CInt(a).ToString)) &
                                         ";明細数=" & dicChildren(strKey).Count.ToString
                    End If
                Next
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

    End Class

End Namespace

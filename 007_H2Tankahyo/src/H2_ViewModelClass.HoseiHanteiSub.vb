Option Strict Off
Option Explicit On

Imports SkClasses.Common.SkStringMath

''' <summary>
''' Correction (補正/割増) look-ups of H2_ViewModelClass that its callers use and no file held. The corrections a
''' detail row takes are the M900 parameters of its T040 row whose names are among gstr補正区分文字列
''' (生ｺﾝ小型車割増, 賃料補正, 損率補正, 施工量補正, タイヤ損耗費 ...).
''' </summary>
Partial Public Class H2_ViewModelClass

    ''' <summary>The correction names gstr補正区分文字列 lists, plus the plain surcharge names the rows use.</summary>
    Private Function 補正名一覧() As List(Of String)
        Dim lst As New List(Of String)
        Dim str As String = If(H2_SP_Yobidashi.gstr補正区分文字列, "")
        For Each s In Split(Replace(str, "　", " "), " ")
            If s.Trim <> "" AndAlso Not lst.Contains(s.Trim) Then lst.Add(s.Trim)
        Next
        For Each s In New String() {"夜間割増", "小型車割増", "冬季割増", "山岳割増", "１日未満補正"}
            If Not lst.Contains(s) Then lst.Add(s)
        Next
        Return lst
    End Function

    ''' <summary>The M900 of the T040 row that has this SP category and base code ("" when none).</summary>
    Private Function 補正対象M900(ByVal strSPKubun As String, ByVal strSPKijyun_Code As String) As String
        Dim sd As New SkStringData
        For Each kvp In H2_SP_Yobidashi.gdicT040
            Dim m900 As String = sd.PrmGet(kvp.Value, "M900", vbTab)
            If m900 = "" Then Continue For
            Dim blnCode As Boolean = String.IsNullOrWhiteSpace(strSPKijyun_Code) OrElse sd.PrmGet(m900, "SPKijyun_Code") = strSPKijyun_Code
            Dim blnKubun As Boolean = String.IsNullOrWhiteSpace(strSPKubun) OrElse String.Equals(sd.PrmGet(m900, "SPKubun"), strSPKubun, StringComparison.OrdinalIgnoreCase)
            If String.IsNullOrWhiteSpace(strSPKijyun_Code) AndAlso String.IsNullOrWhiteSpace(strSPKubun) Then Return ""
            If blnCode AndAlso blnKubun Then Return m900
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Which of the asked corrections apply to the detail row of this SP category and base code. strHosei names the
    ''' corrections asked for (space/comma separated; a bare "割増" asks for every surcharge), or is a price formula
    ''' whose correction names are asked for. Returns the applicable names joined by ","; str補正名 and
    ''' str変更後略称 get the same list, str適用範囲 and str変更後工種 the row's value of the first one (e.g. タイヤ損耗費
    ''' "4t級", which H2_SP_Keisan.GetKisoTanka_New reads as the class).
    ''' </summary>
    Public Function Hosei_Hantei_Sub(ByVal strHosei As String, ByRef str補正名 As String, ByRef str適用範囲 As String,
                                     ByVal strSPKubun As String, ByVal strSPKijyun_Code As String,
                                     ByVal dic設定 As Dictionary(Of String, Object),
                                     ByRef str変更後工種 As String, ByRef str変更後略称 As String) As String
        Dim sd As New SkStringData
        Dim strAsk As String = If(strHosei, "")
        Dim m900 As String = 補正対象M900(strSPKubun, strSPKijyun_Code)
        Dim lstHit As New List(Of String)
        Dim strFirst As String = ""
        For Each name In 補正名一覧()
            Dim blnAsk As Boolean = strAsk.Contains(name)
            If Not blnAsk AndAlso name.Contains("割増") Then
                For Each w In Split(Replace(Replace(strAsk, "　", " "), ",", " "), " ")
                    If w.Trim = "割増" Then blnAsk = True
                Next
            End If
            If Not blnAsk Then Continue For
            If m900 = "" OrElse Not m900.Contains(name & "=") Then Continue For
            lstHit.Add(name)
            If strFirst = "" Then strFirst = sd.PrmGet(m900, name)
        Next
        Dim strResult As String = String.Join(",", lstHit)
        str補正名 = strResult
        str適用範囲 = strFirst
        str変更後工種 = strFirst
        str変更後略称 = strResult
        Return strResult
    End Function

    ''' <summary>
    ''' The surcharge names a condition row implies: for a row about ready-mixed concrete (生ｺﾝ/ｺﾝｸﾘｰﾄ) whose choice is
    ''' not "なし", the 生ｺﾝ surcharges the table's rows carry, joined by ",". strBiko/strJyoken get the row's title and
    ''' choice. "" when the row implies none.
    ''' </summary>
    Public Function Hosei_Hantei_条件_Sub(ByVal strTitle As String, ByVal str選択条件 As String, ByVal dic設定 As Dictionary(Of String, Object),
                                        ByVal str条件_発注者 As String, ByRef strBiko As String, ByRef strJyoken As String) As String
        strBiko = If(strTitle, "")
        strJyoken = If(str選択条件, "")
        If String.IsNullOrWhiteSpace(strTitle) Then Return ""
        If Not (strTitle.Contains("生ｺﾝ") OrElse strTitle.Contains("ｺﾝｸﾘｰﾄ") OrElse strTitle.Contains("コンクリート")) Then Return ""
        If strJyoken.Contains("なし") OrElse strJyoken.Contains("無し") Then Return ""
        Dim sd As New SkStringData
        Dim lst As New List(Of String)
        For Each kvp In H2_SP_Yobidashi.gdicT040
            Dim m900 As String = sd.PrmGet(kvp.Value, "M900", vbTab)
            For Each name In 補正名一覧()
                If name.StartsWith("生ｺﾝ") AndAlso name.Contains("割増") AndAlso m900.Contains(name & "=") AndAlso Not lst.Contains(name) Then lst.Add(name)
            Next
        Next
        Return String.Join(",", lst)
    End Function

    ''' <summary>Asks for the multiplier of the rental-loss correction (損料乗算値); the current value when cancelled or not a number.</summary>
    Public Function Get損料乗算値入力(ByVal dec損料乗算値 As Decimal) As Decimal
        Dim str As String = Microsoft.VisualBasic.Interaction.InputBox("損料の乗算値を入力してください。", "損料乗算値入力", dec損料乗算値.ToString)
        If IsNumeric(str) Then Return CDec(str)
        Return dec損料乗算値
    End Function

    ''' <summary>
    ''' Writes an automatic surcharge back to detail row str行 (0-based) and its T040 row: the parameters (M900), the
    ''' corrected spec, the price formula (M014) and the aggregated/current prices (C011/C014).
    ''' </summary>
    Public Sub set自動割増等設定_T040_sub(ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByVal str行 As String, ByVal strM900 As String,
                                      ByVal str補正規格 As String, ByVal str単価計算式 As String, ByVal dec集計単価 As Decimal,
                                      ByVal dec現在の価格 As Decimal, ByVal str現単価 As String)
        If Not IsNumeric(str行) Then Exit Sub
        Dim int行 As Integer = CInt(str行)
        Dim sd As New SkStringData
        Dim strKey As String = "T040_" & (int行 + 1).ToString
        If H2_SP_Yobidashi.gdicT040.ContainsKey(strKey) Then
            Dim strRec As String = H2_SP_Yobidashi.gdicT040(strKey)
            strRec = sd.PrmSet(strRec, "M900=" & strM900, vbTab)
            If str補正規格 <> "" Then strRec = sd.PrmSet(strRec, "A012=" & str補正規格, vbTab)
            If str単価計算式 <> "" Then strRec = sd.PrmSet(strRec, "M014=" & str単価計算式, vbTab)
            strRec = sd.PrmSet(strRec, "C011=" & dec集計単価.ToString, vbTab)
            strRec = sd.PrmSet(strRec, "C014=" & dec現在の価格.ToString, vbTab)
            H2_SP_Yobidashi.gdicT040(strKey) = strRec
        End If
        If lstTankahyoMeisai Is Nothing OrElse int行 < 0 OrElse int行 >= lstTankahyoMeisai.Count Then Exit Sub
        Dim m = lstTankahyoMeisai(int行)
        m.M900 = strM900
        If str補正規格 <> "" Then m.規格 = str補正規格
        If str単価計算式 <> "" Then m.M014 = str単価計算式
        m.単価 = dec集計単価
        m.C014 = dec現在の価格
    End Sub

    ''' <summary>Carries the row's management-cost class (管理費区分 of its current M900) into the edited M900.</summary>
    Public Function Henko_Tnkahyo_M900_KanrihiKubunSet(ByVal strT040Rec As String, ByVal strM900 As String) As String
        Dim sd As New SkStringData
        Dim strOld As String = sd.PrmGet(strT040Rec, "M900", vbTab)
        If strOld.Contains("管理費区分=") Then
            strM900 = sd.PrmSet(strM900, "管理費区分=" & sd.PrmGet(strOld, "管理費区分"))
        End If
        Return strM900
    End Function

    ''' <summary>The correction the base code takes (the first correction name in its T040 row's M900), "" when none.</summary>
    Public Function 補正対象コード判定(ByVal strCode As String) As String
        Dim m900 As String = 補正対象M900("", strCode)
        If m900 = "" Then Return ""
        For Each name In 補正名一覧()
            If m900.Contains(name & "=") Then Return name
        Next
        Return ""
    End Function

    ''' <summary>The rental correction (賃料補正) value the base code's row carries, "" when it takes none.</summary>
    Public Function Hosei賃料_hantei(ByVal strSPKijyun_Code As String) As String
        Dim m900 As String = 補正対象M900("", strSPKijyun_Code)
        If Not m900.Contains("賃料補正=") Then Return ""
        Return New SkStringData().PrmGet(m900, "賃料補正")
    End Function

    ''' <summary>
    ''' True when the setting area (エリア分類) is in use: the parameter-center setting key's "機能使用フラグ"
    ''' in gdic設定 reads 表示する/使用する, e.g. 明細ユーザー_経費率対象_管理費区分 → 経費率対象設定/管理費区分設定.
    ''' </summary>
    Public Function エリア分類(ByVal strArea As String) As Boolean
        Dim dic = H2_SP_Yobidashi.gdic設定
        If dic Is Nothing OrElse String.IsNullOrWhiteSpace(strArea) Then Return False
        For Each part In Split(strArea, "_")
            For Each kvp In dic
                If kvp.Key.Contains(part) AndAlso kvp.Key.EndsWith("機能使用フラグ") Then
                    Dim v As String = If(kvp.Value Is Nothing, "", kvp.Value.ToString)
                    If v = "表示する" OrElse v = "使用する" OrElse v = "1" Then Return True
                End If
            Next
        Next
        Return False
    End Function

End Class

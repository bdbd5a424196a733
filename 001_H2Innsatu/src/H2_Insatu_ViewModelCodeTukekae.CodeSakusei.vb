' Chooses and writes codes for rows of a Row_U000_U040 list while codes are being reassigned.
' CodeDouituCheck decides whether a row borrows its code from a linked row or from rows sharing
' its detail ID. It records that source in dicHyoWork through CodeLinkCheck and CodeDouitu.
' TukekaeZenkaiCodeCheck finds a matching earlier record, TukekaeCoDeSakusei and ABCCode build new
' numbered codes, and CodeHesyuuUpdate writes the resulting code string, "戻す" marker or tab into a
' row and flags it as changed. The dictionaries passed in are shared between calls: counters in
' dicHyoNo and entries in dicHyoWork grow as rows are handled, so the processing order decides
' which numbers and sources each row gets.
Imports System.ComponentModel
Imports System.Linq
Imports MessageBox = System.Windows.MessageBox

Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath

Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2.Innsatu.H2_Insatu

Partial Public Class H2_Insatu_ViewModelCodeTukekae
    Implements INotifyPropertyChanged

    Implements IDisposable

    ''' <summary>
    ''' 同一コードの判断
    ''' </summary>
    ''' <param name="strMode"></param>
    ''' <param name="strCodeDoitu"></param>
    ''' <param name="intReckey"></param>
    ''' <param name="lstU000_U040_Kijyun"></param>
    ''' <param name="dicA004">同一コード・レコードNo</param>
    ''' <param name="dicL005">リンク情報レコードNo</param>
    ''' <returns></returns>
    Public Function CodeDouituCheck(strMode As String, strCodeDoitu As String, intReckey As Integer, _
                                    lstU000_U040_Kijyun As List(Of H2Classes.Model.Row_U000_U040), _
                                    dicA004 As Dictionary(Of String, String), _
                  dicL005 As Dictionary(Of Integer, String), _
                  dicHyoWork As Dictionary(Of Decimal, String), _
                  ByRef dicHyoW As Dictionary(Of Decimal, String), _
                  ByRef dicZenkaiID As Dictionary(Of Integer, Integer), _
                  ByRef intSansyoKey As Integer, _
                  ByRef intLinkF As Integer, dic定数 As Dictionary(Of String, Object)) As Boolean
        ' Returns False when the row at intReckey ends up with an entry in dicHyoWork, such as the
        ' link entry CodeLinkCheck adds. True means no source was recorded here. intLinkF is a
        ' side output, and dicHyoW and dicZenkaiID are only handed on to CodeDouitu.
        Try

            ' And binds tighter than Or, so this reads as (flag "true" and kind not in "ACEI") or
            ' kind in "ACEI". That holds whenever the flag is "true" in any letter case or the
            ' kind matches. "ACEI".Contains is a substring test, so "A", "CE" or "ACEI" all match.
            If LCase(strCodeDoitu) = LCase("True") And "ACEI".Contains(lstU000_U040_Kijyun(intReckey).U040_A006_区分) = False Or "ACEI".Contains(lstU000_U040_Kijyun(intReckey).U040_A006_区分) = True Then
                Dim intGroupNo As Integer = lstU000_U040_Kijyun(intReckey).U000_L005_設計書階引用ID
                ' Link groups are looked up under the plain ID and under the ID plus 1000000. The
                ' offset key is the one TukekaeZenkaiCodeCheck reads.
                If dicL005.ContainsKey(intGroupNo) OrElse dicL005.ContainsKey(intGroupNo + 1000000) Then
                    ' intLinkF is 1 only when the plain key exists and lists at least two record
                    ' numbers, e.g. "4,9". A single entry "4", or only the offset key, gives 0.
                    If Not dicL005.ContainsKey(intGroupNo) OrElse Split(dicL005(intGroupNo), ",").Count <= 1 Then
                        intLinkF = 0
                    Else
                        intLinkF = 1
                    End If
                    ' CodeLinkCheck is called only when the plain key exists, because it indexes
                    ' dicL005(intGroupNo) directly.
                    If dicL005.ContainsKey(intGroupNo) AndAlso CodeLinkCheck(intReckey, intGroupNo, dicHyoWork, dicL005) = False Then
                        MessageBox.Show("linkコードの照合に失敗しました。")
                    End If
                    ' Dictionary is a reference type, so an entry CodeLinkCheck added for this row
                    ' is visible here even though dicHyoWork was passed by value.
                    If dicHyoWork.ContainsKey(intReckey) = True Then
                        Return False
                    End If
                Else
                    intLinkF = 0
                End If
            End If

            ' Rows with the flag on, or with a kind in "ACEI", skip the same-ID matching below.
            If LCase(strCodeDoitu) = LCase("True") Or "ACEI".Contains(lstU000_U040_Kijyun(intReckey).U040_A006_区分) = True Then
                Return True
            End If

            Dim sdt As New SkStringData
            Dim strID As String = lstU000_U040_Kijyun(intReckey).U040_A001_明細ID
            ' Dictionary.ContainsKey throws on a Nothing key, so a missing detail ID is looked up
            ' as "".
            If IsNothing(strID) Then
                strID = ""
            End If
            If dicA004.ContainsKey(strID) Then
                ' dicA004 values are comma-separated record numbers of rows sharing this detail
                ' ID. Matching runs only when there are at least two, e.g. "3,8".
                Dim strArray() As String = Split(dicA004(strID), ",")
                If strArray.Count > 1 Or "ACEI".Contains(lstU000_U040_Kijyun(intReckey).U040_A006_区分) = True Then
                    If CodeDouitu(strMode, intReckey, strArray, dicHyoWork, dicHyoW, dicZenkaiID, lstU000_U040_Kijyun) = False Then
                        MessageBox.Show("同一条件コードの照合に失敗しました。")
                    End If
                    ' As above, False reports that CodeDouitu left an entry for this row in
                    ' dicHyoWork.
                    If dicHyoWork.ContainsKey(intReckey) = True Then
                        Return False
                    End If
                End If

            End If

            Return True
        Catch ex As Exception
            ' Any exception, including an index outside lstU000_U040_Kijyun, is shown, logged to
            ' both logs and reported as False.
            MessageBox.Show("同一コードの判定方法の選択に失敗しました")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
#Region "代替品コード"
    ''' <summary>
    ''' コード欄を更新する
    ''' </summary>
    ''' <param name="lstU000_U040_Kijyun"></param>
    ''' <param name="lstU000_U040_Taisyo"></param>
    ''' <param name="strTenyuryoku">データ入力欄</param>
    ''' <param name="strCode">更新するコード</param>
    ''' <returns></returns>
    Public Function CodeHesyuuUpdate(ByVal strTenyuryoku As String, intKijyunID As Integer, ByRef lstU000_U040_Kijyun As List(Of Row_U000_U040), ByRef lstU000_U040_Taisyo As List(Of Row_U000_U040), strCode As String) As Boolean
        ' strCode is a parameter string naming a source record, "戻す", a tab, or a literal code.
        ' The code goes into the "ｺｰﾄﾞ_編集" parameter of U040_M900_M_予備2; for kinds in "ACEI", the
        ' user ID and detail ID may change too. Each change sets U000_B000_制御 to 1, and False
        ' comes only from the Catch.
        Dim sdt As New SkStringData

        Try

            Dim strCodeEdit As String = ""
            Dim strNewID As String = ""
            Dim strNewUserID As String = ""
            With lstU000_U040_Kijyun(intKijyunID)

                ' A string such as "前回レコードNo=5" from TukekaeZenkaiCodeCheck takes the code and
                ' user ID from record 5 of lstU000_U040_Taisyo. The number is converted to Integer
                ' implicitly, so a non-numeric value lands in the Catch.
                If sdt.PrmGet(strCode, "前回レコードNo") <> "" Then
                    '前回レコードを選択した場合
                    Dim intLink As Integer = sdt.PrmGet(strCode, "前回レコードNo")
                    ' The edited code wins, and the plain "ｺｰﾄﾞ" parameter is the fallback when no
                    ' edited code is stored.
                    strCodeEdit = sdt.PrmGet(lstU000_U040_Taisyo(intLink).U040_M900_M_予備2, "ｺｰﾄﾞ_編集")
                    If strCodeEdit = "" Then
                        strCodeEdit = sdt.PrmGet(lstU000_U040_Taisyo(intLink).U040_M900_M_予備2, "ｺｰﾄﾞ")
                    End If
                    strNewID = lstU000_U040_Taisyo(intLink).U040_A004_ユーザーID
                    strNewUserID = lstU000_U040_Taisyo(intLink).U040_A004_ユーザーID

                ElseIf sdt.PrmGet(strCode, "リンクレコードNo") <> "" Then
                    ' A link record number indexes lstU000_U040_Kijyun, the same list that holds
                    ' the row being edited.
                    Dim intLink As Integer = sdt.PrmGet(strCode, "リンクレコードNo")
                    If intLink < 1000000 Then
                        strCodeEdit = sdt.PrmGet(lstU000_U040_Kijyun(intLink).U040_M900_M_予備2, "ｺｰﾄﾞ_編集")
                        If strCodeEdit = "" Then
                            strCodeEdit = sdt.PrmGet(lstU000_U040_Kijyun(intLink).U040_M900_M_予備2, "ｺｰﾄﾞ")
                        End If
                        strNewID = lstU000_U040_Kijyun(intLink).U040_A004_ユーザーID
                        strNewUserID = lstU000_U040_Kijyun(intLink).U040_A004_ユーザーID
                    Else
                        MessageBox.Show("あり得ない")
                        strCodeEdit = sdt.PrmGet(lstU000_U040_Kijyun(intLink).U040_M900_M_予備2, "ｺｰﾄﾞ_編集")
                        If strCodeEdit = "" Then
                            strCodeEdit = sdt.PrmGet(lstU000_U040_Kijyun(intLink).U040_M900_M_予備2, "ｺｰﾄﾞ")
                        End If
                        strNewID = lstU000_U040_Kijyun(intLink).U040_A004_ユーザーID
                        strNewUserID = lstU000_U040_Kijyun(intLink).U040_A004_ユーザーID
                    End If

                    '2024/02/08 ここから
                ElseIf strCode = "戻す" Then
                    ' "戻す" clears the edited code and keeps the row's own detail ID and user ID,
                    ' so only the code parameter can change.
                    strCodeEdit = ""
                    strNewID = lstU000_U040_Kijyun(intKijyunID).U040_A001_明細ID
                    strNewUserID = lstU000_U040_Kijyun(intKijyunID).U040_A004_ユーザーID
                    '2024/02/08 ここまで
                Else
                    strCodeEdit = strCode

                    ' A tab asks for a blank code: the user ID gets the "空白_" prefix, e.g. "K12"
                    ' becomes "空白_K12", and the detail ID is set to the old user ID. If the prefix
                    ' is already there, both new IDs stay "", and the blank check further down
                    ' skips the ID update, so repeated tabs do not stack prefixes.
                    If strCode = vbTab Then
                        If .U040_A004_ユーザーID.Length > 3 AndAlso .U040_A004_ユーザーID.Substring(0, 3) = "空白_" Then

                        Else
                            strNewUserID = "空白_" & .U040_A004_ユーザーID
                            strNewID = .U040_A004_ユーザーID
                        End If
                    Else
                        ' Any other string is a literal code and becomes both the new detail ID
                        ' and the new user ID.
                        strNewID = strCode
                        strNewUserID = strCode
                    End If
                End If

                ' Writing only on change leaves U000_B000_制御 untouched for rows whose code did not
                ' change.
                If Not sdt.PrmGet(.U040_M900_M_予備2, "ｺｰﾄﾞ_編集") = strCodeEdit Then
                    .U040_M900_M_予備2 = sdt.PrmSet(.U040_M900_M_予備2, "ｺｰﾄﾞ_編集=" & strCodeEdit)
                    .U000_B000_制御 = 1

                End If

                ' Manual entry stops after the code parameter, so typed codes never alter the IDs.
                If strTenyuryoku = "手入力" Then
                    Return True
                End If

                ' The kind is trimmed here, unlike in CodeDouituCheck. A blank new user ID skips
                ' both ID updates.
                If "ACEI".Contains(Trim(.U040_A006_区分)) And Not Trim(strNewUserID) = "" Then

                    If Not .U040_A004_ユーザーID = strNewUserID Then
                        .U040_A004_ユーザーID = strNewUserID
                        .U000_B000_制御 = 1
                    End If

                    If Not .U040_A001_明細ID = strNewID Then
                        .U040_A001_明細ID = strNewID
                        .U000_B000_制御 = 1

                    End If
                End If

            End With
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    Private Function TukekaeCoDeSakusei(intKubun As Integer, recU000_U040_Kijyun As H2Classes.Model.Row_U000_U040, dicZenkaiCode As Dictionary(Of Integer, String), ByRef dicHyoNo As Dictionary(Of String, Integer),
                                                          strFormat_Cyoko_Array() As String, strFormat_Keihi_Array() As String,
                                                          strCheck_Cyoko_Array() As String, strCheck_Keihi_Array() As String,
                                                          intKaishiNo_Cyoko_Array() As Integer, intKaishiNo_Keihi_Array() As Integer,
                                                          intStep_Cyoko_Array() As Integer, intStep_Keihi_Array() As Integer, ByRef strNewCode As String, dic定数 As Dictionary(Of String, Object), strValue As String, intModosuF As Integer, strGasanCode As String) As Boolean

        ' Produces strNewCode for one row. It is "戻す" when intModosuF is 1, "何もしない" when the
        ' chosen check is "False", and otherwise the next counter value from dicHyoNo formatted
        ' with the chosen format. The arrays hold one slot per kind, indexed by intKubun, and slot
        ' 5 is the alternative set for detail IDs starting with "B3K". False comes only from the
        ' Catch.
        Try

            Dim sdt As New SkStringData

            ' Kind 1 moves to slot 5 only when 明細区分 matches, that group's slot-5 check is "True",
            ' and the detail ID is longer than three characters and starts with "B3K".
            If intKubun = 1 Then
                If sdt.PrmGet(strValue, "明細区分") = "直工積上" And strCheck_Cyoko_Array(5) = "True" Then
                    If recU000_U040_Kijyun.U040_A001_明細ID.Length > 3 AndAlso recU000_U040_Kijyun.U040_A001_明細ID.Substring(0, 3) = "B3K" Then
                        intKubun = 5
                    End If
                ElseIf sdt.PrmGet(strValue, "明細区分") = "経費積上" And strCheck_Keihi_Array(5) = "True" Then
                    If recU000_U040_Kijyun.U040_A001_明細ID.Length > 3 AndAlso recU000_U040_Kijyun.U040_A001_明細ID.Substring(0, 3) = "B3K" Then
                        intKubun = 5
                    End If
                End If
            End If

            Dim strFormat_Cyoko As String = strFormat_Cyoko_Array(intKubun)
            Dim strFormat_Keihi As String = strFormat_Keihi_Array(intKubun)

            Dim strCheck_Cyoko As String = strCheck_Cyoko_Array(intKubun)
            Dim strCheck_Keihi As String = strCheck_Keihi_Array(intKubun)

            Dim intKaishiNo_Cyoko As Integer = intKaishiNo_Cyoko_Array(intKubun)
            Dim intKaishiNo_Keihi As Integer = intKaishiNo_Keihi_Array(intKubun)

            Dim intStep_Cyoko As Integer = intStep_Cyoko_Array(intKubun)
            Dim intStep_Keihi As Integer = intStep_Keihi_Array(intKubun)

            Dim strFormat As String = ""
            Dim strCheck As String = ""
            Dim intKaishiNo As Integer = 0
            Dim intStep As Integer = 0

            ' Any 明細区分 other than "直工積上" uses the 経費 settings.
            If sdt.PrmGet(strValue, "明細区分") = "直工積上" Then
                strFormat = strFormat_Cyoko
                strCheck = strCheck_Cyoko
                intKaishiNo = intKaishiNo_Cyoko
                intStep = intStep_Cyoko
            Else
                strFormat = strFormat_Keihi
                strCheck = strCheck_Keihi
                intKaishiNo = intKaishiNo_Keihi
                intStep = intStep_Keihi
            End If

            ' The arrays are read before this check, so intKubun must be a valid index even when
            ' the result is "戻す".
            If intModosuF = 1 Then
                strNewCode = "戻す"
                Return True
            End If

            If LCase(Trim(strCheck)) = LCase("False") Then
                strNewCode = "何もしない"
                Return True
            End If

            Dim strHyoNo As String = ""

            ' When strGasanCode is "True" and dic定数("設計数") is above 1, the code is prefixed with
            ' the row's design number and "_", e.g. "2_", so counters and codes stay apart per
            ' design.
            Dim strSekkeiBangou As String = ""
            '★ここから20191115追加
            If LCase(Trim(strGasanCode)) = LCase("True") And dic定数("設計数") > 1 Then
                strSekkeiBangou = sdt.PrmGet(strValue, "設計番号") & "_"
            Else
                strSekkeiBangou = ""
            End If
            '★ここまで20191115追加

            If intStep < 1 Then
                ' A step below 1 is raised to 1, so the counter always moves forward and the skip
                ' loop below can end.
                intStep = 1
            End If
            '20191113 複数回積上対応
            strHyoNo = strSekkeiBangou & strFormat & "_" & intKaishiNo & "_" & intStep & "_"

            ' The key joins prefix, format, start and step, so each combination counts on its own.
            ' The first call stores the start value, and later calls add the step. With format
            ' "000", start 10 and step 5, the codes run "010", "015", "020".
            If dicHyoNo.ContainsKey(strHyoNo) Then

                dicHyoNo(strHyoNo) += intStep

            Else
                dicHyoNo.Add(strHyoNo, intKaishiNo)
            End If

            strNewCode = strSekkeiBangou & Format(dicHyoNo(strHyoNo), strFormat)

            ' With 設計モード above 0, values already present in dicZenkaiCode are skipped. For
            ' example, if "015" exists, the counter moves on to 20 and yields "020". The skipped
            ' number stays consumed in dicHyoNo, and ContainsValue scans every value on each step.
            If dic定数("設計モード") > 0 Then
                If dicZenkaiCode.ContainsValue(strNewCode) Then
                    '前版に同じコードが存在する場合
                    Do While dicZenkaiCode.ContainsValue(strNewCode)

                        dicHyoNo(strHyoNo) += intStep
                        strNewCode = strSekkeiBangou & Format(dicHyoNo(strHyoNo), strFormat)
                    Loop
                End If
            End If

            ' Codes longer than 30 characters are cut to their first 30 after a warning.
            If strNewCode.Length > 30 Then
                MessageBox.Show("コード文字列が30文字を超えています。超えた部分は切り捨てられます。" & strNewCode & "⇒" & strNewCode.Substring(0, 30))
                strNewCode = strNewCode.Substring(0, 30)
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' ABCコードを生成する
    ''' </summary>
    ''' <param name="dicZenkaiCode">前版・一致行・コード</param>
    ''' <param name="dicHyoNo"></param>
    ''' <param name="strFormat"></param>
    ''' <param name="strCheck"></param>
    ''' <param name="intKaishiNo"></param>
    ''' <returns></returns>
    Private Function ABCCode(dicZenkaiCode As Dictionary(Of Integer, String), ByRef dicHyoNo As Dictionary(Of String, Integer),
                             strFormat As String, strCheck As String, intStep As Integer,
                             intKaishiNo As Integer, intKaiso As Integer, dic定数 As Dictionary(Of String, Object), strValue As String, strKubun As String, strGasanCode As String) As String

        ' Returns "" when the check is "False", or when strKubun, trimmed and in any case, is not
        ' exactly A, B, C or J. The brackets stop partial matches such as "AB".
        Dim strCode As String = ""
        If LCase(Trim(strCheck)) = LCase("False") Then
            Return strCode
        End If
        If LCase("[A] [B] [C] [J]").Contains("[" & LCase(Trim(strKubun)) & "]") = False Then
            Return strCode
        End If

        Try
            Dim sdt As New SkStringData
            Dim strKubun2 As String = ""
            ' The format must start with a letter from A to J and a hyphen, e.g. "B-000"; that
            ' prefix is split off and put back in front of the result. Other formats set gintEsc
            ' to 2 and return "不正なフォーマット". A format shorter than two characters throws and returns
            ' "" from the Catch.
            If "[A-] [B-] [C-] [D-] [E-] [F-] [G-] [H-] [I-] [J-]".Contains("[" & strFormat.Substring(0, 2) & "]") Then
                strKubun2 = strFormat.Substring(0, 2)
                strFormat = Replace(strFormat, strKubun2, "")
            Else
                MessageBox.Show("ABCコードのフォーマットが正しくありません。フォーマットはコンボリストから選択し、再度実行してください。⇒" & strFormat)
                gintEsc = 2
                Return "不正なフォーマット"
            End If
            ' After the prefix, a format with hyphens, e.g. "00-000", builds the code from the
            ' "レベル連番" parameter, while a format without hyphens uses a counter.
            Dim strFormatArray() As String = Split(strFormat, "-")
            Dim strCodeArray() As String = Split(sdt.PrmGet(strValue, "レベル連番"), "-")

            If strFormatArray.Count > 1 Then
                Dim intKaiso2 As Integer = 0
                If sdt.PrmGet(strValue, "明細区分") = "経費積上" Then
                    intKaiso2 = 0
                Else
                    intKaiso2 = 0
                End If
                ' Each format part takes the レベル連番 field two places further along, plus one. With
                ' "00-000" and レベル連番 "1-1-0-4", the parts become "01" and "005", giving "A-01-005"
                ' for prefix "A-". Too few fields, or a non-numeric field, throws into the Catch.
                strCode = Format(CInt(strCodeArray(2 + intKaiso2)) + 1, strFormatArray(0))
                For intLp = 1 To strFormatArray.Count - 1
                    strCode += "-" & Format(CInt(strCodeArray(intLp + 2 + intKaiso2)) + 1, strFormatArray(intLp))
                Next
            Else
                ' The counter key is prefix plus format, e.g. "B-000". The first call stores
                ' intKaishiNo and later calls add intStep, so start 1 and step 1 give "B-001",
                ' then "B-002".
                If dicHyoNo.ContainsKey(strKubun2 & strFormat) = False Then
                    dicHyoNo.Add(strKubun2 & strFormat, intKaishiNo)
                Else
                    dicHyoNo(strKubun2 & strFormat) += intStep

                End If
                strCode = Format(dicHyoNo(strKubun2 & strFormat), strFormat)
            End If
            strCode = strKubun2 & strCode
            Dim strSekkeiBangou As String = ""
            '★ここから20191115追加

            If LCase(Trim(strGasanCode)) = LCase("True") And dic定数("設計数") > 1 Then
                ' Same design-number prefix rule as in TukekaeCoDeSakusei.
                strSekkeiBangou = sdt.PrmGet(strValue, "設計番号") & "_"
            Else
                strSekkeiBangou = ""
            End If


            strCode = strSekkeiBangou & strCode

            ' Truncation to 30 characters is skipped in the "設計書比較" mode, which returns the full
            ' code.
            If dic定数("モード").trim <> "設計書比較" Then
                If strCode.Length > 30 Then
                    MessageBox.Show("コード文字列が30文字を超えています。超えた部分は切り捨てられます。" & strCode & "⇒" & strCode.Substring(0, 30))
                    strCode = strCode.Substring(0, 30)
                End If
            End If

            Return strCode


        Catch ex As Exception
            ' The message shows the code built so far, and the caller receives "".
            MessageBox.Show("A-B-Cコードの生成に失敗しました→" & strCode)

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try


    End Function

    Public Function TukekaeZenkaiCodeCheck(dicZenkaiCode As Dictionary(Of Integer, String), dicZenkaiID As Dictionary(Of Integer, Integer), dic定数 As Dictionary(Of String, Object), strValue As String, recU000_U040_Kijyun As Row_U000_U040, lstU000_U040_Taisyo As List(Of Row_U000_U040), ByRef dicL005 As Dictionary(Of Integer, String)) As Object


        Try

            ' Runs only when dic定数("前回積算") is -1 or more. It returns "前回レコードNo=n" for
            ' CodeHesyuuUpdate to resolve against lstU000_U040_Taisyo, or "" when nothing applies
            ' or on an exception.
            Dim sdt As New SkStringData
            Dim intID As Integer = 0


            If dic定数("前回積算") > -1 Then

                ' A missing or non-numeric カウントID is reported, and intID stays 0, so the lookup
                ' below still runs with key 0.
                If Not IsNumeric(sdt.PrmGet(strValue, "カウントID")) Then
                    MessageBox.Show("カウントIDが登録されていません⇒" & strValue)
                Else


                    intID = CInt(sdt.PrmGet(strValue, "カウントID"))
                End If
                ' A match on the count ID in dicZenkaiID takes priority over the link group.
                If dicZenkaiID.ContainsKey(intID) Then
                    '設計書が一致している場合は前回と同じコードを使用する
                    Return "前回レコードNo=" & dicZenkaiID(intID).ToString
                Else
                    Dim intGroupNo As Integer = recU000_U040_Kijyun.U000_L005_設計書階引用ID
                    ' Without a count ID match, the first record number in the offset link entry
                    ' is used, so "12,15" gives "前回レコードNo=12".
                    If dicL005.ContainsKey(intGroupNo + 1000000) Then
                        Dim intLink As Integer = Split(dicL005(intGroupNo + 1000000), ",")(0)
                        Return "前回レコードNo=" & intLink.ToString
                    End If
                End If

            End If
            Return ""
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try


    End Function

    ''' <summary>
    ''' リンク情報作成
    ''' </summary>
    ''' <param name="rec_key"></param>
    ''' <param name="dicHyoWork"></param>
    ''' <param name="intGroupNo"></param>
    ''' <param name="dicL005"></param>
    ''' <returns></returns>
    Private Function CodeLinkCheck(rec_key As Integer, intGroupNo As Integer, ByRef dicHyoWork As Dictionary(Of Decimal, String), dicl005 As Dictionary(Of Integer, String)) As Object
        ' For a group with at least two record numbers, the first one that already has an entry in
        ' dicHyoWork becomes this row's source. With dicl005(7) = "3,9" and key 3 present, rec_key
        ' gets "新コード=リンクレコードNo=3". Nothing is added when no entry matches or the group has one
        ' entry, and True is still returned.
        Try
            Dim Array() As String = Split(dicl005(intGroupNo), ",")
            If Array.Count > 1 Then
                For Each strKeyNo As String In Array
                    '作成済みの行を探す
                    If dicHyoWork.ContainsKey(strKeyNo) Then
                        ' If rec_key already has an entry, Add throws, the function returns False,
                        ' and CodeDouituCheck shows its link failure message.
                        dicHyoWork.Add(rec_key, "新コード=リンクレコードNo=" & strKeyNo)
                        Exit For
                    End If


                Next
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Function CodeDouitu(strMode As String, rec_key As Integer, strArray() As String, ByRef dicHyoWork As Dictionary(Of Decimal, String), ByRef dicHyoW As Dictionary(Of Decimal, String), ByRef dicZenkaiID As Dictionary(Of Integer, Integer), lstU000_U040_Kijyun As List(Of Row_U000_U040)) As Boolean

        ' Rows whose kind is in "ACEI" are passed over. For other rows, each record number in
        ' strArray goes to CodeDouitu_Sub in order until dicHyoWork holds an entry for rec_key. A
        ' failed call only shows a message and the loop continues, while a non-numeric entry
        ' throws and returns False.
        Try
            'A004の配列（同じ明細番号を含む行）
            If "ACEI".Contains(lstU000_U040_Kijyun(rec_key).U040_A006_区分) = False Then

                For Each strCode As String In strArray
                    If Not CodeDouitu_Sub(strMode, dicHyoWork, dicHyoW, dicZenkaiID, CInt(strCode), rec_key, lstU000_U040_Kijyun) Then
                        MessageBox.Show("コード付け替えに失敗しました")
                    End If
                    If dicHyoWork.ContainsKey(rec_key) Then
                        Exit For
                    End If
                Next
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try


    End Function

#End Region

End Class

' Handles unit prices that are entered directly (直接単価入力) and user edits to a detail row's name,
' spec and unit in the price table view model. ComboBox_詳細な指定_直接単価入力 opens a calculator dialog
' through 直接単価入力_電卓入力_Dialog, which stores the entered price in 備考 of the condition row.
' 直接単価入力Update writes that price into the table row, the gdicT040 entry for the row and the
' learning store gdicGakusyu. Name, spec and unit overrides live in gdicGakusyu under keys made of
' a base code plus "_置換". Each such record is a ;-separated set of key=value pairs holding the
' edited and the original values. 名称_規格_単位_編集 creates or updates a record from a dialog, and both
' it and 名称_規格_単位_再表示 replay every record through 項目値_置換, which rewrites the matching gdicT040
' entry and each table row with the same SPkubun.
Imports H2.Kiniri
Imports SkClasses
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports H2.Tankahyo.H2_ViewModelClass
Imports GrapeCity.Windows.SpreadGrid
Imports sd = H2Classes.H2CommonSet.SpreadData
Imports Sgf = H2Classes.SpreadFunc.SpreadDataAddFunc
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath

Partial Public Class H2_ViewModelClass

#Region "数値が入る特殊な項目を直接入力する時の単価設定"
    ''' <summary>
    ''' Returns True when processing may continue and False when the user cancelled the price dialog
    ''' or an exception occurred. blnCancel is set only in the cancel case, so after an exception it
    ''' keeps the caller's value. The decTanka filled by the dialog is not passed back; the price
    ''' reaches later steps through the 直接単価入力 parameter the dialog writes into 備考.
    ''' </summary>
    Public Function ComboBox_詳細な指定_直接単価入力(ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByVal intGyo As Integer, ByVal dic設定 As Dictionary(Of String, Object), ByRef blnCancel As Boolean, ByVal lstKisotanka As List(Of KisoTanka)) As Boolean
        Try
            ' Only condition row index 1 is examined; any other index falls through to Return
            ' True.
            If intGyo <> 1 Then

            ElseIf (lstJyokenMeisai(intGyo).詳細な指定.Contains("各種") AndAlso lstJyokenMeisai(intGyo).詳細な指定.Contains("直接単価入力")) AndAlso (歩車道境界ブロック_判定(gstr単価表コード, lstJyokenMeisai) OrElse 鉄筋コンクリート台付管_判定(gstr単価表コード, "")) Then
                Dim decTanka As Decimal = 0
                Dim strAtai = skData.PrmGet(lstJyokenMeisai(intGyo).備考, "直接単価入力")
                ' A numeric 直接単価入力 value already in 備考 means a price was entered before, so the
                ' dialog is skipped.
                If IsNumeric(strAtai) Then
                    Return True
                Else
                    Dim blnSonota As Boolean = 直接単価入力_電卓入力_Dialog(intGyo, lstJyokenMeisai, lstTankahyoMeisai, lstKisotanka, dic設定, decTanka)
                    ' False from the dialog means it was closed without confirming, or that it
                    ' failed, and this is reported to the caller as a cancel.
                    If blnSonota = False Then
                        blnCancel = True
                        Return False
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            ' Errors are logged only when a file log exists; the caller just sees False.
            If myFilelog IsNot Nothing Then
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows the calculator window for a direct unit price. Confirming writes 直接単価入力=&lt;value&gt;
    ''' into 備考 of condition row intGyo, and anything else writes an empty 直接単価入力=. The dialog
    ''' result is returned, so True means the price was confirmed and decTanka holds it.
    ''' </summary>
    Public Function 直接単価入力_電卓入力_Dialog(ByVal intGyo As Integer, ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                                 ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByVal lstKisotanka As List(Of KisoTanka),
                                 ByRef dic設定 As Dictionary(Of String, Object),
                                 ByRef decTanka As Decimal) As Boolean
        Dim strコード = ""
        Dim str名称 = ""
        Dim str規格 = ""
        Dim str単位 As String
        Dim decTanka_Dialog As Decimal = 0
        Dim strInputNumber = ""
        Dim str直接単価入力Type = ""
        Dim キャンセルされました2 = False
        Dim str直接単価入力項目名 = ""
        Dim wCalc As SkClasses.WPF.Calculator.CalculatorWindow = Nothing
        Try
            ' 選択条件 is split on the literal three-character delimiter "[,]". The item name and type
            ' are read only when there are at least five parts: "a[,]b[,]c[,]d[,]e" gives item
            ' name "b" and type "c". With fewer parts both stay empty.
            Dim str選択条件() As String = Split(lstJyokenMeisai(intGyo).選択条件, "[,]")
            If str選択条件.Count > 4 Then
                str直接単価入力項目名 = str選択条件(1)
                str直接単価入力Type = str選択条件(2)
            End If
            ' The first base-price match for the item name supplies the name, spec and unit for
            ' the prompt text. With no match the prompt shows an empty name and spec.
            Dim KisoTanka = KisoKensaku(str直接単価入力項目名, lstKisotanka, "", dic設定).FirstOrDefault
            If KisoTanka IsNot Nothing Then
                strコード = KisoTanka.A001
                str名称 = KisoTanka.名称
                str規格 = KisoTanka.規格
                str単位 = KisoTanka.単位
            Else
                str名称 = ""
                str規格 = ""
            End If
            ' str説明 is a ;-separated key=value spec for the calculator. It sets the prompt, a unit
            ' shown as 円/<unit>, the bounds -9999999999 and 9999999999 with conditions ">" and
            ' "≦", a message for each bound, and two decimal places.
            Dim str説明 As String
            Dim str規格_List As String = ""
            ' For a 歩車道境界ブロック table the unit shown is m when 歩車道境界ブロック各種大阪府 is True and 個
            ' otherwise, replacing the base-price unit.
            If 歩車道境界ブロック_判定(gstr単価表コード, lstJyokenMeisai) Then
                If 歩車道境界ブロック各種大阪府() Then
                    str単位 = "m"
                Else
                    str単位 = "個"
                End If
                str説明 = "説明=[" & str名称 & str規格 & "]の単位当たりの単価を入力してください。" & ";単位=円/" & str単位 &
                            ";最小値=-9999999999" & ";最大値=9999999999" & ";最小値条件=>" & ";最大値条件=≦" &
                            ";最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。" &
                            ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" & ";小数点桁数=2" &
                            str規格_List
            ElseIf 鉄筋コンクリート台付管_判定(gstr単価表コード, "") Then
                ' In the 鉄筋コンクリート台付管 case the unit is always 本 and the prompt leaves out the spec.
                str単位 = "本"
                str説明 = "説明=[" & str名称 & "]の単位当たりの単価を入力してください。" & ";単位=円/" & str単位 &
                            ";最小値=-9999999999" & ";最大値=9999999999" & ";最小値条件=>" & ";最大値条件=≦" &
                            ";最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。" &
                            ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" & ";小数点桁数=2"
                decTanka_Dialog = 0
            Else
                ' Other tables keep the unit from the base-price match; when there was no match,
                ' the unit concatenates as empty text.
                str説明 = "説明=[" & str名称 & str規格 & "]の単位当たりの単価を入力してください。" & ";単位=円/" & str単位 &
                            ";最小値=-9999999999" & ";最大値=9999999999" & ";最小値条件=>" & ";最大値条件=≦" &
                            ";最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。" &
                            ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" & ";小数点桁数=2" &
                            str規格_List
            End If
            ' The calculator starts from 0, because the Decimal 0 is converted to the string "0"
            ' and passed in as the initial input.
            strInputNumber = decTanka_Dialog
            wCalc = New SkClasses.WPF.Calculator.CalculatorWindow(strInputNumber, str説明)
            decTanka_Dialog = strInputNumber
            ' ShowDialog blocks until the window closes. DialogResult is then copied into a
            ' Boolean, so despite the variable's name, True means the user confirmed.
            wCalc.ShowDialog()
            キャンセルされました2 = wCalc.DialogResult
            If キャンセルされました2 = True Then
                ' The confirmed value comes from LastValue and is written into 備考 with PrmSet.
                ' ComboBox_詳細な指定_直接単価入力 then finds a numeric value on the next call and skips the
                ' dialog.
                decTanka = wCalc.LastValue
                Dim str設定名 = wCalc.str元に戻す
                lstJyokenMeisai(intGyo).備考 = skData.PrmSet(lstJyokenMeisai(intGyo).備考, "直接単価入力=" & decTanka.ToString())
            Else
                ' On cancel the parameter is kept but emptied. IsNumeric rejects an empty value,
                ' so the dialog opens again next time.
                lstJyokenMeisai(intGyo).備考 = skData.PrmSet(lstJyokenMeisai(intGyo).備考, "直接単価入力=")
            End If
            ' When the price was not confirmed and gintautotan is -1, gintautotan becomes -2 and
            ' False is returned. In every other case the dialog result is returned unchanged.
            If キャンセルされました2 = False AndAlso gintautotan = -1 Then
                gintautotan = -2
                Return False
            Else
                Return キャンセルされました2
            End If
        Catch ex As Exception
            If myFilelog IsNot Nothing Then
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            End If
            Return False
        Finally
            ' Dispose runs after a confirm, a cancel or an exception alike.
            If wCalc IsNot Nothing Then
                wCalc.Dispose()
                wCalc = Nothing
            End If
        End Try
    End Function


    ''' <summary>
    ''' Applies a confirmed direct unit price decTanka to table row intGyo. It computes the row's 単価
    ''' and derives spec text from str条件選択. It then records the name, spec and unit overrides and
    ''' the price in gdicGakusyu, and tags both the row's M900 and its gdicT040 entry with 直接単価入力.
    ''' If any step throws, it logs the error, shows a message and returns False.
    ''' </summary>
    Friend Function 直接単価入力Update(ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                       ByVal lstKisotanka As List(Of KisoTanka),
                                       ByVal lstJyoken As List(Of JyokenClass),
                                       ByVal intGyo As Integer,
                                       ByRef decTanka As Decimal,
                                       ByVal dic設定 As Dictionary(Of String, Object),
                                       ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                                       ByVal str条件選択 As String) As Boolean
        Dim s042 As New SkClasses.Common.SkStringMath.SkStringMath
        Dim kekka1 As IEnumerable(Of KisoTanka)
        Dim str条件選択_Option As String = ""
        Dim moji As String

        Try
            Dim mod_ As New H2_ViewModelClass()
            Dim str名称 As String = lstTankahyoMeisai(intGyo).名称
            ' SPkubun and SPKijyun_DCode are parameters read from the row's M900. The second is
            ' the base code given to Chikan_Jiko_Sub and to the base-price lookup.
            Dim strSPkubun As String = skData.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPkubun")
            Dim strSPKijyunCode As String = skData.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPKijyun_DCode")
            If str条件選択_Option.Length > 0 Then
                If Not str条件選択_Option.Substring(0, 1) = "B" Then
                    strSPKijyunCode = str条件選択_Option
                End If
            End If

            str条件選択_Option = strSPKijyunCode
            Chikan_Jiko_Sub(intGyo, lstTankahyoMeisai, lstJyoken, lstKisotanka, moji, dic設定, lstJyokenMeisai, strSPKijyunCode, "", "各種", str名称)
            ' The original name, spec and unit come from the first base-price match for the code,
            ' or from the row itself when nothing matches. They become the *org values of the _置換
            ' record.
            Dim KisoTanka = mod_.KisoKensaku(strSPKijyunCode, lstKisotanka, "", dic設定).FirstOrDefault
            Dim strA011 As String
            Dim strA012 As String
            Dim strA014 As String
            If KisoTanka Is Nothing Then
                strA011 = lstTankahyoMeisai(intGyo).名称
                strA012 = lstTankahyoMeisai(intGyo).規格
                strA014 = lstTankahyoMeisai(intGyo).単位
            Else
                strA011 = KisoTanka.名称
                strA012 = KisoTanka.規格
                strA014 = KisoTanka.単位
            End If
            Dim str工種 As String = str名称

            str条件選択_Option = ""
            Dim str工種_Option As String = ""

            ' Derives the spec text from the part of str条件選択 after the first literal "[_]". Any
            ' "[表示…]" block is removed and a leading × is dropped, and if such a block was present
            ' its trimmed inner text replaces the result. "x[_]×30cm" gives "30cm", while
            ' "x[_]×30cm[表示歩道用]" gives "歩道用".
            If Not String.IsNullOrWhiteSpace(str条件選択) Then
                If Split(str条件選択, "[_]").Count > 1 Then
                    str条件選択_Option = Split(str条件選択, "[_]")(1)
                    If Split(str条件選択_Option, "[表示").Count > 1 Then
                        Dim strOptionwork As String = Split(str条件選択_Option, "[表示")(1)
                        strOptionwork = Split(strOptionwork, "]")(0)
                        str条件選択_Option = skData.skReplace(str条件選択_Option, "[表示" & strOptionwork & "]", "")
                        str工種_Option = strOptionwork.Trim()
                    End If
                    If str条件選択_Option.StartsWith("×") AndAlso str条件選択_Option.Length > 1 Then
                        str条件選択_Option = str条件選択_Option.Substring(1)
                    End If
                End If
            End If
            If Not String.IsNullOrEmpty(str工種_Option) Then
                str条件選択_Option = str工種_Option
            End If

            ' Full-width spaces become half-width, and StrConv with vbNarrow turns the remaining
            ' wide characters into narrow forms. Everything from "[絞込" onward is cut off.
            str条件選択_Option = skData.skReplace(str条件選択_Option, "　", " ")
            str条件選択_Option = StrConv(str条件選択_Option, vbNarrow)
            If str条件選択_Option.Contains("[絞込") Then
                str条件選択_Option = str条件選択_Option.Substring(0, str条件選択_Option.IndexOf("[絞込"))
            End If
            Dim skMod As New ViewModel_Kensaku

            ' The row name and the spec are both normalised with MojiSeiri_Itigenka and stripped
            ' of all spaces before they are compared. If the name already contains the spec text,
            ' the spec is cleared so it is not shown twice; an empty spec always counts as
            ' contained.
            Dim str工種_List = skData.skReplace(skData.skReplace(skMod.MojiSeiri_Itigenka(str工種), "　", ""), " ", "")
            Dim str条件選択_Option_List = skData.skReplace(skData.skReplace(skMod.MojiSeiri_Itigenka(str条件選択_Option), "　", ""), " ", "")

            If str工種_List.Length > 0 Then
                If str工種_List.Contains(str条件選択_Option_List) Then
                    str条件選択_Option = ""
                End If
            End If


            s042 = New SkClasses.Common.SkStringMath.SkStringMath
            ' M014 keeps the raw price as text. Str puts a leading space before non-negative
            ' numbers and Trim removes it, so 1234.5 becomes "1234.5". 単価 is the price passed
            ' through TankaHsusyori_Keisan with the keisan_7 entry of gdicKeisan.
            lstTankahyoMeisai(intGyo).M014 = Trim(Str(decTanka))
            lstTankahyoMeisai(intGyo).単価 = s042.TankaHsusyori_Keisan(gdicKeisan("keisan_7"), decTanka, "", 0, "", "", "", "", "", "", "", "")
            Dim str基礎コード As String
            ' The gdicGakusyu keys use SPKijyun_Code from M900, replaced by the base price's A001
            ' only when the lookup finds exactly one entry. 名称_規格_単位_編集 resolves the code the same
            ' way, so both methods address the same _置換 record.
            str基礎コード = skData.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPKijyun_Code")
            kekka1 = KisoKensaku(str基礎コード, lstKisotanka, "", dic設定)
            If kekka1.Count = 1 Then
                str基礎コード = kekka1.First.A001
            End If
            ' The _置換 record is overwritten every time. The name override is set to the row name,
            ' the spec override to the derived spec and the unit to the row's unit, while the *org
            ' values hold the originals found above.
            If Not gdicGakusyu.ContainsKey(str基礎コード & "_置換") Then
                gdicGakusyu.Add(str基礎コード & "_置換", "")
            End If
            gdicGakusyu(str基礎コード & "_置換") = "M900_名称編集=" & str名称 &
                                                            ";M900_規格編集=" & str条件選択_Option &
                                                            ";M900_単位編集=" & lstTankahyoMeisai(intGyo).単位 &
                                                            ";M900_A011=" & str名称 &
                                                            ";M900_A012=" & str条件選択_Option &
                                                            ";M900_A014=" & lstTankahyoMeisai(intGyo).単位 &
                                                            ";M900_A011org=" & strA011 &
                                                            ";M900_A012org=" & strA012 &
                                                            ";M900_A014org=" & strA014


            ' The price itself is kept under the bare base code as 直接単価入力=<value>, replacing any
            ' earlier price.
            If gdicGakusyu.ContainsKey(str基礎コード) Then
                gdicGakusyu(str基礎コード) = "直接単価入力=" & decTanka
            Else
                gdicGakusyu.Add(str基礎コード, "直接単価入力=" & decTanka)
            End If

            ' The row's M900 gets the price and the spTanka marker; the key text "spTanka "
            ' includes the space before =, and readers must use exactly that text.
            lstTankahyoMeisai(intGyo).M900 = skData.PrmSet(lstTankahyoMeisai(intGyo).M900, "直接単価入力=" & decTanka)
            lstTankahyoMeisai(intGyo).M900 = skData.PrmSet(lstTankahyoMeisai(intGyo).M900, "spTanka =直接単価入力")



            ' The gdicT040 key is built from the 1-based row number, because + binds tighter than
            ' &; intGyo 0 reads "T040_1". The entry's M900 is a nested field in a tab-separated
            ' record, so it is read, given the same two parameters and written back.
            Dim strM900 = skData.PrmGet(gdicT040("T040_" & intGyo + 1), "M900", vbTab)
            strM900 = skData.PrmSet(strM900, "spTanka =直接単価入力")
            strM900 = skData.PrmSet(strM900, "直接単価入力=" & decTanka.ToString())
            gdicT040("T040_" & intGyo + 1) = skData.PrmSet(gdicT040("T040_" & intGyo + 1), "M900=" & strM900, vbTab)
            ' Any _見積単価 entry for the base code is removed, and _直接単価入力 is set to False whether or
            ' not it already existed.
            If gdicGakusyu.ContainsKey(str基礎コード & "_見積単価") Then
                gdicGakusyu.Remove(str基礎コード & "_見積単価")
            End If
            If gdicGakusyu.ContainsKey(str基礎コード & "_直接単価入力") Then
                gdicGakusyu(str基礎コード & "_直接単価入力") = False
            Else
                gdicGakusyu.Add(str基礎コード & "_直接単価入力", False)
            End If
            Return True
        Catch ex As Exception
            If myFilelog IsNot Nothing Then
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            End If
            MessageBox.Show("（各種）直接単価入力の単価の反映に失敗しました " & vbCrLf & ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Applies one _置換 record, strGakuAtai, to dicT040 and the table rows. It finds the dicT040
    ''' entry whose SPKijyun_Code matches strSPKijyunCode by CompareKisoCode, and writes the edited
    ''' name, spec, unit and code into that entry's M900. It then recomputes the entry's A011, A012
    ''' and A014 and copies the result onto each table row that shares the entry's SPkubun.
    ''' </summary>
    Public Function 項目値_置換(
        ByVal strSPKijyunCode As String,
        ByVal strGakuAtai As String,
        ByRef dicT040 As Dictionary(Of String, String),
        ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai),
        ByVal lstKisoTanka As List(Of KisoTanka),
        ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
        ByRef dic設定 As Dictionary(Of String, Object)) As Boolean

        Try
            Dim s042 As New SkStringData
            Dim mod_ As New H2_ViewModelClass()
            Dim strSPKijyun_Code As String = ""
            Dim strSPKijyun_Atai As String = ""
            ' Every entry is checked. When several match, each later match replaces the saved key
            ' and value, so only the last one is written back.
            For Each kvp In dicT040
                Dim str数量基礎コード = s042.PrmGet(kvp.Value, "SPKijyun_Code")
                If mod_.CompareKisoCode(strSPKijyunCode, str数量基礎コード) Then
                    strSPKijyun_Code = kvp.Key
                    strSPKijyun_Atai = kvp.Value


                    Dim str11 As String = s042.KeywordHenkanToWord(s042.PrmGet(strGakuAtai, "M900_A011"))
                    ' "_" is the placeholder 名称_規格_単位_編集 stores for a blank field; here it is
                    ' turned back into an empty string.
                    If str11 = "_" Then
                        str11 = ""
                    End If
                    Dim str12 As String = s042.KeywordHenkanToWord(s042.PrmGet(strGakuAtai, "M900_A012"))
                    If str12 = "_" Then
                        str12 = ""
                    End If
                    Dim str14 As String = s042.KeywordHenkanToWord(s042.PrmGet(strGakuAtai, "M900_A014"))
                    If str14 = "_" Then
                        str14 = ""
                    End If
                    Dim strコード As String = s042.KeywordHenkanToWord(s042.PrmGet(strGakuAtai, "ｺｰﾄﾞ_編集"))
                    Dim str11_henshu As String = s042.KeywordHenkanToWord(s042.PrmGet(strGakuAtai, "M900_名称編集"))
                    Dim str12_henshu As String = s042.KeywordHenkanToWord(s042.PrmGet(strGakuAtai, "M900_規格編集"))
                    Dim str14_henshu As String = s042.KeywordHenkanToWord(s042.PrmGet(strGakuAtai, "M900_単位編集"))

                    ' The nested M900 is read from the tab-separated entry and given the four 編集
                    ' parameters. It is then passed through Henko_Tnkahyo_M900_KanrihiKubunSet and
                    ' stored back before the get_T040 functions receive the updated entry.
                    Dim str900 As String = s042.PrmGet(strSPKijyun_Atai, "m900", vbTab)
                    str900 = s042.PrmSet(str900, "名称_編集=" & str11_henshu)
                    str900 = s042.PrmSet(str900, "規格_編集=" & str12_henshu)
                    str900 = s042.PrmSet(str900, "単位_編集=" & str14_henshu)
                    str900 = s042.PrmSet(str900, "ｺｰﾄﾞ_編集=" & strコード)
                    str900 = Henko_Tnkahyo_M900_KanrihiKubunSet(strSPKijyun_Atai, str900)
                    strSPKijyun_Atai = s042.PrmSet(strSPKijyun_Atai, "M900=" & str900, vbTab)

                    ' A011, A012 and A014 are recomputed from the updated entry, replacing the
                    ' values read from the record above.
                    str11 = get_T040_A011_名称(strSPKijyun_Atai, lstKisoTanka, dic設定, "")
                    strSPKijyun_Atai = s042.PrmSet(strSPKijyun_Atai, "A011=" & str11, vbTab)

                    str12 = get_T040_A012_規格(strSPKijyun_Atai, lstKisoTanka, dic設定, lstJyokenMeisai, "")
                    strSPKijyun_Atai = s042.PrmSet(strSPKijyun_Atai, "A012=" & str12, vbTab)
                    str14 = get_T040_A014_単位(strSPKijyun_Atai, lstKisoTanka, dic設定, "")
                    strSPKijyun_Atai = s042.PrmSet(strSPKijyun_Atai, "A014=" & str14, vbTab)

                End If
            Next
            ' When nothing matched, neither dicT040 nor the rows change, and True is still
            ' returned.
            If strSPKijyun_Code <> "" Then
                '新しい値 に 変更する
                dicT040(strSPKijyun_Code) = strSPKijyun_Atai
                ' aaT040 is a separate list with the same rows. It is used only for the loop bound
                ' and for reading SPkubun, while the writes go to lstTankahyoMeisai at the same
                ' index.
                Dim aaT040 As New List(Of Tankahyou_Meisai)
                aaT040 = lstTankahyoMeisai.ToList
                For intGyo As Integer = 0 To aaT040.Count - 1
                    Dim str900_SPkubun As String = s042.PrmGet(aaT040(intGyo).M900, "SPkubun")
                    ' A row is updated when its M900 SPkubun equals the SPkubun in the entry's new
                    ' M900. Name, spec, unit and M900 are copied through KeywordHenkanToKey. The
                    ' code is copied only when MakeTukekaeCode returns non-blank text; otherwise
                    ' the row keeps its code.
                    If str900_SPkubun = s042.PrmGet(s042.PrmGet(strSPKijyun_Atai, "M900", vbTab), "SPkubun") Then
                        lstTankahyoMeisai(intGyo).名称 = s042.KeywordHenkanToKey(s042.PrmGet(strSPKijyun_Atai, "A011", vbTab))
                        lstTankahyoMeisai(intGyo).規格 = s042.KeywordHenkanToKey(s042.PrmGet(strSPKijyun_Atai, "A012", vbTab))
                        lstTankahyoMeisai(intGyo).単位 = s042.KeywordHenkanToKey(s042.PrmGet(strSPKijyun_Atai, "A014", vbTab))
                        If Not String.IsNullOrWhiteSpace(MakeTukekaeCode(s042.PrmGet(strSPKijyun_Atai, "M900", vbTab))) Then
                            lstTankahyoMeisai(intGyo).コード = MakeTukekaeCode(s042.PrmGet(strSPKijyun_Atai, "M900", vbTab))
                        End If
                        lstTankahyoMeisai(intGyo).M900 = s042.KeywordHenkanToKey(s042.PrmGet(strSPKijyun_Atai, "M900", vbTab))
                    End If
                Next

            End If
            Return True
        Catch ex As Exception
            ' The error goes to the event log, the file log and a message box before False is
            ' returned.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("Chikan_Jiko に失敗しました " & vbCrLf & ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Replays every _置換 record in the gdicGakusyu parameter against dicT040 and the rows; the
    ''' parameter hides the class member of the same name. Exceptions are swallowed and reported
    ''' only as False.
    ''' </summary>
    Public Function 名称_規格_単位_再表示(ByVal gdicGakusyu As Dictionary(Of String, String),
                                 ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                 ByRef dicT040 As Dictionary(Of String, String),
                                 ByVal lstKisoTanka As List(Of KisoTanka),
                                 ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                   ByRef dic設定 As Dictionary(Of String, Object)) As Boolean
        Try
            'gdicGakusyu の 各項目を check して 置換する 項目が有ったら 置換する
            For Each kvp In gdicGakusyu
                ' The base code is the key text before the first underscore, so "A12_置換" gives
                ' "A12". 項目値_置換 changes dicT040 and the rows but not the dictionary being
                ' enumerated, and its result is ignored.
                If kvp.Key.Contains("_置換") Then
                    Dim str置換 As String = kvp.Value
                    Dim str基礎コード As String
                    str基礎コード = Split(kvp.Key, "_")(0)
                    項目値_置換(str基礎コード, str置換, dicT040, lstTankahyoMeisai, lstKisoTanka, lstJyokenMeisai, dic設定)
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Lets the user edit the name, spec, unit and code of row intGyo in H2_SP_Daialog. The result
    ''' is stored as the base code's _置換 record in gdicGakusyu, and then all records are replayed
    ''' against gdicT040. strMode is set to 再表示 when the unit or code changed; otherwise it is left
    ''' as given, including on cancel.
    ''' </summary>
    Public Overloads Function 名称_規格_単位_編集(ByRef strMode As String, ByVal intGyo As Integer,
                                     ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                     ByVal lstKisoTanka As List(Of KisoTanka),
                                     ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                                     ByRef dic設定 As Dictionary(Of String, Object)) As Boolean
        Try
            Dim s042 As New SkStringData
            Dim strM900 As String = ""
            ' When gint名称規格単位変更 is 0, nothing is shown and True is returned.
            If gint名称規格単位変更 = 0 Then
                Return True
            End If
            Dim w_Dialog = New H2_SP_Daialog()

            Dim strSPKijyun_Code As String = s042.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPKijyun_Code")
            ' The base code resolves to the base price's A001 only when the lookup returns exactly
            ' one entry, the same rule 直接単価入力Update uses. This lookup searches glstKisotanka, not
            ' the lstKisoTanka parameter.
            Dim kekka1 = KisoKensaku(strSPKijyun_Code, glstKisotanka, "", dic設定)
            If Not IsNothing(kekka1) AndAlso kekka1.Count = 1 Then
                strSPKijyun_Code = kekka1.First.A001

            End If
            w_Dialog._strコード編集 = lstTankahyoMeisai(intGyo).コード
            ' If a record already exists, the dialog's originals and edited values come from it,
            ' so the originals stay those of the first edit. Otherwise the current row values
            ' serve as the originals.
            If gdicGakusyu.ContainsKey(strSPKijyun_Code & "_置換") Then
                strM900 = gdicGakusyu(strSPKijyun_Code & "_置換")
                w_Dialog._strA011名称org = s042.KeywordHenkanToKey(s042.PrmGet(strM900, "M900_A011org"))
                w_Dialog._strA012規格org = s042.KeywordHenkanToKey(s042.PrmGet(strM900, "M900_A012org"))
                w_Dialog._strA014単位org = s042.KeywordHenkanToKey(s042.PrmGet(strM900, "M900_A014org"))

                w_Dialog._strコードorg = s042.KeywordHenkanToKey(s042.PrmGet(strM900, "M900_コード編集org"))
                w_Dialog._strM900名称編集 = s042.KeywordHenkanToKey(s042.PrmGet(strM900, "M900_名称編集"))
                w_Dialog._strM900規格編集 = s042.KeywordHenkanToKey(s042.PrmGet(strM900, "M900_規格編集"))
                w_Dialog._strM900単位編集 = s042.KeywordHenkanToKey(s042.PrmGet(strM900, "M900_単位編集"))
                w_Dialog._strコード編集 = s042.PrmGet(strM900, "ｺｰﾄﾞ_編集")
            Else

                w_Dialog._strA011名称org = lstTankahyoMeisai(intGyo).名称
                w_Dialog._strA012規格org = lstTankahyoMeisai(intGyo).規格
                w_Dialog._strA014単位org = lstTankahyoMeisai(intGyo).単位
                w_Dialog._strコードorg = lstTankahyoMeisai(intGyo).コード


            End If

            ' The current fields always come from the row, not from the record.
            w_Dialog._strA011名称 = lstTankahyoMeisai(intGyo).名称
            w_Dialog._strA012規格 = lstTankahyoMeisai(intGyo).規格
            w_Dialog._strA014単位 = lstTankahyoMeisai(intGyo).単位

            w_Dialog._str説明 = "明細の名称、規格、単位の変更"


            ' The unit and code before editing are kept so the 再表示 decision can be made
            ' afterwards.
            Dim 単位 = lstTankahyoMeisai(intGyo).単位
            Dim コード = lstTankahyoMeisai(intGyo).コード

            w_Dialog.ShowDialog()

            ' A cancelled dialog leaves gdicGakusyu, gdicT040 and the rows untouched.
            If w_Dialog.DialogResult = True Then


                ' Blank fields are stored as "_" in both the field and its 編集 value, so each
                ' parameter keeps a value. 項目値_置換 turns a "_" read from M900_A011, M900_A012 or
                ' M900_A014 back into empty.
                If String.IsNullOrWhiteSpace(w_Dialog._strA011名称) Then
                    w_Dialog._strA011名称 = "_"
                    w_Dialog._strM900名称編集 = w_Dialog._strA011名称
                End If
                If String.IsNullOrWhiteSpace(w_Dialog._strA012規格) Then
                    w_Dialog._strA012規格 = "_"
                    w_Dialog._strM900規格編集 = w_Dialog._strA012規格
                End If
                If String.IsNullOrWhiteSpace(w_Dialog._strA014単位) Then
                    w_Dialog._strA014単位 = "_"
                    w_Dialog._strM900単位編集 = w_Dialog._strA014単位
                End If
                ' strM900 starts as the existing record, or as empty when there is none. Each
                ' PrmSet therefore updates it and keeps any org values already present.
                strM900 = s042.PrmSet(strM900, "M900_A011=" & s042.KeywordHenkanToWord(w_Dialog._strA011名称))
                strM900 = s042.PrmSet(strM900, "M900_A012=" & s042.KeywordHenkanToWord(w_Dialog._strA012規格))
                strM900 = s042.PrmSet(strM900, "M900_A014=" & s042.KeywordHenkanToWord(w_Dialog._strA014単位))
                strM900 = s042.PrmSet(strM900, "M900_名称編集=" & s042.KeywordHenkanToWord(w_Dialog._strM900名称編集))
                strM900 = s042.PrmSet(strM900, "M900_規格編集=" & s042.KeywordHenkanToWord(w_Dialog._strM900規格編集))
                strM900 = s042.PrmSet(strM900, "M900_単位編集=" & s042.KeywordHenkanToWord(w_Dialog._strM900単位編集))
                strM900 = s042.PrmSet(strM900, "ｺｰﾄﾞ_編集=" & w_Dialog._strコード編集)

                ' The org values are written only when the record is first created, so later edits
                ' never change the originals.
                If Not gdicGakusyu.ContainsKey(strSPKijyun_Code & "_置換") Then
                    strM900 = s042.PrmSet(strM900, "M900_A011org=" & s042.KeywordHenkanToWord(w_Dialog._strA011名称org))
                    strM900 = s042.PrmSet(strM900, "M900_A012org=" & s042.KeywordHenkanToWord(w_Dialog._strA012規格org))
                    strM900 = s042.PrmSet(strM900, "M900_A014org=" & s042.KeywordHenkanToWord(w_Dialog._strA014単位org))
                    strM900 = s042.PrmSet(strM900, "M900_コード編集org=" & s042.KeywordHenkanToWord(w_Dialog._strコードorg))

                    gdicGakusyu.Add(strSPKijyun_Code & "_置換", strM900)
                Else

                    gdicGakusyu(strSPKijyun_Code & "_置換") = strM900

                End If

                ' Every record is replayed, not only the one just edited, and the target is the
                ' shared gdicT040 field. The loop only reads gdicGakusyu, because 項目値_置換 does not
                ' change it.
                Dim mod_ As New H2_ViewModelClass()
                'gdicGakusyu の 各項目を check して 置換する 項目が有ったら 置換する
                For Each kvp In gdicGakusyu
                    If kvp.Key.Contains("_置換") Then
                        Dim str置換 As String = kvp.Value
                        Dim str基礎コード As String
                        str基礎コード = Split(kvp.Key, "_")(0)
                        項目値_置換(str基礎コード, str置換, gdicT040, lstTankahyoMeisai, lstKisoTanka, lstJyokenMeisai, dic設定)

                    End If
                Next
                ' Only a changed unit or code triggers 再表示; a change to the name or spec alone
                ' does not.
                If w_Dialog._strA014単位 <> 単位 OrElse コード <> w_Dialog._strコード編集 Then
                    strMode = "再表示"
                End If
            End If
            ' The dialog is disposed on the normal path only; the Catch returns without reaching
            ' these lines.
            w_Dialog.Dispose()
            w_Dialog = Nothing
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("名称_規格_単位_編集 に失敗しました。 " & vbCrLf & ex.Message)
            Return False
        End Try
    End Function
#End Region

End Class

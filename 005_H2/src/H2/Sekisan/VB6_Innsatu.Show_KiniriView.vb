' Takes a parameter dictionary from a VB6-style caller and either answers a keyed request directly
' or opens the WPF priced-item viewer. Short requests under モード return early: auto-stacking
' checks, a name/spec match check, and building an existing-design-document key string. Other
' requests run application startup, choose the design-document database path, and normalise the
' parameters. They then copy cached lists and dictionaries from this class's fields into a
' Kiniri_ViewModel, dispatch on モード, and copy the view model's state back into those fields for
' the next call. The ByRef dictionary may be replaced along the way, so the caller receives
' whichever dictionary the chosen path ended with.
Imports System.Windows
Imports SkClasses
Imports SkDBAccess
Imports H2Classes
Imports SkProtection
Imports H2.Kiniri

Namespace H2.Sekisan
Partial Public Class VB6_Innsatu
    ''' <summary>
    ''' Returns True or False as the chosen path reports. Any exception not handled inside a branch
    ''' is shown in a message box and yields False. gdicPrm is ByRef, so replacing it with a
    ''' dictionary read from a file or taken from the view model changes the caller's variable.
    ''' </summary>
    Public Function Show_KiniriView(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
        Try
            Dim cApp As New ApplicationSub
            Dim cDic As New SkClasses.Common.Dictionary
            Dim [cStr] As New SkClasses.Common.SkStringMath.SkStringData

            ' In this development mode the incoming parameters are thrown away and rebuilt from a
            ' text file under Path, before the モード dispatch below reads them.
            If gdicPrm.ContainsKey("開発モード") AndAlso gdicPrm("開発モード").startswith("既存設計書キー作成") Then
                Dim dic_prm As New Dictionary(Of String, Object)
                Dim Source As String = ""
                Dim cFile As New SkClasses.Common.SkFile.SkFile
                cFile.Textfile_Input(gdicPrm("Path") & "sys\h2kensaku_Touroku_VB6toWPF.txt", Source)
                gdicPrm = Read_InsatuData_sub2(Source)
            End If

            ' Each case in this Select returns immediately, so none of them reaches the startup,
            ' database or view-model code further down.
            If gdicPrm.ContainsKey("モード") Then
                Dim cTume As New Kiniri.Kiniri_ViewModel_JidouTumiage
                Select Case gdicPrm("モード")
                    Case "自動積上_条件読込"
                        If cTume.JidouTumiage_Jyouken(gdicPrm) Then
                            Return True
                        Else
                            Return False
                        End If
                    Case "自動積上_引継判定"
                        If cTume.JidouTumiage_Hikitugi(gdicPrm) Then
                            Return True
                        Else
                            Return False
                        End If
                    Case "自動経費条件_引継判定"
                        If cTume.JidouKeihiJyoken_Hikitugi(gdicPrm) Then
                            Return True
                        Else
                            Return False
                        End If
                    Case "置換候補名称規格一致チェック"
                        ' Missing keys default to empty strings, so the check always receives
                        ' three non-null strings.
                        Dim strKensaku As String = cDic.ValueGet(gdicPrm, "検索文字列", "")
                        Dim strMeisaiItiran As String = cDic.ValueGet(gdicPrm, "明細文字列", "")
                        Dim str発注者 As String = cDic.ValueGet(gdicPrm, "発注者", "")
                        Dim cKensaku As New H2Classes.ViewModel.ViewModel_Kensaku
                        Return cKensaku.置換候補名称規格一致チェック(strKensaku, strMeisaiItiran, str発注者)
                    ' Both mode names share this code. Only the 歩掛年月 variant adds the fiscal-year,
                    ' crew and reported fields to the key. The key is written to 既存設計書キー, and an
                    ' empty key marks rows that get no key.
                    Case "既存設計書キー作成_全設計書", "既存設計書キー作成_全設計書_歩掛年月対応"
                        Try
                            Dim strA001 As String = cDic.ValueGet(gdicPrm, "A001", "")
                            ' Master type A gets an empty key. So does a record whose first tab
                            ' field of A001 is longer than four characters and starts with D08J. A
                            ' first field of exactly "D08J" fails the length test and still gets a
                            ' key.
                            If cDic.ValueGet(gdicPrm, "A006", "") = "A" Then
                                cDic.ValueSet(gdicPrm, "既存設計書キー", "")
                            Else
                                If Split(strA001, vbTab)(0).Length > 4 AndAlso Split(strA001, vbTab)(0).Substring(0, 4) = "D08J" Then
                                    cDic.ValueSet(gdicPrm, "既存設計書キー", "")
                                Else
                                    Dim cKensaku As New H2Classes.ViewModel.ViewModel_Kensaku
                                    Dim strDisp_名称 As String = cDic.ValueGet(gdicPrm, "A004", "")
                                    ' When A004 is empty, the full A001 text, tabs included,
                                    ' stands in as the name.
                                    If String.IsNullOrEmpty(strDisp_名称) Then
                                        strDisp_名称 = strA001
                                    End If
                                    Dim strDisp_規格 As String = cDic.ValueGet(gdicPrm, "A011", "")
                                    Dim strDisp_数量 As String = cDic.ValueGet(gdicPrm, "A012", "")
                                    Dim strDisp_単位 As String = cDic.ValueGet(gdicPrm, "A013", "")
                                    Dim strDisp_単価 As String = cDic.ValueGet(gdicPrm, "A014", "")

                                    Dim objItem As New Model.Row_Select_検索キーワード
                                    objItem.マスター区分 = cDic.ValueGet(gdicPrm, "A006", "").trim
                                    If objItem.マスター区分 = "C" Then objItem.マスター区分 = "B"

                                    ' Converting to narrow width and turning both hyphen forms
                                    ' into spaces lets specs that differ only in character width
                                    ' or dash style produce the same key.
                                    strDisp_規格 = StrConv(strDisp_規格, VbStrConv.Narrow, 0)
                                    strDisp_規格 = [cStr].skReplace(strDisp_規格, "-", " ")
                                    strDisp_規格 = [cStr].skReplace(strDisp_規格, "ｰ", " ")
                                    strDisp_数量 = StrConv(strDisp_数量, VbStrConv.Narrow, 0)
                                    strDisp_数量 = [cStr].skReplace(strDisp_数量, "-", " ")
                                    strDisp_数量 = [cStr].skReplace(strDisp_数量, "ｰ", " ")

                                    Dim strKensyoKey As String = ""
                                    If gdicPrm("モード").contains("歩掛年月") = True Then
                                        Dim str施工担当者 As String = cDic.ValueGet(gdicPrm, "T030_A021", "")
                                        Dim str施工班 As String = cDic.ValueGet(gdicPrm, "T030_A022", "")
                                        Dim str歩掛年月 As String = cDic.ValueGet(gdicPrm, "T031_D000", "")
                                        Dim str報告済 As String = cDic.ValueGet(gdicPrm, "T030_M015_HoukokuSumi", "")

                                        ' A value that is not a date is left as it was and goes
                                        ' into the key unchanged.
                                        If IsDate(str歩掛年月) Then
                                            Dim dt歩掛年月 As Date = str歩掛年月
                                            ' Moves January to March into the previous year so the
                                            ' key follows an April-start year. For example,
                                            ' 2021/02/15 becomes 2020/2/01, while 2021/05/15 is
                                            ' kept as is.
                                            If Month(dt歩掛年月) < 4 Then dt歩掛年月 = Year(dt歩掛年月) - 1 & "/" & Month(dt歩掛年月) & "/01"
                                            Dim ObjEraDate As New System.Globalization.JapaneseCalendar
                                            Dim ci As New System.Globalization.CultureInfo("ja-JP", False)
                                            ci.DateTimeFormat.Calendar = ObjEraDate

                                            Dim eraNo As Integer = ObjEraDate.GetEra(dt歩掛年月)
                                            Dim eraName As String = ci.DateTimeFormat.GetEraName(eraNo)
                                            Dim eraName_首文字 As String = ""
                                            ' Only era numbers 1 to 9 pick an entry from the list
                                            ' below. The entry at index eraNo is used, so eraNo 1
                                            ' gives M and eraNo 5 gives R. Other era numbers leave
                                            ' the prefix empty, and the key then holds just the
                                            ' era year.
                                            If IsNumeric(eraNo) And eraNo > 0 And eraNo < 10 Then
                                                eraName_首文字 = Split(",M,T,S,H,R,,,,,,,,,,,,,,,,,", ",")(eraNo)
                                            End If

                                            Dim eraYear As Integer = ObjEraDate.GetYear(dt歩掛年月)
                                            ' The date string is replaced by the era prefix plus
                                            ' the era year, so every month of the same shifted
                                            ' year gives the same text.
                                            str歩掛年月 = eraName_首文字 & eraYear
                                        End If

                                        str施工担当者 = StrConv(str施工担当者, VbStrConv.Narrow, 0)
                                        str施工担当者 = [cStr].skReplace(str施工担当者, "-", " ")
                                        str施工担当者 = [cStr].skReplace(str施工担当者, "ｰ", " ")
                                        str施工班 = StrConv(str施工班, VbStrConv.Narrow, 0)
                                        str施工班 = [cStr].skReplace(str施工班, "-", " ")
                                        str施工班 = [cStr].skReplace(str施工班, "ｰ", " ")

                                        ' Spelling 報告済み is reduced to 報告済, so both spellings
                                        ' produce the same key.
                                        str報告済 = [cStr].skReplace(str報告済, "報告済み", "報告済")
                                        ' Trim(str報告済 & " ") leaves an empty status empty, so an
                                        ' unreported row's key simply starts with a tab. The name
                                        ' is prefixed by the year text and the literal [済_年度].
                                        ' Crew, team and spec are joined with spaces inside a
                                        ' single tab field.
                                        strKensyoKey = Trim(str報告済 & " ") & vbTab & str歩掛年月 & "[済_年度]" & strDisp_名称 & vbTab & str施工担当者 & " " & str施工班 & " " & strDisp_規格 _
                                        & vbTab & strDisp_数量 & vbTab & strDisp_単位 & vbTab & strDisp_単価

                                    Else
                                        ' Plain key: name, spec, quantity, unit and price
                                        ' separated by tabs.
                                        strKensyoKey = strDisp_名称 & vbTab & strDisp_規格 & vbTab & strDisp_数量 & vbTab & strDisp_単位 & vbTab & strDisp_単価
                                    End If

                                    ' Narrowing and upper-casing the whole key makes later key
                                    ' matches ignore character width and letter case.
                                    strKensyoKey = StrConv(strKensyoKey, VbStrConv.Narrow, 0)
                                    strKensyoKey = UCase(strKensyoKey)
                                    cDic.ValueSet(gdicPrm, "既存設計書キー", strKensyoKey)
                                End If
                            End If
                            ' Returns True even when the key was set to empty. Callers must read
                            ' 既存設計書キー to tell the cases apart.
                            Return True

                        Catch ex As Exception
                            MessageBox.Show("既存設計書キー作成_全設計書  の処理に失敗しました。")
                            Return False
                        End Try

                    ' Same A006 and D08J exclusions as above, but for registered unit prices.
                    ' Name, spec, quantity and unit come from A011 to A014, and C011 supplies a
                    ' hierarchy field.
                    Case "既存設計書キー作成_登録単価"
                        Try
                            Dim strA001 As String = cDic.ValueGet(gdicPrm, "A001", "")
                            If cDic.ValueGet(gdicPrm, "A006", "") = "A" Then
                                cDic.ValueSet(gdicPrm, "既存設計書キー", "")
                            Else
                                If Split(strA001, vbTab)(0).Length > 4 AndAlso Split(strA001, vbTab)(0).Substring(0, 4) = "D08J" Then
                                    cDic.ValueSet(gdicPrm, "既存設計書キー", "")
                                Else
                                    Dim cKensaku As New H2Classes.ViewModel.ViewModel_Kensaku
                                    Dim strDisp_名称 As String = cDic.ValueGet(gdicPrm, "A011", "")
                                    Dim strDisp_規格 As String = cDic.ValueGet(gdicPrm, "A012", "")
                                    Dim strDisp_数量 As String = cDic.ValueGet(gdicPrm, "A013", "")
                                    Dim strDisp_単位 As String = cDic.ValueGet(gdicPrm, "A014", "")

                                    Dim strDisp_階層 As String = cDic.ValueGet(gdicPrm, "C011", "")
                                    Dim str発注者名 As String = cDic.ValueGet(gdicPrm, "発注者名", "")
                                    Dim str工種名 As String = cDic.ValueGet(gdicPrm, "工種名", "")
                                    Dim str新改 As String = cDic.ValueGet(gdicPrm, "新改", "")
                                    Dim str歩掛年月日 As String = cDic.ValueGet(gdicPrm, "歩掛年月日", "")
                                    Dim str更新日 As String = cDic.ValueGet(gdicPrm, "更新日", "")

                                    Dim objItem As New Model.Row_Select_検索キーワード
                                    objItem.マスター区分 = cDic.ValueGet(gdicPrm, "A006", "").trim
                                    ' Master type C is handled as B before the keyword
                                    ' normalisation that receives objItem.
                                    If objItem.マスター区分 = "C" Then objItem.マスター区分 = "B"

                                    ' Name and spec go through set同等検索キーワード with the master type,
                                    ' and then hyphens become spaces. Quantity and unit are used
                                    ' as given.
                                    strDisp_名称 = cKensaku.set同等検索キーワード(strDisp_名称, objItem)
                                    strDisp_名称 = [cStr].skReplace(strDisp_名称, "-", " ")
                                    strDisp_規格 = cKensaku.set同等検索キーワード(strDisp_規格, objItem)
                                    strDisp_規格 = [cStr].skReplace(strDisp_規格, "-", " ")

                                    Dim str階層 As String = [cStr].PrmGet(cDic.ValueGet(gdicPrm, "M900", ""), "階層")
                                    ' When the 階層 setting holds a comma list, its second element
                                    ' is used. For example, "1,2" becomes "2", while "3" stays
                                    ' "3".
                                    If Split(str階層, ",").Count > 1 Then str階層 = Split(str階層, ",")(1)
                                    Dim strKensyoKey As String = ""
                                    ' Key layout: hierarchy, [:], then tab-separated name, spec,
                                    ' quantity, unit and C011 hierarchy. A second [:] introduces
                                    ' name=value pairs separated by semicolons. The 既積算設計書_登録単価
                                    ' branch below splits its A011 on [:].
                                    strKensyoKey = str階層 & "[:]" & strDisp_名称 & vbTab & strDisp_規格 & vbTab & strDisp_数量 & vbTab & strDisp_単位 & vbTab & strDisp_階層
                                    strKensyoKey = strKensyoKey & "[:]発注者名=" & str発注者名 & ";工種名=" & str工種名 & ";新改=" & str新改 & ";歩掛年月日=" & str歩掛年月日 & ";更新日=" & str更新日

                                    strKensyoKey = StrConv(strKensyoKey, VbStrConv.Narrow, 0)
                                    strKensyoKey = UCase(strKensyoKey)
                                    cDic.ValueSet(gdicPrm, "既存設計書キー", strKensyoKey)
                                End If
                            End If
                            Return True

                        Catch ex As Exception
                            MessageBox.Show("既存設計書キー作成_登録単価  の処理に失敗しました。")
                            Return False
                        End Try
                End Select
            End If

            Dim int設計書番号 As Integer = cDic.ValueGet(gdicPrm, "sekkeisyono", 0)
            Dim int積算書番号 As Integer = cDic.ValueGet(gdicPrm, "sekisanno", 0)

            ' Global and protection objects are read from Application.Current.Properties only
            ' after the global startup reports success. The ini file is loaded before the program
            ' type and mode are set from ProKubu (default 0) and ProMode (default 2).
            If cApp.VB6_Application_Startup_Global Then

                Global_Variable = CType(Application.Current.Properties("variable"), Model.Global_Variable)

                cApp.Application_Startup_IniFile()
                Global_Variable.Program_Kubu = cDic.ValueGet(gdicPrm, "ProKubu", 0)
                Global_Variable.Program_Mode = cDic.ValueGet(gdicPrm, "ProMode", 2)

                Gloval_Protect = CType(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
                Gloval_Protect.ProKubu = cDic.ValueGet(gdicPrm, "ProKubu", 0)

                '設計書データベースパスはイニシャルファイルより取得はせず
                '積算メニューより取得となった

                If cApp.Application_Startup_Variable Then
                    ' Startup data is loaded from the parameters first. The design-document
                    ' database path then depends on the mode. Key-building and existing-estimate
                    ' modes use 設計書mdb, and the remaining cases use data.
                    cApp.VB6_Application_Startup_Data(gdicPrm)
                    Dim DirPath_設計書DB As String
                    If gdicPrm.ContainsKey("開発モード") Then
                        If gdicPrm("開発モード").StartsWith("既積算設計書") = True OrElse gdicPrm("開発モード").StartsWith("既存設計書キー作成") = True Then
                            DirPath_設計書DB = cDic.ValueGet(gdicPrm, "設計書mdb", "")
                        ElseIf gdicPrm("開発モード") = "金入りDB一覧" Then
                            DirPath_設計書DB = cDic.ValueGet(gdicPrm, "data", "")
                        End If
                    Else
                        If gdicPrm.ContainsKey("モード") AndAlso Not IsNothing(gdicPrm("モード")) AndAlso (gdicPrm("モード").StartsWith("既積算設計書") = True OrElse gdicPrm("モード").StartsWith("既存設計書キー作成") = True) Then
                            DirPath_設計書DB = cDic.ValueGet(gdicPrm, "設計書mdb", "")
                        Else
                            DirPath_設計書DB = cDic.ValueGet(gdicPrm, "data", "")
                        End If
                    End If
                    ' The connection string uses the ACE OLE DB provider, the chosen database path
                    ' and the workgroup file path from the global variables.
                    Global_Variable.CS_Sekkeisyo = skDBAccess.Get_ConnectionString("Microsoft.ACE.OLEDB.12.0", DirPath_設計書DB, Global_Variable.Workgroup_FilePath, Model.Global_Const.CT_SEKKEISYO_TBL.PASSWORD, "YOUR_DB_USER", "YOUR_DB_PASSWORD")
                End If
            End If

            ' These development modes also replace the parameters from a file, this time after
            ' startup. The 開発モード value is written back because the file-built dictionary is new.
            If gdicPrm.ContainsKey("開発モード") AndAlso gdicPrm("開発モード").startswith("既積算設計書") Then
                Dim dic_prm As New Dictionary(Of String, Object)
                Dim Source As String = ""
                Dim cFile As New SkClasses.Common.SkFile.SkFile
                cFile.Textfile_Input(gdicPrm("Path") & "sys\h2kiniri_kizon_VB6toWPF.txt", Source)
                gdicPrm = Read_InsatuData_sub2(Source)
                cDic.ValueSet(gdicPrm, "開発モード", "既積算設計書")
            ElseIf gdicPrm.ContainsKey("開発モード") AndAlso gdicPrm("開発モード") = "金入りDB一覧" Then
                Dim dic_prm As New Dictionary(Of String, Object)
                Dim Source As String = ""
                Dim cFile As New SkClasses.Common.SkFile.SkFile
                cFile.Textfile_Input(gdicPrm("h2kiniri_VB6toWPF_Path"), Source)
                gdicPrm = Read_InsatuData_sub2(Source)
                gdicPrm.Add("開発モード", "金入りDB一覧")
            End If

            ' The orderer is trimmed and stored back so later lookups by 発注者 see no padding. The
            ' two flags are added with 0 only when the caller did not supply them.
            gdicPrm("発注者") = Trim(cDic.ValueGet(gdicPrm, "発注者", ""))
            If gdicPrm.ContainsKey("複数明細表示") = False Then gdicPrm.Add("複数明細表示", 0) '0:表示しない 1:複数明細表示
            If gdicPrm.ContainsKey("インデックスの再作成") = False Then gdicPrm.Add("インデックスの再作成", 0) '0:しない

            Dim cVM As New Kiniri.Kiniri_ViewModel

            ' The search screen is always set to 置換候補, whatever the caller passed.
            cDic.ValueSet(gdicPrm, "検索画面", "置換候補")

            Dim dicPC設定_優先順 As New Dictionary(Of String, Object)

            Dim dicPC設定 As New Dictionary(Of String, Object)
            If gdicPrm.ContainsKey("パラメータセンタ設定_優先順") Then
                ' Deserialises the serialized priority-order settings and also stores the
                ' resulting dictionary in gdicPrm for the view model. That entry is removed again
                ' before the method returns.
                cDic.dicserializeReverce(0, dicPC設定_優先順, gdicPrm("パラメータセンタ設定_優先順"))

                cDic.ValueSet(gdicPrm, "dicパラメータセンタ設定_優先順", dicPC設定_優先順)
            End If

            '設定　dicPC設定を読み込み
            dic設定親のチェック(dicPC設定_優先順, gdicPrm("発注者"))

            ' The view model receives the same dictionary object, so changes it makes are visible
            ' through gdicPrm until a branch below reassigns gdicPrm.
            cVM.dic設定 = gdicPrm
            ' If the settings hold no 自動計上設定 entry, this indexer throws, and the outer handler
            ' shows the message and returns False.
            cVM.dic自動計上設定 = CType(dicPC設定_優先順("自動計上設定"), Dictionary(Of String, Object))
            cVM.str発注者 = _str発注者

            ' Cached lists and dictionaries kept in this class's fields from earlier calls are
            ' handed to the new view model, so data loaded once can be reused.
            cVM.A004 = cDic.ValueGet(gdicPrm, "A004", "")
            cVM.A011 = cDic.ValueGet(gdicPrm, "A011", "")
            cVM.A012 = cDic.ValueGet(gdicPrm, "A012", "")
            cVM.A014 = cDic.ValueGet(gdicPrm, "A014", "")
            cVM.M900 = cDic.ValueGet(gdicPrm, "M900", "")
            cVM.lstTankahyoItiran_金入DB = _lstTankahyoItiran
            cVM.lstTankahyoItiran_Master = _lstTankahyoItiran_Master
            cVM.str発注者_Master = _str発注者_Master
            cVM.str発注者_表示用 = _str発注者_表示用
            cVM.dic工種 = _dic工種
            cVM.DicKaisoAll = _DicKaisoAll
            cVM.DicHyoAll = _DicHyoAll
            cVM.dic検索 = _Dic検索
            cVM.dic設計書情報 = _Dic設計書情報
            cVM.dicTankahyoItiran_Taio = _dicTankahyoItiran_Taio
            cVM._gOpenPDFInfo = _gOpenPDFInfo
            cVM.intProgram_Mode = _intProgram_Mode

            Dim rtn As Boolean

            ' Both values are tested only when モード is present.
            If gdicPrm.ContainsKey("モード") AndAlso (gdicPrm("モード").trim = "設計書自動読込" OrElse gdicPrm("モード").trim = "自動積み上げ") Then
                rtn = cVM.Yobidashi_Shiborikomi() 'WPF Ver2

            ElseIf (gdicPrm.ContainsKey("モード") AndAlso gdicPrm("モード").trim = "詳細表示") Then
                rtn = cVM.Yobidashi_Syosai_Disp() 'WPF Ver2

            ElseIf (gdicPrm.ContainsKey("モード") AndAlso gdicPrm("モード").trim = "PDF表示") Then
                rtn = cVM.Yobidashi_SekeisyoPdf_Disp()

            ElseIf (gdicPrm.ContainsKey("モード") AndAlso gdicPrm("モード").trim = "過去の設計書") Then
                rtn = cVM.Yobidashi_KakoSekkeisyo()

                ' After these calls gdicPrm points at the view model's settings dictionary, so the
                ' caller sees any results the view model wrote there.
                gdicPrm = cVM.dic設定

            ElseIf (gdicPrm.ContainsKey("モード") AndAlso gdicPrm("モード").trim = "検索") Then
                rtn = cVM.Yobidashi_Kensaku() 'WPF Ver2

                gdicPrm = cVM.dic設定

            ElseIf (gdicPrm.ContainsKey("モード") AndAlso gdicPrm("モード").trim = "構成比検索") Then

                ' Only shows a message, so rtn stays False.
                MessageBox.Show("構成比検索モードは廃止")

            ElseIf (gdicPrm.ContainsKey("モード") AndAlso gdicPrm("モード").trim = "既積算設計書_全設計書") Then
                rtn = cVM.Yobidashi_全設計書検索(gdicPrm("モード").trim)
                gdicPrm = cVM.dic設定
            ElseIf (gdicPrm.ContainsKey("モード") AndAlso gdicPrm("モード").trim = "既積算設計書_登録単価") Then

                ' Splits A011 on [:]. The first part becomes 階層, and the text after the first [:]
                ' becomes A011 with any further [:] markers removed. For example, "X[:]Y[:]Z"
                ' gives 階層 "X" and A011 "YZ". With no [:], A011 becomes empty.
                Dim strA011 As String = cDic.ValueGet(gdicPrm, "A011", "")
                cDic.ValueSet(gdicPrm, "階層", Split(strA011, "[:]")(0))
                If Split(strA011, "[:]").Count > 1 Then
                    gdicPrm("A011") = [cStr].skReplace(strA011.Substring(strA011.IndexOf("[:]") + 3), "[:]", "")
                Else
                    gdicPrm("A011") = ""
                End If
                ' The view model took its A011 copy earlier, so it must be refreshed with the
                ' trimmed value.
                cVM.A011 = gdicPrm("A011")

                rtn = cVM.Yobidashi_全設計書検索(gdicPrm("モード").trim)
                gdicPrm = cVM.dic設定

            ElseIf (gdicPrm.ContainsKey("モード") AndAlso gdicPrm("モード").trim = "一覧定義検索") Then
                Dim cmain As New H2Classes.ViewModel.ViewModel_Kensaku
                rtn = cVM.Yobidashi_一覧定義検索実行()
                gdicPrm = cVM.dic設定

            End If

            ' Removes the list entries and the temporary settings entry so they are not handed
            ' back to the caller in gdicPrm.
            If gdicPrm.ContainsKey("施工P一覧") Then
                gdicPrm.Remove("施工P一覧")
            End If
            If gdicPrm.ContainsKey("市場単価一覧") Then
                gdicPrm.Remove("市場単価一覧")
            End If

            If gdicPrm.ContainsKey("dicパラメータセンタ設定_優先順") Then
                gdicPrm.Remove("dicパラメータセンタ設定_優先順")
            End If

            ' Saves the view model's current state into this class's fields so the next call can
            ' reuse it. The PDF info comes from the Kiniri_ViewModel type itself, not from the cVM
            ' instance.
            _lstTankahyoItiran = cVM.lstTankahyoItiran_金入DB
            _lstTankahyoItiran_Master = cVM.lstTankahyoItiran_Master
            _str発注者 = cVM.str発注者
            _str発注者_Master = cVM.str発注者_Master
            _str発注者_表示用 = cVM.str発注者_表示用
            _dic工種 = cVM.dic工種
            _DicKaisoAll = cVM.DicKaisoAll
            _DicHyoAll = cVM.DicHyoAll
            _Dic検索 = cVM.dic検索
            _Dic設計書情報 = cVM.dic設計書情報
            _dicTankahyoItiran_Taio = cVM.dicTankahyoItiran_Taio
            _gOpenPDFInfo = Kiniri.Kiniri_ViewModel.gOpenPDFInfo
            _intProgram_Mode = cVM.intProgram_Mode

            ' Dispose runs only after the state has been copied out. On an exception, the outer
            ' handler is reached without disposing or copying back.
            cVM.Dispose()
            Return rtn

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return False
        End Try

    End Function
End Class
End Namespace

' Reads estimate and expense settings for one design number from either the design-document or the
' work data set, and saves edited setting dictionaries into the standard and user data sets as
' serialized text. Every save funnels into Save_To_DataSet, which finds or creates a row in the
' shared _dsHyoujyun or _dsUser table keyed by a kind number and a string ID and writes the
' dictionary into its remarks column. Report settings take a second path: nested template
' definitions are replaced by placeholders in the row and written separately through
' H2_Insatu_ViewModel. The pattern and delete helpers only change the caller's dictionaries in
' memory. Each public entry point traps exceptions, logs them to the event log and file log, and
' returns False.
Imports System.Linq
Imports System.Windows.Forms
Imports H2.Innsatu.H2_Insatu_ViewModel
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.ViewModel.ViewModel_Innsatu
Imports H2Classes.ViewModel.ViewModel_Innsatu.Sheet_Ex
Imports Microsoft.Win32
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Model.DataModel
Imports SkClasses.Model.DataModel.SkDataSet
Imports SkClasses.WPF
Imports SkClasses.WPF.SkGakusyu

Partial Public Class Innsatu_ViewModel

#Region "メンバー変数"

#End Region

#Region "個別設定データ"

#Region "設定取得"
    ''' <summary>
    ''' 経費算定方法と積算の設定の取得
    ''' </summary>
    ''' <returns></returns>
    Private Function Get_KeihiSanteiHouhou(ByRef shtI014 As Int16, ByRef intL001Max As Integer, intL000 As Integer, ByRef strA010 As String, ByRef strA011 As String, ByRef strA012 As String, ByRef strA013 As String,
                                           strCn_Sekkeisyo As String, strCn_Sagyo As String, bln_Global_Variable_Sekkeisyo_Data As Boolean, ByRef dsSekkeisyo As DataSet_Sekkeisyo, ByRef dsSagyo As DataSet_Sagyo) As Boolean

        ' The Boolean flag picks the source: the design-document data set (T030) when True,
        ' otherwise the work data set (U030); both branches apply the same field rules. On a
        ' missing row every ByRef output keeps the caller's value.
        Try

            ' A new data manager is built from the connection string on every call; the row is
            ' then looked up by design number intL000.
            If bln_Global_Variable_Sekkeisyo_Data Then
                Dim dbm As DataManager_Sekkeisyo
                dbm = New DataManager_Sekkeisyo(strCn_Sekkeisyo)
                Dim myRow As DataSet_Sekkeisyo.T030Row
                myRow = Nothing
                If dbm.GetRow_T030_L000(dsSekkeisyo, myRow, intL000) Then

                    ' A null calculation method is treated as 0.
                    If myRow.IsI014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計Null = False Then
                        shtI014 = myRow.I014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計
                    Else
                        shtI014 = 0
                    End If
                    ' intL001Max becomes the index of the last estimate in an unbroken run of
                    ' enabled flags, stopping at the first null or False one. Example: flags 1 and
                    ' 2 True and flag 3 False gives 1. If flag 1 is null or False, intL001Max is
                    ' not assigned and keeps the value passed in.
                    If myRow.IsY010_積算1Null = False Then
                        If myRow.Y010_積算1 Then
                            intL001Max = 0
                            If myRow.IsY011_積算2Null = False Then
                                If myRow.Y011_積算2 Then
                                    intL001Max = 1
                                    If myRow.IsY012_積算3Null = False Then
                                        If myRow.Y012_積算3 Then
                                            intL001Max = 2
                                            If myRow.IsY013_積算4Null = False Then
                                                If myRow.Y013_積算4 Then
                                                    intL001Max = 3
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Each of the four estimate titles falls back to its default label when the
                    ' stored title is null.
                    If myRow.IsA010_積算1_タイトルNull = False Then
                        strA010 = myRow.A010_積算1_タイトル
                    Else
                        strA010 = "積算1"
                    End If
                    If myRow.IsA011_積算2_タイトルNull = False Then
                        strA011 = myRow.A011_積算2_タイトル
                    Else
                        strA011 = "積算2"
                    End If
                    If myRow.IsA012_積算3_タイトルNull = False Then
                        strA012 = myRow.A012_積算3_タイトル
                    Else
                        strA012 = "積算3"
                    End If
                    If myRow.IsA013_積算4_タイトルNull = False Then
                        strA013 = myRow.A013_積算4_タイトル
                    Else
                        strA013 = "積算4"
                    End If
                    ' True means a row was found and the outputs were filled; it does not depend
                    ' on how many flags were set.
                    Return True
                End If

            Else

                ' Mirrors the branch above field for field against the U030 table, so a change to
                ' one branch usually needs the same change here.
                Dim dbm As DataManager_Sagyo
                dbm = New DataManager_Sagyo(strCn_Sagyo)
                Dim myRow As DataSet_Sagyo.U030Row
                myRow = Nothing
                If dbm.GetRow_U030_L000(dsSagyo, myRow, intL000) Then

                    If myRow.IsI014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計Null = False Then
                        shtI014 = myRow.I014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計
                    Else
                        shtI014 = 0
                    End If
                    If myRow.IsY010_積算1Null = False Then
                        If myRow.Y010_積算1 Then
                            intL001Max = 0
                            If myRow.IsY011_積算2Null = False Then
                                If myRow.Y011_積算2 Then
                                    intL001Max = 1
                                    If myRow.IsY012_積算3Null = False Then
                                        If myRow.Y012_積算3 Then
                                            intL001Max = 2
                                            If myRow.IsY013_積算4Null = False Then
                                                If myRow.Y013_積算4 Then
                                                    intL001Max = 3
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    If myRow.IsA010_積算1_タイトルNull = False Then
                        strA010 = myRow.A010_積算1_タイトル
                    Else
                        strA010 = "積算1"
                    End If
                    If myRow.IsA011_積算2_タイトルNull = False Then
                        strA011 = myRow.A011_積算2_タイトル
                    Else
                        strA011 = "積算2"
                    End If
                    If myRow.IsA012_積算3_タイトルNull = False Then
                        strA012 = myRow.A012_積算3_タイトル
                    Else
                        strA012 = "積算3"
                    End If
                    If myRow.IsA013_積算4_タイトルNull = False Then
                        strA013 = myRow.A013_積算4_タイトル
                    Else
                        strA013 = "積算4"
                    End If
                    Return True
                End If
            End If

            ' Reached only when the lookup found no row in the chosen data set.
            Return False
        Catch ex As Exception
            ' Exceptions are logged as warnings to both logs and reported as False, the same as a
            ' missing row.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' 経費計算の種類の取得
    ''' </summary>
    ''' <returns></returns>
    Private Function Get_KeihiKeisanSyurui(ByRef shtI001 As Int16, ByRef shtI055 As Int16, ByRef shtI086 As Int16, intL000 As Integer, intL001 As Integer,
                                           strCn_Sekkeisyo As String, strCn_Sagyo As String, bln_Global_Variable_Sekkeisyo_Data As Boolean, ByRef dsSekkeisyo As DataSet_Sekkeisyo, ByRef dsSagyo As DataSet_Sagyo) As Boolean

        Try

            ' As in Get_KeihiSanteiHouhou, the flag chooses T031 or U031; here the row is keyed by
            ' design number and estimate index intL001 together.
            If bln_Global_Variable_Sekkeisyo_Data Then
                Dim dbm As DataManager_Sekkeisyo
                dbm = New DataManager_Sekkeisyo(strCn_Sekkeisyo)
                Dim myRow As DataSet_Sekkeisyo.T031Row
                myRow = Nothing
                If dbm.GetRow_T031_L000_L001(dsSekkeisyo, myRow, intL000, intL001) Then

                    If myRow.IsI001_経費計算_最終計算種類Null = False Then
                        shtI001 = myRow.I001_経費計算_最終計算種類
                    Else
                        shtI001 = 0
                    End If
                    If myRow.IsI055_最低制限価格_区分Null = False Then
                        shtI055 = myRow.I055_最低制限価格_区分
                    Else
                        shtI055 = 0
                    End If
                    If myRow.IsI086_低入札価格_区分Null = False Then
                        ' Only the last decimal digit of the stored low-bid category is kept.
                        ' Example: 23 Mod 10 gives 3. Null gives 0.
                        shtI086 = myRow.I086_低入札価格_区分 Mod 10
                    Else
                        shtI086 = 0
                    End If
                    Return True
                End If
            Else

                Dim dbm As DataManager_Sagyo
                dbm = New DataManager_Sagyo(strCn_Sagyo)
                Dim myRow As DataSet_Sagyo.U031Row
                myRow = Nothing
                If dbm.GetRow_U031_L000_L001(dsSagyo, myRow, intL000, intL001) Then

                    If myRow.IsI001_経費計算_最終計算種類Null = False Then
                        shtI001 = myRow.I001_経費計算_最終計算種類
                    Else
                        shtI001 = 0
                    End If
                    If myRow.IsI055_最低制限価格_区分Null = False Then
                        shtI055 = myRow.I055_最低制限価格_区分
                    Else
                        shtI055 = 0
                    End If
                    If myRow.IsI086_低入札価格_区分Null = False Then
                        shtI086 = myRow.I086_低入札価格_区分 Mod 10
                    Else
                        shtI086 = 0
                    End If
                    Return True
                End If
            End If

            ' No row for this design number and estimate index; the ByRef outputs are left as the
            ' caller passed them.
            Return False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

#End Region

#End Region

#Region "個別設定データ"

#Region "設定読込"
    ''' <summary>
    ''' Fills dic設定値 with kind 4, ID "Setteichi" and key "dic設定値", the same triple Save_Setteichi
    ''' writes with. The two methods must change together or saved values will no longer load.
    ''' </summary>
    Public Function Load_Setteichi(ByRef dic設定値 As Dictionary(Of String, Object)) As Boolean
        Try
            ' The definition load runs only when the report load reports success; its own result
            ' is not checked.
            If _ViewModel_Innsatu1.Get_Cyouhyou(False) Then
                _ViewModel_Innsatu1.Get_Teigi(False)
            End If

            Dim strID As String = "Setteichi"
            Dim intKubun As Integer = 4
            ' Kind 4 is passed in the slot that Save_To_DataSet treats as the design-number
            ' column.
            Me._ViewModel_Innsatu1.Load_From_DataSet("ユーザー", intKubun, dic設定値, strID, "dic設定値")

            Return True
        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
#End Region

#Region "設定保存"

#Region "コード付替"

    ''' <summary>
    ''' Splits the code-reassignment patterns by their "分類1" value and saves each group under ID
    ''' "CodeTukekae", kind 3. Entries whose classification is neither "標準" nor "ユーザー" are written
    ''' to neither group.
    ''' </summary>
    Friend Function Save_CodeTukekae(dicコード付替 As Dictionary(Of String, Object)) As Boolean
        Try

            Dim strID As String = "CodeTukekae"
            Dim dic標準 As New Dictionary(Of String, Object)
            Dim dicユーザー As New Dictionary(Of String, Object)

            'データを標準、ユーザーに分割
            Dim myDic As New SkClasses.Common.Dictionary
            For Each myKvp As KeyValuePair(Of String, Object) In dicコード付替
                ' Each value is indexed by key through late binding, so every entry must be a
                ' dictionary holding "分類1". A missing key throws, and the method returns False
                ' without saving anything.
                Dim strType As String = myKvp.Value("分類1")
                Select Case strType
                    Case "標準"
                        myDic.ValueSet(dic標準, myKvp.Key, dicコード付替(myKvp.Key))
                    Case "ユーザー"
                        myDic.ValueSet(dicユーザー, myKvp.Key, dicコード付替(myKvp.Key))
                End Select
            Next

            ' Both groups are saved even when one is empty, so an empty group still replaces
            ' whatever that store held for this ID. The Boolean results of Save_To_DataSet are not
            ' checked.
            Dim intKubun As Integer = 3
            Dim af標準 As New Dictionary(Of String, Object)
            af標準.Add("dicコード付替", dic標準)
            Me.Save_To_DataSet("標準", intKubun, strID, af標準)
            Dim afユーザー As New Dictionary(Of String, Object)
            afユーザー.Add("dicコード付替", dicユーザー)
            ' Wrapping the group under "dicコード付替" gives the stored text a named top-level key.
            Me.Save_To_DataSet("ユーザー", intKubun, strID, afユーザー)

            Return True
        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#End Region

#Region "帳票"


    ''' <summary>
    ''' Saves report patterns the same way as Save_CodeTukekae, but with ID "Cyouhyou" and kind 2,
    ''' and then writes each pattern's templates through Save_Cyouhyou_Patern.
    ''' </summary>
    Friend Function Save_Cyouhyou(dic帳票 As Dictionary(Of String, Object)) As Boolean
        Try

            Dim strID As String = "Cyouhyou"
            Dim dic標準 As New Dictionary(Of String, Object)
            Dim dicユーザー As New Dictionary(Of String, Object)

            'データを標準、ユーザーに分割
            Dim myDic As New SkClasses.Common.Dictionary
            For Each myKvp As KeyValuePair(Of String, Object) In dic帳票
                Dim strType As String = myKvp.Value("分類1")
                Select Case strType
                    Case "標準"
                        myDic.ValueSet(dic標準, myKvp.Key, dic帳票(myKvp.Key))
                    Case "ユーザー"
                        myDic.ValueSet(dicユーザー, myKvp.Key, dic帳票(myKvp.Key))
                End Select
            Next

            ' Kind 2 keeps report rows apart from code-reassignment rows (3) and settings rows
            ' (4), which share the same tables.
            Dim intKubun As Integer = 2
            Dim af標準 As New Dictionary(Of String, Object)
            af標準.Add("dic帳票", dic標準)
            Me.Save_To_DataSet("標準", intKubun, strID, af標準)
            Dim afユーザー As New Dictionary(Of String, Object)
            afユーザー.Add("dic帳票", dicユーザー)
            Me.Save_To_DataSet("ユーザー", intKubun, strID, afユーザー)

            ' Templates are written after the dataset save. Each pattern is attempted even if an
            ' earlier one fails, and any failure makes this method return False.
            Dim blnPatternOK As Boolean = True
            For Each myPattern As KeyValuePair(Of String, Object) In dic帳票
                If Save_Cyouhyou_Patern(CType(myPattern.Value, Dictionary(Of String, Object))) = False Then
                    blnPatternOK = False
                End If

            Next

            Return blnPatternOK
        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes each nested dictionary in one report pattern as a template, keyed by the entry's
    ''' "分類1", the pattern's "パターンID" and the entry's "テンプレートID". Scalar entries are skipped here
    ''' because Save_To_DataSet stores them in the data-set row.
    ''' </summary>
    Friend Function Save_Cyouhyou_Patern(dic帳票パターン As Dictionary(Of String, Object)) As Boolean
        Try

            ' A fresh print view model is created for each pattern and used only for template
            ' writes.
            Dim myViewModel_Insatu As New H2_Insatu_ViewModel
            Dim mycls As New SkClasses.Common.Dictionary
            Dim strパターンID As String = dic帳票パターン("パターンID")
            For Each myKvp In dic帳票パターン
                ' Only values that are themselves dictionaries are treated as template
                ' definitions; the others are left to the data-set row.
                If TypeOf (myKvp.Value) Is Dictionary(Of String, Object) Then
                    Dim aa As New Dictionary(Of String, Object)
                    aa.Add("定義", myKvp.Value)
                    ' Both lookups run on the nested definition, not on the pattern, so every
                    ' template definition must carry its own "分類1" and "テンプレートID".
                    Dim strKubun As String = myKvp.Value("分類1")
                    Dim strFieldName As String = myKvp.Value("テンプレートID")
                    Dim bb As String = ""
                    mycls.dicserialize(0, aa, bb)
                    ' The definition is wrapped as {"定義": definition} and serialized into bb
                    ' before being written. A failed write shows a message box and moves on to the
                    ' next template.
                    If myViewModel_Insatu.TemplateSave_toField_fromObj(strKubun, strパターンID, strFieldName, Nothing, Nothing, Nothing, Nothing, bb) = False Then
                        Dim a00 As String = "テンプレートデータの保存に失敗しました"
                        System.Windows.MessageBox.Show(a00)

                    End If

                End If
            Next


            ' A failed template write does not change this result; only an exception returns
            ' False. Save_Cyouhyou therefore sees a failure only when an exception occurs here.
            Return True
        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
#End Region

#Region "設定値"

    ''' <summary>
    ''' Settings values are user-only, so only the user store is written, with kind 4 and ID
    ''' "Setteichi".
    ''' </summary>
    Friend Function Save_Setteichi(dic設定値 As Dictionary(Of String, Object)) As Boolean
        Try

            Dim strID As String = "Setteichi"
            Dim mycls As New SkClasses.Common.Dictionary

            ' The same kind 4 as Save_KobetuJyouhou; the different IDs keep the two in separate
            ' rows.
            Dim intKubun As Integer = 4
            Dim af As New Dictionary(Of String, Object)
            af.Add("dic設定値", dic設定値)
            Me.Save_To_DataSet("ユーザー", intKubun, strID, af)

            Return True
        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#End Region

#Region "個別情報"

    ''' <summary>
    ''' Stores individual information in the user store as kind 4 under ID "KobetuJyouhou", wrapped
    ''' under "dic個別情報".
    ''' </summary>
    Friend Function Save_KobetuJyouhou(dic個別情報 As Dictionary(Of String, Object)) As Boolean
        Try

            Dim strID As String = "KobetuJyouhou"
            Dim mycls As New SkClasses.Common.Dictionary

            Dim intKubun As Integer = 4
            Dim af As New Dictionary(Of String, Object)
            af.Add("dic個別情報", dic個別情報)
            Me.Save_To_DataSet("ユーザー", intKubun, strID, af)

            Return True
        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#End Region

#Region "パターンの保存"
    ''' <summary>
    ''' Copies the entry for strPatternID from dicコード付替 into dicコード付替パターン. Nothing is written to a
    ''' data set here.
    ''' </summary>
    Friend Function Save_CodeTukekaePattern(ByRef dicコード付替 As Dictionary(Of String, Object), strPatternID As String, dicコード付替パターン As Dictionary(Of String, Object)) As Boolean
        Try
            Dim mydic As New SkClasses.Common.Dictionary
            ' The dictionary indexer throws when strPatternID is not in dicコード付替; the exception is
            ' logged and False is returned.
            mydic.ValueSet(dicコード付替パターン, strPatternID, dicコード付替(strPatternID))
            Return True
        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same copy as Save_CodeTukekaePattern for report patterns; a missing strPatternID also ends
    ''' in a logged exception and False.
    ''' </summary>
    Friend Function Save_CyouhyouPattern(ByRef dic帳票 As Dictionary(Of String, Object), strPatternID As String, dic帳票パターン As Dictionary(Of String, Object)) As Boolean
        Try
            Dim mydic As New SkClasses.Common.Dictionary
            mydic.ValueSet(dic帳票パターン, strPatternID, dic帳票(strPatternID))
            Return True
        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
#End Region

#Region "保存・読込共通"

    ''' <summary>
    ''' データセットへのデータの保存処理
    ''' </summary>
    ''' <param name="strKanrikubun">管理区分</param>
    ''' <param name="intL000">設計書No.</param>
    ''' <param name="strID">データID</param>
    ''' <param name="dic帳票">保存データ</param>
    ''' <returns></returns>
    Friend Function Save_To_DataSet(strKanrikubun As String, intL000 As Integer, strID As String, dic帳票 As Dictionary(Of String, Object)) As Boolean
        ' Callers pass a kind number as intL000, so rows are matched on that number plus strID.
        ' Only rows in the in-memory tables are changed here.
        Try

            Dim myDic As New SkClasses.Common.Dictionary
            Dim strCn_Hyoujyun As String = Global_Variable.CS_Hyoujyun
            Dim strCn_User As String = Global_Variable.CS_User
            Dim dbmHyoujyun As New DataManager_Hyoujyun(strCn_Hyoujyun)
            Dim dbmUser As New DataManager_User(strCn_User)

            ' "標準" writes table T180 and "ユーザー" writes table T280, with the same logic. Any other
            ' value falls through to False.
            Select Case strKanrikubun
                Case "標準"
                    'データに追加

                    Dim myRows As IEnumerable(Of DataSet_Hyoujyun.T180Row)
                    '自分のデータを探す.ユーザーは一ユーザー一データでは有るが、READ-ONLY時にマスタパスを開く可能性があるため共通Where記述
                    myRows = _dsHyoujyun.T180.
                        Where(Function(r) r.L000_設計書No = intL000 AndAlso
                        r.A000_帳票パターンカウントID = strID)

                    ' If more than one row matches, only the first one is updated.
                    If myRows.Count > 0 Then
                        Dim myRow As DataSet_Hyoujyun.T180Row = myRows.First

                        'ここで納める
                        'コード付替フィールドに更新
                        dic帳票 = Save_To_DataSet_sub(strID, dic帳票)
                        Dim strJson As String = Nothing
                        ' The remarks column is overwritten only when serialization succeeds;
                        ' otherwise the row keeps its old text, yet True is still returned.
                        If myDic.dicserialize(0, dic帳票, strJson) Then
                            myRow.M010_備考 = strJson
                        End If

                        Return True
                    Else
                        ' When no matching row exists, a new row is built with the key columns and
                        ' fixed defaults. It is added to the table only after its remarks are set.
                        Dim myRow As DataSet_Hyoujyun.T180Row = _dsHyoujyun.T180.NewRow
                        myRow.L000_設計書No = intL000
                        myRow.A000_帳票パターンカウントID = strID

                        ' Fixed start and end values are written into the new row's period
                        ' columns.
                        myRow.D000_運用開始年月 = #1/1/1997#
                        myRow.D001_有効終了年月 = #12/31/2099#
                        myRow.L003_行No = 0 'H22.11.8  処理変更のため追加

                        'ここで納める
                        'コード付替フィールドに更新
                        dic帳票 = Save_To_DataSet_sub(strID, dic帳票)
                        Dim strJson As String = Nothing
                        If myDic.dicserialize(0, dic帳票, strJson) Then
                            myRow.M010_備考 = strJson
                        End If

                        _dsHyoujyun.T180.AddT180Row(myRow)

                        Return True
                    End If
                Case "ユーザー"


                    Dim myRows As IEnumerable(Of DataSet_User.T280Row)
                    '自分のデータを探す.ユーザーは一ユーザー一データでは有るが、READ-ONLY時にマスタパスを開く可能性があるため共通Where記述
                    myRows = _dsUser.T280.
                        Where(Function(r) r.L000_設計書No = intL000 AndAlso
                        r.A000_帳票パターンカウントID = strID)

                    ' Same find-or-create rule as the standard branch, applied to the user table.
                    If myRows.Count > 0 Then
                        Dim myRow As DataSet_User.T280Row = myRows.First

                        'ここで納める
                        'コード付替フィールドに更新
                        dic帳票 = Save_To_DataSet_sub(strID, dic帳票)
                        Dim strJson As String = Nothing
                        If myDic.dicserialize(0, dic帳票, strJson) Then
                            myRow.M010_備考 = strJson
                        End If

                        Return True
                    Else
                        Dim myRow As DataSet_User.T280Row = _dsUser.T280.NewRow
                        myRow.L000_設計書No = intL000
                        myRow.A000_帳票パターンカウントID = strID

                        myRow.D000_運用開始年月 = #1/1/1997#
                        myRow.D001_有効終了年月 = #12/31/2099#
                        myRow.L003_行No = 0 'H22.11.8  処理変更のため追加

                        'ここで納める
                        'コード付替フィールドに更新
                        dic帳票 = Save_To_DataSet_sub(strID, dic帳票)
                        Dim strJson As String = Nothing
                        If myDic.dicserialize(0, dic帳票, strJson) Then
                            myRow.M010_備考 = strJson
                        End If

                        _dsUser.T280.AddT280Row(myRow)
                        Return True
                    End If
            End Select
            ' Reached only for an unrecognised strKanrikubun; no row is touched.
            Return False
        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the dictionary that is actually serialized into the row. For ID "Cyouhyou", nested
    ''' dictionaries inside each pattern are replaced with the string "[DIC]", because those
    ''' definitions are saved as templates instead. Other IDs pass through unchanged.
    ''' </summary>
    Private Function Save_To_DataSet_sub(ByVal strID As String, ByVal dic帳票 As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Try
            Select Case strID
                Case "Cyouhyou"
                    Dim mydic As New Dictionary(Of String, Object)
                    ' Expects dic帳票("dic帳票") to map each pattern ID to a dictionary of that
                    ' pattern's items.
                    For Each myitemkey As Object In dic帳票("dic帳票")
                        Dim newdic As New Dictionary(Of String, Object)
                        For Each myitemkey_value As Object In myitemkey.value
                            ' Example: a pattern {"パターンID":"P1", "分類1":"標準", "T1":{…}} becomes
                            ' {"パターンID":"P1", "分類1":"標準", "T1":"[DIC]"}.
                            If TypeOf (myitemkey_value.value) Is Dictionary(Of String, Object) Then
                                newdic.Add(myitemkey_value.Key, "[DIC]")
                            Else
                                newdic.Add(myitemkey_value.Key, myitemkey_value.value)
                            End If
                        Next
                        mydic.Add(myitemkey.key, newdic)
                    Next

                    Return New Dictionary(Of String, Object) From {{"dic帳票", mydic}}
                ' Code reassignment, settings values and individual information are stored whole,
                ' nested dictionaries included.
                Case Else
                    Return dic帳票
            End Select
        Catch ex As Exception
            ' On any error the input is returned unchanged, so the row would then hold the full
            ' nested report data rather than placeholders.
            Return dic帳票
        End Try

    End Function

    ''' <summary>
    ''' パターンの削除
    ''' </summary>
    ''' <param name="dicコード付替">コード付替データ</param>
    ''' <param name="strPatternID">削除パターンID</param>
    ''' <returns></returns>
    Friend Function Delete_CodeTukekaePattern(ByRef dicコード付替 As Dictionary(Of String, Object), strPatternID As String) As Boolean
        Try

            ' Removes the pattern from the caller's dictionary only. A missing ID is not an error
            ' and still returns True.
            If dicコード付替.ContainsKey(strPatternID) Then
                dicコード付替.Remove(strPatternID)
            End If

            Return True
        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' パターンの削除
    ''' </summary>
    ''' <param name="strPatternID">削除パターンID</param>
    ''' <returns></returns>
    Friend Function Delete_CyouhyouPattern(ByRef dic帳票 As Dictionary(Of String, Object), strPatternID As String) As Boolean
        Try
            ' Same as Delete_CodeTukekaePattern; nothing in the data sets changes until one of the
            ' save methods runs.
            If dic帳票.ContainsKey(strPatternID) Then
                dic帳票.Remove(strPatternID)
            End If

            Return True
        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#End Region


#End Region

#End Region

End Class

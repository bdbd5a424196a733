Imports SkClasses
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Common.SkLog
Imports System.Globalization
Imports System.Collections.ObjectModel
Imports SkClasses.WPF.Collections


Partial Public Class Kihon_ViewModel
    Implements IDisposable





    ''' <summary>
    ''' Copies the selected weekly-holiday correction category onto the given estimate row, then
    ''' passes the selected coefficient dictionary to Set週休補正係数. There is no Try block, so an
    ''' exception reaches the caller. Otherwise the result is always True.
    ''' </summary>
    Private Function Update_週休補正_M900(active_設計書_積算 As H2Classes.Model.Row_T031_設計書_積算) As Boolean

        active_設計書_積算.T031_M900_週休補正区分 = Selected_週休補正区分
        active_設計書_積算.Set週休補正係数(Selected_週休補正係数Dictionary)

        Return True

    End Function


    ''' <summary>
    ''' レベル２の民間土木を検索するためにItemPropertyChangedObservableCollection(Of row_単価詳細設定)をDictionary(Of Integer, String)に変換
    ''' </summary>
    ''' <param name="clt単価詳細設定_基礎_損料"></param>
    ''' <returns></returns>
    Private Function clt単価詳細設定_To_Dic単価詳細設定(clt単価詳細設定_基礎_損料 As ObservableCollection(Of H2Classes.Model.row_単価詳細設定)) As Dictionary(Of Integer, String)
        ' Turns the unit-price detail rows into a dictionary keyed by position. Each value is
        ' "table:name", or "" when no match is found. Any exception is logged to both logs and
        ' Nothing is returned.
        Try
            Dim 単価詳細設定 As String = ""
            Dim tmpDictionary単価詳細設定 As New Dictionary(Of Integer, String)

            ' Keys start at 1 and follow collection order, so the third row always gets key 3. An
            ' empty collection gives an empty dictionary.
            Dim id = 1

            For Each row単価詳細設定 In clt単価詳細設定_基礎_損料
                ' The first lookup needs the standard table, the type number and the name to all
                ' match the loaded name list.
                Dim tankaName = (From n As H2Classes.Model.Row_TankaName In _lstTankaName
                                 Where n.TankaKijyunTable = row単価詳細設定.TankaKijyunTable _
                                       AndAlso
                                       n.TankaSyuruiNo = row単価詳細設定.TankaSyuruiNo _
                                       AndAlso
                                       n.TankaName = row単価詳細設定.TankaName).FirstOrDefault
                If tankaName IsNot Nothing Then
                    単価詳細設定 = row単価詳細設定.TankaKijyunTable & ":" & tankaName.TankaName
                Else
                    ' The fallback drops the table condition. The first entry with the same type
                    ' number and name is taken, whichever table it belongs to, and its own table
                    ' is used in the result.
                    Dim tankaName別県 = (From n As H2Classes.Model.Row_TankaName In _lstTankaName
                                         Where
                                               n.TankaSyuruiNo = row単価詳細設定.TankaSyuruiNo _
                                               AndAlso
                                               n.TankaName = row単価詳細設定.TankaName).FirstOrDefault
                    ' With no match either way, the value is reset to "". A row never inherits the
                    ' text of the previous row.
                    If tankaName別県 Is Nothing Then
                        単価詳細設定 = ""
                    Else
                        単価詳細設定 = tankaName別県.TankaKijyunTable & ":" & tankaName別県.TankaName
                    End If
                End If
                ' Add cannot hit a duplicate key here, because id increases on every pass.
                tmpDictionary単価詳細設定.Add(id, 単価詳細設定)
                id += 1

            Next
            Return tmpDictionary単価詳細設定
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the design document's display-setting string from the current selections and writes
    ''' it back. If an exception occurs, it logs, returns False and leaves the stored string
    ''' unchanged.
    ''' </summary>
    Friend Function update表示設定() As Boolean
        Try
            Dim Selected表示設定 As New H2.Master.Master_ViewModel_表示設定

            Selected表示設定.Selected単価適用年月 = Selected_単価適用日
            Selected表示設定.Selected_歩掛年月日 = Selected_歩掛年月日
            Selected表示設定.表示設定_ルール = Selected_発注者マスター.表示設定_ルール
            Selected表示設定.設定文字列 = T030_設計書インスタンス._T030_設計書.T030_M900_表示設定
            Selected表示設定.歩掛年度ルール = Selected_発注者マスター.歩掛年度ルール
            ' Loads the item source before Update設定文字列 regenerates the string from the values
            ' assigned above.
            Selected表示設定.getItemsSource()
            Selected表示設定.Update設定文字列()
            ' Only the 民間土木 product replaces the generated string. It then uses a fixed value
            ' chosen from the orderer master's name.
            Select Case Gloval_Protect.ProKubu
                Case PK.KIHONPACK_民間土木
                    ' InStr is 1-based and returns 0 when the text is absent. "土木" is tested
                    ' first, so a name containing both words gets "IPH土木". A name with neither
                    ' keeps the generated string.
                    If InStr(1, CType(Selected_発注者マスター, H2Classes.Model.Row_Select_Base).Name, "土木") > 0 Then

                        Selected表示設定.設定文字列 = "IPH土木"
                    ElseIf InStr(1, CType(Selected_発注者マスター, H2Classes.Model.Row_Select_Base).Name, "建築") > 0 Then

                        Selected表示設定.設定文字列 = "IPH建築"
                    End If
            End Select
            T030_設計書インスタンス._T030_設計書.T030_M900_表示設定 = Selected表示設定.設定文字列
            Return True
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Makes the estimate with 積算ID active and returns its unit-price application month as display
    ''' text. It returns "" when the switch fails, the value is not numeric or is 199901 or less, or
    ''' an exception is logged.
    ''' </summary>
    Public Function get単価適用日(積算ID As Integer) As String

        ' The Integer literal 0 converts to the string "0". If no base row is found below,
        ' TryParse then yields 0, which leads to "".
        Dim t単価適用日 As String = 0
        Try

            ' Gregorian ja-JP culture used to parse the "yyyy/MM/dd" text built below.
            Dim culturegengou As New CultureInfo("ja-JP", False)
            culturegengou.DateTimeFormat.Calendar = New GregorianCalendar


            If Me.T030_設計書インスタンス.childViewModel_T031_設計書_積算.積算Change(積算ID) Then
                ' Or evaluates both sides. The settings are reloaded when the stored month is 0,
                ' and also whenever the base collection is empty, even if a month is stored.
                If Me.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_A037_単価適用日 = 0 _
                Or
                _Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎.Count < 1 Then
                    '単価詳細設定を設定する
                    If _Kihon_ViewModel_単価詳細設定.get_clt単価詳細設定_From設計書_積算(Me.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算) Then
                        ' Takes TekiyouNengetu from the first row of the base price type. If there
                        ' is none, the value stays "0".
                        Dim 基礎Row = (From a As H2Classes.Model.row_単価詳細設定 In _Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎
                                       Where
                                    a.TankaSyuruiNo = TankaSyuruiNo.基礎 _
                                         ).FirstOrDefault
                        If 基礎Row IsNot Nothing Then
                            t単価適用日 = 基礎Row.TekiyouNengetu
                        End If
                    End If


                Else
                    t単価適用日 = Me.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_A037_単価適用日

                End If
                Dim tmp単価適用日 As Integer
                If Integer.TryParse(t単価適用日, tmp単価適用日) Then
                    Dim cultureitem As New CultureInfo("ja-JP", False)
                    cultureitem.DateTimeFormat.Calendar = New JapaneseCalendar
                    If tmp単価適用日 > 199901 Then
                        ' A labour-rate combo entry, when one is found, supplies the display text
                        ' instead of the era formatting.
                        Dim row単価適用日_comboitem = get単価適用日文字_労務単価名取得(t単価適用日)
                        If row単価適用日_comboitem Is Nothing Then

                            ' Format$ builds a date string from the yyyymm number, e.g. 202104
                            ' becomes "2021/04/01". This is parsed as a Gregorian date and
                            ' rendered with the Japanese calendar as era name, era year and
                            ' two-digit month.
                            Return (DateTime.Parse(Format$(tmp単価適用日, "0000/00/'01'"), culturegengou).ToString("gy年MM月", cultureitem))
                        Else
                            Return row単価適用日_comboitem.str単価適用日
                        End If

                    Else
                        Return ""
                    End If

                End If
            End If

        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Finds the combo entry that labels a month with its labour-rate edition. It returns Nothing
    ''' when the common temporary-works setting, the table-name format or the lookup does not fit,
    ''' and also after a logged exception.
    ''' </summary>
    Friend Function get単価適用日文字_労務単価名取得(str単価適用日 As String) As H2Classes.Model.Kihon_Model.row_単価適用日_ComboBox
        Try

            Dim culturegengou As New CultureInfo("ja-JP", False)
            culturegengou.DateTimeFormat.Calendar = New GregorianCalendar

            ' Takes the first common temporary-works row whose name is neither "設定しない" nor empty.
            Dim 基礎設定 = (From a As H2Classes.Model.row_単価詳細設定 In _Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎
                            Where
                                (
                                a.TankaSyuruiNo = TankaSyuruiNo.共通仮設 _
                                AndAlso
                                a.TankaName <> "設定しない"
                                ) _
                                And
                                a.TankaName <> ""
                            ).FirstOrDefault
            If 基礎設定 IsNot Nothing Then
                ' The standard table name is split on underscores. Exactly four parts are
                ' required, and the second part holds the yyyymm.
                Dim strTankaNameSplit = 基礎設定.TankaKijyunTable.Split("_"c)
                Dim datTekiyou As Date


                ' The yyyymm has "01" appended and is formatted as a date, e.g. "202103" gives
                ' "2021/03/01". A non-numeric part makes CInt throw, which is caught and gives
                ' Nothing.
                If strTankaNameSplit.Length = 4 AndAlso Date.TryParse(Format$(CInt(strTankaNameSplit(1) & "01"), "0000/00/00"), culturegengou, System.Globalization.DateTimeStyles.AssumeLocal, datTekiyou) Then
                    ' The combo list is filled on first use only. Later calls reuse the cached
                    ' entries.
                    If _lst単価適用日_ComboBox.Count < 1 Then
                        GetList_単価適用日_ComboBox(_lst単価適用日_ComboBox, "")
                    End If
                    Dim lst名称の一覧 = (From n As H2Classes.Model.Kihon_Model.row_単価適用日_ComboBox In _lst単価適用日_ComboBox
                                     Where
                                            ' Entries match on the exact label "+", the
                                            ' era-formatted month of the table, and "労務単価".
                                            n.単価適用年月表示 = "+" & datTekiyou.ToString("ggyy年MM月", Global_CultureInfo) & "労務単価" _
                                            AndAlso
                                            ' The entry's month must also be greater than the
                                            ' argument by string comparison. The first such entry
                                            ' in list order is returned.
                                            n.str単価適用日 > str単価適用日
                                 )
                    Dim row単価適用日 = lst名称の一覧.FirstOrDefault

                    If row単価適用日 IsNot Nothing Then
                        Return row単価適用日

                    End If

                End If
            End If
            Return Nothing

        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Makes the estimate with 積算ID active and returns its unit-price area name. It returns "" when
    ''' the switch fails or an exception is logged.
    ''' </summary>
    Public Function get地区名(積算ID As Integer) As String
        Try
            If Me.T030_設計書インスタンス.childViewModel_T031_設計書_積算.積算Change(積算ID) Then

                Dim 単価地区 As String = ""
                ' An empty stored area is refilled from the first base price row's Chiku. If the
                ' settings cannot be loaded, it stays "".
                If String.IsNullOrEmpty(Me.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_A039_単価地区) Then
                    '単価詳細設定を設定する
                    If _Kihon_ViewModel_単価詳細設定.get_clt単価詳細設定_From設計書_積算(Me.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算) Then
                        Dim 基礎Row = (From a As H2Classes.Model.row_単価詳細設定 In _Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎
                                       Where
                                    a.TankaSyuruiNo = TankaSyuruiNo.基礎 _
                                         ).FirstOrDefault
                        If 基礎Row IsNot Nothing Then
                            単価地区 = 基礎Row.Chiku
                        End If
                    End If


                Else
                    単価地区 = Me.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_A039_単価地区
                End If

                ' A new price view model is created on every call to read the latest-area-only
                ' name list.
                Dim RowName = (From n As H2Classes.Model.Row_TankaName In (New H2Classes.ViewModel.ViewModel_Tanka).GetList_TankaName_最新地区のみ()
                               Where n.ChikuName = 単価地区).FirstOrDefault

                If RowName IsNot Nothing Then
                    Return RowName.ChikuName
                Else
                    Return 単価地区
                End If

            End If
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
        Return ""

    End Function


    ''' <summary>
    ''' Converts the auto-read order-document text to keys and deserializes it into a dictionary. On
    ''' failure it logs an error to the file log only and returns what was filled so far, possibly
    ''' empty, never Nothing.
    ''' </summary>
    Private Function Get自動読込発注図書値Dictionary(str自動読込データ As String) As Dictionary(Of String, Object)
        Dim mySkStringData As SkStringData = New SkStringData
        Dim NOW_Dictionary As SkClasses.Common.Dictionary = New SkClasses.Common.Dictionary
        Dim tmpDictionary As New Dictionary(Of String, Object)


        Try
            tmpDictionary.Clear()
            Dim str変換 As String = mySkStringData.KeywordHenkanToKey(str自動読込データ)
            NOW_Dictionary.dicserializeReverce(0, tmpDictionary, str変換)

        Catch ex As Exception
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
        Finally
            mySkStringData = Nothing
        End Try
        Return tmpDictionary
    End Function

    ''' <summary>
    ''' Builds the rows shown after an auto-read. Each row pairs two label/value items, and missing
    ''' keys show "読込なし". It returns Nothing after a logged exception.
    ''' </summary>
    Public Function Get自動読込発注図書値(str自動読込データ As String) As Collections.ObjectModel.ObservableCollection(Of Kihon_Model.row_設定内容)

        Dim NOW_Dictionary As SkClasses.Common.Dictionary = New SkClasses.Common.Dictionary
        Dim tmpDictionary As ObservableCollection(Of Kihon_Model.row_設定内容)

        Try
            tmpDictionary = New ObservableCollection(Of Kihon_Model.row_設定内容)
            Dim dic = Get自動読込発注図書値Dictionary(str自動読込データ)
            ' The construction name is read from key "工事名1", not "工事名".
            tmpDictionary.Add(New Kihon_Model.row_設定内容("単価適用日", NOW_Dictionary.ValueGet(dic, "単価適用日", "読込なし"), "工事名", NOW_Dictionary.ValueGet(dic, "工事名1", "読込なし")))
            tmpDictionary.Add(New Kihon_Model.row_設定内容("単価地区", NOW_Dictionary.ValueGet(dic, "単価地区", "読込なし"), "工事場所", NOW_Dictionary.ValueGet(dic, "工事場所", "読込なし")))
            tmpDictionary.Add(New Kihon_Model.row_設定内容("", "", "発注者名", NOW_Dictionary.ValueGet(dic, "発注者名", "読込なし")))
            ' The third row starts with an empty first pair. It is filled only if a weekly-holiday
            ' value is found.
            Dim row_その他 = tmpDictionary(2)
            '週休2日
            Dim strDic週休日 As String = Nothing
            For Each keyDeta In dic.Keys
                ' AndAlso binds tighter than OrElse. A key qualifies if it starts with "【経】" and
                ' contains "週休", or if it starts with "週休". The first non-blank value in
                ' enumeration order wins.
                If keyDeta.StartsWith("【経】") AndAlso keyDeta.Contains("週休") OrElse keyDeta.StartsWith("週休") Then
                    If Not String.IsNullOrWhiteSpace(dic(keyDeta)) Then
                        strDic週休日 = dic(keyDeta)
                        Exit For
                    End If


                End If
            Next

            If Not String.IsNullOrWhiteSpace(strDic週休日) Then

                row_その他._strName1 = "週休2日"

                row_その他._strValue1 = strDic週休日

            End If

            ' The fourth row, for the estimate standard edition, is added only while the year
            ' check is enabled. A blank value shows "読込なし".
            If Me.自動読込_歩掛年度チェック = True Then
                Dim str積算基準書適用版 = NOW_Dictionary.ValueGet(dic, "積算基準書適用年版", "")
                If String.IsNullOrWhiteSpace(str積算基準書適用版) Then
                    str積算基準書適用版 = "読込なし"
                Else
                    str積算基準書適用版 = "適用年版　" & str積算基準書適用版
                End If
                tmpDictionary.Add(New Kihon_Model.row_設定内容("積算基準", str積算基準書適用版, "", ""))
            End If


            Return tmpDictionary


        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the value of the first construction-info row with the given item name. It returns ""
    ''' when the collection is Nothing or no row matches.
    ''' </summary>
    Public Function Get基本工事情報(strKomoku As String) As String

        If _clt工事情報 IsNot Nothing Then
            Dim Row工事情報 = (From a As H2Classes.Model.Row_工事情報 In _clt工事情報
                               Where
                                    a.工事情報_項目名 = strKomoku
                                     ).FirstOrDefault

            If Row工事情報 IsNot Nothing Then
                Return Row工事情報.工事情報_項目値
            End If
        End If

        Return ""

    End Function

    ''' <summary>
    '''発注図書読込チェック用
    ''' </summary>
    ''' <param name="str自動読込データ"></param>
    ''' <returns></returns>
    Public Function Get自動読込発注図書値進捗表示用(str自動読込データ As String) As String


        ' Builds a multi-line summary of the auto-read values for progress display. It returns
        ' Nothing after a logged exception.
        Dim mySkStringData As SkStringData = New SkStringData
        Dim NOW_Dictionary As SkClasses.Common.Dictionary = New SkClasses.Common.Dictionary
        Dim tmpString As New Text.StringBuilder(String.Empty)


        Try
            Dim str変換 As String
            Dim tmpDictionary = New Dictionary(Of String, Object)

            str変換 = mySkStringData.KeywordHenkanToKey(str自動読込データ)

            NOW_Dictionary.dicserializeReverce(0, tmpDictionary, str変換)


            ' The heading comes first. Each kept entry then adds one "key ： value" line in
            ' dictionary enumeration order.
            tmpString.AppendLine("自動読込みされた発注図書の値")
            For Each keyData In tmpDictionary
                Dim strKey As String
                Dim strValue As String
                ' Expense keys have the "【経】" prefix stripped, and all of them are listed.
                If keyData.Key.StartsWith("【経】") Then
                    strKey = keyData.Key.Substring("【経】".Length)
                    strValue = keyData.Value
                Else
                    ' "工事名1" is shown as "工事名". Four other keys are kept as they are, and every
                    ' other key is skipped.
                    Select Case keyData.Key
                        Case "工事名1"
                            strKey = "工事名"
                            strValue = keyData.Value
                        Case "工事場所", "単価地区", "単価適用日", "積算基準書適用年版"
                            strKey = keyData.Key
                            strValue = keyData.Value
                        Case Else
                            Continue For
                    End Select
                End If

                tmpString.Append(strKey)
                tmpString.Append(" ： ")
                tmpString.AppendLine(strValue)

            Next


        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        Finally
            mySkStringData = Nothing
        End Try
        Return tmpString.ToString

    End Function

    Public Property 自動読込_発注者名 As String


    Public Property 自動読込_単価適用日 As Integer


    Public Property 自動読込_単価地区 As String


    Public Property 自動読込_経費区分 As String


    Public Property 自動読込_計算設定 As String


    Public Property 自動読込_経費区分_確定KeyWord As String


    Public Property 自動読込_発注者 As String


    Public Property 自動読込_歩掛年度チェック As Boolean

    ''' <summary>
    ''' The getter refreshes the backing field from the design document whenever one is loaded, so
    ''' the document's value overrides a value that was set earlier.
    ''' </summary>
    Public Property 自動読込_歩掛年月日 As String
        Get
            If Me.T030_設計書インスタンス IsNot Nothing AndAlso Me.T030_設計書インスタンス._T030_設計書 IsNot Nothing Then
                _自動読込_歩掛年月日 = Me.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込歩掛年月
            End If
            Return _自動読込_歩掛年月日
        End Get
        Set(value As String)
            _自動読込_歩掛年月日 = value
            ' The document is written only while the year check is on. Otherwise the set value
            ' lives only in the field and is replaced on the next get if a document exists.
            If 自動読込_歩掛年度チェック Then
                If Me.T030_設計書インスタンス IsNot Nothing AndAlso Me.T030_設計書インスタンス._T030_設計書 IsNot Nothing Then
                    Me.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込歩掛年月 = value
                End If

            End If
        End Set
    End Property

    Public Property 自動読込_積算基準書適用年版 As String




    ''' <summary>
    ''' 発注図書読込時の歩掛年月日あってるかどうか調べる関数
    ''' </summary>
    ''' <returns></returns>
    Public Function Check自動読込歩掛年度(設定歩掛年度 As Date, 読込歩掛年度 As String) As Boolean

        ' Compares the fiscal year of the configured work-rate date with the year in the first
        ' four digits of a six-character read value. Blank, wrong-length or non-numeric input
        ' gives False.
        Try
            Dim Yearチェック As Boolean = False

            Yearチェック = False
            If Not String.IsNullOrWhiteSpace(読込歩掛年度) Then
                Dim tmp読込年度 As Integer
                Dim tmp設定年度 As Integer
                ' From 25 March onward the date counts toward the fiscal year starting that April.
                ' E.g. 2022/03/25 gives 2022.
                If 設定歩掛年度.Month = 3 AndAlso 設定歩掛年度.Day >= 25 Then
                    tmp設定年度 = 設定歩掛年度.Year
                Else
                    ' Other dates go back three months, so 2022/03/24 gives 2021 and 2022/04/01
                    ' gives 2022.
                    tmp設定年度 = 設定歩掛年度.AddMonths(-3).Year
                End If

                If 読込歩掛年度.Length = 6 AndAlso Integer.TryParse(読込歩掛年度.Substring(0, 4), tmp読込年度) Then
                    Yearチェック = tmp読込年度 = tmp設定年度
                End If

            End If
            Return Yearチェック

        Catch ex As Exception
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try



    End Function

    ''' <summary>
    '''補正方法

    '''週休補正の際の補正方法を表すKeyWordを(週休2日.keyword)

    ''' </summary>
    ''' <returns></returns>

    Public Property 自動読込_週休2日補正 As String



    Public Property 自動読込_週休2日補正_確定済み As Boolean


    ''' <summary>
    ''' Delegates to the H2Classes Kihon_ViewModel with the document's display setting, the date and
    ''' the orderer's display rule. It returns "" if any of these sources is missing or an exception
    ''' is logged.
    ''' </summary>
    Public Function get施工パッケージ基準名(dat歩掛年月日 As Date) As String
        Try
            Dim kihon_ViewModel As New H2Classes.ViewModel.Kihon_ViewModel


            If Me.Selected_発注者マスター Is Nothing Or Me.T030_設計書インスタンス Is Nothing Then
                Return ""
            Else
                If Me.T030_設計書インスタンス._T030_設計書 Is Nothing Then
                    Return ""
                End If

            End If
            Return kihon_ViewModel.get施工パッケージ基準名(Me.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定, dat歩掛年月日, Me.Selected_発注者マスター.表示設定_ルール)

        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function


    ''' <summary>
    ''' Only sets the disposed flag. No resources are released here.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then


        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


    Friend Property _dic帳票 As Dictionary(Of String, Object)


    Friend Property _dic設定値 As Dictionary(Of String, Object)


    ''' <summary>
    ''' Passes the construction-info collection to get_帳票項目, then marks "工事名1" and "工事場所" as shown
    ''' regardless of their previous state. It returns False if the collection is Nothing, and True
    ''' only when it holds at least one row.
    ''' </summary>
    Friend Function get_clt工事情報(selected帳票定義 As H2Classes.Model.Row_Select_Base) As Boolean

        If Me._clt工事情報 Is Nothing Then Return False
        get_帳票項目(selected帳票定義, Me._clt工事情報)

        For Each row工事情報 In Me._clt工事情報
            Dim strkey As String = row工事情報.工事情報_項目名
            If strkey = "工事名1" OrElse strkey = "工事場所" Then
                row工事情報.工事情報_表示 = True
            End If


        Next

        If Me._clt工事情報 Is Nothing Or Me._clt工事情報.Count <= 0 Then
            Return False
        Else
            Return True
        End If
    End Function


End Class

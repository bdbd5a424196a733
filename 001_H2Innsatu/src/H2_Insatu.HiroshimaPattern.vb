' Picks and applies the Hiroshima prefecture or Fukuyama city breakdown-report layout for a
' report-settings dictionary, and builds a fixed expense-item definition. The dictionary maps a
' pattern ID to a nested dictionary, and the string under "備考" carries keywords that select the
' layout. GetHiroshimaken帳票パターン scans every pattern and reports the first one whose 備考 marks a
' new-format breakdown. Check_Hiroshimaken帳票パターン looks at one given ID and writes the layout kind,
' default output level and column/cover flags into the shared _HirosimaUtiwakeData, and retitles
' the second tab of TabControl_Hiroshima. GetHiroshimaUtiwakeKeihiHiroshimashi returns a constant
' expense-row definition string.
Imports GrapeCity.Windows.SpreadGrid
Imports System.Windows
Imports System.Windows.Controls
Imports GrapeCity.Windows.SpreadGrid.Modeling
Imports Microsoft.Win32

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

    '当クラスのインスタンス

#Region "広島　福山"
    ''' <summary>
    ''' Returns True only when the pattern's 備考 contains 広島県新様式内訳書 or 福山市新様式内訳書. A missing ID, a
    ''' non-dictionary value, a missing 備考, another remark or any exception gives False, and an
    ''' exception is logged. Changes to _HirosimaUtiwakeData and the tabs happen as side effects, so
    ''' calling it again for another pattern overwrites the previous settings.
    ''' </summary>
    Private Function Check_Hiroshimaken帳票パターン(ByVal strパターンID As String, ByVal dic帳票 As Dictionary(Of String, Object)) As Boolean
        Dim Tmp_Retu As Boolean = True
        Try
            ' An unknown ID skips everything below and falls through to the False result without
            ' touching any UI or settings.
            If dic帳票.ContainsKey(strパターンID) Then
                'パターンIDが存在している場合
                Dim dic帳票パターン As Dictionary(Of String, Object) = TryCast(dic帳票(strパターンID), Dictionary(Of String, Object))
                ' TryCast yields Nothing for a value that is not a Dictionary(Of String, Object),
                ' so such patterns are treated like patterns without 備考.
                If Not dic帳票パターン Is Nothing AndAlso dic帳票パターン.ContainsKey("備考") Then
                    '広島県の場合
                    Try
                        ' Resets the three flags before the remark is read, so values from a
                        ' previously checked pattern cannot leak into this one. 帳票種類 is not reset
                        ' here, which is why the fallback branch below can see and keep its
                        ' earlier value.
                        If Not _HirosimaUtiwakeData Is Nothing Then
                            _HirosimaUtiwakeData.内訳鑑出力項目簡略 = False
                            _HirosimaUtiwakeData.技術提案列Visible = False
                            _HirosimaUtiwakeData.書式年版 = 0
                        End If

                        ' A 備考 value that cannot convert to String throws here; the inner catch
                        ' rethrows it and the outer catch logs it and returns False.
                        Dim strBiko As String = CType(dic帳票パターン.Item("備考"), String)
                        ' The Hiroshima keyword is tested first, so a remark that contains both
                        ' the Hiroshima and the Fukuyama keyword is handled only as Hiroshima,
                        ' because this block returns.
                        If Not String.IsNullOrWhiteSpace(strBiko) AndAlso strBiko.Contains("広島県新様式内訳書") Then
                            '新様式内訳書

                            If Not _HirosimaUtiwakeData Is Nothing Then

                                '内訳書タイトル
                                Dim ritem As TabItem = TryCast(Me.TabControl_Hiroshima.Items.Item(1), TabItem)
                                '工事費内訳書・
                                '業務費内訳書

                                If strBiko.Contains("植栽管理業務") Then
                                    ' The ElseIf chain stops at the first keyword found in this
                                    ' order. A remark containing both 植栽管理業務 and 業務委託土木 therefore
                                    ' becomes 植栽管理業務. The header text is set on the TabItem at
                                    ' index 1, so the tab control must hold at least two items.
                                    _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.植栽管理業務
                                    ritem.Header = "様式２（植栽管理業務費の内訳及び植栽管理業務の施工体制）・様式３（労務賃金調書）"
                                ElseIf strBiko.Contains("業務委託土木") Then
                                    _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.業務委託土木
                                    ritem.Header = "様式２（業務費内訳書）・様式３（労務賃金調書）"
                                ElseIf strBiko.Contains("業務委託建築") Then
                                    _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.業務委託建築営繕
                                    ritem.Header = "様式２（業務費内訳書）・様式３（労務賃金調書）"

                                ElseIf strBiko.Contains("災害簡略版") Then
                                    _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.土木災害簡略版
                                    ritem.Header = "様式２（工事費内訳書）・様式３（労務賃金調書）"

                                ElseIf strBiko.Contains("維持管理業務") Then
                                    _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.地域維持業務
                                    ritem.Header = "様式２（地域維持業務費の内訳及び地域維持業務の施工体制）・様式３（労務賃金調書）"

                                Else
                                    ' With no subtype keyword, kinds 修正 and the three 営繕土木
                                    ' variants survive from earlier settings, and any other kind
                                    ' becomes 土木. For example, a previous kind of 営繕土木_行下げ stays
                                    ' as it is, while a previous 福山市水道 becomes 土木.
                                    If _HirosimaUtiwakeData.帳票種類 <> 広島県内訳書種類.修正 AndAlso
                                        _HirosimaUtiwakeData.帳票種類 <> 広島県内訳書種類.営繕土木_幅下げ AndAlso
                                        _HirosimaUtiwakeData.帳票種類 <> 広島県内訳書種類.営繕土木_行下げ AndAlso
                                        _HirosimaUtiwakeData.帳票種類 <> 広島県内訳書種類.営繕土木_幅下げ_改版0801 Then
                                        _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.土木
                                    End If
                                    ritem.Header = "様式２（工事費内訳書）・様式３（労務賃金調書）"
                                End If

                                ' Select Case True takes the first case whose expression is True.
                                ' A remark holding both 調査基準価格未満 and 調査基準価格以上 therefore gets 104,
                                ' and a remark with neither gets 0.
                                Select Case True
                                    Case strBiko.Contains("調査基準価格未満")
                                        _HirosimaUtiwakeData.Default帳票出力レベル = 104
                                    Case strBiko.Contains("調査基準価格以上")
                                        _HirosimaUtiwakeData.Default帳票出力レベル = 3
                                    Case Else
                                        _HirosimaUtiwakeData.Default帳票出力レベル = 0
                                End Select

                                ' Both branches set 内訳鑑出力項目簡略 the same way from 出力項目削減. Only
                                ' 技術提案列Visible depends on 技術提案有.
                                If strBiko.Contains("技術提案有") Then
                                    _HirosimaUtiwakeData.技術提案列Visible = True
                                    If strBiko.Contains("出力項目削減") Then
                                        Me._HirosimaUtiwakeData.内訳鑑出力項目簡略 = True
                                    Else
                                        Me._HirosimaUtiwakeData.内訳鑑出力項目簡略 = False
                                    End If
                                Else
                                    _HirosimaUtiwakeData.技術提案列Visible = False
                                    If strBiko.Contains("出力項目削減") Then
                                        Me._HirosimaUtiwakeData.内訳鑑出力項目簡略 = True
                                    Else
                                        Me._HirosimaUtiwakeData.内訳鑑出力項目簡略 = False
                                    End If
                                End If

                                ' 書式年版 becomes 202309 only when R0509 appears. Otherwise it keeps
                                ' the 0 written during the reset above.
                                If strBiko.Contains("R0509") Then
                                    _HirosimaUtiwakeData.書式年版 = 202309
                                End If

                                ' HyoshiVisibility is read only after the kind and flags above
                                ' have been assigned.
                                Me.TabItem_HiroshimaHyoshi.Visibility = _HirosimaUtiwakeData.HyoshiVisibility
                            End If
                            ' True reflects the remark match alone. It is returned even when
                            ' _HirosimaUtiwakeData is Nothing and no setting was changed.
                            Tmp_Retu = True
                            Return Tmp_Retu
                        End If

                        ' Reached only when the Hiroshima keyword is absent, or when 備考 is blank.
                        If Not String.IsNullOrWhiteSpace(strBiko) AndAlso strBiko.Contains("福山市新様式内訳書") Then
                            If Not _HirosimaUtiwakeData Is Nothing Then

                                '内訳書タイトル
                                Dim ritem As TabItem = TryCast(Me.TabControl_Hiroshima.Items.Item(1), TabItem)

                                ' 下水 is tested before 水道 because a remark such as 下水道 contains
                                ' both substrings. Testing 下水 first makes it 福山市下水 rather than
                                ' 福山市水道.
                                If strBiko.Contains("下水") Then
                                    _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.福山市下水
                                    ' Compares FukuyamaVersion against 20200706 as a plain number.
                                    ' A value of 20190401 gives level 4, while 20200706 itself or
                                    ' any higher value gives 105.
                                    If _HirosimaUtiwakeData.FukuyamaVersion < 20200706 Then
                                        _HirosimaUtiwakeData.Default帳票出力レベル = 4
                                    Else
                                        _HirosimaUtiwakeData.Default帳票出力レベル = 105
                                    End If
                                ElseIf strBiko.Contains("水道") Then
                                    _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.福山市水道
                                    ' The water-supply kind uses level 2 regardless of
                                    ' FukuyamaVersion.
                                    _HirosimaUtiwakeData.Default帳票出力レベル = 2
                                Else
                                    _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.福山市土木
                                    If _HirosimaUtiwakeData.FukuyamaVersion < 20200706 Then
                                        _HirosimaUtiwakeData.Default帳票出力レベル = 4
                                    Else
                                        _HirosimaUtiwakeData.Default帳票出力レベル = 105
                                    End If
                                End If
                                ' All three Fukuyama kinds share this header text. The
                                ' technical-proposal column, simplified-cover flag and 書式年版 keep
                                ' the values from the reset.
                                ritem.Header = "様式２（工事費内訳書）・様式３（労務賃金調書）"

                                Me.TabItem_HiroshimaHyoshi.Visibility = _HirosimaUtiwakeData.HyoshiVisibility
                            End If
                            Tmp_Retu = True
                            Return Tmp_Retu
                        Else
                            ' No new-format keyword matched: the default level returns to 0 and
                            ' the cover tab is forced visible, then control falls through to the
                            ' False result.
                            If Not _HirosimaUtiwakeData Is Nothing Then
                                _HirosimaUtiwakeData.Default帳票出力レベル = 0
                            End If

                            Me.TabItem_HiroshimaHyoshi.Visibility = Visibility.Visible
                        End If
                    Catch ex As Exception
                        ' Rethrowing hands the exception to the outer catch, which logs it and
                        ' turns it into a False result.
                        Throw
                    End Try
                End If
            End If
            ' Reached when the ID is missing, the value is not a dictionary, 備考 is absent, or the
            ' remark matched neither new-format keyword.
            Tmp_Retu = False

        Catch ex As Exception
            ' Failures are written both to the event log and to the file log as warnings with id
            ' 1.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Tmp_Retu = False
        End Try
        Return Tmp_Retu
    End Function

    ''' <summary>
    ''' 帳票の出力の設定で、広島県の新様式の内訳書がある場合は、そのパターンIDを返す
    ''' </summary>
    ''' <param name="strパターンID"></param>
    ''' <param name="str帳票名"></param>
    ''' <param name="dic帳票"></param>
    ''' <returns></returns>
    Private Function GetHiroshimaken帳票パターン(ByRef strパターンID As String, ByRef str帳票名 As String, ByVal dic帳票 As Dictionary(Of String, Object)) As Boolean
        ' The ByRef outputs are assigned only on a match. When False is returned they keep
        ' whatever the caller passed in. Only the first matching entry in the dictionary's
        ' enumeration order is reported.
        Try
            ' A Nothing dictionary returns False without any logging.
            If dic帳票 Is Nothing Then Return False
            For Each pat In dic帳票
                ' Entries whose value is Nothing or not a nested dictionary are skipped silently.
                If Not pat.Value Is Nothing AndAlso TypeOf pat.Value Is Dictionary(Of String, Object) Then
                    'パターンIDが存在している場合
                    Dim dic帳票パターン As Dictionary(Of String, Object) = DirectCast(pat.Value, Dictionary(Of String, Object))
                    If dic帳票パターン.ContainsKey("備考") Then
                        '広島県の場合
                        Try
                            ' The per-entry Try with an empty Catch means a 備考 that cannot be read
                            ' as a string only skips that entry, and the scan goes on.
                            Dim strBiko As String = CType(dic帳票パターン.Item("備考"), String)
                            ' Unlike the check method, either keyword counts here. The Hiroshima
                            ' and Fukuyama layouts are not told apart at this point.
                            If Not String.IsNullOrWhiteSpace(strBiko) AndAlso (strBiko.Contains("広島県新様式内訳書") OrElse strBiko.Contains("福山市新様式内訳書")) Then
                                If dic帳票パターン.ContainsKey("パターン名") Then
                                    ' Uses the pattern's own name when it has one. Otherwise a
                                    ' label is built from the key, so a key of P01 yields
                                    ' 帳票ID：P01.
                                    str帳票名 = CType(dic帳票パターン.Item("パターン名"), String)
                                Else
                                    str帳票名 = "帳票ID：" & pat.Key
                                End If
                                strパターンID = pat.Key
                                ' Returning here means later patterns that also match are never
                                ' seen.
                                Return True
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If

            Next

            ' Every entry was examined and none carried a new-format remark.
            Return False
        Catch ex As Exception
            ' Catches errors outside the per-entry Try, such as failures during enumeration, and
            ' logs them to both logs before returning False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 経費項目を固定でセットする
    ''' </summary>
    ''' <returns></returns>
    Private Function GetHiroshimaUtiwakeKeihiHiroshimashi() As String
        ' Builds a constant definition of expense rows. Each row is a semicolon-separated list of
        ' key=value fields, and rows are joined by the literal marker [改行]. 出力順 counts 0 to 73 in
        ' exactly the order of the Append calls, so inserting a row means renumbering every later
        ' 出力順 value.
        Dim strKeihiKoumoku As New Text.StringBuilder

        Try
            ' Fields with nothing after the equals sign are still written, so every row has the
            ' same set of keys.
            strKeihiKoumoku.Append("項目名=経費;出力=False;明細種別=経費明細ルート1;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=0")
            strKeihiKoumoku.Append("[改行]")         '0
            strKeihiKoumoku.Append("項目名=直接工事費;出力=True;明細種別=直工ルート1;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=1")
            strKeihiKoumoku.Append("[改行]")         '1
            ' This is the only row that fills 数量編集 and 単位編集, with 1 and 式.
            strKeihiKoumoku.Append("項目名=直接工事費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=1;単位編集=式;出力順=2")
            strKeihiKoumoku.Append("[改行]")         '2
            strKeihiKoumoku.Append("項目名=工場製作費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=工場製作費;規格編集=;数量編集=;単位編集=;出力順=3")
            strKeihiKoumoku.Append("[改行]")         '3
            strKeihiKoumoku.Append("項目名=工場製作費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=4")
            strKeihiKoumoku.Append("[改行]")         '4
            strKeihiKoumoku.Append("項目名=工場塗装費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=5")
            strKeihiKoumoku.Append("[改行]")         '5
            strKeihiKoumoku.Append("項目名=ｽｸﾗｯﾌﾟ集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=6")
            strKeihiKoumoku.Append("[改行]")         '6
            strKeihiKoumoku.Append("項目名=時間的制約労務費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=7")
            strKeihiKoumoku.Append("[改行]")         '7
            strKeihiKoumoku.Append("項目名=時間的制約額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=8")
            strKeihiKoumoku.Append("[改行]")         '8
            strKeihiKoumoku.Append("項目名=支給品費集計;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=9")
            strKeihiKoumoku.Append("[改行]")         '9
            strKeihiKoumoku.Append("項目名=支給品費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=支給品費;規格編集=;数量編集=;単位編集=;出力順=10")
            strKeihiKoumoku.Append("[改行]")        '10
            strKeihiKoumoku.Append("項目名=経費対象となる支給材費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=11")
            strKeihiKoumoku.Append("[改行]")        '11
            strKeihiKoumoku.Append("項目名=管材費（直工）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=12")
            strKeihiKoumoku.Append("[改行]")        '12
            strKeihiKoumoku.Append("項目名=管材費（事業損失防止費）;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=13")
            strKeihiKoumoku.Append("[改行]")        '13
            strKeihiKoumoku.Append("項目名=無償貸与機械等評価額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=14")
            strKeihiKoumoku.Append("[改行]")        '14
            strKeihiKoumoku.Append("項目名=処分費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=15")
            strKeihiKoumoku.Append("[改行]")        '15
            strKeihiKoumoku.Append("項目名=準備費内処分費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=16")
            strKeihiKoumoku.Append("[改行]")        '16
            strKeihiKoumoku.Append("項目名=処分費超過額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=17")
            strKeihiKoumoku.Append("[改行]")        '17
            strKeihiKoumoku.Append("項目名=共通仮設費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=18")
            strKeihiKoumoku.Append("[改行]")        '18
            strKeihiKoumoku.Append("項目名=共通仮設費(積分);出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=19")
            strKeihiKoumoku.Append("[改行]")        '19
            ' The rows from 仮設費積上 through 営繕費積上 carry depth 2 and directly follow 共通仮設費(積分), which
            ' has depth 1.
            strKeihiKoumoku.Append("項目名=仮設費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=仮設費;規格編集=;数量編集=;単位編集=;出力順=20")
            strKeihiKoumoku.Append("[改行]")        '20
            strKeihiKoumoku.Append("項目名=回航･えい航費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=回航･えい航費;規格編集=;数量編集=;単位編集=;出力順=21")
            strKeihiKoumoku.Append("[改行]")        '21
            strKeihiKoumoku.Append("項目名=運搬費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=運搬費;規格編集=;数量編集=;単位編集=;出力順=22")
            strKeihiKoumoku.Append("[改行]")        '22
            strKeihiKoumoku.Append("項目名=準備費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=準備費;規格編集=;数量編集=;単位編集=;出力順=23")
            strKeihiKoumoku.Append("[改行]")        '23
            strKeihiKoumoku.Append("項目名=事業損失防止施設費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=事業損失防止施設費;規格編集=;数量編集=;単位編集=;出力順=24")
            strKeihiKoumoku.Append("[改行]")        '24
            strKeihiKoumoku.Append("項目名=安全費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=安全費;規格編集=;数量編集=;単位編集=;出力順=25")
            strKeihiKoumoku.Append("[改行]")        '25
            strKeihiKoumoku.Append("項目名=役務費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=役務費;規格編集=;数量編集=;単位編集=;出力順=26")
            strKeihiKoumoku.Append("[改行]")        '26
            strKeihiKoumoku.Append("項目名=技術管理費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=技術管理費;規格編集=;数量編集=;単位編集=;出力順=27")
            strKeihiKoumoku.Append("[改行]")        '27
            ' Unlike its neighbours, this depth-2 row leaves 名称編集 empty.
            strKeihiKoumoku.Append("項目名=水雷･傷害等保険料;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=28")
            strKeihiKoumoku.Append("[改行]")        '28
            strKeihiKoumoku.Append("項目名=営繕費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=営繕費;規格編集=;数量編集=;単位編集=;出力順=29")
            strKeihiKoumoku.Append("[改行]")        '29
            strKeihiKoumoku.Append("項目名=ｲﾒｰｼﾞｱｯﾌﾟ経費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=30")
            strKeihiKoumoku.Append("[改行]")        '30
            strKeihiKoumoku.Append("項目名=イメージアップ経費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=31")
            strKeihiKoumoku.Append("[改行]")        '31
            strKeihiKoumoku.Append("項目名=中止現場維持費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=中止現場維持費積上;規格編集=;数量編集=;単位編集=;出力順=32")
            strKeihiKoumoku.Append("[改行]")        '32
            strKeihiKoumoku.Append("項目名=（共通仮設費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=33")
            strKeihiKoumoku.Append("[改行]")        '33
            strKeihiKoumoku.Append("項目名=（ｲﾒｰｼﾞｱｯﾌﾟ費率対象外）;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=34")
            strKeihiKoumoku.Append("[改行]")        '34
            strKeihiKoumoku.Append("項目名=（環境対策費率対象外）;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=35")
            strKeihiKoumoku.Append("[改行]")        '35
            strKeihiKoumoku.Append("項目名=（現場管理費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=36")
            strKeihiKoumoku.Append("[改行]")        '36
            strKeihiKoumoku.Append("項目名=（一般管理費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=37")
            strKeihiKoumoku.Append("[改行]")        '37
            ' Several rate rows from here on put a hyphen in 規格編集 instead of leaving it empty.
            strKeihiKoumoku.Append("項目名=共通仮設費(率分);出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=38")
            strKeihiKoumoku.Append("[改行]")        '38
            strKeihiKoumoku.Append("項目名=共通仮設費率分;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=39")
            strKeihiKoumoku.Append("[改行]")        '39
            strKeihiKoumoku.Append("項目名=ｲﾒｰｼﾞｱｯﾌﾟ費率額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=40")
            strKeihiKoumoku.Append("[改行]")        '40
            strKeihiKoumoku.Append("項目名=イメージアップ経費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=41")
            strKeihiKoumoku.Append("[改行]")        '41
            strKeihiKoumoku.Append("項目名=工場間接労務費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=42")
            strKeihiKoumoku.Append("[改行]")        '42
            strKeihiKoumoku.Append("項目名=純工事費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=43")
            strKeihiKoumoku.Append("[改行]")        '43
            strKeihiKoumoku.Append("項目名=工場純工事費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=44")
            strKeihiKoumoku.Append("[改行]")        '44
            strKeihiKoumoku.Append("項目名=現場管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=45")
            strKeihiKoumoku.Append("[改行]")        '45
            strKeihiKoumoku.Append("項目名=現場管理費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=46")
            strKeihiKoumoku.Append("[改行]")        '46
            strKeihiKoumoku.Append("項目名=工場管理費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=47")
            strKeihiKoumoku.Append("[改行]")        '47
            strKeihiKoumoku.Append("項目名=工事一時中止現場維持等費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=48")
            strKeihiKoumoku.Append("[改行]")        '48
            strKeihiKoumoku.Append("項目名=工事原価;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=49")
            strKeihiKoumoku.Append("[改行]")        '49
            strKeihiKoumoku.Append("項目名=工場製作原価;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=50")
            strKeihiKoumoku.Append("[改行]")        '50
            strKeihiKoumoku.Append("項目名=一般管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=51")
            strKeihiKoumoku.Append("[改行]")        '51
            strKeihiKoumoku.Append("項目名=一般管理費率分;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=一般管理費率分;規格編集=-;数量編集=;単位編集=;出力順=52")
            strKeihiKoumoku.Append("[改行]")        '52
            ' 一般管理費率分 and 一般管理費率額 both carry 名称編集=一般管理費率分.
            strKeihiKoumoku.Append("項目名=一般管理費率額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=一般管理費率分;規格編集=-;数量編集=;単位編集=;出力順=53")
            strKeihiKoumoku.Append("[改行]")        '53
            strKeihiKoumoku.Append("項目名=一般管理費等;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=54")
            strKeihiKoumoku.Append("[改行]")        '54
            strKeihiKoumoku.Append("項目名=内契約保証補正額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=内契約保証補正額;規格編集=-;数量編集=;単位編集=;出力順=55")
            strKeihiKoumoku.Append("[改行]")        '55
            strKeihiKoumoku.Append("項目名=業務委託料;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=56")
            strKeihiKoumoku.Append("[改行]")        '56
            strKeihiKoumoku.Append("項目名=処分費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=57")
            strKeihiKoumoku.Append("[改行]")        '57
            strKeihiKoumoku.Append("項目名=ｽｸﾗｯﾌﾟ積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=58")
            strKeihiKoumoku.Append("[改行]")        '58
            strKeihiKoumoku.Append("項目名=諸経費対象外積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=59")
            strKeihiKoumoku.Append("[改行]")        '59
            strKeihiKoumoku.Append("項目名=工事価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=60")
            strKeihiKoumoku.Append("[改行]")        '60
            strKeihiKoumoku.Append("項目名=入札価格;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=61")
            strKeihiKoumoku.Append("[改行]")        '61
            strKeihiKoumoku.Append("項目名=設計入札差額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=62")
            strKeihiKoumoku.Append("[改行]")        '62
            strKeihiKoumoku.Append("項目名=消費税相当額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=63")
            strKeihiKoumoku.Append("[改行]")        '63
            ' Here 名称編集 holds a different name from 項目名: the 工事合計 row carries 工事費計.
            strKeihiKoumoku.Append("項目名=工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=工事費計;規格編集=;数量編集=;単位編集=;出力順=64")
            strKeihiKoumoku.Append("[改行]")        '64
            strKeihiKoumoku.Append("項目名=工事費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=65")
            strKeihiKoumoku.Append("[改行]")        '65
            ' This row has an empty 項目名 but still occupies 出力順 66 in the sequence.
            strKeihiKoumoku.Append("項目名=;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=66")
            strKeihiKoumoku.Append("[改行]")
            ' From this row on, every row is written with 出力=False.
            strKeihiKoumoku.Append("項目名=請負金額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=67")
            strKeihiKoumoku.Append("[改行]")
            strKeihiKoumoku.Append("項目名=請負消費税;出力=False;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=68")
            strKeihiKoumoku.Append("[改行]")
            strKeihiKoumoku.Append("項目名=請負工事合計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=69")
            strKeihiKoumoku.Append("[改行]")
            strKeihiKoumoku.Append("項目名=合算工事価格;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=70")
            strKeihiKoumoku.Append("[改行]")
            strKeihiKoumoku.Append("項目名=合算消費税;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=71")
            strKeihiKoumoku.Append("[改行]")
            strKeihiKoumoku.Append("項目名=合算工事合計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=72")
            strKeihiKoumoku.Append("[改行]")
            ' The final row has no trailing [改行] and is the only one with the extra field
            ' 経費明細表示順機能=false.
            strKeihiKoumoku.Append("項目名=合算契約保証費;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=73;経費明細表示順機能=false")

        Catch ex As Exception
            ' Any failure returns an empty string instead of a partial list and is logged only to
            ' the file log, not the event log.
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

        ' Reached only when every Append succeeded, so the caller gets either the full 74-row
        ' string or an empty string.
        Return strKeihiKoumoku.ToString()
    End Function
#End Region

End Class

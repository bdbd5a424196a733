' Searches every parameter-center setting group for a keyword, collects the hits into one flat
' list, and steps through them one at a time to bring the matching settings sub-tab forward.
' Kensakuパラメータセンタ設定 fills _lstItemAll and the per-group cumulative counts in _dicKensakuCount and
' resets the cursor _KensakuRow. GetKensakuResultItem then reads and advances that cursor, and
' Kensakuパラメータセンタ設定Current項目設定 uses it to switch tabs and raise ShowKensakuパラメータセンタ設定表示. Running a
' new search resets all three pieces of shared state. The rest of the file unhooks collection
' handlers on disposal, exposes the alias-function error state and validates calculation formulas.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports SkClasses
Imports SkClasses.PathClass
Imports H2Classes.Model

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements INotifyPropertyChanged, IDisposable

#Region "検索"

#Region "パラメータセンタ設定検索"
    ''' <summary>
    ''' Returns True only when at least one group produced hits; any exception also yields False.
    ''' Each group's end position in the flat list is recorded so that a hit's group can later be
    ''' found from its index alone.
    ''' </summary>
    Public Function Kensakuパラメータセンタ設定(ByVal strKeyWord As String) As Boolean
        Dim WorkVM As New H2Classes.ViewModel.ViewModel_パラメータセンタ設定一覧
        Dim WorkVM施工パッケージ設定 As H2Classes.ViewModel.ViewModel_施工パッケージ設定
        Try
            ' The count table and hit list are emptied rather than replaced, so results from the
            ' previous search never mix with the new ones.
            If _dicKensakuCount Is Nothing Then
                _dicKensakuCount = New Dictionary(Of String, Integer)
            End If
            _dicKensakuCount.Clear()

            Dim RowCount As Integer

            If _lstItemAll Is Nothing Then
                RowCount = 0    '1行目から確認
                _lstItemAll = New List(Of Row_Settei_Base)
            Else
                _lstItemAll.Clear()
            End If

            ' RowCount is cumulative across groups. For example, groups with 3, 0 and 2 hits
            ' record 3, 3 and 5, so each value is the exclusive end index of that group's hits in
            ' _lstItemAll.
            For Each Syurui As String In WorkVM.設定グループ名一覧
                Dim Row_lstItem As List(Of Row_Settei_Base) = Nothing

                WorkVM施工パッケージ設定 = Get種類別ViewModel施工パッケージ設定(Syurui)
                If Not WorkVM施工パッケージ設定 Is Nothing Then
                    ' The second argument is True only when Program_Mode is 1; the group's view
                    ' model returns its matching rows through Row_lstItem.
                    If WorkVM施工パッケージ設定.Kensaku(strKeyWord, Global_Variable.Program_Mode = 1, Row_lstItem) Then
                        If Not Row_lstItem Is Nothing Then
                            RowCount += Row_lstItem.Count
                        End If
                        _lstItemAll.AddRange(Row_lstItem)
                    End If
                End If

                ' An entry is written even for groups without hits or without a view model, so
                ' those groups carry the previous cumulative value and are skipped during lookup.
                If _dicKensakuCount.ContainsKey(Syurui) Then
                    _dicKensakuCount(Syurui) = RowCount '次回の開始行の更新
                Else
                    _dicKensakuCount.Add(Syurui, RowCount)
                End If
            Next
            ' The cursor starts at the first hit, or at -1 so that GetKensakuResultItem reports
            ' nothing.
            If RowCount > 0 Then
                _KensakuRow = 0
            Else
                _KensakuRow = -1    '件数がない場合は-1
            End If

            If RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True once a search has visited at least one group, even if it found no hits.
    ''' </summary>
    Public Function Isパラメータセンタ設定検索Complete() As Boolean
        If _dicKensakuCount Is Nothing OrElse _dicKensakuCount.Count = 0 Then
            Return False
        End If
        Return True
    End Function

    Public Function Hasパラメータセンタ設定検索結果() As Boolean
        If Not _lstItemAll Is Nothing AndAlso _lstItemAll.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the hit at the cursor along with its group name, then moves the cursor forward. The
    ''' group is the first table entry whose cumulative end exceeds the index, which depends on the
    ''' table enumerating in the order groups were added. With ends 3, 3 and 5, index 3 skips the
    ''' first two entries and resolves to the third group.
    ''' </summary>
    Public Function GetKensakuResultItem(ByRef KensakuType As String, ByRef ResultItem As Row_Settei_Base) As Boolean
        Try
            KensakuType = ""
            Dim RowIndex As Integer = _KensakuRow
            If RowIndex < 0 Then Return False
            For Each pack In _dicKensakuCount
                If pack.Value > RowIndex Then
                    KensakuType = pack.Key
                    Exit For
                End If
            Next
            ' Once the cursor has passed the last hit, no group matches and this index is out of
            ' range. The exception is swallowed, the method returns False, and the cursor stays at
            ' the end rather than wrapping around.
            ResultItem = _lstItemAll(RowIndex)
            RowIndex += 1
            ' The cursor advances only when a group was found, so a failed read never moves it.
            If Not String.IsNullOrWhiteSpace(KensakuType) Then
                _KensakuRow = RowIndex
            End If
            If Not ResultItem Is Nothing Then
                Return True
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Maps a group name to its sub-tab position under the calculation-settings tab. 経費機能設定 and
    ''' unknown names give -1, which the caller treats as having no tab.
    ''' </summary>
    Private Function GetCurrent計算設定SubTabIndex(ByVal Syurui As String) As Integer
        Dim ret = -1
        Try
            Select Case Syurui
                Case "施工パッケージ設定"
                    Return 6
                Case "積み上げ条件自動設定"
                    Return 11
                Case "自動計上設定"
                    Return 3
                Case "設計書明細自動判定設定"
                    Return 12
                Case "単価表機能設定"
                    Return 5
                Case "基礎単価機能設定"
                    Return 7
                Case "検索機能設定"
                    Return 8
                Case "設計書比較設定"
                    Return 9
                Case "直工機能設定"
                    Return 1
                Case "印刷等出力機能設定"
                    Return 10
                Case "経費機能設定"
                    Return -1
                Case "基本入力設定"
                    Return 4
                Case "自動読込設定"
                    Return 2
                Case "テーブルパラメータ"
                    Return 13
                Case Else
                    Return -1
            End Select

        Catch ex As Exception

        End Try
        Return ret
    End Function

    Public Event ShowKensakuパラメータセンタ設定表示 As ShowKensakuパラメータセンタ設定表示EventHandler
    ''' <summary>
    ''' Moves to the next hit and shows it. The cursor has already advanced by the time the group
    ''' check or sub-tab check runs, so a hit in a group with no sub-tab is consumed and the method
    ''' returns False.
    ''' </summary>
    Private Function Kensakuパラメータセンタ設定Current項目設定() As Boolean
        Dim ResultItem As Row_Settei_Base
        Dim KensakuType As String
        Try
            If GetKensakuResultItem(KensakuType, ResultItem) Then
                'パラメータセンタ設定送り
                If Not Get種類別ViewModel施工パッケージ設定(KensakuType) Is Nothing Then
                    Dim iSubTabIndex = GetCurrent計算設定SubTabIndex(KensakuType)
                    ' Zero and negative indices are both rejected, so only the mapped positions 1
                    ' to 13 lead to navigation.
                    If iSubTabIndex > 0 Then
                        Current計算設定TabIndex = 17    '帳票設定タブを選択
                        ' The backing field is set directly and the change notification is raised
                        ' by hand, with the property name spelled as a string.
                        _Current計算設定SubTabIndex = iSubTabIndex
                        Me.OnPropertyChanged("Current計算設定SubTabIndex")
                        RaiseEvent ShowKensakuパラメータセンタ設定表示(Me, New ShowParemaeterSetteiEventArgs(KensakuType, ResultItem))
                        Return True
                    End If
                End If
            End If
        Catch ex As Exception
            If Not myFilelog Is Nothing Then
                myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
            End If
        End Try
        Return False
    End Function
#End Region
#End Region

#Region " IDisposable Support "
    ' 重複する呼び出しを検出するには
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' When disposing, removes this instance's handlers from every collection it subscribed to,
        ' so those collections stop calling back into it. The flag is set even on a
        ' finalizer-style call, so later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then

                If Not _エイリアス関数Collection Is Nothing Then
                    RemoveHandler _エイリアス関数Collection.ItemPropertyChanged, AddressOf Me.エイリアス関数Collection_ItemPropertyChanged
                End If

                If Not _部材集計端数処理設定Collection Is Nothing Then
                    RemoveHandler _部材集計端数処理設定Collection.CollectionChanged, AddressOf Me._部材集計端数処理設定Collection_CollectionChanged
                End If
                If Not _ユーザー集計端数処理設定Collection Is Nothing Then
                    RemoveHandler _ユーザー集計端数処理設定Collection.CollectionChanged, AddressOf Me._ユーザー集計端数処理設定Collection_CollectionChanged
                End If
                If Not _経費対象外集計端数処理設定Collection Is Nothing Then
                    RemoveHandler _経費対象外集計端数処理設定Collection.CollectionChanged, AddressOf Me._経費対象外集計端数処理設定Collection_CollectionChanged
                End If
                If Not _集計端数処理設定Collection Is Nothing Then
                    RemoveHandler _集計端数処理設定Collection.CollectionChanged, AddressOf Me._集計端数処理設定Collection_CollectionChanged
                End If
                If Not _Current端数処理個別詳細設定Collection Is Nothing Then
                    RemoveHandler _Current端数処理個別詳細設定Collection.ItemPropertyChanged, AddressOf Me._Current端数処理個別詳細設定Collection_ItemPropertyChanged
                End If

            End If
        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


    Public Property HasErrorエイリアス関数 As Boolean
        Get
            Return _HasErrorエイリアス関数
        End Get
        Set(value As Boolean)
            _HasErrorエイリアス関数 = value
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string unless the error flag is set and a message exists, so callers never
    ''' receive Nothing.
    ''' </summary>
    Public Function GetErrorMessageエイリアス関数() As String
        If Not Me.HasErrorエイリアス関数 Then
            Return ""
        End If
        If _ErrorMessageエイリアス関数 Is Nothing Then
            Return ""
        End If
        Return _ErrorMessageエイリアス関数
    End Function

    ''' <summary>
    ''' Same rule as the message: empty unless the flag is set and a title exists.
    ''' </summary>
    Public Function GetErrorTitleエイリアス関数() As String
        If Not Me.HasErrorエイリアス関数 Then
            Return ""
        End If
        If _ErrorTitleエイリアス関数 Is Nothing Then
            Return ""
        End If
        Return _ErrorTitleエイリアス関数
    End Function

    ''' <summary>
    ''' Validates a formula through a fixed sequence of checks and stops at the first failure by
    ''' jumping to C000ChkTbl_Err, which skips the success assignment and leaves the result False.
    ''' The error number and message are built in local copies and written back at the end. The
    ''' formula is written back only if the checks changed the working copy.
    ''' </summary>
    Public Function CheckKeisansiki(ByVal La0 As Integer, ByVal La1 As Integer, ByRef strSiki As String, ByVal I020 As Integer, ByRef ErrNo As Integer, ByRef strErrMes As String) As Boolean
        CheckKeisansiki = False
        Dim strSikiA As String = strSiki            ' 作業用算出式
        Dim iErrNo As Integer = ErrNo               ' 作業用エラー番号
        Dim Keta1 As String = String.Empty          ' 整数桁数
        Dim Keta2 As String = String.Empty          ' 小数桁数
        Dim dtNow As Date = Now

        Dim N8 As Integer

        '初期設定
        N8 = 42
        Dim N6 As Integer = 430    ' 桁数54...演算子213,変数172,数字45=>430
        Dim strErrMesA As String = strErrMes        ' 作業用エラーメッセージ

        Try
            ' A blank formula counts as valid, and it returns before the write-back, so the ByRef
            ' arguments keep their values.
            If String.IsNullOrWhiteSpace(strSikiA) Then Return True   ' 11/03/08 追加

            Dim strNewSiki As New System.Text.StringBuilder(strSikiA)

            ' CR and LF are removed before any check runs, and the resulting text is what gets
            ' written back to strSiki.
            strSikiA = strSikiA.Replace(vbCr, "").Replace(vbLf, "")
            strNewSiki.Replace(vbCr, "").Replace(vbLf, "")

            '
            '   算出式チェック
            '
            ' 11/03/08 解析を見えやすくするため、データチェック(エラー系)とコードチェックを分離
            ' データチェックができなければ計算式は確定できないのでコードをチェックせず返す
            'データチェック
            CheckSiki_Syosiki(strSikiA, iErrNo, strErrMesA)
            If iErrNo <> 0 Then GoTo C000ChkTbl_Err

            '（算出式,入力区分Ｚ）データチェック-漢字類
            Call C000ChkKig(0, N8, N6, La0, La1, dtNow, 0, strSikiA, Keta1, Keta2, iErrNo, 0, strErrMesA)
            If iErrNo <> 0 Then GoTo C000ChkTbl_Err

            ''<入力エラー表>
            Dim i As Integer
            Dim j As Integer
            Dim Err_Code1 As String
            For i = 65 To 74     ' A〜J
                For j = 65 To 74     ' A〜J
                    Err_Code1 = Chr(i) & "0" & Chr(j)     ' A0A A0B … J0J
                    If InStr(1, Keta1, Err_Code1) > 0 Then
                        iErrNo = 1
                        Call Code0097_Output()
                        GoTo C000ChkTbl_Err
                    End If
                Next j
                If i < 74 Then
                    Err_Code1 = Chr(i) & "1"     ' A1
                    If InStr(1, Keta1, Err_Code1) > 0 Then
                        iErrNo = 2
                        Exit For
                    End If
                    Err_Code1 = "2" & Chr(i)     ' 2A
                    If InStr(1, Keta1, Err_Code1) > 0 Then
                        iErrNo = 3
                        Exit For
                    End If
                    Err_Code1 = "4" & Chr(i)     ' 4A
                    If InStr(1, Keta1, Err_Code1) > 0 Then
                        iErrNo = 4
                        Exit For
                    End If
                End If
            Next i
            ' Errors 2 to 4 leave the loop with Exit For, so the output routine is called here
            ' instead of inside the loop.
            If iErrNo <> 0 Then
                Call Code0097_Output()
                GoTo C000ChkTbl_Err     ' エラー処理へ
            End If
            ' Error 5 is taken from the fractional-digit string Keta2, not from Keta1.
            If iErrNo = 0 Then
                Err_Code1 = "Z0Z"     ' Z0Z
                If InStr(1, Keta2, Err_Code1) > 0 Then
                    iErrNo = 5
                End If
            End If
            If iErrNo <> 0 Then
                Code0097_Output()
                GoTo C000ChkTbl_Err      ' ＜変数エラー＞メッセージ表示 エラー処理へ
            End If
            '
            Dim Saki_Siki As String         ' 算出式
            Dim Saki_Keta1 As String        ' 整数部桁数
            Dim Saki_Keta2 As String        ' 小数部桁数
            '
            'チェックCopy
            '
            Saki_Siki = strSikiA                  ' コピー算出式
            Saki_Keta1 = Keta1                    ' コピー整数桁数
            Saki_Keta2 = Keta2                    ' コピー小数桁数
            ' The kanji check runs only when the copied integer-digit string contains "3". Any
            ' error it reports is replaced by -1, and the message it produced is kept.
            If InStr(1, Saki_Keta1, "3") > 0 Then
                Call C000ChkKan(La0, La1, Saki_Siki, Saki_Keta1, Saki_Keta2, "", iErrNo, 0, strErrMesA)
                If iErrNo <> 0 Then iErrNo = CInt(IIf(True, -1, 0))
            End If
            If iErrNo <> 0 Then GoTo C000ChkTbl_Err        ' --> エラー処理へ

            ' The character check always runs on the copies; any nonzero error from it ends
            ' validation.
            Call C000ChkMoj(Saki_Siki, Saki_Keta1, Saki_Keta2, iErrNo, 0, strErrMesA)

            '
            '[計算]と[入力]がのエラーチェック
            '
            If iErrNo <> 0 Then GoTo C000ChkTbl_Err

            '
            'Ｉ項目０２の処理
            '
            Select Case I020
                ' I020 selects a code that must appear in Saki_Keta2: "B" for 0, "A" for 1 and "C"
                ' for 3. A missing code gives error 6. Any other value, including 2, skips this
                ' check.
                Case 0  '単価
                    If Not InStr(1, Saki_Keta2, "B") > 0 Then
                        iErrNo = 6       ' 単価〜Ｃ、単価〜不明数量の選択
                        Call Code0097_Output()
                        GoTo C000ChkTbl_Err    ' --> エラー処理へ
                    End If
                Case 1  '不明
                    If Not InStr(1, Saki_Keta2, "A") > 0 Then
                        iErrNo = 6       ' 単価〜Ｃ、単価〜不明数量の選択
                        Call Code0097_Output()
                        GoTo C000ChkTbl_Err    ' --> エラー処理へ
                    End If
                Case 3  'Ｃ0A〜C0C
                    If Not InStr(1, Saki_Keta2, "C") > 0 Then
                        iErrNo = 6       ' 単価〜Ｃ、単価〜不明数量の選択
                        Call Code0097_Output()
                        GoTo C000ChkTbl_Err    ' --> エラー処理へ
                    End If
                Case Else
                    '何もしない
            End Select
            CheckKeisansiki = True    'OKを返す
' Every GoTo lands here, inside the Try, so the write-back below still runs on validation errors.
C000ChkTbl_Err:
        Catch ex As Exception
            ' An exception replaces whatever error was found with -1 and a generic message, logged
            ' when a file log exists.
            iErrNo = -1
            strErrMesA = "処理に不具合があります。"
            If Not myFilelog Is Nothing Then
                myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
            End If
        End Try
        ' The error number and message are always returned, including 0 and the unchanged message
        ' on success.
        ErrNo = iErrNo

        If strSiki <> strSikiA Then
            strSiki = strSikiA
        End If

        strErrMes = strErrMesA

    End Function
End Class

' Chooses a Hiroshima breakdown-sheet kind from a child design document's expense-category title.
' It also keeps two layers of per-row quantity and unit text: registered originals, and edited
' overrides for the second tier. Both layers are keyed by a string that GetMeisaiKey builds from a
' detail row. Update数量単位編集 ties them together: it builds the key, reads the original through
' Get編集データ, compares it with the entered value, and then stores or removes the override. The
' originals must be registered first, or updates pass the input through unchanged.
Imports H2.Kihon.H2_Kihon_Base
Imports H2.Kihon.H2MultiSelect
Imports H2.Innsatu.H2_StripStandard

Partial Public Class H2_HiroshimaUtiwake
#Region "メンバー変数"

#End Region
    '子設計書ｄｓ.T031,U031の広島県事業名称タイトルを取得
    Public Function Check経費区分(ByVal dsSekkeisyo As H2Classes.Model.DataSet_Sekkeisyo, ByVal dsSagyo As H2Classes.Model.DataSet_Sagyo, ByVal blnDataType As Boolean, ByVal sekisanNo As Integer()) As 広島県内訳書種類

        ' 土木 is the result whenever no row matches the chosen 積算No or no keyword is found in the
        ' title.
        Dim 広島県内訳書種類 As 広島県内訳書種類 = 広島県内訳書種類.土木
        Dim intSekisanNo As Integer = 0


        ' The first element that is not -1 becomes the 積算No. For example, {-1, 5, 7} gives 5. An
        ' empty array, or one holding only -1, leaves 0.
        If sekisanNo.Length = 0 Then
            intSekisanNo = 0
        Else
            For Each A In sekisanNo
                If A <> -1 Then
                    intSekisanNo = A
                    Exit For
                End If
            Next
        End If

        ' blnDataType picks the T031 table of the design-document dataset or the U031 table of the
        ' work dataset. The two loops are otherwise identical.
        If blnDataType Then

            For Each r In dsSekkeisyo.T031
                If r.L001_積算No = intSekisanNo AndAlso Not r.IsA011_経費区分名称_子設計書基本情報_事業名称タイトルNull Then
                    ' Order matters here. A title containing "広島市" keeps 土木 even if it also
                    ' contains a later keyword. "集落排水" maps to 農林 just as "農林" does.
                    If r.A011_経費区分名称_子設計書基本情報_事業名称タイトル.Contains("広島市") Then '22/12/24

                    ElseIf r.A011_経費区分名称_子設計書基本情報_事業名称タイトル.Contains("農林") Then
                        広島県内訳書種類 = 広島県内訳書種類.農林
                    ElseIf r.A011_経費区分名称_子設計書基本情報_事業名称タイトル.Contains("集落排水") Then 'R5/8/4
                        広島県内訳書種類 = 広島県内訳書種類.農林
                    ElseIf r.A011_経費区分名称_子設計書基本情報_事業名称タイトル.Contains("治山") Then
                        広島県内訳書種類 = 広島県内訳書種類.治山林道
                    ElseIf r.A011_経費区分名称_子設計書基本情報_事業名称タイトル.Contains("電気通信") Then
                        広島県内訳書種類 = 広島県内訳書種類.電気通信
                    Else
                    End If
                    ' Only the first row with a matching 積算No and a non-null title is examined,
                    ' even when its title matches no keyword.
                    Exit For
                End If
            Next

        Else

            ' Same classification as the T031 loop, applied to U031 rows.
            For Each r In dsSagyo.U031
                If r.L001_積算No = intSekisanNo AndAlso Not r.IsA011_経費区分名称_子設計書基本情報_事業名称タイトルNull Then
                    If r.A011_経費区分名称_子設計書基本情報_事業名称タイトル.Contains("広島市") Then '22/12/24

                    ElseIf r.A011_経費区分名称_子設計書基本情報_事業名称タイトル.Contains("農林") Then
                        広島県内訳書種類 = 広島県内訳書種類.農林
                    ElseIf r.A011_経費区分名称_子設計書基本情報_事業名称タイトル.Contains("集落排水") Then 'R5/8/4
                        広島県内訳書種類 = 広島県内訳書種類.農林
                    ElseIf r.A011_経費区分名称_子設計書基本情報_事業名称タイトル.Contains("治山") Then
                        広島県内訳書種類 = 広島県内訳書種類.治山林道
                    ElseIf r.A011_経費区分名称_子設計書基本情報_事業名称タイトル.Contains("電気通信") Then
                        広島県内訳書種類 = 広島県内訳書種類.電気通信
                    Else
                    End If

                    Exit For
                End If
            Next

        End If

        Return 広島県内訳書種類

    End Function

#Region "プロパティ"
    ''' <summary>
    ''' The setters replace the whole dictionary and accept Nothing. The Add methods recreate a
    ''' missing dictionary when needed.
    ''' </summary>
    Public Property dic単位編集データ() As Dictionary(Of String, Object)
        Get
            Return _dic単位編集データ
        End Get
        Set(ByVal value As Dictionary(Of String, Object))
            _dic単位編集データ = value
        End Set
    End Property
    Public Property dic数量編集データ() As Dictionary(Of String, Object)
        Get
            Return _dic数量編集データ
        End Get
        Set(ByVal value As Dictionary(Of String, Object))
            _dic数量編集データ = value
        End Set
    End Property
    Public Property dic数量Originalデータ() As Dictionary(Of String, Object)
        Get
            Return _dic数量Originalデータ
        End Get
        Set(ByVal value As Dictionary(Of String, Object))
            _dic数量Originalデータ = value
        End Set
    End Property
    Public Property dic単位Originalデータ() As Dictionary(Of String, Object)
        Get
            Return _dic単位Originalデータ
        End Get
        Set(ByVal value As Dictionary(Of String, Object))
            _dic単位Originalデータ = value
        End Set
    End Property

#End Region

#Region "単位・数量の編集データ関連（２段目用）"

    ''' <summary>
    ''' Returns True only when the key exists with a non-empty value, which is then placed in
    ''' strValue.
    ''' </summary>
    Public Function Get単位編集データ(ByVal strKey As String, ByRef strValue As String) As Boolean
        Return Get編集データ(dic単位編集データ, strKey, strValue)
    End Function

    Public Function Get数量編集データ(ByVal strKey As String, ByRef strValue As String) As Boolean
        Return Get編集データ(dic数量編集データ, strKey, strValue)
    End Function

    ''' <summary>
    ''' A Nothing or empty value deletes the key and a non-empty value adds or overwrites it, so
    ''' this path never stores empty strings. strValue is ByRef but is not changed.
    ''' </summary>
    Public Sub Add数量編集データ(ByVal strKey As String, ByRef strValue As String)

        Try
            If dic数量編集データ Is Nothing Then dic数量編集データ = New Dictionary(Of String, Object)

            If dic数量編集データ.ContainsKey(strKey) Then
                If String.IsNullOrEmpty(strValue) Then
                    Call dic数量編集データ.Remove(strKey)
                Else
                    dic数量編集データ(strKey) = strValue
                End If
            Else
                If Not String.IsNullOrEmpty(strValue) Then dic数量編集データ.Add(strKey, strValue)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Any exception raised while creating the dictionary or calling ValueSet is swallowed, so
    ''' registering an original never throws.
    ''' </summary>
    Public Sub Add数量Originalデータ(ByVal strKey As String, ByVal strValue As String)

        Try
            If dic数量Originalデータ Is Nothing Then dic数量Originalデータ = New Dictionary(Of String, Object)

            Call (New SkClasses.Common.Dictionary).ValueSet(dic数量Originalデータ, strKey, strValue)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same as Add数量Originalデータ, but for the unit originals.
    ''' </summary>
    Public Sub Add単位Originalデータ(ByVal strKey As String, ByVal strValue As String)

        Try
            If dic単位Originalデータ Is Nothing Then dic単位Originalデータ = New Dictionary(Of String, Object)

            Call (New SkClasses.Common.Dictionary).ValueSet(dic単位Originalデータ, strKey, strValue)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same add, overwrite or remove rule as Add数量編集データ, applied to unit overrides.
    ''' </summary>
    Public Sub Add単位編集データ(ByVal strKey As String, ByRef strValue As String)

        Try
            If dic単位編集データ Is Nothing Then dic単位編集データ = New Dictionary(Of String, Object)

            If dic単位編集データ.ContainsKey(strKey) Then
                If String.IsNullOrEmpty(strValue) Then
                    Call dic単位編集データ.Remove(strKey)
                Else
                    dic単位編集データ(strKey) = strValue
                End If
            Else
                If Not String.IsNullOrEmpty(strValue) Then dic単位編集データ.Add(strKey, strValue)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Returns False only when no row key can be built. A missing or empty original gives True with
    ''' strValue Nothing, provided the caller passes strValue as Nothing; a pre-filled strValue is
    ''' left as is and the result stays False.
    ''' </summary>
    Public Function Get数量Original(ByVal RowIndex As Integer, ByRef strValue As String) As Boolean
        Dim strKey As String = Nothing
        If GetMeisaiKey(RowIndex, strKey) = False Then Return False

        Dim blnRC As Boolean = Get編集データ(dic数量Originalデータ, strKey, strValue)
        If blnRC = False AndAlso strValue Is Nothing Then blnRC = True
        Return blnRC
    End Function

    ''' <summary>
    ''' Same rule as Get数量Original, applied to the unit originals.
    ''' </summary>
    Public Function Get単位Original(ByVal RowIndex As Integer, ByRef strValue As String) As Boolean
        Dim strKey As String = Nothing
        If GetMeisaiKey(RowIndex, strKey) = False Then Return False

        Dim blnRC As Boolean = Get編集データ(dic単位Originalデータ, strKey, strValue)
        If blnRC = False AndAlso strValue Is Nothing Then blnRC = True
        Return blnRC
    End Function


    ''' <summary>
    ''' Returns True only when the dictionary exists, the key is present and the value is non-empty.
    ''' An empty stored value also resets strValue to Nothing.
    ''' </summary>
    Private Function Get編集データ(ByVal dic編集データ As Dictionary(Of String, Object), ByVal strKey As String, ByRef strValue As String) As Boolean
        Try
            If dic編集データ Is Nothing Then Return False
            If dic編集データ.ContainsKey(strKey) Then
                ' The Object value is converted implicitly to String. A conversion failure is
                ' caught and reported as False.
                strValue = dic編集データ(strKey)
                If String.IsNullOrEmpty(strValue) Then strValue = Nothing : Return False
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Key examples: an expense row with 設計番号 3 and 名称 "X" gives "設計番号_3_名称_X". Any other row adds
    ''' カウントID, giving e.g. "設計番号_3_階層ID_12_名称_Y". A missing row or any exception yields False.
    ''' </summary>
    Private Function GetMeisaiKey(ByVal RowIndex As Integer, ByRef strKey As String) As Boolean
        Try
            Dim tmpRow = Get明細Data(RowIndex)
            If tmpRow Is Nothing Then Return False

            Dim wk_strKey As String
            If tmpRow.明細種別 = "経費明細" Then
                ' For 現場環境改善費 rows whose level-1 name contains "_レベル", that name is appended so
                ' such rows with the same 名称 get distinct keys.
                If tmpRow.名称 = "現場環境改善費" AndAlso tmpRow.レベル1名称.Contains("_レベル") Then
                    wk_strKey = "設計番号_" & tmpRow.設計番号 & "_名称_" & tmpRow.名称 & "_レベル1名称_" & tmpRow.レベル1名称
                Else
                    wk_strKey = "設計番号_" & tmpRow.設計番号 & "_名称_" & tmpRow.名称
                End If
            Else
                wk_strKey = "設計番号_" & tmpRow.設計番号 & "_階層ID_" & tmpRow.カウントID & "_名称_" & tmpRow.名称
            End If
            strKey = wk_strKey

        Catch ex As Exception

            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The Boolean result tells whether the entered value differs from the original. strNewValue is
    ''' the value to show. The override dictionaries are updated as a side effect.
    ''' </summary>
    Public Function Update数量単位編集(ByVal intRowIndex As Integer, ByVal strFieldName As String, ByVal strValue As String, ByRef strNewValue As String) As Boolean
        Try

            Dim strKey As String = Nothing
            ' If the row cannot be keyed, the input is passed through unchanged and nothing is
            ' stored.
            If GetMeisaiKey(intRowIndex, strKey) = False Then
                strNewValue = strValue
                Return False
            End If

            Dim dicOriginal As Dictionary(Of String, Object)
            Select Case strFieldName
                Case "数量"
                    dicOriginal = dic数量Originalデータ
                Case "単位"
                    dicOriginal = dic単位Originalデータ
                ' For any other field name the result is False and strNewValue is left untouched.
                Case Else
                    Return False
            End Select

            Dim strOriginal As String = Nothing
            ' Without a registered non-empty original there is nothing to compare against, so the
            ' input passes through and no override is recorded.
            If Get編集データ(dicOriginal, strKey, strOriginal) = False Then
                strNewValue = strValue
                Return False
            End If

            ' Blank input reverts to the original and deletes any override.
            If String.IsNullOrEmpty(strValue) Then
                strNewValue = strOriginal
                Select Case strFieldName
                    Case "数量"
                        Call Add数量編集データ(strKey, "")
                    Case "単位"
                        Call Add単位編集データ(strKey, "")
                End Select
                Return False
            End If


            Dim blnChanged As Boolean
            If strFieldName = "数量" Then
                ' Quantities are compared as decimals, so "1.50" against an original "1.5" counts
                ' as unchanged and the original text is kept. If either side is not numeric, the
                ' entry counts as changed.
                If IsNumeric(strOriginal) AndAlso IsNumeric(strValue) Then
                    If CDec(strOriginal) = CDec(strValue) Then
                        strNewValue = strOriginal
                        blnChanged = False
                    Else
                        strNewValue = strValue
                        blnChanged = True
                    End If
                Else
                    strNewValue = strValue
                    blnChanged = True
                End If
            Else
                ' Units are compared after trimming, so "m " equals "m". An original made only of
                ' whitespace always counts as changed.
                If String.IsNullOrWhiteSpace(strOriginal) Then
                    strNewValue = strValue
                    blnChanged = True

                ElseIf strOriginal.Trim = strValue.Trim Then
                    strNewValue = strOriginal
                    blnChanged = False
                Else
                    strNewValue = strValue
                    blnChanged = True
                End If

            End If

            ' A changed value becomes the second-tier override. An unchanged value removes any
            ' existing override, because the add methods treat "" as delete.
            If blnChanged Then
                '編集データ（２段目に登録する）
                Select Case strFieldName
                    Case "数量"
                        Call Add数量編集データ(strKey, strNewValue)
                    Case "単位"
                        Call Add単位編集データ(strKey, strNewValue)
                End Select
            Else
                '編集データ（２段目）を消す
                Select Case strFieldName
                    Case "数量"
                        Call Add数量編集データ(strKey, "")

                    Case "単位"
                        Call Add単位編集データ(strKey, "")
                End Select

            End If

            Return blnChanged

        Catch ex As Exception
            Throw
        End Try

    End Function


#End Region

End Class

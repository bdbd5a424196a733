' Holds view-model rows for the calculation-settings screens: display-position choices, tree
' items, a wrapper for the 供用日数割増 setting, and the rounding setup for one total.
' row_KeisanSettei_SyukeiHasuSyori keeps four rounding values in its own fields and a set of
' detail rows in a dictionary keyed by 名称. Changing 集計区分 renames the dictionary rows through
' 集計区分更新. Get設定値Value writes the fields out as "ID-code-index=value;" segments, but only when both
' 設定Index and 集計区分 are set. In the setters, "-99" means cleared.
Namespace Kihon_Model

	''' <summary>
	''' 表示位置
	''' </summary>
	Public Class 表示位置Items
		''' <summary>
		''' Maps a stored position key to its label: a single space means hidden, and "0" to "3"
		''' mean rows 1 to 4, so key "2" shows "3行目".
		''' </summary>
		Public dic表示位置 As New Dictionary(Of String, String)

		Sub New()
			Me.dic表示位置.Add(" ", "非表示")
			Me.dic表示位置.Add("0", "1行目")
			Me.dic表示位置.Add("1", "2行目")
			Me.dic表示位置.Add("2", "3行目")
			Me.dic表示位置.Add("3", "4行目")
		End Sub
	End Class


	''' <summary>
	''' A node of the settings tree; only IsSelected raises change notification, and the other
	''' properties are plain auto-properties.
	''' </summary>
	Public Class Row_KeisanSettei_Koumoku
		Implements System.ComponentModel.INotifyPropertyChanged
		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

		Protected Sub OnPropertyChanged(ByVal PropertyName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))
		End Sub

		Private _IsSelected As Boolean

		Public Property 分類 As String
		Public Property 区分 As String
		Public Property 項目名 As String
		Public Property ID As Integer
		Public Property 親ID As Integer
		Public Property 表示順 As Integer
		Public Property タブIndex As Integer
		''' <summary>Search words of the item (the 計算設定 tree's keyword search).</summary>
		Public Property キーワード As String

		''' <summary>
		''' Raises PropertyChanged on every set, even when the value is unchanged.
		''' </summary>
		Public Property IsSelected As Boolean
			Get
				Return _IsSelected
			End Get
			Set(value As Boolean)
				_IsSelected = value
				OnPropertyChanged("IsSelected")
			End Set
		End Property

		Public Sub New()
		End Sub
	End Class

	Public Class Row_KeisanSettei_Meisai_供用日数割増
        Inherits H2Classes.Model.Row_KeisanSettei_Meisai

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Overloads hides the base 設定値 by name, so this validation applies only when the object is
        ''' accessed through this derived type.
        ''' </summary>
        Public Overloads Property 設定値 As String
            Get
                Return MyBase.設定値
            End Get
            Set(ByVal value As String)
                ' A null assignment stores 1 as the default.
                If value Is Nothing Then
                    MyBase.設定値 = 1

                ElseIf IsNumeric(value) = False Then
                    ' Non-numeric input is not stored; the notification lets a bound view re-read
                    ' the unchanged value, so "abc" leaves the old value in place.
                    OnPropertyChanged("設定値")

                ElseIf value IsNot Nothing AndAlso CDec(value) = 0 Then
                    ' Numeric zero is rejected the same way, so "0" or "0.0" is dropped while
                    ' "2.5" is stored.
                    OnPropertyChanged("設定値")

                Else
                    MyBase.設定値 = value

                End If

            End Set
        End Property

    End Class

    ''' <summary>
    ''' Holds one total's rounding setup: the method and digit for detail amounts, the method and
    ''' digit for heading per-unit amounts, its 集計区分, and 設定Index, which is its position in the
    ''' output string.
    ''' </summary>
    Public Class row_KeisanSettei_SyukeiHasuSyori
        Implements System.ComponentModel.INotifyPropertyChanged
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub OnPropertyChanged(ByVal PropertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))
        End Sub

        Protected _明細_金額_端数処理方法 As String
        Protected _明細_金額_丸め桁 As Integer?

        Protected _表題_単位当り_端数処理方法 As String
        Protected _表題_単位当り_丸め桁 As Integer?

        Protected _集計区分 As String

        ''' <summary>
        ''' 設定項目ごとに設定値を保有するDictionary
        ''' </summary>
        Protected _dicKeisanSettei_Meisai As Dictionary(Of String, H2Classes.Model.Row_KeisanSettei_Meisai)

        Private _設定Index As Integer

        Public Sub New()
            ' Creates four default rows keyed by 名称, each with an empty 設定値 and 分類１; every 名称_ID
            ' contains "__", where 集計区分更新 later inserts the category.
            _dicKeisanSettei_Meisai = New Dictionary(Of String, H2Classes.Model.Row_KeisanSettei_Meisai)
            Dim meisai As New H2Classes.Model.Row_KeisanSettei_Meisai()
            meisai.設定値 = ""

            meisai.名称_ID = "ユーザー集計端数処理__明細_金額_丸め桁"
            meisai.名称 = "明細_金額_丸め桁"
            meisai.設定区分 = "集計端数処理"
            meisai.分類１ = ""
            meisai.名称_表示用 = "明細_金額_丸め桁"
            _dicKeisanSettei_Meisai.Add("明細_金額_丸め桁", meisai)

            Dim meisai2 As New H2Classes.Model.Row_KeisanSettei_Meisai()
            meisai2.設定値 = ""
            meisai2.名称_ID = "ユーザー集計端数処理__明細_金額_端数処理方法"
            meisai2.名称 = "明細_金額_端数処理方法"
            meisai2.設定区分 = "集計端数処理"
            meisai2.分類１ = ""
            meisai2.名称_表示用 = "明細_金額_端数処理方法"
            _dicKeisanSettei_Meisai.Add("明細_金額_端数処理方法", meisai2)

            Dim meisai3 As New H2Classes.Model.Row_KeisanSettei_Meisai()
            meisai3.設定値 = ""
            meisai3.名称_ID = "ユーザー集計端数処理__表題_単位当り金額_丸め桁"
            meisai3.名称 = "表題_単位当り金額_丸め桁"
            meisai3.分類１ = ""
            meisai3.名称_表示用 = "表題_単位当り金額_丸め桁"
            meisai3.設定区分 = "集計端数処理"
            _dicKeisanSettei_Meisai.Add("表題_単位当り金額_丸め桁", meisai3)

            Dim meisai4 As New H2Classes.Model.Row_KeisanSettei_Meisai()
            meisai4.設定値 = ""

            meisai4.名称_ID = "ユーザー集計端数処理__表題_単位当り金額_端数処理方法"
            meisai4.名称 = "表題_単位当り金額_端数処理方法"
            meisai4.分類１ = ""
            meisai4.名称_表示用 = "表題_単位当り金額_端数処理方法"
            meisai4.設定区分 = "集計端数処理"
            _dicKeisanSettei_Meisai.Add("表題_単位当り金額_端数処理方法", meisai4)

        End Sub

        Public Sub New(Enum計算設定明細 As IEnumerable(Of H2Classes.Model.Row_KeisanSettei_Meisai))
            _dicKeisanSettei_Meisai = New Dictionary(Of String, H2Classes.Model.Row_KeisanSettei_Meisai)
            Try

                ' A Nothing source leaves the dictionary empty and 集計区分 Nothing.
                If Enum計算設定明細 Is Nothing Then
                    Exit Sub
                End If

                For Each meisai In Enum計算設定明細
                    ' If two rows share a 名称, the first one is kept.
                    If _dicKeisanSettei_Meisai.ContainsKey(meisai.名称) = False Then
                        _dicKeisanSettei_Meisai.Add(meisai.名称, meisai)
                    End If
                    If String.IsNullOrWhiteSpace(meisai.分類１) = False Then
                        ' The backing field is set directly, so 集計区分更新 does not run and IDs from
                        ' the source rows stay as they were; the last non-blank 分類１ wins.
                        _集計区分 = meisai.分類１  '最後のが生きる
                    End If
                Next

            Catch ex As Exception
                Throw
            End Try
        End Sub

        Public Overloads Property 明細_金額_端数処理方法 As String
            Get
                Return _明細_金額_端数処理方法
            End Get
            Set(ByVal value As String)
                ' "-99" clears the method to "", and every other value, including Nothing, is
                ' stored unchanged.
                If value IsNot Nothing AndAlso value = "-99" Then
                    _明細_金額_端数処理方法 = ""
                Else
                    _明細_金額_端数処理方法 = value
                End If
                OnPropertyChanged("明細_金額_端数処理方法")
            End Set
        End Property

        Public Overloads Property 明細_金額_丸め桁String As String
            Get
                If 明細_金額_丸め桁.HasValue Then
                    Return 明細_金額_丸め桁.Value.ToString
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As String)
                ' "-99" and unparsable text both clear the digit to Nothing, while "2" stores 2;
                ' the assignment through 明細_金額_丸め桁 raises that property's own notification before
                ' this one.
                If value IsNot Nothing AndAlso value = "-99" Then
                    明細_金額_丸め桁 = Nothing
                Else
                    Dim resul As Integer
                    If Integer.TryParse(value, resul) Then
                        明細_金額_丸め桁 = resul
                    Else
                        明細_金額_丸め桁 = Nothing
                    End If

                End If
                OnPropertyChanged("明細_金額_丸め桁String")
            End Set
        End Property

        Public Overloads Property 明細_金額_丸め桁 As Integer?
            Get
                Return _明細_金額_丸め桁
            End Get
            Set(ByVal value As Integer?)
                _明細_金額_丸め桁 = value
                OnPropertyChanged("明細_金額_丸め桁")
            End Set
        End Property


        Public Overloads Property 表題_単位当り金額_端数処理方法 As String
            Get
                Return _表題_単位当り_端数処理方法
            End Get
            Set(ByVal value As String)
                ' Same "-99" rule as the detail method: "-99" is stored as "" and other values are
                ' stored as given.
                If value IsNot Nothing AndAlso value = "-99" Then
                    _表題_単位当り_端数処理方法 = ""
                Else
                    _表題_単位当り_端数処理方法 = value
                End If
                OnPropertyChanged("表題_単位当り金額_端数処理方法")
            End Set
        End Property

        Public Overloads Property 表題_単位当り金額_丸め桁String As String
            Get
                If 表題_単位当り金額_丸め桁.HasValue Then
                    Return 表題_単位当り金額_丸め桁.Value.ToString
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As String)
                ' Same conversion as the detail digit: "-99" or non-integer text becomes Nothing.
                If value IsNot Nothing AndAlso value = "-99" Then
                    表題_単位当り金額_丸め桁 = Nothing
                Else
                    Dim resul As Integer
                    If Integer.TryParse(value, resul) Then
                        表題_単位当り金額_丸め桁 = resul
                    Else
                        表題_単位当り金額_丸め桁 = Nothing
                    End If
                End If
                OnPropertyChanged("表題_単位当り金額_丸め桁String")
            End Set
        End Property

        Public Overloads Property 表題_単位当り金額_丸め桁 As Integer?
            Get
                Return _表題_単位当り_丸め桁
            End Get
            Set(ByVal value As Integer?)
                _表題_単位当り_丸め桁 = value
                OnPropertyChanged("表題_単位当り金額_丸め桁")
            End Set
        End Property

        Public Overloads Property 集計区分 As String
            Get
                Return _集計区分
            End Get
            Set(ByVal value As String)
                ' The field is set before 集計区分更新 runs, because the renaming reads the new value
                ' from the field.
                _集計区分 = value
                集計区分更新()
                OnPropertyChanged("集計区分")
            End Set
        End Property

        ''' <summary>
        ''' Unlike the other properties, setting this raises no change notification.
        ''' </summary>
        Public Property 設定Index As Integer
            Get
                Return _設定Index
            End Get
            Set(ByVal Value As Integer)
                _設定Index = Value
            End Set
        End Property

        Private Sub 集計区分更新()
            ' A blank category skips the update, so the rows keep their previous 分類１ and 名称_ID.
            If String.IsNullOrWhiteSpace(_集計区分) = False Then
                For Each meisai In _dicKeisanSettei_Meisai.Values
                    If meisai.分類１ <> _集計区分 Then
                        Dim temp As String = meisai.分類１
                        meisai.分類１ = _集計区分
                        ' Only the "_old_" segment is replaced. For a default row with 分類１ "" and
                        ' category "X", "ユーザー集計端数処理__明細_金額_丸め桁" becomes "ユーザー集計端数処理_X_明細_金額_丸め桁",
                        ' and a later change to "Y" swaps "_X_" for "_Y_".
                        meisai.名称_ID = meisai.名称_ID.Replace("_" & temp & "_", "_" & _集計区分 & "_")
                    End If
                Next
            End If
        End Sub

        Private Sub Set端数処理設定値(設定項目名 As String, 設定値 As String)
            If _dicKeisanSettei_Meisai IsNot Nothing AndAlso _dicKeisanSettei_Meisai.ContainsKey(設定項目名) Then
                _dicKeisanSettei_Meisai(設定項目名).設定値 = 設定値
            End If
        End Sub

        Private Function Get端数処理設定値(設定項目名 As String) As String
            If _dicKeisanSettei_Meisai Is Nothing Then
                Return ""
            End If
            If _dicKeisanSettei_Meisai.ContainsKey(設定項目名) Then
                Return _dicKeisanSettei_Meisai(設定項目名).設定値
            Else
                Return ""
            End If
        End Function

        Public Function Get設定値Value() As String
            ' Returns "" unless 設定Index is positive, and also when 集計区分 is empty, so no segment is
            ' written without a category.
            If 設定Index > 0 Then
                Dim builder As New System.Text.StringBuilder
                builder.Clear()

                If String.IsNullOrEmpty(集計区分) = False Then
                    ' The TE segment comes first and the four optional segments follow only when
                    ' non-blank. For index 1, category "A", digit 2 and method "切り捨て" the result
                    ' is "110-TE-1=A;110-BM-1=2;110-BH-1=切り捨て;".
                    builder.Append($"110-TE-{設定Index}={集計区分};")
                    If String.IsNullOrWhiteSpace(明細_金額_丸め桁String) = False Then
                        builder.Append($"110-BM-{設定Index}={明細_金額_丸め桁String};")
                    End If
                    If String.IsNullOrWhiteSpace(明細_金額_端数処理方法) = False Then
                        builder.Append($"110-BH-{設定Index}={明細_金額_端数処理方法};")
                    End If
                    If String.IsNullOrWhiteSpace(表題_単位当り金額_丸め桁String) = False Then
                        builder.Append($"110-HM-{設定Index}={表題_単位当り金額_丸め桁String};")
                    End If
                    If String.IsNullOrWhiteSpace(表題_単位当り金額_端数処理方法) = False Then
                        builder.Append($"110-HH-{設定Index}={表題_単位当り金額_端数処理方法};")
                    End If
                End If
                Return builder.ToString
            Else
                Return ""
            End If

        End Function

        Public Function Get設定値Value(IDNo As String) As String
            If 設定Index > 0 Then
                Dim builder As New System.Text.StringBuilder
                builder.Clear()

                If String.IsNullOrEmpty(集計区分) = False Then
                    ' Same output as the parameterless overload, with IDNo in place of the fixed
                    ' "110" prefix; IDNo is joined into the format pattern itself, not passed as a
                    ' format argument.
                    builder.Append(String.Format(IDNo & "-TE-{0}={1};", 設定Index, 集計区分))
                    If String.IsNullOrWhiteSpace(明細_金額_丸め桁String) = False Then
                        builder.Append(String.Format(IDNo & "-BM-{0}={1};", 設定Index, 明細_金額_丸め桁String))
                    End If
                    If String.IsNullOrWhiteSpace(明細_金額_端数処理方法) = False Then
                        builder.Append(String.Format(IDNo & "-BH-{0}={1};", 設定Index, 明細_金額_端数処理方法))
                    End If
                    If String.IsNullOrWhiteSpace(表題_単位当り金額_丸め桁String) = False Then
                        builder.Append(String.Format(IDNo & "-HM-{0}={1};", 設定Index, 表題_単位当り金額_丸め桁String))
                    End If
                    If String.IsNullOrWhiteSpace(表題_単位当り金額_端数処理方法) = False Then
                        builder.Append(String.Format(IDNo & "-HH-{0}={1};", 設定Index, 表題_単位当り金額_端数処理方法))
                    End If
                End If
                Return builder.ToString
            Else
                Return ""
            End If

        End Function

    End Class

End Namespace

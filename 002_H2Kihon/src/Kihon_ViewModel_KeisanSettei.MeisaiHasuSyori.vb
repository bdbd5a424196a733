' Builds the rounding part of the calculation-settings view model: explanatory texts keyed by
' setting ID, filtered views of the rounding setting rows, the currently selected rows, and a live
' preview that rounds a sample number. Load計算設定説明_明細 fills _dic計算設定説明, and the Current…_説明
' properties read it back through Get計算設定説明. Setting 端数処理前数値 or a current row raises notifications
' that make bindings re-read 端数処理後数値 and 基礎単価端数処理後数値, which pass the sample through Get端数処理計算 with
' the selected row. The 単価端数処理_一括区分別 row decides which rows 基礎単価端数処理設定Collection lists.
Imports System.ComponentModel
Imports System.Text
Imports System.Windows
Imports H2.Expression
Imports SkClasses.WPF.Collections

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements INotifyPropertyChanged, IDisposable
    ''' <summary>
    ''' Raised by the three Current…端数処理 setters with the newly selected row as sender, and the
    ''' rounding target's enum name in the event args.
    ''' </summary>
    Public Event CurrentHasuSyoriMeisaiChanged As CurrentHasuSyoriMeisaiChangedEventHandler
    ''' <summary>
    ''' Raised only when the 区分別 switch actually changes value, after the matching property
    ''' notifications.
    ''' </summary>
    Public Event 基礎単価端数処理設定CollectionChanged As 基礎単価端数処理設定CollectionChangedEventHandler
    ''' <summary>
    ''' Maps a setting's 名称_ID to the help text shown for it; it is not created here, so
    ''' Load計算設定説明_明細 needs it to exist already, while Get計算設定説明 tolerates Nothing.
    ''' </summary>
    Protected _dic計算設定説明 As Dictionary(Of String, String)
    ''' <summary>
    ''' Adds the help texts for the current _Mode; any other mode adds nothing, and the result is
    ''' True in every case.
    ''' </summary>
    Protected Function Load計算設定説明_明細(
       ) As Boolean
        If _Mode = "明細" Then
            Dim 名称_ID As String
            Dim 設定時の説明 As String
            名称_ID = "明細_金額_端数処理"
            設定時の説明 =
        "明細の金額に対する端数処理を設定します。
設定値で『計算式』を選択すると、「▼詳細」ボタンをクリックして明細金額に応じて異なる端数処理を変更できる条件付の特殊な端数処理が設定できます。
設定例）　「10万円以上1000円未満切り捨て、1万円以上100円未満切り捨て」などの設定ができます。"
            ' Add only when absent, so a text already in the dictionary for this ID is kept.
            If _dic計算設定説明.ContainsKey(名称_ID) = False Then
                _dic計算設定説明.Add(名称_ID, 設定時の説明)
            End If
            名称_ID = "表題_単位当たり_小数端数処理"
            設定時の説明 =
        "表題の単位当たり金額の端数処理を設定します。"
            If _dic計算設定説明.ContainsKey(名称_ID) = False Then
                _dic計算設定説明.Add(名称_ID, 設定時の説明)
            End If
            名称_ID = "表題_単位当たり_諸雑費有効桁"
            設定時の説明 =
        "表題の単位当たり金額の丸めの有効桁を設定します。明細に諸雑費が存在し、端数処理の時、有効になります。"
            If _dic計算設定説明.ContainsKey(名称_ID) = False Then
                _dic計算設定説明.Add(名称_ID, 設定時の説明)
            End If
            ' The StringBuilder is reused for both 諸雑費 texts; Clear before each keeps the first
            ' text out of the second.
            Dim sb As StringBuilder = Nothing
            If sb Is Nothing Then
                sb = New StringBuilder
            End If
            名称_ID = "諸雑費行までの合計額"
            sb.Clear()
            ' Each line explains one state of a three-state checkbox: on, off, and grey, which
            ' means the higher level or base setting applies.
            sb.AppendLine("チェックオン　（レ）：「率＋端数処置」は内訳表、単価表の諸雑費行までの合計額で端数処理をします。")
            sb.AppendLine("　　　　　　　　　　　（諸雑費行以下の明細は端数処理の対象外となります。）")
            sb.AppendLine("チェックオフ　（□）：「率＋端数処置」は内訳表、単価表に含まれる全ての明細の合計額で端数処理をします")
            sb.AppendLine("チェックグレー（■）：上位階層または基本入力の計算設定が有効になります。（初期値）")
            設定時の説明 = sb.ToString
            ' Unlike the plain entries above, the two 諸雑費 texts overwrite an existing entry, so
            ' after a load they always hold this wording.
            If _dic計算設定説明.ContainsKey(名称_ID) = False Then
                _dic計算設定説明.Add(名称_ID, 設定時の説明)
            Else
                _dic計算設定説明(名称_ID) = 設定時の説明
            End If

            名称_ID = "諸雑費行「率または端数処理」までの合計額"
            sb.Clear()
            sb.AppendLine("チェックオン　（レ）：「率または端数処置」は内訳表、単価表の諸雑費行までの合計額で端数処理をします。")
            sb.AppendLine("　　　　　　　　　　　（諸雑費行以下の明細は端数処理の対象外となります。）")
            sb.AppendLine("チェックオフ　（□）：「率または端数処置」は内訳表、単価表に含まれる全ての明細の合計額で端数処理をします")
            sb.AppendLine("チェックグレー（■）：上位階層または基本入力の計算設定が有効になります。（初期値）")
            設定時の説明 = sb.ToString
            If _dic計算設定説明.ContainsKey(名称_ID) = False Then
                _dic計算設定説明.Add(名称_ID, 設定時の説明)
            Else
                _dic計算設定説明(名称_ID) = 設定時の説明
            End If
        ElseIf _Mode = "明細プロパティ項目別" Then
            Dim 名称_ID As String
            Dim 設定時の説明 As String

            名称_ID = "明細_金額_端数処理"
            設定時の説明 =
        "明細の金額に対する端数処理を設定します。
設定値で『計算式』を選択すると、「▼詳細」ボタンをクリックして明細金額に応じて異なる端数処理を変更できる条件付の特殊な端数処理が設定できます。
設定例）　「10万円以上1000円未満切り捨て、1万円以上100円未満切り捨て」などの設定ができます。"
            If _dic計算設定説明.ContainsKey(名称_ID) = False Then
                _dic計算設定説明.Add(名称_ID, 設定時の説明)
            End If

            名称_ID = "明細_単価_端数処理"
            設定時の説明 =
        "明細の単価に対する端数処理を設定します。"
            If _dic計算設定説明.ContainsKey(名称_ID) = False Then
                _dic計算設定説明.Add(名称_ID, 設定時の説明)
            End If

            名称_ID = "明細_数量_端数処理"
            設定時の説明 =
        "明細の数量に対する端数処理を設定します。"
            If _dic計算設定説明.ContainsKey(名称_ID) = False Then
                _dic計算設定説明.Add(名称_ID, 設定時の説明)
            End If
            名称_ID = "表題_単位当たり_小数端数処理"
            設定時の説明 =
         "単価（単位当たり金額）に対する端数処理を設定します。
設定値で『計算式』を選択すると、「▼詳細」ボタンをクリックして端数処理の計算式が設定できます。
「小数第２位切り捨て」等は計算式の「▼詳細」で設定してください。
設定例）　「10万円以上1000円未満切り捨て、1万円以上100円未満切り捨て」などの設定ができます。"
            If _dic計算設定説明.ContainsKey(名称_ID) = False Then
                _dic計算設定説明.Add(名称_ID, 設定時の説明)
            End If

            名称_ID = "表題_単位当たり_諸雑費有効桁"
            設定時の説明 =
          "単位当たり金額の丸めの有効桁を設定します。単価表の明細に諸雑費が存在し、端数処理の時、有効になります。"
            If _dic計算設定説明.ContainsKey(名称_ID) = False Then
                _dic計算設定説明.Add(名称_ID, 設定時の説明)
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Resolves a row to its help text by its 名称_ID; a missing row yields an empty string.
    ''' </summary>
    Protected Function Get計算設定説明(対象計算設定明細 As H2Classes.Model.Row_KeisanSettei_Meisai) As String
        If 対象計算設定明細 Is Nothing Then
            Return ""
        Else
            Return Get計算設定説明(対象計算設定明細.名称_ID)
        End If
    End Function
    ''' <summary>
    ''' An empty string is returned when the dictionary is missing or has no entry for the ID, so
    ''' bindings never get Nothing.
    ''' </summary>
    Protected Function Get計算設定説明(名称_ID As String) As String
        If _dic計算設定説明 Is Nothing Then
            Return ""
        Else
            If _dic計算設定説明.ContainsKey(名称_ID) Then
                Return _dic計算設定説明(名称_ID)
            End If
        End If
        Return ""
    End Function

    Public ReadOnly Property Current端数処理個別詳細設定明細_説明 As String
        Get
            Return Get計算設定説明(_Current端数処理個別詳細設定明細)
        End Get
    End Property
    Public ReadOnly Property Current端数処理個別詳細設定明細_名称 As String
        Get
            If _Current端数処理個別詳細設定明細 Is Nothing Then
                Return ""
            Else
                Return _Current端数処理個別詳細設定明細.端数処理項目名
            End If
        End Get
    End Property

    ''' <summary>
    ''' Built from a ToList snapshot on every read, so adding or removing items in the returned
    ''' collection leaves _KeisanSettei_HasusyoriCollection unchanged.
    ''' </summary>
    Public ReadOnly Property 単位当り金額端数処理Collection As ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_HasuSyori)
        Get
            If Me._KeisanSettei_HasusyoriCollection Is Nothing Then
                Return Nothing
            End If
            ' Only rows whose 項目名 is exactly 単位当り金額 are included.
            Dim ltmp = Me._KeisanSettei_HasusyoriCollection.Where(Function(a) a.項目名 = "単位当り金額").ToList
            Return New ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_HasuSyori)(ltmp)
        End Get
    End Property
    Public ReadOnly Property 明細単価端数処理Collection As ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_HasuSyori)
        Get
            If Me._KeisanSettei_HasusyoriCollection Is Nothing Then
                Return Nothing
            End If
            ' Only rows whose 項目名 is exactly 明細_単価 are included.
            Dim ltmp = Me._KeisanSettei_HasusyoriCollection.Where(Function(a) a.項目名 = "明細_単価").ToList
            Return New ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_HasuSyori)(ltmp)
        End Get
    End Property
    Private _Current明細数量端数処理 As Kihon_Model.row_KeisanSettei_HasuSyori
    Private _Current明細金額端数処理 As Kihon_Model.row_KeisanSettei_HasuSyori
    Private _Current単位当り金額端数処理 As Kihon_Model.row_KeisanSettei_HasuSyori
    Public Property Current明細数量端数処理 As Kihon_Model.row_KeisanSettei_HasuSyori
        Get
            Return Me._Current明細数量端数処理
        End Get
        Set(value As Kihon_Model.row_KeisanSettei_HasuSyori)
            Me._Current明細数量端数処理 = value
            ' ToString("F") turns the enum value into its member name, so the args carry the text
            ' 明細_数量 as the target.
            RaiseEvent CurrentHasuSyoriMeisaiChanged(value, New CurrentHasuSyoriMeisaiChangedEventArgs(端数処理設定対象.明細_数量.ToString("F"), value))
        End Set
    End Property
    Public Property Current明細金額端数処理 As Kihon_Model.row_KeisanSettei_HasuSyori
        Get
            Return Me._Current明細金額端数処理
        End Get
        Set(value As Kihon_Model.row_KeisanSettei_HasuSyori)
            Me._Current明細金額端数処理 = value
            RaiseEvent CurrentHasuSyoriMeisaiChanged(value, New CurrentHasuSyoriMeisaiChangedEventArgs(端数処理設定対象.明細_金額.ToString("F"), value))
        End Set
    End Property
    Public Property Current単位当り金額端数処理 As Kihon_Model.row_KeisanSettei_HasuSyori
        Get
            Return Me._Current単位当り金額端数処理
        End Get
        Set(value As Kihon_Model.row_KeisanSettei_HasuSyori)
            Me._Current単位当り金額端数処理 = value
            RaiseEvent CurrentHasuSyoriMeisaiChanged(value, New CurrentHasuSyoriMeisaiChangedEventArgs(端数処理設定対象.表題_単位当り金額.ToString("F"), value))
        End Set
    End Property

    Private _端数処理前数値 As Decimal
    ''' <summary>
    ''' Stores the sample number for the rounding preview.
    ''' </summary>
    Public Property 端数処理前数値 As Decimal
        Get
            Return _端数処理前数値
        End Get
        Set(value As Decimal)
            _端数処理前数値 = value
            ' Both previews are computed on read, so notifying them here makes bindings rerun the
            ' rounding for the new input.
            OnPropertyChanged("端数処理前数値")
            OnPropertyChanged("端数処理後数値")
            OnPropertyChanged("基礎単価端数処理後数値")
        End Set
    End Property
    ''' <summary>
    ''' Rounds the sample with the currently selected detail rounding row; when Get端数処理計算 reports
    ''' False, the unrounded input is returned instead.
    ''' </summary>
    Public ReadOnly Property 端数処理後数値 As Decimal
        Get
            Dim 後数値 As Decimal
            Try
                If Not Get端数処理計算(端数処理前数値, 後数値, Me.Current端数処理個別詳細設定明細) Then
                    後数値 = 端数処理前数値
                End If
                ' Raised on every read so a bound display of the current setting refreshes
                ' together with the preview.
                OnPropertyChanged("Current端数処理中計算設定明細設定値")
                Return 後数値
            Catch exp As Exception
                MessageBox.Show(exp.Message)
                Return 端数処理前数値
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Mirrors a changed setting into its base row: for 名称_ID X_含右大_N階層 it looks up the row with
    ''' 名称_ID X and copies 設定値 to it.
    ''' </summary>
    Private Sub 内訳明細単価端数処理設定Changed(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        Dim cv As H2Classes.Model.Row_KeisanSettei_Meisai = TryCast(sender, H2Classes.Model.Row_KeisanSettei_Meisai)
        If cv Is Nothing Then
            Return
        End If
        ' Rows without the suffix are ignored, as are suffixed rows whose base row does not exist.
        If cv.名称_ID.Contains("_含右大_N階層") Then
            ' Replace removes every occurrence of the suffix, not only a trailing one.
            Dim 名称_ID As String = cv.名称_ID.Replace("_含右大_N階層", "")
            Dim tgtrow As H2Classes.Model.Row_KeisanSettei_Meisai = Me._KeisanSettei_MeisaiCollection.Where(Function(a) a.名称_ID = 名称_ID).FirstOrDefault
            If tgtrow IsNot Nothing Then
                ' A Nothing value is stored as an empty string in the base row.
                If cv.設定値 Is Nothing Then
                    tgtrow.設定値 = ""
                Else
                    tgtrow.設定値 = String.Copy(cv.設定値)
                End If
            End If
        End If
    End Sub

    Private _基礎単価端数処理設定Collection As ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)
    ''' <summary>
    ''' Each read rebuilds the list from _KeisanSettei_MeisaiCollection, so it reflects the current
    ''' 区分別 switch and row values.
    ''' </summary>
    Public ReadOnly Property 基礎単価端数処理設定Collection() As ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)
        Get
            If Me._KeisanSettei_MeisaiCollection Is Nothing Then
                Return Nothing
            End If
            Dim lst As IEnumerable(Of H2Classes.Model.Row_KeisanSettei_Meisai)
            ' With the switch on, every row whose 設定区分 is 基礎単価端数処理 is listed; otherwise only the
            ' five fixed IDs below.
            If 基礎単価端数処理区分別設定 Then
                lst = Me._KeisanSettei_MeisaiCollection.Where(Function(a) a.設定区分 = "基礎単価端数処理")
            Else
                lst = Me._KeisanSettei_MeisaiCollection.
                    Where(Function(a) a.名称_ID = "基礎単価、損料単価 明細_単価_端数処理")

                ' Union keeps the order in which rows first appear and drops rows already yielded,
                ' so the list follows the order of the Union calls.
                lst = lst.Union(Me._KeisanSettei_MeisaiCollection.
                    Where(Function(a) a.名称_ID = "補正単価端数処理_賃料"))
                lst = lst.Union(Me._KeisanSettei_MeisaiCollection.
                    Where(Function(a) a.名称_ID = "補正単価端数処理"))
                lst = lst.Union(Me._KeisanSettei_MeisaiCollection.
                    Where(Function(a) a.名称_ID = "土木工事標準単価端数処理"))
                lst = lst.Union(Me._KeisanSettei_MeisaiCollection.
                    Where(Function(a) a.名称_ID = "単価表明細、補正有り端数処理"))
            End If
            If Me._基礎単価端数処理設定Collection IsNot Nothing Then
                ' The previous instance is emptied before being replaced, so anything still
                ' holding it sees no rows instead of outdated ones.
                Me._基礎単価端数処理設定Collection.Clear()
            End If
            Me._基礎単価端数処理設定Collection = New ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)(lst.ToList)
            Return Me._基礎単価端数処理設定Collection
        End Get
    End Property
    Public ReadOnly Property Not基礎単価端数処理区分別設定 As Boolean
        Get
            Return Not 基礎単価端数処理区分別設定
        End Get
    End Property
    ''' <summary>
    ''' True only when the 単価端数処理_一括区分別 row exists and its 設定値 is exactly 1; a missing row, a
    ''' missing collection, 0 or any other text give False.
    ''' </summary>
    Public Property 基礎単価端数処理区分別設定 As Boolean
        Get
            If Me._KeisanSettei_MeisaiCollection Is Nothing Then
                Return False
            End If
            Dim row As H2Classes.Model.Row_KeisanSettei_Meisai = Me._KeisanSettei_MeisaiCollection.
            Where(Function(a) a.名称_ID = "単価端数処理_一括区分別").FirstOrDefault
            If row IsNot Nothing Then
                Return (row.設定値 = "1")
            End If
            Return False
        End Get
        Set(value As Boolean)
            ' With no collection or no switch row, the assignment is ignored and no notification
            ' is raised.
            If Me._KeisanSettei_MeisaiCollection IsNot Nothing Then
                Dim row As H2Classes.Model.Row_KeisanSettei_Meisai = Me._KeisanSettei_MeisaiCollection.
            Where(Function(a) a.名称_ID = "単価端数処理_一括区分別").FirstOrDefault
                If row IsNot Nothing Then
                    If value Then
                        ' The value is written and notifications raised only on an actual change,
                        ' so assigning True when 設定値 is already 1 does nothing.
                        If row.設定値 <> "1" Then
                            row.設定値 = "1"
                            OnPropertyChanged("基礎単価端数処理区分別設定")
                            OnPropertyChanged("Not基礎単価端数処理区分別設定")
                            ' Notifying the collection makes bindings re-read it, which rebuilds
                            ' it with the other filter.
                            OnPropertyChanged("基礎単価端数処理設定Collection")
                            RaiseEvent 基礎単価端数処理設定CollectionChanged(Me, New EventArgs)
                        End If
                    Else
                        If row.設定値 <> "0" Then
                            row.設定値 = "0"
                            OnPropertyChanged("基礎単価端数処理区分別設定")
                            OnPropertyChanged("Not基礎単価端数処理区分別設定")
                            OnPropertyChanged("基礎単価端数処理設定Collection")
                            RaiseEvent 基礎単価端数処理設定CollectionChanged(Me, New EventArgs)
                        End If
                    End If
                End If

            End If
        End Set
    End Property

    ''' <summary>
    ''' Selecting a row notifies its name, help text and rounded preview so they all follow the
    ''' selection.
    ''' </summary>
    Public Property Current基礎単価端数処理設定明細 As H2Classes.Model.Row_KeisanSettei_Meisai
        Get
            Return _Current基礎単価端数処理設定明細
        End Get
        Set(value As H2Classes.Model.Row_KeisanSettei_Meisai)
            _Current基礎単価端数処理設定明細 = value
            OnPropertyChanged("Current基礎単価端数処理設定明細_説明")
            OnPropertyChanged("Current基礎単価端数処理設定明細_名称")
            OnPropertyChanged("基礎単価端数処理後数値")
        End Set
    End Property
    ''' <summary>
    ''' Returns the selected row's raw 設定値, or an empty string when nothing is selected.
    ''' </summary>
    Public ReadOnly Property Current基礎単価端数処理設定明細設定値 As String
        Get
            If _Current基礎単価端数処理設定明細 IsNot Nothing Then
                Return _Current基礎単価端数処理設定明細.設定値
            End If
            Return ""
        End Get
    End Property
    Protected WithEvents _Current基礎単価端数処理設定明細 As H2Classes.Model.Row_KeisanSettei_Meisai
    ''' <summary>
    ''' Returns the selected row's display name, or an empty string when nothing is selected.
    ''' </summary>
    Public ReadOnly Property Current基礎単価端数処理設定明細_名称 As String
        Get
            If _Current基礎単価端数処理設定明細 Is Nothing Then
                Return ""
            Else
                Return _Current基礎単価端数処理設定明細.名称_表示用
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the selected row's help text through the dictionary, or an empty string when nothing
    ''' is selected or no text exists for it.
    ''' </summary>
    Public ReadOnly Property Current基礎単価端数処理設定明細_説明 As String
        Get
            Return Get計算設定説明(_Current基礎単価端数処理設定明細)
        End Get
    End Property
    ''' <summary>
    ''' Same preview as 端数処理後数値, but it uses the selected base unit price rounding row: if the
    ''' calculation reports False the input comes back unchanged, and an exception shows its message
    ''' and also returns the input.
    ''' </summary>
    Public ReadOnly Property 基礎単価端数処理後数値 As Decimal
        Get
            Dim 後数値 As Decimal
            Try
                If Not Get端数処理計算(端数処理前数値, 後数値, Me.Current基礎単価端数処理設定明細) Then
                    後数値 = 端数処理前数値
                End If
                OnPropertyChanged("Current基礎単価端数処理設定明細設定値")
                Return 後数値
            Catch exp As Exception
                MessageBox.Show(exp.Message)
                Return 端数処理前数値
            End Try
        End Get
    End Property
End Class

' Backs a print-settings screen that picks how each construction cost's detail and total lines are
' output, using three exclusive mode flags mapped to an integer mode 0, 1 or 2.
' CreatNewCollectionKojihiSyuturyokuSettei builds one HiroshimaKojihiSyuturyokuSettei row per
' cost, and each row's Set出力設定 fills its two output strings from the mode. Every mode switch goes
' through 工事費出力TypeChange, which copies the rows' choices into _dic工事費別設定 when leaving mode 2, so
' that returning to mode 2 restores them. The flag setters then re-apply the mode to every row and
' raise notifications for the other flags and the lock.
Imports System.Windows
Imports SkClasses
Imports H2Classes
Imports H2Classes.ViewModel
Imports SkClasses.WPF.Gakusyu
Imports H2Classes.Model
Imports System.Collections.ObjectModel

Public Class Innsatu_ViewModel_HiroshimaKojihiSettei
    Implements System.ComponentModel.INotifyPropertyChanged, IDisposable

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private Overloads Sub OnPropertyChanged(ByVal ChangedPropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(ChangedPropertyName))
    End Sub

    Private _intMax工事費 As Integer
    ''' <summary>
    ''' Setting it raises a notification only for Enable混在Type, which is derived from it.
    ''' </summary>
    Public Property 工事費最大数 As Integer
        Get
            Return _intMax工事費
        End Get
        Set(value As Integer)
            _intMax工事費 = value
            OnPropertyChanged(NameOf(Enable混在Type))
        End Set
    End Property

    Private _工事費出力Type As Integer
    Public Property 工事費出力Type As Integer
        Get
            Return _工事費出力Type
        End Get
        Set(value As Integer)
            ' Only a real change switches mode, and unlike the flag setters this setter does not
            ' re-apply the mode to the rows.
            If Me._工事費出力Type <> value Then
                工事費出力TypeChange(value)
                OnPropertyChanged(NameOf(工事費出力Type_1))
                OnPropertyChanged(NameOf(工事費出力Type_2))
                OnPropertyChanged(NameOf(工事費出力Type_3))
                OnPropertyChanged(NameOf(User詳細設定Lock))
            End If
        End Set
    End Property

    Private _工事費出力Type_1 As Boolean
    Public Property 工事費出力Type_1 As Boolean
        Get
            Return _工事費出力Type_1
        End Get
        Set(value As Boolean)
            _工事費出力Type_1 = value
            OnPropertyChanged(NameOf(工事費出力Type_1))
            ' Assigning True switches to mode 0 when another mode is current. The
            ' list is refreshed after the switch, so leaving detail mode has already saved its
            ' choices.
            If value AndAlso _工事費出力Type <> 0 Then
                工事費出力TypeChange(0)
                OnPropertyChanged(NameOf(工事費出力Type_2))
                OnPropertyChanged(NameOf(工事費出力Type_3))
                OnPropertyChanged(NameOf(User詳細設定Lock))
                Me.RefreshCollectionKojihiSyuturyokuSettei(_工事費出力Type, _dic工事費別設定)
                OnPropertyChanged(NameOf(CollectionKojihiSyuturyokuSettei))
            End If
        End Set
    End Property

    Private _工事費出力Type_2 As Boolean
    Public Property 工事費出力Type_2 As Boolean
        Get
            Return _工事費出力Type_2
        End Get
        Set(value As Boolean)
            ' Follows the same pattern as 工事費出力Type_1, for mode 1; assigning False only stores the
            ' flag, so exclusivity comes from another flag being set True.
            _工事費出力Type_2 = value
            OnPropertyChanged(NameOf(工事費出力Type_2))
            If value AndAlso _工事費出力Type <> 1 Then
                工事費出力TypeChange(1)
                OnPropertyChanged(NameOf(工事費出力Type_1))
                OnPropertyChanged(NameOf(工事費出力Type_3))
                OnPropertyChanged(NameOf(User詳細設定Lock))
                Me.RefreshCollectionKojihiSyuturyokuSettei(_工事費出力Type, _dic工事費別設定)
                OnPropertyChanged(NameOf(CollectionKojihiSyuturyokuSettei))
            End If
        End Set
    End Property


    Private _工事費出力Type_3 As Boolean
    Public Property 工事費出力Type_3 As Boolean
        Get
            Return _工事費出力Type_3
        End Get
        Set(value As Boolean)
            _工事費出力Type_3 = value
            OnPropertyChanged(NameOf(工事費出力Type_3))
            If value AndAlso _工事費出力Type <> 2 Then
                工事費出力TypeChange(2)
                OnPropertyChanged(NameOf(工事費出力Type_1))
                OnPropertyChanged(NameOf(工事費出力Type_2))
                OnPropertyChanged(NameOf(User詳細設定Lock))
                Me.RefreshCollectionKojihiSyuturyokuSettei(_工事費出力Type, _dic工事費別設定)
                OnPropertyChanged(NameOf(CollectionKojihiSyuturyokuSettei))
            End If
        End Set
    End Property

    ''' <summary>
    ''' The save check must run before _工事費出力Type is overwritten, because it needs the old mode;
    ''' without it, leaving mode 2 would lose the user's per-cost choices. Only mode 2 unlocks the
    ''' detail settings. For an out-of-range mode every flag is cleared and the lock keeps its
    ''' previous value.
    ''' </summary>
    Private Sub 工事費出力TypeChange(intMode As Integer)
        If _工事費出力Type = 2 Then
            UpdateDictionary工事費別設定()
        End If
        _工事費出力Type = intMode
        Select Case intMode
            Case 0
                _工事費出力Type_1 = True
                _工事費出力Type_2 = False
                _工事費出力Type_3 = False
                Me._User詳細設定Lock = True
            Case 1
                _工事費出力Type_1 = False
                _工事費出力Type_2 = True
                _工事費出力Type_3 = False
                Me._User詳細設定Lock = True
            Case 2
                _工事費出力Type_1 = False
                _工事費出力Type_2 = False
                _工事費出力Type_3 = True
                Me._User詳細設定Lock = False
            Case Else
                _工事費出力Type_1 = False
                _工事費出力Type_2 = False
                _工事費出力Type_3 = False
        End Select
    End Sub

    Private _User詳細設定Lock As Boolean = True
    Public ReadOnly Property User詳細設定Lock As Boolean
        Get
            Return _User詳細設定Lock
        End Get
    End Property

    ''' <summary>
    ''' True only from three costs up: for example, 2 gives False and 3 gives True.
    ''' </summary>
    Public ReadOnly Property Enable混在Type As Boolean
        Get
            If _intMax工事費 > 2 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private _CollectionKojihiSyuturyokuSettei As ObservableCollection(Of HiroshimaKojihiSyuturyokuSettei)
    Public Property CollectionKojihiSyuturyokuSettei As ObservableCollection(Of HiroshimaKojihiSyuturyokuSettei)
        Get
            Return _CollectionKojihiSyuturyokuSettei
        End Get
        Set(value As ObservableCollection(Of HiroshimaKojihiSyuturyokuSettei))
            _CollectionKojihiSyuturyokuSettei = value
            OnPropertyChanged(NameOf(CollectionKojihiSyuturyokuSettei))
        End Set
    End Property

    ''' <summary>
    ''' Per-cost choices keyed by a prefix plus 工事費番号. It is filled only from the rows and read by
    ''' Set出力設定 in mode 2.
    ''' </summary>
    Private _dic工事費別設定 As Dictionary(Of String, Object)
    Public Sub UpdateDictionary工事費別設定()
        Try
            ' With no rows yet, the dictionary is left untouched and may stay Nothing.
            If _CollectionKojihiSyuturyokuSettei IsNot Nothing Then
                Dim dic工事費設定 As Dictionary(Of String, Object)
                ' Reusing the existing dictionary keeps entries for cost numbers no longer in the
                ' collection, while numbers still present are overwritten. For row 3 the keys are
                ' 工事費計出力_3 and 工事費合計出力_3.
                If Me._dic工事費別設定 Is Nothing Then dic工事費設定 = New Dictionary(Of String, Object) Else dic工事費設定 = _dic工事費別設定
                For Each c As HiroshimaKojihiSyuturyokuSettei In _CollectionKojihiSyuturyokuSettei
                    If dic工事費設定.ContainsKey("工事費計出力_" & c.工事費番号) Then
                        dic工事費設定("工事費計出力_" & c.工事費番号) = c.工事費明細出力
                    Else
                        dic工事費設定.Add("工事費計出力_" & c.工事費番号, c.工事費明細出力)
                    End If
                    If dic工事費設定.ContainsKey("工事費合計出力_" & c.工事費番号) Then
                        dic工事費設定("工事費合計出力_" & c.工事費番号) = c.工事費計契約保証費計明細出力
                    Else
                        dic工事費設定.Add("工事費合計出力_" & c.工事費番号, c.工事費計契約保証費計明細出力)
                    End If
                Next
                _dic工事費別設定 = dic工事費設定
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub RefreshCollectionKojihiSyuturyokuSettei(int工事費出力Type As Integer, dic工事費設定 As Dictionary(Of String, Object))
        Try
            ' Any exception, including one from a collection that is still Nothing, ends the
            ' refresh silently and can leave rows partly updated.
            Dim Count = CollectionKojihiSyuturyokuSettei.Count
            For Each c As HiroshimaKojihiSyuturyokuSettei In CollectionKojihiSyuturyokuSettei
                c.Set出力設定(int工事費出力Type, dic工事費設定)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Public Sub CreatNewCollectionKojihiSyuturyokuSettei(int工事費出力Type As Integer, qKoji As Row_U000_U040(), dic工事費設定 As Dictionary(Of String, Object))
        Try
            If qKoji Is Nothing Then Exit Sub
            Dim row As Row_U000_U040
            Dim list As New Collections.Generic.List(Of HiroshimaKojihiSyuturyokuSettei)
            ' Cost numbers are 1-based, and the array index is one less. With three rows the
            ' numbers are 1, 2 and 3, and only 3 is marked final.
            For i = 1 To qKoji.Length
                Dim adapter As New HiroshimaKojihiSyuturyokuSettei
                row = qKoji(i - 1)
                adapter.工事費番号 = i
                ' A Nothing entry still yields a row, with a default name and an empty 規格.
                If row Is Nothing Then
                    adapter.工事費名 = "本工事費"
                    adapter.規格 = ""
                Else
                    adapter.工事費名 = row.U040_A011_名称
                    adapter.規格 = row.U040_A012_規格
                End If
                ' This must be set before Set出力設定, because modes 0 and 2 decide the total output
                ' from it.
                adapter.最終工事費 = i = qKoji.Length
                adapter.Set出力設定(int工事費出力Type, dic工事費設定)
                list.Add(adapter)
            Next
            ' Replacing the whole collection raises a single notification. A Nothing qKoji exits
            ' early and keeps the previous collection, and any failure is swallowed.
            CollectionKojihiSyuturyokuSettei = New ObservableCollection(Of HiroshimaKojihiSyuturyokuSettei)(list)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The field already starts at 0, so no dictionary save happens; this call sets flag 1 and
    ''' locks the detail settings.
    ''' </summary>
    Public Sub New()
        工事費出力TypeChange(0)
    End Sub


#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ''' <summary>
    ''' No resources are held, so the call only records that disposal happened.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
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

End Class

''' <summary>
''' One row per construction cost, holding its number, name, 規格, final flag and the two output
''' strings bound on screen.
''' </summary>
Public Class HiroshimaKojihiSyuturyokuSettei
    Implements System.ComponentModel.INotifyPropertyChanged
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private Overloads Sub OnPropertyChanged(ByVal ChangedPropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(ChangedPropertyName))
    End Sub

    Public Property 工事費番号 As Integer
    Public Property 工事費名 As String
    Public Property 規格 As String


    Private _工事費明細出力 As String
    Public Property 工事費明細出力 As String
        Get
            Return _工事費明細出力
        End Get
        Set(value As String)
            _工事費明細出力 = value
            OnPropertyChanged(NameOf(工事費明細出力))
        End Set
    End Property

    ''' <summary>
    ''' The backing field is Object but receives values only through the String setter, and the
    ''' getter converts them back with CStr.
    ''' </summary>
    Private _工事費計契約保証費計明細出力 As Object
    Public Property 工事費計契約保証費計明細出力 As String
        Get
            Return CStr(_工事費計契約保証費計明細出力)
        End Get
        Set(value As String)
            _工事費計契約保証費計明細出力 = value
            OnPropertyChanged(NameOf(工事費計契約保証費計明細出力))
        End Set
    End Property


    Public Property 最終工事費 As Boolean

    ''' <summary>
    ''' Mode 0 outputs detail on every row and the total only on the final row. Mode 1 turns detail
    ''' off and the total on for every row. Mode 2 reads the saved choices.
    ''' </summary>
    Public Sub Set出力設定(int工事費出力Type As Integer, dic工事費設定 As Dictionary(Of String, Object))

        Select Case int工事費出力Type
            Case 0 '"工事費毎集計"
                工事費明細出力 = "出力する"
                If 最終工事費 Then
                    工事費計契約保証費計明細出力 = "出力する"
                Else
                    工事費計契約保証費計明細出力 = "出力しない"
                End If
            Case 1 '"全工事費集計"
                工事費明細出力 = "出力しない"
                工事費計契約保証費計明細出力 = "出力する"
            Case 2 '"詳細設定"
                ' Missing keys fall back to the mode 0 defaults, so a cost never edited in detail
                ' mode starts with detail on and the total on only if it is final. For example,
                ' 工事費計出力_2 = 出力しない turns row 2's detail off.
                If dic工事費設定 IsNot Nothing AndAlso dic工事費設定.ContainsKey("工事費計出力_" & 工事費番号) Then
                    工事費明細出力 = CStr(dic工事費設定("工事費計出力_" & 工事費番号))
                Else
                    工事費明細出力 = "出力する"
                End If
                If dic工事費設定 IsNot Nothing AndAlso dic工事費設定.ContainsKey("工事費合計出力_" & 工事費番号) Then
                    工事費計契約保証費計明細出力 = CStr(dic工事費設定("工事費合計出力_" & 工事費番号))
                Else
                    If 最終工事費 Then
                        工事費計契約保証費計明細出力 = "出力する"
                    Else
                        工事費計契約保証費計明細出力 = "出力しない"
                    End If
                End If
            ' Any other mode leaves both strings unchanged.
            Case Else
        End Select
    End Sub

End Class

' Models one line of a hierarchical cost breakdown for data binding. Quantity and unit price are
' stored, the amount is their product, and a row's total is the sum of its child rows' amounts.
' Display-only properties derive a level label, a category name, an icon key with its bitmap, and
' a name indented by hierarchy level. Setting the stored quantity or price raises PropertyChanged
' under the names of the derived properties that read them, so bound views refresh those columns.
Imports SkClasses.WPF.Collections
Imports System.ComponentModel
Imports System.Windows.Media

Public Class Row_CyokoMeisai
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub


    Public Sub New()
    End Sub

    Public Property 名称 As String
    Public Property 明細種類 As String
    Public Property 明細種類表示 As String
    Public Property 単位 As String
    Public Property 明細区分 As String

    Protected _処理前数量 As Decimal
    Protected _処理前単価 As Decimal

    ''' <summary>
    ''' Notifies "数量" and "金額", which read this backing field, rather than this property's own name.
    ''' </summary>
    Public Property 処理前数量 As Decimal
        Get
            Return _処理前数量
        End Get
        Set(value As Decimal)
            _処理前数量 = value
            OnPropertyChanged("数量")
            OnPropertyChanged("金額")
        End Set
    End Property

    Public Property 処理前単価 As Decimal
        Get
            Return _処理前単価
        End Get
        Set(value As Decimal)
            _処理前単価 = value
            OnPropertyChanged("単価")
            OnPropertyChanged("金額")
        End Set
    End Property
    ''' <summary>
    ''' 単価 and 数量 are read-only views of the stored values.
    ''' </summary>
    Public ReadOnly Property 単価 As Decimal
        Get
            Return _処理前単価
        End Get
    End Property
    Public ReadOnly Property 数量 As Decimal
        Get
            Return _処理前数量
        End Get
    End Property

    ''' <summary>
    ''' Recomputed on each read, e.g. a price of 1500 with a quantity of 2.5 gives 3750.
    ''' </summary>
    Public ReadOnly Property 金額 As Decimal
        Get
            Return _処理前単価 * _処理前数量
        End Get
    End Property


    Public Property ChildrenMeisai As ItemPropertyChangedObservableCollection(Of Row_CyokoMeisai)
    ''' <summary>
    ''' Returns 0 when the child collection is Nothing or empty; the sum is not cached, and this
    ''' class raises no change notification for it.
    ''' </summary>
    Public ReadOnly Property 合計金額 As Decimal
        Get
            If Me.ChildrenMeisai Is Nothing OrElse Me.ChildrenMeisai.Count = 0 Then
                Return 0
            Else
                Return Me.ChildrenMeisai.Sum(Function(a) a.金額)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Divides the children total by 算定数量: a total of 9000 with 算定数量 3 yields 3000, and a 算定数量 of 0
    ''' makes the Decimal division throw.
    ''' </summary>
    Public ReadOnly Property 単位当たり金額 As Decimal
        Get
            Return 合計金額 / 算定数量
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 1, so 単位当たり金額 equals 合計金額 until it is set.
    ''' </summary>
    Public Property 算定数量 As Decimal = 1
    Public Property 階層レベル As Integer
    Public ReadOnly Property レベル表示 As String
        Get
            ' Only kind "A" rows show a level, e.g. level 2 gives "レベル2".
            If Me.明細区分 = "A" Then
                Return $"レベル{Me.階層レベル}"
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property 明細区分名称 As String
        Get
            ' Kind "B" is split on whether 標準コード starts with "B3"; any unlisted kind yields an
            ' empty string.
            Select Case Me.明細区分
                Case "A"
                    Return "内訳表"
                Case "B"
                    If Me.標準コード IsNot Nothing AndAlso Me.標準コード.StartsWith("B3") Then
                        Return "施工ﾊﾟｯｹｰｼﾞ単価表"
                    Else
                        Return "標準単価表"
                    End If
                Case "C"
                    Return "特別単価表"
                Case "D"
                    Return "標準基礎単価"
                Case "E"
                    Return "特殊基礎単価"
                Case "J", "K"
                    Return "機械運転"
                Case "H", "I"
                    Return "損料単価"
            End Select
            Return ""
        End Get
    End Property
    Public Property 標準コード As String
    Public Property 集計区分ID As Integer
    Public Property 区分 As String
    ''' <summary>
    ''' Starts from the kind code. "B" with a "B3" standard code becomes "BS", and "D" or "E" gets
    ''' 集計区分ID appended, e.g. "D" with ID 2 gives "D2".
    ''' </summary>
    Public ReadOnly Property 明細区分アイコン As String
        Get
            Dim result As String = Me.明細区分
            Select Case Me.明細区分
                Case "B"
                    If 標準コード IsNot Nothing AndAlso Me.標準コード.StartsWith("B3") Then
                        result = "BS"
                    End If

                Case "D", "E"
                    result = Me.明細区分 & Me.集計区分ID.ToString()

            End Select
            Return result
        End Get
    End Property
    ''' <summary>
    ''' Builds a resource key by adding "_32px" to the icon key, e.g. "BS_32px", and returns Nothing
    ''' when the key is blank.
    ''' </summary>
    Public ReadOnly Property 明細区分アイコンImage As ImageSource
        Get
            Dim Reso As New H2Classes.WPF.Design.ResourceManager
            If String.IsNullOrWhiteSpace(明細区分アイコン) Then Return Nothing
            Return Reso.CreateBitmapSource($"{明細区分アイコン}_32px")
        End Get
    End Property
    Public Property 端数処理区分名称 As String
    ''' <summary>
    ''' Prepends two spaces per level above 1, so level 3 gets four spaces; level 1 or lower is left
    ''' unindented.
    ''' </summary>
    Public ReadOnly Property 名称表示 As String
        Get
            Dim html As New System.Text.StringBuilder(Me.名称)
            If Me.階層レベル > 1 Then html.Insert(0, " ", (Me.階層レベル - 1) * 2)
            Return html.ToString
        End Get
    End Property

    Public Property 親明細区分 As String
    Public Property Is共通仮設費 As Boolean

    ''' <summary>
    ''' All six flags default to True until a caller sets them.
    ''' </summary>
    Public Property CanEditable端数処理_明細数量 As Boolean = True
    Public Property CanEditable端数処理_明細単価 As Boolean = True
    Public Property CanEditable端数処理_明細金額 As Boolean = True
    Public Property CanEditable端数処理_表題単位当り金額 As Boolean = True
    Public Property CanEditable端数処理_表題算定数量 As Boolean = True
    Public Property CanEditable端数処理_表題合計金額 As Boolean = True
End Class

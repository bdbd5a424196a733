Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' Reads and saves the environment settings (Row_環境設定) from/to T330 of the learning database
    ''' (DataSet_Gakusyu): 領域区分 2, Form "INI", index 0, one row per key.
    ''' </summary>
    Public Class ViewModel_環境設定

        Private Const L000_領域区分 As Integer = 2
        Private Const A000_Form As String = "INI"
        Private Const I000_Index As Short = 0

        Private _dsGakusyu As New DataSet_Gakusyu
        Private _自動経費遷移解除 As Boolean

        Public Property _環境設定 As New Row_環境設定

        Private Shared ReadOnly Property Keys As Reflection.PropertyInfo()
            Get
                Return GetType(Row_環境設定).GetProperties().Where(Function(p) p.PropertyType Is GetType(String)).ToArray()
            End Get
        End Property

        ''' <summary>Loads T330 and sets every key's value (keys without a row keep their value).</summary>
        Public Sub Fill_And_SetInstance()
            _dsGakusyu = New DataSet_Gakusyu
            Dim dm As New DataManager_Gakusyu(Global_Variable.CS_Gakusyu)
            dm.T330_Fill(_dsGakusyu)
            Dim inst As New Row_環境設定
            For Each p In Keys
                Dim row As DataSet_Gakusyu.T330Row = Nothing
                If dm.GetRow_T330_L000_A000_I000_A001(_dsGakusyu, row, L000_領域区分, A000_Form, I000_Index, p.Name) AndAlso Not row.IsM010_値Null Then
                    p.SetValue(inst, row.M010_値)
                End If
            Next
            _環境設定 = inst
            _自動経費遷移解除 = False
        End Sub

        ''' <summary>Writes every key's value into T330 (adding missing rows) and saves it.</summary>
        Public Function save_Database() As Boolean
            Dim dm As New DataManager_Gakusyu(Global_Variable.CS_Gakusyu)
            For Each p In Keys
                Dim value As String = CStr(p.GetValue(_環境設定))
                Dim row As DataSet_Gakusyu.T330Row = Nothing
                If dm.GetRow_T330_L000_A000_I000_A001(_dsGakusyu, row, L000_領域区分, A000_Form, I000_Index, p.Name) Then
                    If row.IsM010_値Null OrElse row.M010_値 <> value Then row.M010_値 = value
                Else
                    row = _dsGakusyu.T330.NewT330Row()
                    row.L000_領域区分 = L000_領域区分
                    row.A000_Form = A000_Form
                    row.I000_Index = I000_Index
                    row.A001_KeyName = p.Name
                    row.M010_値 = value
                    If Not dm.Add_T330(_dsGakusyu, row) Then Return False
                End If
            Next
            Return dm.T330_Update(_dsGakusyu)
        End Function

        Private Shared Function ToBoolean(ByVal s As String) As Boolean
            Dim b As Boolean
            If Boolean.TryParse(s, b) Then Return b
            Return s = "1"
        End Function

        Public ReadOnly Property パラメータセンタ設定 As String
            Get
                Return _環境設定.パラメータセンタ設定
            End Get
        End Property

        Public Property IH_PDFYomikomiValueVisble As Boolean
            Get
                Return ToBoolean(_環境設定.IH_PDFYomikomiValueVisble)
            End Get
            Set(value As Boolean)
                _環境設定.IH_PDFYomikomiValueVisble = value.ToString()
            End Set
        End Property

        Public ReadOnly Property 基本入力設計書読込表示 As Boolean
            Get
                Return ToBoolean(_環境設定.基本入力設計書読込表示)
            End Get
        End Property

        ''' <summary>Move on to the expenses (経費) after an automatic read, unless that was called off for this run.</summary>
        Public ReadOnly Property 自動読込後自動経費遷移 As Boolean
            Get
                Return ToBoolean(_環境設定.自動読込後自動経費遷移) AndAlso Not _自動経費遷移解除
            End Get
        End Property

        ''' <summary>Calls off (True) or restores (False) the move to the expenses after an automatic read, until the next Fill.</summary>
        Public Sub 自動読込後自動経費遷移解除(ByVal bln解除 As Boolean)
            _自動経費遷移解除 = bln解除
        End Sub

    End Class

End Namespace

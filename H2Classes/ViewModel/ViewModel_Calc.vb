Namespace H2Classes.ViewModel

    ''' <summary>
    ''' Calculation of the formulas of a design document (計算式), such as the unit-conversion formula of a basic
    ''' price (M020_単位換算式): the formula is worked out and its value handed back as text.
    ''' </summary>
    Public Class ViewModel_Calc

        ''' <summary>The design document the formulas belong to.</summary>
        Public Property 設計書ID As Integer

        Public Sub New()
        End Sub

        Public Sub New(ByVal int設計書ID As Integer)
            Me.設計書ID = int設計書ID
        End Sub

        ''' <summary>
        ''' Works out the formula in str式 (numbers, + - * / ^ and brackets, full or half width, "×" "÷" too) and puts
        ''' its value back in str式. False, with the reason in strMsg, when it is no formula that can be worked out.
        ''' intMode/intFlag, the design document, the estimate, the level and row, the code and the labour-estimate
        ''' date say where the formula stands; a formula of numbers only does not depend on them.
        ''' </summary>
        Public Function Calc(ByVal intMode As Integer, ByVal intFlag As Integer, ByVal int設計書ID As Integer, ByVal int積算ID As Integer,
                             ByVal intL002 As Integer, ByVal intL003 As Integer, ByVal strCode As String, ByVal dat歩掛年月日 As Object,
                             ByVal intRow As Integer, ByRef str式 As String, ByRef strMsg As String) As Boolean
            strMsg = ""
            If String.IsNullOrWhiteSpace(str式) Then
                strMsg = "計算式がありません。"
                Return False
            End If
            Dim s As String = StrConv(str式, VbStrConv.Narrow).Replace("×", "*").Replace("÷", "/").Replace(",", "").Replace(" ", "")
            If Not System.Text.RegularExpressions.Regex.IsMatch(s, "^[0-9\.\+\-\*/\^\(\)]+$") Then
                strMsg = "計算できない式です。:" & str式
                Return False
            End If
            Try
                Dim v = Power(s)
                str式 = Convert.ToDecimal(v).ToString
                Return True
            Catch ex As Exception
                strMsg = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Value of the formula; "^" is worked out before DataTable.Compute, which has no power sign.</summary>
        Private Shared Function Power(ByVal s As String) As Object
            Dim re As New System.Text.RegularExpressions.Regex("(\d+(?:\.\d+)?)\^(\d+(?:\.\d+)?)")
            While re.IsMatch(s)
                s = re.Replace(s, Function(m) (CDbl(m.Groups(1).Value) ^ CDbl(m.Groups(2).Value)).ToString(System.Globalization.CultureInfo.InvariantCulture), 1)
            End While
            Using dt As New DataTable
                Return dt.Compute(s, "")
            End Using
        End Function

    End Class

End Namespace

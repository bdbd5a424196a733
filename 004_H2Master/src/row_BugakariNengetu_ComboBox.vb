' Pairs a string value with an integer for one combo box entry. The constructor sets both
' properties.
Imports System

''' <summary>
''' 部課係/年月　コンボ定義用
''' </summary>
''' <remarks></remarks>
Public Class row_BugakariNengetu_ComboBox
    Public Property _strValue As String
    Public Property _intNenGetu As Integer


    Public Sub New(strValue As String, intNengetu As Integer)
        _strValue = strValue
        _intNenGetu = intNengetu
    End Sub

End Class

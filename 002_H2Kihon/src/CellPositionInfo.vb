' Holds a rectangular range of grid cells as a start corner and an end corner, each a row and
' column pair. A range can be built from one cell, from two corners, or from text of the form
' "col:row" or "col:row,col:row". RowCount and ColumnCount give inclusive sizes whatever the
' direction of the range. PositionIncrement and PositionDecrement shift both corners diagonally by
' one, so the size stays the same.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Friend Class CellPositionInfo
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' The fields ending in 1 hold the start corner and those ending in 2 the end corner; a single
    ''' cell has start equal to end.
    ''' </summary>
    Private _RowPos1 As Integer
    Private _ColPos1 As Integer
    Private _RowPos2 As Integer
    Private _ColPos2 As Integer
    ''' <summary>
    ''' The end is copied from the start, so both counts come out as 1.
    ''' </summary>
    Public Sub New(RowPosition As Integer, ColumnPosition As Integer)
        _RowPos1 = RowPosition
        _ColPos1 = ColumnPosition
        _RowPos2 = RowPosition
        _ColPos2 = ColumnPosition
    End Sub
    ''' <summary>
    ''' The start need not be smaller than the end, because the counts use an absolute difference.
    ''' </summary>
    Public Sub New(RowPosition As Integer, ColumnPosition As Integer, RowPositionEnd As Integer, ColumnPositionEnd As Integer)
        _RowPos1 = RowPosition
        _ColPos1 = ColumnPosition
        _RowPos2 = RowPositionEnd
        _ColPos2 = ColumnPositionEnd
    End Sub
    ''' <summary>
    ''' Column comes before row in each pair: "3:5,7:9" gives start column 3, row 5, end column 7,
    ''' row 9. If neither pattern matches, all four positions stay 0.
    ''' </summary>
    Public Sub New(CellPosString As String)
        Try
            CellPosString.TrimStart()
            CellPosString.TrimEnd()
            String.IsNullOrWhiteSpace(CellPosString)
            Dim strspltary(2) As String
            ' The two-pair pattern is tested first because the single-pair pattern would also
            ' match "3:5,7:9" and the end corner would be lost. IsMatch is unanchored, so extra
            ' text around the digits still matches.
            If System.Text.RegularExpressions.Regex.IsMatch(CellPosString, "\d{1,}:\d{1,},\d{1,}:\d{1,}", System.Text.RegularExpressions.RegexOptions.ECMAScript) Then
                strspltary(0) = Split(CellPosString, ",")(0)
                strspltary(1) = Split(CellPosString, ",")(1)
                If IsNumeric(Split(strspltary(0), ":")(0)) AndAlso IsNumeric(Split(strspltary(0), ":")(1)) AndAlso IsNumeric(Split(strspltary(1), ":")(0)) AndAlso IsNumeric(Split(strspltary(1), ":")(1)) Then
                    _ColPos1 = CInt(Split(strspltary(0), ":")(0))
                    _RowPos1 = CInt(Split(strspltary(0), ":")(1))
                    _ColPos2 = CInt(Split(strspltary(1), ":")(0))
                    _RowPos2 = CInt(Split(strspltary(1), ":")(1))
                End If
            ElseIf System.Text.RegularExpressions.Regex.IsMatch(CellPosString, "\d{1,}:\d{1,}", System.Text.RegularExpressions.RegexOptions.ECMAScript) Then
                ' A single pair is one cell, so the end corner is copied from the start.
                strspltary(0) = CellPosString
                strspltary(1) = ""
                If IsNumeric(Split(strspltary(0), ":")(0)) AndAlso IsNumeric(Split(strspltary(0), ":")(1)) Then
                    _ColPos1 = CInt(Split(strspltary(0), ":")(0))
                    _RowPos1 = CInt(Split(strspltary(0), ":")(1))
                    _ColPos2 = _ColPos1
                    _RowPos2 = _RowPos1
                End If
            End If
        Catch ex As Exception
            ' If CInt overflows on a long digit run, the positions assigned before the failure
            ' keep their values and the rest stay 0.
            Dim hoge As Exception = ex
        End Try
    End Sub
    Public Property RowPosition As Integer
        Get
            Return _RowPos1
        End Get
        Set(value As Integer)
            _RowPos1 = value
        End Set
    End Property
    Public Property ColumnPosition As Integer
        Get
            Return _ColPos1
        End Get
        Set(value As Integer)
            _ColPos1 = value
        End Set
    End Property
    Public Property RowPositionEnd As Integer
        Get
            Return _RowPos2
        End Get
        Set(value As Integer)
            _RowPos2 = value
        End Set
    End Property
    Public Property ColumnPositionEnd As Integer
        Get
            Return _ColPos2
        End Get
        Set(value As Integer)
            _ColPos2 = value
        End Set
    End Property
    ''' <summary>
    ''' Rows 2 to 5 and rows 5 to 2 both give 4.
    ''' </summary>
    ReadOnly Property RowCount As Integer
        Get
            If _RowPos1 <> _RowPos2 Then
                Return (Math.Abs(_RowPos2 - _RowPos1)) + 1
            Else
                Return 1
            End If
        End Get
    End Property
    ReadOnly Property ColumnCount As Integer
        Get
            If _ColPos1 <> _ColPos2 Then
                Return (Math.Abs(_ColPos2 - _ColPos1)) + 1
            Else
                Return 1
            End If
        End Get
    End Property

    ''' <summary>
    ''' Both corners move one row down and one column right through the property setters, so the
    ''' counts are unchanged.
    ''' </summary>
    Public Sub PositionIncrement()
        RowPosition = _RowPos1 + 1
        ColumnPosition = _ColPos1 + 1
        RowPositionEnd = _RowPos2 + 1
        ColumnPositionEnd = _ColPos2 + 1
    End Sub
    Public Sub PositionDecrement()
        RowPosition = _RowPos1 - 1
        ColumnPosition = _ColPos1 - 1
        RowPositionEnd = _RowPos2 - 1
        ColumnPositionEnd = _ColPos2 - 1
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Protected, so derived classes can raise PropertyChanged under any property name they choose.
    ''' </summary>
    Protected Sub NotifyPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class

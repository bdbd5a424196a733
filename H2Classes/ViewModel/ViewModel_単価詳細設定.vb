Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' The unit-price detail settings (単価詳細設定) of an orderer master: the setting text of each priority of
    ''' the basic prices (M100_基礎単価01位 … M119_基礎単価20位) and of the rental prices (M150_損料単価01位 …
    ''' M159_損料単価10位) of the standard (T131) and user (T231) masters.
    ''' </summary>
    Public Class ViewModel_単価詳細設定

        ''' <summary>The text of the column whose name starts with the code; "" when the row or the value is missing.</summary>
        Private Shared Function Settei(ByVal row As DataRow, ByVal code As String) As String
            If row Is Nothing Then Return ""
            For Each c As DataColumn In row.Table.Columns
                If c.ColumnName.StartsWith(code & "_") Then
                    If row.IsNull(c) Then Return ""
                    Return CStr(row(c))
                End If
            Next
            Return ""
        End Function

        ''' <summary>Basic price of priority i (0 = 1st … 19 = 20th) of a standard orderer master.</summary>
        Public Function TankaSyousaiSettei_Hyoujyun_KisoTanka_IsNull(ByVal i As Integer, ByVal row As DataSet_Hyoujyun.T131Row) As String
            Return Settei(row, "M" & (100 + i).ToString)
        End Function

        ''' <summary>Rental price of priority i (0 = 1st … 9 = 10th) of a standard orderer master.</summary>
        Public Function TankaSyousaiSettei_Hyoujyun_SonryouTanka_IsNull(ByVal i As Integer, ByVal row As DataSet_Hyoujyun.T131Row) As String
            Return Settei(row, "M" & (150 + i).ToString)
        End Function

        ''' <summary>Basic price of priority i (0 = 1st … 19 = 20th) of a user orderer master.</summary>
        Public Function TankaSyousaiSettei_User_KisoTanka_IsNull(ByVal i As Integer, ByVal row As DataSet_User.T231Row) As String
            Return Settei(row, "M" & (100 + i).ToString)
        End Function

        ''' <summary>Rental price of priority i (0 = 1st … 9 = 10th) of a user orderer master.</summary>
        Public Function TankaSyousaiSettei_User_SonryouTanka_IsNull(ByVal i As Integer, ByVal row As DataSet_User.T231Row) As String
            Return Settei(row, "M" & (150 + i).ToString)
        End Function

    End Class

End Namespace

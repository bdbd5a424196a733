Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' The design documents opened for calculation. Each gets a number n; its DataSet and the
    ''' dictionaries the calculation fills are kept as application properties with n at the end
    ''' ("dataset_sekkeisyo" &amp; n, "cs_sekkeisyo" &amp; n, "dic_sekkeisyo_index_t031_l001" &amp; n, the four
    ''' unit-price priority dictionaries).
    ''' </summary>
    Public Class ViewModel_Sekkeisyo

        Public Shared ReadOnly DictionaryNames As String() = {
            "dic_sekkeisyo_index_t031_l001",
            "dic_sekkeisyo_kisotanka_yuusenjun_dataset", "dic_sekkeisyo_kisotanka_yuusenjun_tankaname",
            "dic_sekkeisyo_sonryoutanka_yuusenjun_dataset", "dic_sekkeisyo_sonryoutanka_yuusenjun_tankaname"}

        ''' <summary>Registers the DataSet of a design document under the first free number and prepares its dictionaries.</summary>
        Public Function Add_DataSet_Sekkeisyo(ByVal strConnectionString As String, ByVal ds As DataSet_Sekkeisyo, ByRef intDataSetIndex As Integer) As Boolean
            Try
                Dim props As IDictionary = System.Windows.Application.Current.Properties
                Dim n As Integer = 0
                SyncLock props.SyncRoot
                    Do While props.Contains("dataset_sekkeisyo" & n.ToString())
                        n += 1
                    Loop
                    props("dataset_sekkeisyo" & n.ToString()) = ds
                    props("cs_sekkeisyo" & n.ToString()) = strConnectionString
                    For Each name As String In DictionaryNames
                        props(name & n.ToString()) = New Dictionary(Of String, Integer)
                    Next
                End SyncLock
                intDataSetIndex = n
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

    End Class

End Namespace

Imports H2Classes.Model
Imports H2Classes.Model.Kihon_Model

Namespace H2Classes.ViewModel

    Partial Public Class Kihon_ViewModel

        ''' <summary>
        ''' Fills the unit-price date choices (単価適用日) of an orderer, newest first: one entry per month
        ''' (yyyyMM) in which a unit-price table is published. With strSaiyou given, only tables of that price
        ''' class (単価区分, as row_HaccyuusyaMaster.get基準_採用単価区分 gives it) count; when the orderer's
        ''' reference rank (基準優先順) names a table, only tables of its kind and region count. Each entry shows
        ''' its month in the era form (int単価適用日 = yyyyMM). False when there is no month.
        ''' Written from its callers (002 Kihon_ViewModel.GetList_単価適用日_ComboBox, d ComboBox_単価適用日_filter_and_Select).
        ''' </summary>
        Public Function GetList_単価適用日_ComboBox(ByRef lstTankaTekiyoubi_ComboBox As List(Of row_単価適用日_ComboBox), ByVal strSaiyou As String,
                                                   ByVal selected発注者マスター As row_HaccyuusyaMaster) As Boolean
            If lstTankaTekiyoubi_ComboBox Is Nothing Then lstTankaTekiyoubi_ComboBox = New List(Of row_単価適用日_ComboBox)
            lstTankaTekiyoubi_ComboBox.Clear()
            Dim names As IEnumerable(Of Row_TankaName) = New ViewModel_Tanka()._lstTankaName.Where(Function(n) n.TableName_年月 > 0)
            If Not String.IsNullOrEmpty(strSaiyou) Then names = names.Where(Function(n) n.TableName_単価区分_文字 = strSaiyou)
            If selected発注者マスター IsNot Nothing Then
                Dim rank As Integer
                If Integer.TryParse(selected発注者マスター.基準優先順, rank) AndAlso rank >= 1 AndAlso rank <= 20 Then
                    Dim table As String = CStr(CallByName(selected発注者マスター, "Kiso" & rank.ToString("00") & "TankaKijyunTable", CallType.Get))
                    Dim ref As Row_TankaName = names.FirstOrDefault(Function(n) n.TankaKijyunTable = table)
                    If ref IsNot Nothing Then names = names.Where(Function(n) n.TankaSyuruiNo = ref.TankaSyuruiNo AndAlso n.TableName_地区コード = ref.TableName_地区コード)
                End If
            End If
            Dim ci As New System.Globalization.CultureInfo("ja-JP", False)
            ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
            For Each ym As Integer In names.Select(Function(n) n.TableName_年月).Distinct().OrderByDescending(Function(x) x)
                Dim text As String = New Date(ym \ 100, Math.Max(1, Math.Min(12, ym Mod 100)), 1).ToString("ggyy年MM月", ci)
                lstTankaTekiyoubi_ComboBox.Add(New row_単価適用日_ComboBox With {.int単価適用日 = ym, .str単価適用日 = text, .単価適用年月表示 = text})
            Next
            Return lstTankaTekiyoubi_ComboBox.Count > 0
        End Function

    End Class

End Namespace

' Copies six display-width parameters from a dictionary into the T330 setting rows they belong to,
' translating each parameter key into its row key.
Option Explicit On

Imports H2Classes.Model
Imports SkClasses
Imports SkClasses.Common

Partial Public Class Innsatu_ViewModel


    ''' <summary>
    ''' setting_T330テーブルの表示幅を更新する
    ''' </summary>
    Friend Function Update_T330_表示幅(ds_Gakusyu As DataSet_Gakusyu, dicPrm As Generic.Dictionary(Of String, Object)) As Boolean
        Try
            Dim dic As New Dictionary
            For i As Integer = 1 To 6
                '表示幅
                Dim colHabaKey As String = "出力" & Choose(i, "電話", "ファックス", "会社名", "住所", "氏名", "先パス")        '指定したキー名にすると取得する
                ' Both Choose calls use the same index, so the i-th parameter key pairs with the
                ' i-th row key: i=1 reads "出力電話" into row "出力TEL", while i=3 uses "出力会社名" for
                ' both.
                Dim colKey As String = "出力" & Choose(i, "TEL", "FAX", "会社名", "住所", "氏名", "先パス")        '指定したキー名にすると取得する

                Dim query = From row As DataSet_Gakusyu.T330Row In ds_Gakusyu.T330
                            Where row.S005_キー名 = colKey
                ' Only the first matching row is written, and a missing row leaves that width
                ' unchanged.
                If query.Count > 0 Then
                    query.First.M010_値 = CStr(dic.ValueGet(dicPrm, colHabaKey, ""))
                End If
            Next
            Return True
        Catch ex As Exception
            ' Rows updated before an exception keep their new values.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
End Class

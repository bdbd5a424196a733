' Decides whether a value should be output by comparing two of its instances: items 0 and 1 of the
' footer list, or the quantities of two row records. Each comparison sets the ByRef bolSyuturyokuF
' to True only when the two texts differ. The Boolean result only reports whether the check ran.
' Any exception is written to both myEventlog and myFilelog and yields False.
Imports SkClasses.Common
Imports System.Windows
Imports H2Classes.Model
Imports H2Classes.ViewModel

Partial Public Class H2_Insatu_Kansu
    Implements IDisposable

    ''' <summary>
    ''' 出力条件_標準_表末合計金額_同値出力判定
    ''' </summary>
    ''' <param name="lstHyomatuProperty">表末物件リスト </param>
    ''' <param name="rec">単項目レコード From</param>
    ''' <param name="rec_2">単項目レコード To</param>
    ''' <param name="RecTemplateKomokuProperty">単項目エリア情報</param>
    ''' <param name="bolSyuturyokuF">出力実行判定F　False:実行しない　True:実行する</param>
    ''' <returns>走った！ True / 走れない False</returns>
    ''' <remarks></remarks>
    Public Function 出力条件_標準_表末合計金額_同値出力判定(ByVal lstHyomatuProperty As List(Of HyomatuProperty),
                ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040,
                ByVal RecTemplateKomokuProperty As TemplateKomokuProperty,
                ByRef bolSyuturyokuF As Boolean) As Boolean
        Dim strAtaiPrev As String
        Dim strAtaiCurr As String

        ' Item(0) and Item(1) need at least two list entries. With fewer, Item(1) throws and
        ' control jumps to Catch, so the function returns False and bolSyuturyokuF keeps whatever
        ' value the caller passed in.
        Try
            strAtaiPrev = CStr(lstHyomatuProperty.Item(0).表題金額)
            strAtaiCurr = CStr(lstHyomatuProperty.Item(1).表題金額)
            ' The comparison is on the CStr text, not on numbers. For example, 1200 against 1200
            ' gives False (no output), while 1200 against 1500 gives True.
            If strAtaiPrev = strAtaiCurr Then
                bolSyuturyokuF = False
            Else
                bolSyuturyokuF = True
            End If
            Return True

        Catch ex As Exception
            ' Logging to both the event log and the file log keeps a record even where one of them
            ' is not read.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)    'イベントログ書き込み
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 出力条件_標準_表末単位当り金額_同値出力判定
    ''' </summary>
    ''' <param name="lstHyomatuProperty">表末物件リスト </param>
    ''' <param name="rec">単項目レコード From</param>
    ''' <param name="rec_2">単項目レコード To</param>
    ''' <param name="RecTemplateKomokuProperty">単項目エリア情報</param>
    ''' <param name="bolSyuturyokuF">出力実行判定F　False:実行しない　True:実行する</param>
    ''' <returns>走った！ True / 走れない False</returns>
    ''' <remarks></remarks>
    Public Function 出力条件_標準_表末単位当り金額_同値出力判定(ByVal lstHyomatuProperty As List(Of HyomatuProperty),
                ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040,
                ByVal RecTemplateKomokuProperty As TemplateKomokuProperty,
                ByRef bolSyuturyokuF As Boolean) As Boolean
        Dim strAtaiPrev As String
        Dim strAtaiCurr As String

        ' The same two-entry rule and failure path as the total-amount check apply here, but
        ' 表題単位当金額 is compared instead.
        Try
            strAtaiPrev = CStr(lstHyomatuProperty.Item(0).表題単位当金額)
            strAtaiCurr = CStr(lstHyomatuProperty.Item(1).表題単位当金額)
            If strAtaiPrev = strAtaiCurr Then
                bolSyuturyokuF = False
            Else
                bolSyuturyokuF = True
            End If
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)    'イベントログ書き込み
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 出力条件_標準_表末算定数量_同値出力判定
    ''' </summary>
    ''' <param name="lstHyomatuProperty">表末物件リスト </param>
    ''' <param name="rec">単項目レコード From</param>
    ''' <param name="rec_2">単項目レコード To</param>
    ''' <param name="RecTemplateKomokuProperty">単項目エリア情報</param>
    ''' <param name="bolSyuturyokuF">出力実行判定F　False:実行しない　True:実行する</param>
    ''' <returns>走った！ True / 走れない False</returns>
    ''' <remarks></remarks>
    Public Function 出力条件_標準_表末算定数量_同値出力判定(ByVal lstHyomatuProperty As List(Of HyomatuProperty),
                ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040,
                ByVal RecTemplateKomokuProperty As TemplateKomokuProperty,
                ByRef bolSyuturyokuF As Boolean) As Boolean
        Dim strAtaiPrev As String
        Dim strAtaiCurr As String

        Try
            ' Starting each side at "" means a Nothing record and a record whose 総括表用数量 has no
            ' value both compare as "". So two empty sides give False, while 5 against a missing
            ' rec_2 gives "5" versus "" and True.
            strAtaiPrev = ""
            If rec IsNot Nothing Then
                If rec.U040_C050_総括表用数量.HasValue Then
                    strAtaiPrev = CStr(rec.U040_C050_総括表用数量.Value)
                End If
            End If

            strAtaiCurr = ""
            If rec_2 IsNot Nothing Then
                If rec_2.U040_C050_総括表用数量.HasValue Then
                    strAtaiCurr = CStr(rec_2.U040_C050_総括表用数量.Value)
                End If
            End If
            If strAtaiPrev = strAtaiCurr Then
                bolSyuturyokuF = False
            Else
                bolSyuturyokuF = True
            End If
            ' True means only that the comparison completed. Whether output is needed is carried
            ' solely by bolSyuturyokuF, so callers must read the flag after a True return.
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)    'イベントログ書き込み
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 出力条件_0出力しない
    ''' </summary>
    ''' <returns>走った！ True / 走れない False</returns>
    ''' <remarks></remarks>
    Public Function 出力条件_0出力しない(ByRef strAtai As String) As Boolean
        'テスト実装
        System.Windows.MessageBox.Show("この関数は使用しない⇒[出力条件_0出力しない]")
        Stop
        Try
            ' Numeric text equal to zero, such as "0" or "0.00", is replaced by "". Non-numeric
            ' text is also replaced by "". Any other number is left unchanged in the ByRef string.
            If IsNumeric(strAtai) Then
                If CDbl(strAtai) = 0 Then
                    strAtai = "" '未実施とする
                End If
            Else
                'テスト実装
                strAtai = ""
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)    'イベントログ書き込み
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

End Class

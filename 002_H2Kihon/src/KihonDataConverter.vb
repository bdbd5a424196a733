Namespace Global.H2.PDFConv

    ''' <summary>
    ''' Stand-in for the converter of the larger program that reads ordering documents (PDF) into the basic
    ''' settings; no file of this repository holds it. The basic-settings window asks it to read the basic
    ''' information of a document's ordering documents (ReadKihonData, from d KihonJohoYomikomi) and for the message
    ''' of an automatic-read error. It holds no read definitions, so it reads nothing: ReadKihonData returns False
    ''' (the document keeps its auto-read result) and GetErrorMessage returns "" (the callers show their own default
    ''' prompt, as their code does for an empty text).
    ''' </summary>
    Public Class KihonDataConverter

        ''' <summary>
        ''' Reads the basic information of the ordering documents strFiles ("[,]"-separated paths) with the read
        ''' definition strDefinitionID (the orderer's; "" lets the converter choose). strReadDefinitionID /
        ''' strReadDefinitionName get the definition it used, str基本Files / str明細Files the files it read the basic
        ''' information / the details from ("[,]"-separated), dicKihon the values read: 工事名1, 工事場所, 発注者名,
        ''' 発注者 (the orderer master it settled on), 単価適用日 (yyyyMM), 単価地区, 経費区分, 計算設定, 週休2日補正,
        ''' 歩掛年月 (yyyyMM), 積算基準書適用年版 and the expense items (【経】…). False when nothing was read.
        ''' </summary>
        Public Function ReadKihonData(ByVal strFiles As String, ByVal strDefinitionID As String,
                                      ByRef strReadDefinitionID As String, ByRef strReadDefinitionName As String,
                                      ByRef dicKihon As Dictionary(Of String, Object),
                                      ByRef str基本Files As String, ByRef str明細Files As String) As Boolean
            Return False
        End Function

        ''' <summary>The message read definition strDefinitionID gives for the error kind strErrorKind ("" when none).</summary>
        Public Function GetErrorMessage(ByVal strDefinitionID As String, ByVal strErrorKind As String) As String
            Return ""
        End Function

    End Class

End Namespace

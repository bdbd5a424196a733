' Deletes matching template definition rows from a standard or user dataset, and works out a
' replacement name for a design document detail row. Delete_Teigi picks the table from the
' category text and matches rows on template ID, pattern ID and template code. It calls Delete on
' each match and returns True only when at least one row matched. Exceptions are logged and
' reported as False. Get_名称Back builds a name from several helper calculations and returns it only
' when its last two characters differ from the row's current name; otherwise it returns an empty
' string.
Partial Public Class Innsatu_ViewModel

    Friend Function Delete_Teigi(ByVal strKanrikubun As String,
                    ByVal intL000 As Integer, ByVal strPatternID As String,
                    ByVal strTemplateID As String) As Boolean

        Try
            ' Only "標準" and "ユーザー" are handled; any other category falls through to Return False.
            Select Case strKanrikubun
                Case "標準"
                    ' Typed column getters throw on null values, so each IsNull test guards its
                    ' comparison. ToList fixes the matched set before any row is deleted.
                    Dim vRec = (From aRow In _dsHyoujyun.T182
                               Where Not aRow.IsT182_L000_テンプレートIDNull AndAlso aRow.T182_L000_テンプレートID = intL000 AndAlso
                                         Not aRow.IsT182_M010_パターンIDNull AndAlso aRow.T182_M010_パターンID = strPatternID AndAlso
                                         Not aRow.IsT182_A003_テンプレートコードNull AndAlso aRow.T182_A003_テンプレートコード = strTemplateID).ToList()
                    If vRec.Count > 0 Then
                        For i As Integer = 0 To vRec.Count - 1
                            If vRec(i) Is Nothing Then Continue For
                            vRec(i).Delete()
                        Next
                        Return True
                    End If
                Case "ユーザー"
                    Dim vRec = (From aRow In _dsUser.T282
                               Where Not aRow.IsT282_L000_テンプレートIDNull AndAlso aRow.T282_L000_テンプレートID = intL000 AndAlso
                                         Not aRow.IsT282_M010_パターンIDNull AndAlso aRow.T282_M010_パターンID = strPatternID AndAlso
                                         Not aRow.IsT282_A003_テンプレートコードNull AndAlso aRow.T282_A003_テンプレートコード = strTemplateID).ToList()
                    If vRec.Count > 0 Then
                        For i As Integer = 0 To vRec.Count - 1
                            If vRec(i) Is Nothing Then Continue For
                            vRec(i).Delete()
                        Next
                        Return True
                    End If
            End Select

            ' Reached for an unknown category or when no row matched.
            Return False
        Catch ex As Exception
            ' The warning goes to both the event log and the file log, and callers only see False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Friend Function Get_名称Back(ByVal recU000_U040 As H2Classes.Model.Row_U000_U040) As String
        Dim strBack As String
        Dim strTmp As String
        Dim strStartNO As String
        Dim intHasseibi As Integer
        Dim intKaisinen As Integer

        Dim strSekkeisyoNO As String
        Dim strKanrenNO As String
        Dim mstrSyuhoseiSyori As String
        Dim strMei As String


        strStartNO = ""
        strTmp = ""
        strBack = ""

        If recU000_U040.U000_L007_子設計書ID.HasValue Then
            strStartNO = CStr(recU000_U040.U000_L007_子設計書ID)
        End If
        If strStartNO.Length > 0 Then
            If InStr(1, strStartNO, vbCr) > 0 Then
                ' The digits after the first carriage return are reduced mod 10000, divided by 10,
                ' then rounded up to the next ten: "…\r12345" gives 2345, 234, 235, then 2350.
                intHasseibi = ((CType(Mid(strStartNO, InStr(1, strStartNO, vbCr) + 1), Integer) Mod 10000) \ 10 + 1) * 10
                intKaisinen = intHasseibi + recU000_U040.U000_L001_設計書階層積算No + 1
            End If
        End If

        Dim clsStr As New SkClasses.Common.SkStringMath.SkStringData
        Dim cH2Ka As New H2_Insatu_Kansu
        ' .Value throws when the design number or estimate number is null, so both must be set.
        strSekkeisyoNO = cH2Ka.標準_表紙_週休２日の補正_積算(recU000_U040.U040_L000_設計書No.Value, recU000_U040.U040_L001_積算No.Value)
        strKanrenNO = cH2Ka.標準_表紙_週休補正係数_市場単価_積算(recU000_U040.U040_L000_設計書No.Value, recU000_U040.U040_L001_積算No.Value)
        mstrSyuhoseiSyori = clsStr.PrmGet(recU000_U040.U040_M900_M_予備2, "週休補正処理")
        Dim vViewModel_T000_040_設計書_明細 As New H2Classes.ViewModel.ViewModel_T000_040_設計書_明細

        strMei = vViewModel_T000_040_設計書_明細.Get_MeiBack(recU000_U040.U040_A006_区分,
                strSekkeisyoNO, strKanrenNO,
                recU000_U040.U040_M900_M_予備2, mstrSyuhoseiSyori)

        If Not String.IsNullOrWhiteSpace(strMei) Then
            ' Compares only the last two characters: a name ending "CD" and a built name ending
            ' "CD" give an empty result.
            If Right(recU000_U040.U040_A011_名称, 2) <> Right(strMei, 2) Then
                strBack = strMei
            Else
                strBack = ""
            End If
        Else
            strBack = ""
        End If
        Return strBack
    End Function

End Class

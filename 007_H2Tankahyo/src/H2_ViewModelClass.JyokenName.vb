Option Explicit On

Imports System.Windows.Threading
Imports H2.Tankahyo.H2_ViewModelClass
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Protection

Partial Public Class H2_ViewModelClass

    Public Function get_JyokenName(ByVal intGyo_Jyoken As Integer, ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass), ByVal lstJyokeMeisai As List(Of Jyoken_Meisai)) As String
        Try
            Dim CstrData As New SkStringMath.SkStringData
            ''補正挿入の列は除いて
            Dim intHochousnnyu As Integer = 0
            If lstJyokeMeisai.Count > 0 Then
                For I As Integer = 0 To intGyo_Jyoken
                    If CstrData.PrmGet(lstJyokeMeisai(I).備考, "補正挿入") = "1" Then
                        intHochousnnyu += 1
                    Else
                        lstJyokeMeisai(I).備考 = CstrData.PrmSet(lstJyokeMeisai(I).備考, "補正挿入=")
                    End If
                Next
            End If

            Dim intCnt As Integer = intGyo_Jyoken - intHochousnnyu
            If intCnt > 9 Or intCnt < 0 Then Return ""
            Dim lstKari As New List(Of ListClass)
            Dim lstName As IEnumerable = Nothing
            Select Case intCnt
                Case 0
                    lstName = From C In lstJyoken Order By C.C_code_branch, C.J1_name Group By Jname = C.J1_name Into Jdataname = Group, Count()
                Case 1
                    lstName = From C In lstJyoken Order By C.C_code_branch, C.J2_name Group By Jname = C.J2_name Into Jdataname = Group, Count()
                Case 2
                    lstName = From C In lstJyoken Order By C.C_code_branch, C.J3_name Group By Jname = C.J3_name Into Jdataname = Group, Count()
                Case 3
                    lstName = From C In lstJyoken Order By C.C_code_branch, C.J4_name Group By Jname = C.J4_name Into Jdataname = Group, Count()
                Case 4
                    lstName = From C In lstJyoken Order By C.C_code_branch, C.J5_name Group By Jname = C.J5_name Into Jdataname = Group, Count()
                Case 5
                    lstName = From C In lstJyoken Order By C.C_code_branch, C.J6_name Group By Jname = C.J6_name Into Jdataname = Group, Count()
                Case 6
                    lstName = From C In lstJyoken Order By C.C_code_branch, C.J7_name Group By Jname = C.J7_name Into Jdataname = Group, Count()
                Case 7
                    lstName = From C In lstJyoken Order By C.C_code_branch, C.J8_name Group By Jname = C.J8_name Into Jdataname = Group, Count()
                Case 8
                    lstName = From C In lstJyoken Order By C.C_code_branch, C.J9_name Group By Jname = C.J9_name Into Jdataname = Group, Count()
                Case 9
                    lstName = From C In lstJyoken Order By C.C_code_branch, C.J10_name Group By Jname = C.J10_name Into Jdataname = Group, Count()
                Case Else
                    System.Windows.MessageBox.Show("想定以上の条件レベル")
            End Select

            Dim strName As String = ""
            For Each D In lstName
                strName = CStr(D.Jname)
                Exit For
            Next
            Return strName
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function

End Class

' Collects the 予備1 text of matching detail rows from one of two shared datasets, and has a parser
' that turns tab-separated text into a dictionary of 数量 values keyed by コード.
' Global_Variable.Sekkeisyo_Data selects whether DataSet_Sekkeisyo.T041 or DataSet_Sagyo.U041 is
' read, and the table is filled from the database only while it is still empty. The datasets,
' settings and loggers are shared objects taken from the WPF application's Properties, so rows
' loaded here stay visible to other code using the same dataset.
Imports H2.Kihon.Classes.Model
Imports H2Classes.Model

Public Class Innsatu_ViewModel_Keihi

    Private myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)          '2020/03/11
    Private myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)                  '2020/03/11

    ''' <summary>
    ''' TryCast gives Nothing when an entry is absent; a missing Global_Variable makes load総量集計表 log
    ''' the error and return "".
    ''' </summary>
    Private Global_Variable As H2Classes.Model.Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)            '2020/4/13
    Public _dsSagyo As DataSet_Sagyo = TryCast(System.Windows.Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)                             '2020/06/01
    Public _dsSekkeisyo As DataSet_Sekkeisyo = TryCast(System.Windows.Application.Current.Properties("dataset_sekkeisyo"), DataSet_Sekkeisyo)           '2020/04/18

    Private _dsHyoujyun As DataSet_Hyoujyun = TryCast(System.Windows.Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)              '2009/5/23
    Private _dsUser As DataSet_User = TryCast(System.Windows.Application.Current.Properties("dataset_user"), DataSet_User)

    ''' <summary>
    ''' Joins the 予備1 text of the detail rows with 区分 10 for the given 設計書No into one text.
    ''' Gives "" when no row matches or the read fails. Exceptions are logged, not rethrown.
    ''' </summary>
    Friend Function load総量集計表(ByVal 設計書No As Integer) As String
        Try
            Dim total As New List(Of Dictionary(Of String, Double))
            Dim txt1 As String = ""
            Select Case Global_Variable.Sekkeisyo_Data
                Case True
                    ' The fill runs only on an empty table, so rows already loaded for another
                    ' 設計書No prevent loading this one; the query then finds no match and "" is
                    ' returned.
                    If _dsSekkeisyo.T041.Count = 0 Then
                        If New H2Classes.Model.DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo).T041_FillBy_L000(_dsSekkeisyo, 設計書No) = False Then
                            Return ""
                        End If
                    End If
                    ' The query is deferred, so Count, First and the loop each evaluate it again
                    ' over the current rows.
                    Dim dtls = From data In _dsSekkeisyo.T041 Where data.L000_設計書No = 設計書No And data.I000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価 = 10
                    If dtls.Count > 0 Then
                        For Each dtl In dtls
                            ' The first row's text is taken whole; from each later row its first
                            ' line is dropped, so a heading line shared by the texts appears once.
                            ' The join relies on each text ending with a line break: writing CRLF
                            ' as |, "H|a|" then "H|b|" gives "H|a|b|", trimmed to "H|a|b".
                            If dtl Is dtls.First Then
                                txt1 &= dtl.M900_M_予備1
                            Else
                                Dim txt() As String = Split(dtl.M900_M_予備1, vbCrLf)
                                For i As Integer = 1 To txt.Count - 1
                                    If i = txt.Count - 1 Then
                                        txt1 &= txt(i)
                                    Else
                                        txt1 &= txt(i) & vbCrLf
                                    End If
                                Next
                            End If
                        Next
                    Else
                        Return ""
                    End If
                Case Else
                    If _dsSagyo.U041.Count = 0 Then
                        If New H2Classes.Model.DataManager_Sagyo(Global_Variable.CS_Sagyo).U041_FillBy_L000(_dsSagyo, 設計書No) = False Then
                            Return ""
                        End If
                    End If
                    ' Same join as the T041 branch, over U041, whose 区分 column has a different
                    ' name.
                    Dim dtls = From data In _dsSagyo.U041 Where data.L000_設計書No = 設計書No And data.I000_区分_1_明細_5_共通基礎単価_6_共通損料単価 = 10
                    If dtls.Count > 0 Then
                        For Each dtl In dtls
                            If dtl Is dtls.First Then
                                txt1 &= dtl.M900_M_予備1
                            Else
                                Dim txt() As String = Split(dtl.M900_M_予備1, vbCrLf)
                                For i As Integer = 1 To txt.Count - 1
                                    If i = txt.Count - 1 Then
                                        txt1 &= txt(i)
                                    Else
                                        txt1 &= txt(i) & vbCrLf
                                    End If
                                Next
                            End If
                        Next
                    Else
                        Return ""
                    End If
            End Select
            ' Trim removes only leading and trailing CR and LF characters, such as the break after
            ' the last line.
            Return txt1.Trim(vbCr, vbLf)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)                 '2020/03/11
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)                      '2020/03/11
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Parses tab-separated text whose first line is a header. Header names map to column indexes,
    ''' and each later line with exactly one field fewer than the header count gives an entry from
    ''' its コード and 数量 columns. A duplicate code or header name throws, a missing コード or 数量 header
    ''' throws on the first qualifying line, and empty input gives an empty dictionary.
    ''' </summary>
    Private Function createDic(ByVal argString As String) As Dictionary(Of String, Double)
        Dim dic As New Dictionary(Of String, Double)
        ' Lines are split on CR alone, so with CRLF text the first field of each later line starts
        ' with LF.
        Dim strs() As String = argString.Split(vbCr)
        Dim col As New Dictionary(Of String, Integer)
        For i As Integer = 0 To strs.Count - 1
            Dim s() As String = strs(i).Split(vbTab)
            If i = 0 Then
                'Headeが入っている行はカラムを取得
                For j As Integer = 0 To s.Count - 1
                    col.Add(s(j), j)
                Next
            Else
                '該当データを辞書候補にする
                If s.Count = col.Count - 1 Then
                    If ((s(col("コード")) = "") Or (s(col("数量")) = "")) = False Then
                        ' The quantity text is turned into Double by implicit conversion, which
                        ' throws on text that is not numeric.
                        dic.Add(s(col("コード")), s(col("数量")))
                    End If
                End If
            End If
        Next
        Return dic
    End Function

End Class

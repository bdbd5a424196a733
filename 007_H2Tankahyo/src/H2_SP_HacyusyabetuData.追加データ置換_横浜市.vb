' Empties the caller's string through its ByRef argument and returns True, logging any exception
' as a warning and returning False instead.
Imports H2.Tankahyo
Imports H2Classes.Model
Imports DORVEVIA.Kihon.H2_KihonData
Imports DORVEVIA.Sekisan.H2_SekisanData
Imports SkClasses.Common
Imports SkClasses.Common.SkLog

    Partial Public Class H2_SP_HacyusyabetuData

        ''' <summary>
        ''' 横浜市の処理です。
        ''' </summary>
        Private Function 追加データ置換_横浜市(ByRef strData As String) As Boolean

            Try

                ' ByRef makes this overwrite the caller's variable, so any text it held is lost.
                strData = ""

                Return True

            Catch ex As Exception
                ' Failures go to both the event log and the file log.
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

                Return False

            End Try

        End Function


    End Class


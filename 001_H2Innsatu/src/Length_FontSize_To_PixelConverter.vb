' Turns a numeric binding value into a pixel length by scaling it by 12 and clamping the result,
' for one-way WPF bindings. Both conversion methods log any exception as a warning to the event
' log and the file log, then return Nothing.
Imports System.Windows.Data
Imports H2.Innsatu.DataSet_Innsatu
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common.SkLog
Imports SkClasses.WPF.Gakusyu
Imports System.Globalization
Imports H2.Innsatu.Reports
Imports H2Classes.Win.SKPDFViewer
Imports RibbonControlsLibrary
Imports SkClasses.Win.SkGcSpread
Imports GrapeCity.Spreadsheet
Imports FarPoint.Win.Spread
Imports H2Classes.Model.DataSet_User
Imports H2.Innsatu.Model_Scopes
Imports SkClasses.Win
Imports FarPoint.Win.Spread.Model


Imports SpreadModel = FarPoint.Win.Spread.Model


Public Class Length_FontSize_To_PixelConverter
    Implements IValueConverter

    ''' <summary>
    ''' Both loggers are read from Application.Current.Properties when the converter is created, and
    ''' TryCast leaves a field Nothing if its entry is missing or of another type.
    ''' </summary>
    Private myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Private myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Try
            ' Zero or negative input falls back to 200; otherwise value times 12 is used up to
            ' 400, so 10 gives 120 and 40 gives 480, capped to 400.
            If value <= 0 Then
                Return 200
            ElseIf value * 12 < 400 Then
                Return value * 12
            Else
                Return 400
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reverse conversion always returns Nothing.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            Return Nothing
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try
    End Function
End Class

' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): _Workbook, the workbook
' interface type the code names; Workbook derives from it. Plain state only.
Namespace Microsoft.Office.Interop.Excel

    Public Class _Workbook

        Friend App As Application

        Public Property FullName As String
        Public Property Name As String
        Public Property Saved As Boolean = True
        Public Property Author As String = ""
        Public Property RemovePersonalInformation As Boolean
        Public ReadOnly Property Sheets As New Sheets()

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return Sheets
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return App
            End Get
        End Property

        Public Sub Save()
            Saved = True
        End Sub

        Public Sub SaveAs(ParamArray args As Object())
            Dim filename = If(args.Length > 0, args(0), Nothing)
            If filename IsNot Nothing Then
                FullName = CStr(filename)
                Name = System.IO.Path.GetFileName(FullName)
            End If
            Saved = True
        End Sub

        Public Sub Close(Optional saveChanges As Object = Nothing, Optional filename As Object = Nothing, Optional routeWorkbook As Object = Nothing)
            If App IsNot Nothing AndAlso App.OnWorkbookClosing(DirectCast(Me, Workbook)) Then App.Workbooks.Remove(DirectCast(Me, Workbook))
        End Sub

        Public Sub Activate()
        End Sub

        Public Sub PrintOut(Optional [From] As Object = Nothing, Optional [To] As Object = Nothing, Optional Copies As Object = Nothing,
                            Optional Preview As Object = Nothing, Optional ActivePrinter As Object = Nothing, Optional PrintToFile As Object = Nothing,
                            Optional Collate As Object = Nothing, Optional PrToFileName As Object = Nothing, Optional IgnorePrintAreas As Object = Nothing)
        End Sub

        Public Sub ExportAsFixedFormat(Type As XlFixedFormatType, Optional Filename As Object = Nothing, Optional Quality As Object = Nothing,
                                       Optional IncludeDocProperties As Object = Nothing, Optional IgnorePrintAreas As Object = Nothing,
                                       Optional [From] As Object = Nothing, Optional [To] As Object = Nothing, Optional OpenAfterPublish As Object = Nothing,
                                       Optional FixedFormatExtClassPtr As Object = Nothing)
        End Sub

    End Class

End Namespace

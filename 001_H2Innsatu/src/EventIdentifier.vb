''' <summary>
''' Event IDs the printing view model logs under (H2_Insatu_ViewModel.ExcelFormula.vb writes caught exceptions as
''' OtherError). The value is the library's ID for a caught exception.
''' </summary>
Public Enum EventIdentifier As Integer
    OtherError = SkClasses.Common.SkLog.EventID.Exception
End Enum

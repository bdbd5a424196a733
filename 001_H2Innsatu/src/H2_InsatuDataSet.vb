''' <summary>
''' The printing part's typed data set (its designer file is not in the first commit). H2_Insatu_ViewModelPatern
''' creates one in the pattern-list builders and reads no table of it, so it holds none.
''' </summary>
Public Class H2_InsatuDataSet
    Inherits System.Data.DataSet
End Class

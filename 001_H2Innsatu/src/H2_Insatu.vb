''' <summary>
''' The print window under the name its callers use: 005 opens it as New H2_Insatu(dic定数)
''' and h2_innsatu_ExecelOutPut as New H2.Innsatu.H2_Insatu. The window itself is class d
''' (d.xaml with its d.*.xaml.vb pieces).
''' </summary>
Public Class H2_Insatu
    Inherits d

    Public Sub New(ByRef dic定数 As Dictionary(Of String, Object))
        MyBase.New(dic定数)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub
End Class

Namespace H2Classes.ViewModel

    Partial Public Class ViewModel_T030_設計書

        ''' <summary>
        ''' The ordering documents read automatically, packed as 発注図書.lzh (002 d KihonJohoYomikomi_FileHozen).
        ''' The title tables of this library hold no column for them, so they stay with the document's view model.
        ''' </summary>
        Public ReadOnly Property 自動読込設計書lzhファイル As Byte()
            Get
                Return _自動読込設計書lzhファイル
            End Get
        End Property
        Private _自動読込設計書lzhファイル As Byte()

        ''' <summary>Keeps the packed ordering documents with the design document.</summary>
        Public Sub Set自動読込設計書lzhファイル(ByVal lzhFiles As Byte())
            _自動読込設計書lzhファイル = lzhFiles
        End Sub

    End Class

End Namespace

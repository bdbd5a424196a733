Partial Class H2_insatu_Hikaku
    Inherits System.Windows.Window
    Implements System.IDisposable

    ''' <summary>
    ''' Cleanup runs only on the first call with disposing True; later calls skip it because
    ''' disposedValue is already set.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                RemoveHandler Me.ProgressBaer_changed, AddressOf Me.Progress_Change
                ' Detaches progress updates from the view model so it no longer calls back into
                ' this window.
                RemoveHandler Me._H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Me.Progress_Change
                _dicTreeExpand.Clear()
                _dicTreeCheck.Clear()
                gImagePath = ""
                gPreviewPath = ""
                gWorkPath = ""
                gintEsc = 0

                'DataTableをクリアする
                _dsSekkeisyo.T030.Clear()
                _dsSekkeisyo.T031.Clear()
                _dsSekkeisyo.T040.Clear()
                _dsSekkeisyo.T041.Clear()
                _dsSekkeisyo.T042.Clear()
                _dsSekkeisyo.Dispose()

                _dsSagyo.U030.Clear()
                _dsSagyo.U031.Clear()
                _dsSagyo.U040.Clear()
                _dsSagyo.U041.Clear()
                _dsSagyo.U042.Clear()
                _dsSagyo.Dispose()

                _dicItiranPageNo.Clear()
                _dicL005.Clear()

                _dicTreeCheck.Clear()
                _dicTreeExpand.Clear()

                _dic帳票.Clear()
                _dic定数.Clear()
                _H2_Insatu_ViewModel1.Dispose()
                ' Forces a full collection of generations 0 through 2 after the large tables are
                ' released.
                System.GC.Collect(2)

            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Me.Dispose(True)
        ' Cleanup has already run, so the runtime need not finalize this instance.
        System.GC.SuppressFinalize(Me)
    End Sub

End Class

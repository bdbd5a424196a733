' When the element this handler is attached to is initialized, dgrJyoken's columns 1 to 3 are
' pinned to their current pixel widths, then set back to Auto so the grid sizes them again.
Option Explicit On
Option Strict Off

Imports System.Data.SqlClient
Imports System.Windows.Controls
Imports H2.Kihon.H2_ExportRireki
Imports H2.Sekisan
Imports H2.Sekisan.H2_dll.Sekisan_Calc
Imports H2.Tankahyo.H2_SekisanKoumokuClass
Imports H2Classes.Model.Part
Imports H2Classes.ViewModel
Imports SkClasses
Imports SkClasses.WPF
Imports SkClasses.WPF.Windows3rd

Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window

    Private Sub akiotaHOGE日時_Initialized(sender As Object, e As EventArgs)

        DoEvents()
        ' Runs after the current dispatcher work; _intClose is read when each callback runs, and a
        ' nonzero value skips that step.
        Dispatcher.BeginInvoke(New Action(Sub()
                                              If _intClose = 0 Then
                                                  ' ActualWidth is the rendered width, so a column
                                                  ' drawn at 120 px gets a fixed Width of 120; column
                                                  ' 0 is left alone.
                                                  dgrJyoken.Columns(1).Width = dgrJyoken.Columns(1).ActualWidth
                                                  dgrJyoken.Columns(2).Width = dgrJyoken.Columns(2).ActualWidth
                                                  dgrJyoken.Columns(3).Width = dgrJyoken.Columns(3).ActualWidth
                                              End If
                                              ' Queued from within the first callback at
                                              ' SystemIdle, so it can only run after the fixed
                                              ' widths were set.
                                              Dispatcher.BeginInvoke(New Action(Sub()
                                                                                    If _intClose = 0 Then
                                                                                        dgrJyoken.Columns(1).Width = New DataGridLength(1, DataGridLengthUnitType.Auto)
                                                                                        dgrJyoken.Columns(2).Width = New DataGridLength(1, DataGridLengthUnitType.Auto)
                                                                                        dgrJyoken.Columns(3).Width = New DataGridLength(1, DataGridLengthUnitType.Auto)
                                                                                        ' Applies the new Auto widths at once instead of
                                                                                        ' waiting for a later layout pass.
                                                                                        dgrJyoken.UpdateLayout()
                                                                                    End If
                                                                                End Sub), System.Windows.Threading.DispatcherPriority.SystemIdle)
                                          End Sub))

    End Sub

End Class

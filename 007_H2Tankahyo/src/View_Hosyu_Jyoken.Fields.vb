Imports H2.Tankahyo.Common.Spread
Imports H2.Tankahyo.Common.Const
Imports H2.Tankahyo.Common.Const.Hosyu_Jyoken
Imports H2.Tankahyo.Common.Extensions
Imports H2.Tankahyo.Common.Models
Imports System.Windows.Threading
Imports H2.froms

''' <summary>検索対象データ条件登録(View_Hosyu_Jyoken)</summary>
Partial Public Class View_Hosyu_Jyoken
    Inherits System.Windows.Window

#Region "フィールド"
    ''' <summary>
    ''' WithEvents lets methods with a Handles clause on these fields receive the controls' events.
    ''' Assigning another instance to a field detaches those handlers from the old control and
    ''' attaches them to the new one.
    ''' </summary>
    ''' <summary>
    ''' The _旧 controls repeat the list-definition inputs of the grid-based set above (spKubun,
    ''' title name, definition code). Here the definition code is a plain TextBox rather than a
    ''' spread grid, and both sets exist side by side.
    ''' </summary>
#End Region

End Class

' Declares the state of a disposable WPF window: shared path strings, paired lists and integer
' maps suffixed 00 and 01, two events, and private per-instance fields; because the shared members
' exist once per process, every open instance of the window reads and writes the same values.
Imports System.Windows.Threading
Imports FarPoint.Excel
Imports FarPoint.Script.VBScript
Imports FarPoint.Win.Spread.CellType
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.CsvParserExtension
Imports GrapeCity.Windows.SpreadGrid.Dimension
Imports H2.Kihon
Imports H2.Select.H2_SelectClass
Imports H2.Select.H2_SelectWindow
Imports H2Classes.Common.H2_Common
Imports H2Classes.Model
Imports H2Classes.Numbers
Imports H2Classes.WPF.Design.WPFDesignCts
Imports SkClasses.Common.ComObject
Imports SkClasses.Common.ComText
Imports SkClasses.SkLM
Imports SkClasses.SQL
Imports SkClasses.WPF.Design
Imports SkClasses.WPF.Resources
Imports SkClasses.WPF.Windows.Controls
Imports SkClasses.WPF.Windows.SpreadGrid

Partial Public Class H2_insatu_Hikaku
    Inherits System.Windows.Window
    Implements IDisposable
    ''' <summary>
    ''' Shared and unassigned here, so these paths stay Nothing until something sets them.
    ''' </summary>
    Public Shared gImagePath As String
    Public Shared gPreviewPath As String
    Public Shared gWorkPath As String
    Public Event ProgressBaer_changed As ProgressBaer_changedEventHandler
    ''' <summary>
    ''' Each _00/_01 pair holds two parallel sets of the same kind of data; the lists are created
    ''' once and live for the process, so old entries remain until cleared.
    ''' </summary>
    Public Shared glstTreeView_Model_00 As New List(Of TreeView_Model)
    Public Shared glstTreeView_Model_01 As New List(Of TreeView_Model)
    Public Shared gTreeView_Name As String = ""
    Public Shared gbln突合ID使用 As Boolean
    ''' <summary>
    ''' Starts at 0 once per process, not once per window.
    ''' </summary>
    Public Shared gintEsc As Integer = 0
    Public Shared gdicPrm As New Dictionary(Of String, Object)
    Public Shared glstZenhyoList_00 As New List(Of ZenhyoList)
    Public Shared glstZenhyoList_01 As New List(Of ZenhyoList)
    Public Shared glstU000_U040_Kijyun_00 As New List(Of Row_U000_U040)
    Public Shared glstU000_U040_Kijyun_01 As New List(Of Row_U000_U040)
    ''' <summary>
    ''' Integer keys must be unique, so calling Add again with the same key throws.
    ''' </summary>
    Public Shared gdicID_RecNo_00 As New Dictionary(Of Integer, Integer)
    Public Shared gdicID_RecNo_01 As New Dictionary(Of Integer, Integer)

    Public Event 検索_Closed As 検索_ClosedEventHandler
    Private _パターンID As String                                   ' 作成パターン
    Private _tv_Model_00 As IEnumerable(Of TreeView_Model)
    Private _tv_Model_01 As IEnumerable(Of TreeView_Model)

    Private _intSekeisyoNo_1 As Integer
    Private _intSekeisyoNo_2 As Integer


    ''' <summary>
    ''' Declared as Object, so anything stored here must be cast or used late-bound.
    ''' </summary>
    Private _recU030_Kijyun_00 As Object
    Private _recU030_Kijyun_01 As Object
    Private _recU030_Taisyo As Object
    Private _intScrollF As Integer
    Private _intKisotankaHyojiF As Integer
    Private _str_Global_Variable_Sekkeisyo_Data As Boolean
    Private _ProgressBarValueText As String
    Private disposedValue As Boolean


End Class

' Declares the private state of the Kihon_View window, which is a Window that also implements
' IDisposable: a culture, boolean flags, strings, routed commands, a tab item and a string array,
' none initialized here; Option Strict Off lets this file use implicit narrowing conversions and
' late binding.
Option Strict Off
Option Explicit On

Imports H2Classes.Model
Imports H2.Kihon.Module.CommonModule
Imports SkClasses
Imports SkClasses.Common.SkLog
Imports SkClasses.Global.SkInfo
Imports H2.PDFConv

''' <summary>
''' 基本設定画面のクラス
''' </summary>
''' <remarks></remarks>
Partial Public Class Kihon_View
    Inherits System.Windows.Window
    Implements IDisposable

#Region "Property"

    ''' <summary>
    ''' Starts as Nothing, since no initializer is given.
    ''' </summary>
    Private Global_CultureInfo As System.Globalization.CultureInfo

    ''' <summary>
    ''' Boolean fields declared here start False until set.
    ''' </summary>
    Private FlgInsatsuUC_IsLoaded As Boolean

    Private _bln画像読込 As Boolean

    Private _bln広島市単価契約自動読込実行 As Boolean

    Private _blnTestModeJidoKeijo As Boolean

    Private _strTestModeCsvPath As String

    Private _PDF変換システム As String

#End Region

#Region "Event"

#End Region

#Region "Variable"

#End Region

#Region "RoutedCommand"
    ''' <summary>
    ''' None of these four commands is created in this file, so each is Nothing until assigned.
    ''' </summary>
    Private _cmndPreviewCommand As System.Windows.Input.RoutedCommand
    Private _cmndPreviewBackCommand As System.Windows.Input.RoutedCommand
    Private _cmndToChokoCommand As System.Windows.Input.RoutedCommand
    Private _cmndToGasanCommand As System.Windows.Input.RoutedCommand

#End Region

#Region "Variable"

    Private _motoTabItem As System.Windows.Controls.TabItem
    ''' <summary>
    ''' Holds an array reference that is Nothing until assigned, not an empty array.
    ''' </summary>
    Private _lstVisibleKomoku As String()
    Private 前回選択帳票パターンID As String
    Private blnComboBox_TankaTekiyoubi切り替え中 As Boolean
    Private blnComboBox_週休2日の補正_切り替え中 As Boolean
    Private _bln歩掛年度_MouseUp_無効 As Boolean
    Private _bln自動積算権限 As Boolean
    Private _自動読込権限 As Boolean
    Private _自動リンク機能 As Boolean

#End Region

#Region "RoutedCommand"


#End Region

#Region "RoutedUICommand"

#End Region

#Region "Variable"


#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

#End Region

#Region "Controls"




























































































































































#End Region
End Class

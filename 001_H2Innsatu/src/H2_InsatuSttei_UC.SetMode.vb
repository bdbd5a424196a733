' Adds to the partial user control a two-member enumeration selecting position or range mode.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System
Imports SkClasses
Imports SkClasses.skProgressViewMethod
Imports System.Data.OleDb
Imports H2Classes.Model
Imports FarPoint.Win.Spread.FpSpread

Partial Public Class H2_InsatuSttei_UC
    Inherits System.Windows.Controls.UserControl

    Public Enum setMode
        ''' <summary>
        ''' As the first member, Position has value 0 and is the enum's default.
        ''' </summary>
        Position
        Range
    End Enum

End Class

' Normalises the "自動計上設定" section of a settings dictionary, adds a default for its auto-posting
' flag and trims its values, loads text from a fixed file, and implements IDisposable for
' VB6_Innsatu. The dispose logic releases references to the class's shared fields, which are
' declared in another part of the class. dic設定親のチェック relies on ParaCheck to add the flag before
' the values are trimmed.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Windows
Imports H2Classes.Model
Imports SKCommon = SkClasses.Common

Namespace H2.Sekisan

Partial Public Class VB6_Innsatu
    Implements IDisposable


#Region "定数 & メンバー変数"

#Region "メンバー変数"
    ' The fields of this class are declared (initialised) in VB6_Innsatu.ComClass.vb.
#End Region

#End Region

    ''' <summary>
    ''' Returns False and shows a message box if any step throws, for example when the "自動計上設定"
    ''' value cannot be converted to Dictionary(Of String, Object) under Option Strict Off.
    ''' </summary>
    Private Function dic設定親のチェック(ByRef dic設定親 As Dictionary(Of String, Object), ByRef strHacyusya As String) As Boolean
        Try
            Dim com As New SKCommon.Dictionary

            '----------------------------------------------------------------------------
            '設定パラメータの関連付け
            '----------------------------------------------------------------------------
            '引き継ぎによる自動計上
            Dim dic自動計上設定 As New Dictionary(Of String, Object)
            ' When the key is absent, the empty dictionary is used, so after ParaCheck the parent
            ' receives {"引継ぎによる自動計上フラグ": "1"}.
            If dic設定親.ContainsKey("自動計上設定") Then
                dic自動計上設定 = dic設定親("自動計上設定")
            End If

            ' Runs before trimming, so the default value also goes through the trim copy below.
            ParaCheck("引継ぎによる自動計上フラグ", "1", dic自動計上設定)


            Dim dic自動計上設定2 As New Dictionary(Of String, Object)
            For Each stKey As KeyValuePair(Of String, Object) In dic自動計上設定
                ' Trim converts each value to a String, so non-string values become strings in the
                ' copy.
                dic自動計上設定2.Add(stKey.Key, Trim(stKey.Value))
            Next
            com.dicCopy(dic自動計上設定, dic自動計上設定2)

            ' Assigning through the indexer adds the key when it was missing, or replaces the
            ' existing entry.
            dic設定親("自動計上設定") = dic自動計上設定

            dic設定親のチェック = True
            Exit Function

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Dic設定チェック")
            dic設定親のチェック = False
        End Try
    End Function
    ''' <summary>
    ''' パラメータのチェックパラメータがなかったら初期値を設定する。
    ''' </summary>
    ''' <param name="strKeyWord"></param>
    ''' <param name="strSyokiti"></param>
    ''' <param name="dicパラメータ"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ParaCheck(ByVal strKeyWord As String, ByVal strSyokiti As String, ByRef dicパラメータ As Dictionary(Of String, Object)) As Boolean
        Try

            ' An existing key keeps its value, even if that value is empty; only a missing key
            ' gets strSyokiti.
            If dicパラメータ.ContainsKey(strKeyWord) = False Then
                dicパラメータ.Add(strKeyWord, strSyokiti)
            End If

            Return True

        Catch ex As Exception

            ' Reached only if Add throws, for example on a Nothing key.
            Return False
        End Try
    End Function

    Private Sub DataRead(ByRef strText As String)
        Dim SkF As SKCommon.SkFile.SkFile           'ファイル操作
        SkF = New SKCommon.SkFile.SkFile
        ' This is a fixed absolute path; the text is returned through the ByRef strText argument.
        Const cst_File_Name As String = "C:\CT\sys\h2Innsatu_VB6toWPF_帳票_T200Add.txt"

        SkF.Textfile_Input(cst_File_Name, strText)

    End Sub

#Region "IDisposable Support"

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The guard makes repeated Dispose calls skip the clearing step.
        If Not Me.disposedValue Then
            If disposing Then


                Me.Global_Variable = Nothing
                Me.Gloval_Protect = Nothing
                Me.skDBAccess = Nothing
                Me._lstTankahyoItiran = Nothing
                Me._lstTankahyoItiran_Master = Nothing
                Me._str発注者 = ""
                Me._str発注者_Master = ""
                Me._str発注者_表示用 = ""
                Me._int条件自動設定 = Nothing
                Me._dic工種 = Nothing
                Me._DicKaisoAll = Nothing
                Me._DicHyoAll = Nothing
                Me._Dic検索 = Nothing
                Me._Dic設計書情報 = Nothing
                Me._dicTankahyoItiran_Taio = Nothing
                Me._gOpenPDFInfo = ""
                Me._intProgram_Mode = Nothing
                Me._H2_insatu_Hikaku1 = Nothing
            End If

        End If
        ' Set outside the guard, so the object is marked disposed whether disposing was True or
        ' False.
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        ' The finalizer is suppressed because the managed references have already been released.
        GC.SuppressFinalize(Me)
    End Sub

#End Region


End Class

End Namespace

' Exposes a COM-registered entry point that takes parameters as a Scripting.Dictionary or an
' OrderedDictionary, converts them to a Dictionary(Of String, Object), and passes them to the
' Dictionary overload of Show_Innsatu. Results flow back the same way: the generic dictionary is
' converted back and written into the caller's ByRef argument. The OrderedDictionary wrapper sits
' on top of the Scripting.Dictionary path, so both share the same conversion and error handling.
' The constructor attaches the BackgroundWorker's work and completion handlers before any call is
' made.
Imports skLibrary
Imports System.Data.OleDb
Imports System.Collections.Specialized

Imports H2Classes.Model
Imports H2Classes.Model.Common
Imports SkClasses
Imports DORVEVIA.Sekisan.SekisanHiyou.ViewModel
Imports System.Windows.Threading

Imports DORVEVIA.Innsatu

Imports H2.Innsatu
Namespace H2.Sekisan
<ComClass(VB6_Innsatu.ClassId, VB6_Innsatu.InterfaceId, VB6_Innsatu.EventsId)>
Partial Public Class VB6_Innsatu

    Implements IDisposable

    ''' <summary>
    ''' These three GUIDs, passed to the ComClass attribute, fix the class, interface and events
    ''' identities that COM clients bind to; changing any of them breaks existing registrations.
    ''' </summary>
    Public Const ClassId As String = "84240b91-9cc1-461e-a6ee-68b83a3520e1"
    Public Const InterfaceId As String = "d0d0c0ff-b5ca-457f-956f-f290ee9a4a16"
    Public Const EventsId As String = "1235b1e1-8f64-4316-bb97-7d242e4b8c0a"

    Private WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker

    Private _lstTankahyoItiran As New List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
    Private _lstTankahyoItiran_Master As New List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)

    Private _str発注者 As String
    Private _str発注者_Master As String
    Private _str発注者_表示用 As String


    Private _int条件自動設定 As Integer

    Private _dic工種 As New Dictionary(Of String, Boolean)
    Private _DicKaisoAll As New Dictionary(Of String, Object)
    Private _DicHyoAll As New Dictionary(Of String, Object)

    Private _Dic検索 As New Dictionary(Of String, Object)
    Private _Dic設計書情報 As New Dictionary(Of String, Object)

    Private _dicTankahyoItiran_Taio As New Dictionary(Of String, Integer)

    Private _gOpenPDFInfo As String = ""
    Private skDic As New SkClasses.Common.Dictionary

    Private _intProgram_Mode As Integer

    Private _H2_insatu_Hikaku1 As H2_insatu_Hikaku

    Private _intF As Integer = 0

    Private Gloval_Protect As SkProtection.SkProtection.SkProtection_GI

    Dim skDBAccess As New SkClasses.Common.Access

    ' A plain property: it reads nothing of the Application, so a host's first
    ' call works before a WPF Application exists; the start-up stages assign it (Show_Innsatu Case Else).
    Private Property Global_Variable As H2Classes.Model.Global_Variable

    Public Sub New()
        MyBase.New()
        BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        ' Handlers are attached once per instance here, so each object has exactly one DoWork
        ' subscription and one RunWorkerCompleted subscription.
        AddHandler BackgroundWorker1.DoWork, AddressOf backgroundworker_DoWork
        AddHandler BackgroundWorker1.RunWorkerCompleted, AddressOf backgroundworker_RunWorkerCompleted
    End Sub

#Region ""

    Public Function Show_Innsatu_OrderedDictionary(ByRef sdicPrm_OrderedDictionary As OrderedDictionary) As Boolean


        ' Entries are copied in enumeration order, and OrderedDictionary keys are unique, so Add
        ' never meets a duplicate key.
        Dim tmpScriptingDictionary As New Scripting.Dictionary
        Dim tmp_Dictionary As IDictionaryEnumerator = sdicPrm_OrderedDictionary.GetEnumerator
        While tmp_Dictionary.MoveNext()
            Dim tmpTmp_Dictionary As Object = tmp_Dictionary.Current
            tmpScriptingDictionary.Add(tmpTmp_Dictionary.Key, tmpTmp_Dictionary.Value)
        End While

        Dim ret As Boolean = Show_Innsatu(tmpScriptingDictionary)

        ' The caller's dictionary is emptied and refilled from the Scripting.Dictionary, so any
        ' keys that Show_Innsatu added or changed come back, in that dictionary's key order.
        sdicPrm_OrderedDictionary.Clear()
        For Each tmpKey As Object In tmpScriptingDictionary.Keys
            sdicPrm_OrderedDictionary.Add(tmpKey, tmpScriptingDictionary.Item(tmpKey))
        Next

        Return ret

    End Function


    Public Function Show_Innsatu(ByRef sdicPrm As Scripting.Dictionary) As Boolean

        Dim dicPrm As Dictionary(Of String, Object)
        ' This local shadows the skDic field, so these conversions use a fresh instance.
        Dim skDic As New SkClasses.Common.Dictionary
        Dim ret As Boolean = False

        Try

            dicPrm = skDic.ConvertFromScriptingDictionary(sdicPrm)

            ret = Show_Innsatu(dicPrm)

        Catch ex As Exception

            ' Returning here still runs the Finally block, so the caller's argument is rewritten
            ' even on failure.
            Return False

        Finally

            ' With binds to the object sdicPrm held before the reassignment below. RemoveAll
            ' therefore empties the original Scripting.Dictionary, while the caller's ByRef
            ' variable receives the newly converted one.
            With sdicPrm
                ' Any conversion error is swallowed, leaving sdicPrm as it stood when the error
                ' occurred.
                Try
                    sdicPrm = skDic.ConvertToScriptingDictionary(dicPrm)
                    .RemoveAll()
                Catch ex As Exception

                End Try
            End With

        End Try

        Return ret


    End Function


#End Region


#Region "デストラクタ"

    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

#End Region

End Class
End Namespace

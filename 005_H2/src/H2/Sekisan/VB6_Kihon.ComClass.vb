' Exposes a COM-visible class so VB6 clients can call the basic unit-price-table function and
' drive an external progress dialog. Callers pass parameters in a Scripting.Dictionary or an
' OrderedDictionary. These are converted to a Dictionary(Of String, Object) and handed to the
' typed Show_Kihon overload, and the results are copied back into the caller's object. The
' progress helpers start the dialog executable from this assembly's folder, then send it
' "key=value;" command strings chosen by a mode name. Shared settings live in WPF
' Application.Current.Properties under "variable". Option Strict Off permits the late binding used
' here, such as reading .Key on an untyped loop variable.
Option Strict Off
Option Explicit On

Imports DORVEVIA.Kiniri.Class1
Imports DORVEVIA.Kiniri.Common
Imports Microsoft.Win32
Imports H2Classes.ViewModel
Imports H2Classes.Model
Imports DORVEVIA.PDFConv
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports System.IO
Imports DORVEVIA.Innsatu
Imports DORVEVIA.[Select]
Imports DORVEVIA.Cyokkou
Imports H2Classes.View
Imports System.Activator
Imports System.Runtime.InteropServices
Imports H2Classes.WPF.Design
Imports GrapeCity.Windows.SpreadGrid.Data
Imports Microsoft.VisualBasic.CompilerServices

Imports H2.Kiniri
Imports H2.PDFConv
Imports H2.Cyokkou
Imports H2.Innsatu
Imports H2.Select
Namespace H2.Sekisan

    <ComClass(VB6_Kihon.ClassId, VB6_Kihon.InterfaceId, VB6_Kihon.EventsId)>
    Partial Public Class VB6_Kihon
        Implements IDisposable

        ''' <summary>
        ''' The ComClass attribute uses these three GUIDs as the COM class, interface and event
        ''' identities. Changing any of them changes what registered VB6 clients bind to.
        ''' </summary>
        Public Const ClassId As String = "EFF60FD8-B002-4E61-92B1-0EA6DC43B8B8"
        Public Const InterfaceId As String = "FE44F215-BEC8-4004-9420-BE2FD548ACC0"
        Public Const EventsId As String = "D670E4C0-4494-4A1A-9FAE-24D5280CCC71"

        Dim Gloval_Protect As SkProtection.SkProtection.SkProtection_GI

        ''' <summary>
        ''' The settings object is shared through Application.Current.Properties("variable"), so a
        ''' WPF Application must be running. When nothing is stored yet, the getter returns a new
        ''' instance without saving it, so edits to that instance are lost unless it is assigned
        ''' back through the setter.
        ''' </summary>
        Private Property Global_Variable As Global_Variable
            Get
                If System.Windows.Application.Current.Properties("variable") Is Nothing Then
                    Return New Global_Variable
                Else
                    Return CType(System.Windows.Application.Current.Properties("variable"), Global_Variable)
                End If
            End Get
            Set(ByVal value As Global_Variable)
                System.Windows.Application.Current.Properties("variable") = value
            End Set
        End Property

        Dim skDBAccess As New Access
        Private _myfilelog As SkLog.SKFileLog
        Private _vm_T030_設計書 As ViewModel_T030_設計書

        Private _H2_KihonView_Select_View_ComboBox_Haccyuusya_ViewModel As [Select].Select_ViewModel_Base


        ''' <summary>時間計測用を出力するかを設定します。システム.設定の変更</summary>
        Dim bln速度チェックログ書出し As Boolean = False

        Private _select_View_Controller As [Select].Select_View_UserControl_Controller
        Private _設計書ID As Integer
        Private _Select_ViewModel_Kensaku_Controller As Select_ViewModel_Kensaku_Controller
        Private _前回DataPath As String

        ''' <summary>
        ''' 条件コードから名称などの明細へのセットをします
        ''' </summary>
        ''' <remarks>Cacheしています</remarks>
        Private _dic複数コード名称_単価表_Cache As New Dictionary(Of String, Object)
        Private _dic複数コード名称_機械運転_Cache As New Dictionary(Of String, Object)
        Private _dic複数コード名称_基礎単価_Cache As New Dictionary(Of String, Object)
        Private _dic複数コード名称_損料単価_Cache As New Dictionary(Of String, Object)

        ''' <summary>
        ''' パラメータセンタ設定用変数
        ''' </summary>
        ''' <remarks> 
        ''' ＊＊＊ #1397 【パラメータセンタの作成】＊＊＊
        ''' </remarks>
        Private _dicパラメータセンタ設定_優先順 As New Dictionary(Of String, Object)

        '''<summary>初期表示モードの内，置換端数処理設定値を意味します</summary>
        Public Shared ReadOnly ShowKihonMode_Replace端数処理設定値 As String = "Replace端数処理設定値"

        ''' <summary>【工番管理】の発注者（計上先会社）の値を保持します</summary>
        Private _str発注者 As String = ""

        ''' <summary>
        ''' 進捗ダイアログの表示
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ProgressViewStart()
            Dim gclsProgressVM As New H2Classes.View.H2ProgressViewManager
            ' The progress dialog executable is located relative to the folder of the running
            ' assembly, not the process's current directory.
            Dim exePath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

            If Not Global_Variable Is Nothing AndAlso Global_Variable.Program_Mode = 1 Then
                '初版（実験ver）である場合は、一行表示 にする
                gclsProgressVM.ExeStart(exePath, True)
            Else
                gclsProgressVM.ExeStart(exePath, False)
            End If
        End Sub

        ''' <summary>
        ''' 進捗ダイアログの表示
        ''' </summary>
        ''' <param name="gdicPrm">引数の辞書インスタンス</param>
        ''' <remarks>パラメータは、パラメータ１(mode)に「Progress」文字列、パラメータ２(gdicPrm)に辞書型のインスタンス、パラメータ３(hwnd)に表示する親ウインドウのハンドル</remarks>
        Private Sub ProgressViewStart(ByVal gdicPrm As Dictionary(Of String, Object))
            Dim gclsProgressVM As New H2Classes.View.H2ProgressViewManager
            Dim exePath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

            gclsProgressVM.ExeStart(exePath, gdicPrm)
        End Sub

        ''' <summary>
        ''' EXE実行に対して、進捗ダイアログへプログレスバーの数値文字列を送る
        ''' </summary>
        ''' <param name="strMode"></param>
        ''' <param name="gdicPrm"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Show_ProgressView(ByVal strMode As String, ByVal gdicPrm As Dictionary(Of String, Object)) As Boolean
            ' The wrapper's ValueGet reads parameters with a fallback default, so missing keys
            ' below turn into "" or 0 rather than errors.
            Dim gclsDic As New SkClasses.Common.Dictionary
            Try

                Dim gclsProgressVM As New H2Classes.View.H2ProgressViewManager

                ' Each mode becomes a semicolon-separated "key=value;" command passed to
                ' CreatFile. For example, mode "再開" sends "text=再開;".
                Select Case strMode
                    ' Returns True without sending anything. The same applies to "経費".
                    Case "起動"
                        '始めは、すぐ呼ばれる事が確定している為、呼ばないとタイミングが早くてダイアログが表示されない為

                    Case "終了"
                        'プログレスバーダイアログは閉じる
                        gclsProgressVM.ProgressEnd()

                    ' "中断" and "非表示" both hide the dialog. "中断" adds the stop marker to the text
                    ' value.
                    Case "中断"
                        'プログレスバーダイアログを非表示にするが、終了処理はかけずに、呼び出し元に応答を返す
                        gclsProgressVM.CreatFile("text=stop非表示;", False)

                    Case "非表示"
                        'プログレスバーダイアログを非表示にするが、終了処理はかけずに、呼び出し元に応答を返す
                        gclsProgressVM.CreatFile("text=非表示;", False)

                    Case "経費"

                    Case "明細読込"

                        Dim gstr進行中表示文 = "設計書の明細の自動読込中・・・。"

                        Dim sbSubText As New System.Text.StringBuilder("")
                        sbSubText.AppendLine("-----------------------------------------------------------------------------------------")
                        sbSubText.Append("明細の自動読込開始:")
                        sbSubText.AppendLine(DateTime.Now.ToString("yyyy年MM月dd日 HH時mm分ss秒"))
                        Dim gstr中断非表示 As String = sbSubText.ToString
                        If String.IsNullOrEmpty(gstr中断非表示) Then
                            gclsProgressVM.CreatFile("実行番号=4;処理中番号=5;text=" & gstr進行中表示文 & ";", True)
                        Else
                            ' The subtext adds a separator line and a start timestamp, formatted
                            ' like "2024年01月02日 03時04分05秒", to the dialog's detail area.
                            gclsProgressVM.CreatFile("実行番号=4;処理中番号=5;text=" & gstr進行中表示文 & ";" & "subtext=" & gstr中断非表示 & ";", True)
                        End If

                    Case "経費結果"
                        Dim dic経費項目 As New Dictionary(Of String, Object)
                        Dim strPDF基本情報 As String = CStr(gclsDic.ValueGet(gdicPrm, "pdf基本情報", ""))
                        Dim str工事名 As String = CStr(gclsDic.ValueGet(gdicPrm, "工事名", ""))
                        Dim str工事場所 As String = CStr(gclsDic.ValueGet(gdicPrm, "工事場所", ""))
                        Dim str経費項目 As String = CStr(gclsDic.ValueGet(gdicPrm, "経費項目", ""))

                        Dim gstr進行中表示文 = "経費区分を設定しました。"

                        Dim sbSubText As New System.Text.StringBuilder("")
                        With sbSubText
                            .AppendLine("-----------------------------------------------------------------------------------------")
                            .Append("経費区分の設定終了:")
                            .AppendLine(DateTime.Now.ToString("yyyy年MM月dd日 HH時mm分ss秒"))
                            .AppendLine("設定した経費区分条件")
                            ' 経費項目 is expected as lines separated by vbCr, each holding
                            ' "name<TAB>value".
                            Dim vntr行() As String = Split(str経費項目, vbCr)
                            Dim strCol() As String

                            For Each gstr行項目 As String In vntr行

                                ' Blank lines and lines without a tab are skipped, so strCol
                                ' always has at least two elements when indexed below.
                                If String.IsNullOrWhiteSpace(gstr行項目) OrElse gstr行項目.Contains(vbTab) = False Then
                                    Continue For
                                End If

                                strCol = Split(gstr行項目, vbTab)
                                If String.IsNullOrEmpty(strCol(0)) Then
                                    '項目無しなら次へ
                                    Continue For
                                End If
                                ' Trim also removes a leading vbLf left over when the input used
                                ' vbCrLf. For example, "A<TAB>B" is written as "A<TAB>： B".
                                .Append(strCol(0).Trim)
                                .Append(vbTab)
                                .Append("： ")
                                .AppendLine(strCol(1).Trim)
                            Next
                        End With
                        Dim gstr中断非表示 As String = sbSubText.ToString
                        If String.IsNullOrEmpty(gstr中断非表示) Then
                            gclsProgressVM.CreatFile("実行番号=4;処理中番号=5;text=" & gstr進行中表示文 & ";", True)
                        Else
                            gclsProgressVM.CreatFile("実行番号=4;処理中番号=5;text=" & gstr進行中表示文 & ";" & "subtext=" & gstr中断非表示 & ";", True)
                        End If

                    Case "自動計上開始"
                        Dim sbSubText As New System.Text.StringBuilder("")
                        With sbSubText
                            .AppendLine("-----------------------------------------------------------------------------------------")
                            .Append("自動計上開始:")
                            .AppendLine(DateTime.Now.ToString("yyyy年MM月dd日 HH時mm分ss秒"))
                        End With
                        Dim gstr中断非表示 As String = sbSubText.ToString
                        If String.IsNullOrEmpty(gstr中断非表示) Then
                            gclsProgressVM.CreatFile("実行番号=5;text=自動計上をしています。;", True)
                        Else
                            gclsProgressVM.CreatFile("実行番号=5;text=自動計上をしています。;" & "subtext=" & gstr中断非表示 & ";", True)
                        End If

                    Case "更新"

                        ' In "更新" mode the caller supplies the step number and texts. For example,
                        ' 実行番号=3 and text "X" with no subtext send "実行番号=3;text=X;". The subtext
                        ' part is added only when it is non-empty.
                        Dim gint実行番号 As Integer = CInt(gclsDic.ValueGet(gdicPrm, "実行番号", 0))
                        Dim gstr進行中表示文 As String = CStr(gclsDic.ValueGet(gdicPrm, "text", ""))
                        Dim gstr中断非表示 As String = CStr(gclsDic.ValueGet(gdicPrm, "subtext", ""))

                        If String.IsNullOrEmpty(gstr中断非表示) Then
                            gclsProgressVM.CreatFile($"実行番号={gint実行番号};" & "text=" & gstr進行中表示文 & ";", False)
                        Else
                            gclsProgressVM.CreatFile($"実行番号={gint実行番号};" & "text=" & gstr進行中表示文 & ";" & "subtext=" & gstr中断非表示 & ";", False)
                        End If

                    Case "再開"
                        gclsProgressVM.CreatFile("text=再開;", False)

                    ' The exception is caught below, so an unsupported mode makes the function
                    ' return False instead of propagating.
                    Case Else
                        '見つからない時は exit
                        Throw New ArgumentException(strMode & "は未対応の処理です。")


                End Select
                Return True
            Catch ex As Exception
                ' Any failure, including an unknown mode or a CreatFile error, is reported only as
                ' False.
                Return False
            End Try

        End Function


        ''' <summary>
        ''' EXE実行に対して、進捗ダイアログへプログレスバーの数値文字列を送る
        ''' </summary>
        ''' <param name="gdicPrm"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Show_ProgressView(ByVal gdicPrm As Dictionary(Of String, Object)) As Boolean
            Dim strTemp As String
            Dim gclsDic As New SkClasses.Common.Dictionary
            Try

                Dim gclsProgressVM As New H2Classes.View.H2ProgressViewManager

                ' The mode is taken from the "処理" entry. When that key is absent it becomes "",
                ' which falls into Case Else, so the call returns False.
                strTemp = CStr(gclsDic.ValueGet(gdicPrm, "処理", ""))

                Return Show_ProgressView(strTemp, gdicPrm)

            Catch ex As Exception
                Return False
            End Try

        End Function


        Public Function Show_Kihon_OrderedDictionary(ByRef sdicPrm_OrderedDictionary As System.Collections.Specialized.OrderedDictionary) As Boolean
            Dim gdic As Scripting.Dictionary
            ' Creates the COM object registered under this class id late-bound and casts it to
            ' Scripting.Dictionary, so callers need only that COM registration rather than a
            ' direct reference.
            gdic = CType(CreateInstance(Marshal.GetTypeFromCLSID(New Guid("EE09B103-97E0-11CF-978F-00A02463E06F"))), Scripting.Dictionary)

            ' OrderedDictionary keys are unique, so Scripting.Dictionary.Add cannot fail on
            ' duplicates here.
            For Each gobjテーブル列 In sdicPrm_OrderedDictionary
                Call gdic.Add(gobjテーブル列.Key, gobjテーブル列.Value)
            Next

            ' gdic is passed ByRef, and Show_Kihon may replace it with a new dictionary holding
            ' the results. The copy back below therefore reads from whatever gdic points to after
            ' the call.
            Dim blnRet As Boolean = Show_Kihon(gdic)
            ' The caller's collection is cleared and refilled from the result in gdic's key order.
            ' Entries removed during processing disappear, and new ones are added.
            sdicPrm_OrderedDictionary.Clear()
            For Each gobjKey As Object In gdic.Keys
                sdicPrm_OrderedDictionary.Add(gobjKey, gdic.Item(gobjKey))
            Next
            Return blnRet

        End Function


        ''' <summary>
        ''' 単価表の基本機能を表示します
        ''' </summary>
        ''' <returns></returns>
        Public Function Show_Kihon(ByRef sdicPrm As Scripting.Dictionary) As Boolean
            Dim gclsDic As New SkClasses.Common.Dictionary
            Dim gdicPrm As Dictionary(Of String, Object)
            Dim blnRet As Boolean = False
            Try
                ' Conversion to a typed dictionary happens before the typed Show_Kihon overload
                ' runs. If it throws, gdicPrm stays Nothing, the Catch returns False, and the
                ' Finally still runs.
                gdicPrm = gclsDic.ConvertFromScriptingDictionary(sdicPrm)
                blnRet = Show_Kihon(gdicPrm)
            Catch ex As Exception
                Return False
            Finally

                ' With captures the original sdicPrm object before sdicPrm is reassigned. As a
                ' result, .RemoveAll clears the caller's old dictionary, while the ByRef sdicPrm
                ' now refers to a fresh dictionary built from gdicPrm.
                With sdicPrm
                    ' Errors here are swallowed, so the caller keeps its original dictionary
                    ' uncleared and the return value is unaffected.
                    Try
                        sdicPrm = gclsDic.ConvertToScriptingDictionary(gdicPrm)
                        .RemoveAll()
                    Catch ex As Exception
                    End Try
                End With

            End Try
            ' Reached only when the typed call did not throw, so it reports that call's own
            ' result.
            Return blnRet

        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean ' 重複する呼び出しを検出するには

#End Region


    End Class

End Namespace

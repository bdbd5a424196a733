' Handles one settings request passed in a string-keyed parameter dictionary and writes the
' resulting serialized settings string back into that dictionary under "Data". Before any work, it
' makes sure a WPF Application exists and that a shared Global_Variable is stored in its
' Properties, then sets program mode and kubu from the parameters. The "mode" value chooses the
' path: two update paths and one conversion path run view models with no UI, and a display path
' opens the parameter center dialog. Without a matching mode, the construction package dialog
' opens. The file also holds a license-code check, a priority lookup that goes through Show_Kihon,
' and the dispose pattern.
Option Strict Off
Option Explicit On
Imports H2.Kihon
Imports H2Classes.Model
Imports H2Classes.View
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkProtection

Namespace H2.Sekisan
Partial Public Class VB6_Kihon


    Public Function Show_SekoPackageSettei(ByRef gdicPrm As System.Collections.Generic.Dictionary(Of String, Object)) As Boolean
        Try
            Dim data As String
            ' A missing "Data" key becomes an empty string, so every later path gets a non-null
            ' string to load or show.
            If Not gdicPrm.ContainsKey("Data") Then
                data = ""
            Else
                data = CType(gdicPrm.Item("Data"), String)
            End If
            ' Creating an Application sets Application.Current, so the Properties lookups below
            ' work when this runs outside a WPF host. The local variable is not used after
            ' construction.
            If Application.Current Is Nothing Then
                Dim app As New System.Windows.Application()
            End If
            ' TryCast gives Nothing when the key is absent or holds another type. In that case a
            ' new instance is stored, so later calls in the same application share one
            ' Global_Variable.
            Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
            If Global_Variable Is Nothing Then
                Global_Variable = New Global_Variable()
                Application.Current.Properties("variable") = Global_Variable
            End If
            If gdicPrm.ContainsKey("ProMode") Then
                ' Under Option Strict Off this compares the Object value late-bound. Only "1"
                ' gives mode 1; any other value, or a missing key, gives 2.
                If gdicPrm.Item("ProMode") = "1" Then
                    Global_Variable.Program_Mode = 1
                Else
                    Global_Variable.Program_Mode = 2
                End If
            Else
                Global_Variable.Program_Mode = 2
            End If
            If gdicPrm.ContainsKey("ProKubu") Then
                ' Non-numeric or missing values give 0. A numeric string such as "3.7" passes
                ' IsNumeric, and CType then rounds it to 4.
                If IsNumeric(gdicPrm.Item("ProKubu")) Then
                    Global_Variable.Program_Kubu = CType(gdicPrm.Item("ProKubu"), Integer)
                Else
                    Global_Variable.Program_Kubu = 0
                End If
            Else
                Global_Variable.Program_Kubu = 0
            End If
            ' This path shows no UI. It loads the parameter center settings and may set tire wear
            ' carry-over on the nested package view model. It returns only the package part,
            ' serialized back into "Data".
            If gdicPrm.ContainsKey("mode") AndAlso gdicPrm.Item("mode") = "設定初回更新" Then
                Dim vm As New ViewModel_パラメータセンタ設定一覧()
                Try
                    vm.Loadパラメータセンタ設定(data)
                    If gdicPrm.ContainsKey("タイヤ損耗費引継") AndAlso
                                gdicPrm.Item("タイヤ損耗費引継") = "あり" Then
                        Dim vm_施工パッケージ設定 = vm.ViewModel_施工パッケージ設定
                        If vm_施工パッケージ設定 IsNot Nothing Then
                            vm_施工パッケージ設定.Setタイヤ損耗費引継ぎ(True)
                        End If
                    End If
                    ' Only the construction package portion is serialized here, not the whole
                    ' parameter center settings.
                    data = vm.Get施工パッケージ設定値SaveValue()

                    If Not gdicPrm.ContainsKey("Data") Then
                        gdicPrm.Add("Data", data)
                    Else
                        gdicPrm.Item("Data") = data
                    End If
                    Return True
                Catch ex As Exception
                    Beep()
                    Dim fileLogger As SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkLog.SKFileLog)
                    If fileLogger IsNot Nothing Then
                        fileLogger.Append(ex.ToString(), System.Diagnostics.EventLogEntryType.Error, 0)
                    End If
                    Return False
                End Try
            ElseIf gdicPrm.ContainsKey("mode") AndAlso gdicPrm.Item("mode") = "施工パッケージ設定初回更新" Then
                Dim vm As New ViewModel_施工パッケージ設定()
                Try
                    ' The template collection is built before the saved data is loaded, so the
                    ' load runs against that collection.
                    vm.Creat施工パッケージ設定テンプレートCollection()
                    vm.Load施工パッケージ設定(data)
                    If gdicPrm.ContainsKey("タイヤ損耗費引継") AndAlso
                                gdicPrm.Item("タイヤ損耗費引継") = "あり" Then
                        vm.Setタイヤ損耗費引継ぎ(True)
                    End If
                    data = vm.Get施工パッケージ設定値SaveValue()

                    If Not gdicPrm.ContainsKey("Data") Then
                        gdicPrm.Add("Data", data)
                    Else
                        gdicPrm.Item("Data") = data
                    End If
                    Return True
                Catch ex As Exception
                    Beep()
                    Dim fileLogger As SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkLog.SKFileLog)
                    If fileLogger IsNot Nothing Then
                        fileLogger.Append(ex.ToString(), System.Diagnostics.EventLogEntryType.Error, 0)
                    End If
                    Return False
                End Try
            ElseIf gdicPrm.ContainsKey("mode") AndAlso gdicPrm.Item("mode") = "パラメータセンタ設定変換" Then
                Try
                    Dim vm = New ViewModel_パラメータセンタ設定一覧()
                    vm.Loadパラメータセンタ設定(data)
                    Dim sekoPackage As String
                    If Not gdicPrm.ContainsKey("施工パッケージ設定") Then
                        sekoPackage = ""
                    Else
                        sekoPackage = CType(gdicPrm.Item("施工パッケージ設定"), String)
                    End If

                    If Not String.IsNullOrWhiteSpace(sekoPackage) Then
                        vm.ViewModel_施工パッケージ設定.Load施工パッケージ設定(sekoPackage)
                    End If
                    data = vm.Get施工パッケージ設定値SaveValue()

                    If Not gdicPrm.ContainsKey("Data") Then
                        gdicPrm.Add("Data", data)
                    Else
                        gdicPrm.Item("Data") = data
                    End If
                    Return True
                Catch ex As Exception
                    Beep()
                    Dim fileLogger As SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkLog.SKFileLog)
                    If fileLogger IsNot Nothing Then
                        fileLogger.Append(ex.ToString(), System.Diagnostics.EventLogEntryType.Error, 0)
                    End If
                    Return False
                End Try
            ElseIf gdicPrm.ContainsKey("mode") AndAlso gdicPrm.Item("mode") = "パラメータセンタ設定表示" Then
                Dim kihon_View_パラメータセンタ設定 As Kihon_View_パラメータセンタ設定

                If gdicPrm.ContainsKey("レベル") Then
                    ' The four listed levels pass straight to the dialog. For any other level, the
                    ' dialog opens at "明細" only when "対象" is "明細". For example, "レベル" = "積算" with
                    ' "対象" = "明細" opens the 明細 level; without "対象" it uses the default
                    ' constructor.
                    Select Case gdicPrm.Item("レベル")
                        Case "システム", "明細", "経費区分", "発注者"
                            kihon_View_パラメータセンタ設定 = New Kihon_View_パラメータセンタ設定(data, CType(gdicPrm.Item("レベル"), String))
                        Case Else
                            If gdicPrm.ContainsKey("対象") AndAlso gdicPrm.Item("対象") = "明細" Then
                                kihon_View_パラメータセンタ設定 = New Kihon_View_パラメータセンタ設定(data, "明細")
                            Else
                                kihon_View_パラメータセンタ設定 = New Kihon_View_パラメータセンタ設定(data)
                            End If
                    End Select
                Else
                    kihon_View_パラメータセンタ設定 = New Kihon_View_パラメータセンタ設定(data)
                End If

                Dim hResult As Boolean? = kihon_View_パラメータセンタ設定.ShowDialog()
                ' ShowDialog returns Boolean?. A result of Nothing or False makes the If false, so
                ' "Data" keeps its input value and the method returns False.
                If hResult Then
                    data = kihon_View_パラメータセンタ設定.パラメータセンタ設定値
                    If Not gdicPrm.ContainsKey("Data") Then
                        gdicPrm.Add("Data", data)
                    Else
                        gdicPrm.Item("Data") = data
                    End If
                    Return True
                Else
                    Return False
                End If
            End If

            ' This is the fallback when "mode" is absent or matches none of the branches above.
            ' The tire wear carry-over flag is passed to the dialog instead of being set on a view
            ' model.
            Dim kihon_View_SekoPackageSettei As Kihon_View_SekoPackageSettei
            If gdicPrm.ContainsKey("タイヤ損耗費引継") AndAlso
                 gdicPrm.Item("タイヤ損耗費引継") = "あり" Then
                kihon_View_SekoPackageSettei = New Kihon_View_SekoPackageSettei(data, True)
            Else
                kihon_View_SekoPackageSettei = New Kihon_View_SekoPackageSettei(data)
            End If

            Dim vResult As Boolean? = kihon_View_SekoPackageSettei.ShowDialog()
            If vResult Then
                data = kihon_View_SekoPackageSettei.施工パッケージ設定

                If Not gdicPrm.ContainsKey("Data") Then
                    gdicPrm.Add("Data", data)
                Else
                    gdicPrm.Item("Data") = data
                End If
                Return True
            Else
                Return False
            End If
        Catch ex As System.Exception
            ' This handler catches failures from setup, from the dialog paths and from the
            ' fallback path. It reports only ex.Message, adding or overwriting "errormessage", and
            ' returns False.
            If gdicPrm.ContainsKey("errormessage") Then
                gdicPrm.Item("errormessage") = ex.Message
            Else
                gdicPrm.Add("errormessage", ex.Message)
            End If
            Return False
        End Try
    End Function

    ''' <param name="strKenCode">都道府県コード</param>
    Private Function Check県単価権限(ByVal strKenCode As String, intKengenKaishi As Integer) As Boolean
        Dim hResult As Boolean = False
        Dim nonFukugyoList As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
        Try
            If nonFukugyoList IsNot Nothing Then
                For Each code In nonFukugyoList.KisoTan
                    ' Codes that are not exactly 13 characters are skipped. This guarantees that
                    ' Substring(8, 2) below stays in range.
                    If code.Length <> 13 Then Continue For
                    If code = "9999999999999" Then
                        hResult = True
                        Exit For
                    Else
                        Dim kaisiDate As Integer
                        ' The first six characters must parse as an integer of at least
                        ' intKengenKaishi. For example, 100000 is skipped when intKengenKaishi is
                        ' 100001.
                        If Integer.TryParse(code.Substring(0, 6), kaisiDate) Then
                            If kaisiDate < intKengenKaishi Then Continue For
                            Dim kenCode As String
                            ' Characters at positions 8 and 9 are the prefecture part; for
                            ' "1234567890123" this yields "90". The first match stops the scan.
                            kenCode = code.Substring(8, 2)
                            If kenCode = strKenCode Then
                                hResult = True
                                Exit For
                            End If
                        End If

                    End If
                Next
            End If
        Catch ex As Exception
            Beep()
            Dim fileLogger As SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkLog.SKFileLog)
            If fileLogger IsNot Nothing Then
                fileLogger.Append(ex.Message, System.Diagnostics.EventLogEntryType.Error, 0)
            End If
            Return False
        End Try
        Return hResult
    End Function
    Public Function Getパラメータセンタ設定値優先(
                                            ByVal 項目種類 As String,
                                            ByVal 名称_ID As String,
                                            Optional ByVal prmCenterシステム As String = Nothing,
                                            Optional ByVal prmCenter発注者 As String = Nothing,
                                            Optional ByVal prmCenter積算 As String = Nothing,
                                            Optional ByVal prmCenter明細 As String = Nothing
                                            ) As String
        ' Builds a request for Show_Kihon in priority-lookup mode. Level settings that are Nothing
        ' are left out of the dictionary, not added with a Nothing value.
        Dim 検索キー = New System.Collections.Generic.Dictionary(Of String, Object)
        検索キー.Add("モード", "パラメータセンタ設定値優先取得")
        If Not IsNothing(prmCenterシステム) Then
            検索キー.Add("設定_システム", prmCenterシステム)
        End If
        If Not IsNothing(prmCenter発注者) Then
            検索キー.Add("設定_発注者", prmCenter発注者)
        End If
        If Not IsNothing(prmCenter積算) Then
            検索キー.Add("設定_積算", prmCenter積算)
        End If
        If Not IsNothing(prmCenter明細) Then
            検索キー.Add("設定_明細", prmCenter明細)
        End If
        検索キー.Add("種類", 項目種類)
        検索キー.Add("設定項目名", 名称_ID)

        Dim 設定値 As Object = Nothing
        ' The result comes back through the same dictionary under "設定値". If Show_Kihon returns
        ' False or the key is absent, the function returns Nothing.
        If Show_Kihon(検索キー) Then
            If 検索キー.ContainsKey("設定値") Then
                設定値 = 検索キー.Item("設定値")
            End If
        End If
        ' With Option Strict Off, CType converts a non-string result late-bound, and Nothing stays
        ' Nothing.
        Getパラメータセンタ設定値優先 = CType(設定値, String)
    End Function

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' The disposing branch releases nothing. The flag is set even on a repeated call, so a
        ' second call has no further effect.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        ' Suppressing finalization means the runtime will not call a finalizer for this instance
        ' after an explicit Dispose.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace

' Part of the VB6_Kihon class: it starts the automatic parameter maintenance view model, decides
' whether a mode calls for a GC collect, lazily builds and caches the client combobox view model,
' checks whether the document ID and data path match the previous ones, and reads or writes single
' entries inside serialized dictionary strings. The serialized-string helpers all use
' SkClasses.Common.Dictionary with mode 0. They first rebuild a Dictionary(Of String, Object) from
' the string, then read or change it, and the setters serialize it back. Errors are logged to the
' "filelog" object in Application.Current.Properties and become False, Nothing or the current
' string instead of being thrown.
Imports H2.Common
Imports SkClasses.Common.SkConvertUtil
Imports SkClasses.Common.SkStrUtil
Imports SkClasses.Common.SkLogUtil


Namespace H2.Sekisan

    Partial Public Class VB6_Kihon
        Implements IDisposable



#Region "設計書切り換え根拠Id(直近の)"

#End Region

#Region "メソッド"

#Region "IN_JidouPrmHosyu"
        '************************************************************************************************
        '* 機能　：自動パラメータ保守を開始します
        '*
        '* 引数　：[I/O]strText = 設計基本仮通番Textを渡します。
        '*
        '* 戻値　：Boolean True:成功、False:失敗
        '************************************************************************************************
        Private Function IN_JidouPrmHosyu_Kaishi(ByRef strText As String) As Boolean
            ' The log is looked up before the Try so the Catch can use it; if no SKFileLog is
            ' registered, TryCast gives Nothing and a failure only shows as the False result.
            Dim log = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
            Try
                ' A new view model is created on every call and nothing is cached here; kaishi's
                ' result is returned as is.
                Return New IN_JidouPrmHosyu.H2_IN_ViewModel().kaishi(strText)

            Catch ex As Exception
                If log IsNot Nothing Then
                    log.Append(ex.ToString(), System.Diagnostics.EventLogEntryType.Error)
                End If
                Return False
            End Try
        End Function

#End Region

#Region "ReleaseMemory_GcCollect_実行判定"
        ''' <summary>
        ''' ReleaseMemoryのGcCollectを実行するか判定する
        ''' </summary>
        Private Function ReleaseMemory_GcCollect_実行判定(ByVal モード As String) As Boolean
            ' The listed modes must match exactly; any other mode falls through to the substring
            ' test below, so "入力画面" gives True while "参照" gives False.
            Select Case モード
                Case "新規", "変更", "HK_Web起動"
                    Return True

                Case Else

            End Select

            If モード.Contains("画面") Then
                Return True
            End If

            Return False

        End Function
#End Region

#Region "H2_KihonView_Select_View_ComboBox_Haccyuusya_ViewModel"
        ''' <summary>
        '''「発注者の選択リストを準備する」
        ''' </summary>
        Private ReadOnly Property H2_KihonView_Select_View_ComboBox_Haccyuusya_ViewModel() As Boolean
            Get
                Try
                    ' WPF controls must be created on the dispatcher thread, so an off-thread call
                    ' returns False and builds nothing.
                    If System.Windows.Application.Current.Dispatcher.CheckAccess() = False Then
                        Return False
                    End If
                    ' Only the first successful call builds the list; later calls find the cached
                    ' view model and return True at once.
                    If Me._H2_KihonView_Select_View_ComboBox_Haccyuusya_ViewModel Is Nothing Then
                        Dim view As New H2.Select.Select_View_ComboBox
                        ' A Haccyuusya view model is only assigned when the new view does not
                        ' already supply one.
                        If view.ViewModel Is Nothing Then
                            view.ViewModel = New H2.Select.Select_ViewModel_Haccyuusya
                        End If

                        ' Items are loaded before the view model is cached, so if loading throws,
                        ' the field stays Nothing and the next call tries again.
                        view.getItemsSource()
                        Me._H2_KihonView_Select_View_ComboBox_Haccyuusya_ViewModel = view.ViewModel
                    End If
                Catch ex As Exception

                    ' The exception is swallowed without logging; callers only see False.
                    Return False
                End Try
                Return True
            End Get
        End Property

#End Region

#Region "設計書の切り替え？"
        ''' <summary>
        ''' 設計書の切り替え？
        ''' </summary>
        Private Function getBln設計書の切り替え(ByVal gdicPrm As Dictionary(Of String, Object)) As Boolean
            Dim sk As New SkClasses.Common.Dictionary
            ' True only when both the stored ID matches the trimmed "sekkeisyono" entry (default
            ' 0) and the previous data path equals the "data" entry (default ""). For example, a
            ' stored ID "123" with entry " 123 " and the same path gives True. Because And does
            ' not short-circuit, both lookups always run.
            If _設計書ID = Trim(sk.ValueGet(gdicPrm, "sekkeisyono", 0)) _
          And
          Me._前回DataPath = sk.ValueGet(gdicPrm, "data", "") Then
                Return True
            End If
            Return False
        End Function
#End Region

#Region "データ検索(派生)"
        ''' <summary>
        ''' Returns "" when the key is missing or holds Nothing, a nested dictionary re-serialized
        ''' to a string, a copy of a string value, or ToString of any other value.
        ''' </summary>
        Public Function Get_dicserializeValue(ByVal strPrm As String, ByVal strKey As String) As String
            Dim sk As New SkClasses.Common.Dictionary
            Dim gdicPrm = New Dictionary(Of String, Object)
            Try
                If sk.dicserializeReverce(0, gdicPrm, strPrm) = True Then
                    If gdicPrm.ContainsKey(strKey) Then
                        If gdicPrm(strKey) Is Nothing Then
                            Return ""
                        ElseIf TypeOf (gdicPrm(strKey)) Is Dictionary(Of String, Object) Then
                            Dim temp As String = ""
                            ' A nested dictionary is returned in the same serialized form, so
                            ' Set_dicserializeValue can turn it back into a dictionary; if
                            ' serializing fails, "" is returned.
                            If sk.dicserialize(0, gdicPrm(strKey), temp) = False Then
                                Return ""
                            End If
                            Return temp
                        ElseIf TypeOf (gdicPrm(strKey)) Is String Then
                            ' String.Copy returns a separate string instance rather than the one
                            ' held in the dictionary.
                            Return String.Copy(gdicPrm(strKey))
                        Else
                            Return gdicPrm(strKey).ToString
                        End If
                    Else
                        Return ""
                    End If
                Else
                    ' A failed restore is raised so that it goes through the shared logging in the
                    ' Catch.
                    Throw New Exception("データの復元処理に失敗しました。")
                End If

            Catch ex As Exception
                ' The Catch has no Return, so after an error the function returns Nothing; callers
                ' can tell this apart from "" for a missing or null key.
                Beep()
                ' The log is kept in the Application's properties: one is made on a host's first call.
                ApplicationSub.VB6_Application_Create()
                Dim logh = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
                If logh IsNot Nothing Then
                    Call logh.Append(ex.ToString(), System.Diagnostics.EventLogEntryType.Error)
                End If
            Finally
                ' Finally runs after the return value has been evaluated, so clearing the
                ' dictionary does not affect the returned string.
                gdicPrm.Clear()
                gdicPrm = Nothing
                sk = Nothing
            End Try
        End Function
#End Region

#Region "データ更新(派生)"
        ''' <summary>
        ''' Sets strKey in the serialized string strPrm to strValue and returns the re-serialized
        ''' string.
        ''' </summary>
        Public Function Set_dicserializeValue(ByVal strPrm As String, ByVal strKey As String, ByVal strValue As String) As String
            Dim sk As New SkClasses.Common.Dictionary
            Dim gdicPrm = New Dictionary(Of String, Object)

            Try
                If sk.dicserializeReverce(0, gdicPrm, strPrm) = True Then
                    If gdicPrm.ContainsKey(strKey) Then
                        If gdicPrm(strKey) Is Nothing Then
                            ' An entry holding Nothing stays Nothing when strValue is empty.
                            If String.IsNullOrEmpty(strValue) = False Then
                                gdicPrm(strKey) = strValue
                            End If
                        ElseIf TypeOf (gdicPrm(strKey)) Is Dictionary(Of String, Object) Then
                            Dim _dic = New Dictionary(Of String, Object)
                            ' strValue is stored as a nested dictionary only if it parses into at
                            ' least one entry; otherwise the raw string replaces the old
                            ' dictionary. This keeps values read by Get_dicserializeValue
                            ' structured when they are written back.
                            If sk.dicserializeReverce(0, _dic, strValue) AndAlso
                               _dic IsNot Nothing AndAlso _dic.Count > 0 Then
                                gdicPrm(strKey) = _dic
                            Else
                                gdicPrm(strKey) = strValue
                            End If
                        Else
                            gdicPrm(strKey) = strValue
                        End If
                    Else
                        ' A missing key is added with the same rule: a parsed, non-empty
                        ' dictionary if possible, otherwise the plain string.
                        Dim _dic = New Dictionary(Of String, Object)
                        If sk.dicserializeReverce(0, _dic, strValue) AndAlso
                           _dic IsNot Nothing AndAlso _dic.Count > 0 Then
                            gdicPrm.Add(strKey, _dic)
                        Else
                            gdicPrm.Add(strKey, strValue)
                        End If

                    End If
                Else
                    Throw New Exception("データの復元処理に失敗しました。")
                End If
                ' The updated dictionary is serialized back into strPrm, which is what the
                ' function returns.
                If sk.dicserialize(0, gdicPrm, strPrm) = False Then
                    Throw New Exception("データの変換処理に失敗しました。")
                End If
            Catch ex As Exception
                Beep()
                ' The log is kept in the Application's properties: one is made on a host's first call.
                ApplicationSub.VB6_Application_Create()
                Dim logh = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
                If logh IsNot Nothing Then
                    Call logh.Append(ex.ToString(), System.Diagnostics.EventLogEntryType.Error)
                End If
            Finally
                gdicPrm.Clear()
                gdicPrm = Nothing
                sk = Nothing
            End Try
            ' After an error is logged, strPrm is returned as it then stands; nothing is thrown.
            Return strPrm
        End Function
        ''' <summary>
        ''' Sets strKey2 inside the nested dictionary stored under strKey, creating that dictionary
        ''' if needed; strValue is parsed under the same rule as the three-argument overload.
        ''' </summary>
        Public Function Set_dicserializeValue(ByVal strPrm As String, ByVal strKey As String, ByVal strKey2 As String, ByVal strValue As String) As String
            Dim sk As New SkClasses.Common.Dictionary
            Dim gdicPrm = New Dictionary(Of String, Object)


            Try
                If sk.dicserializeReverce(0, gdicPrm, strPrm) = True Then
                    If gdicPrm.ContainsKey(strKey) Then
                        If gdicPrm(strKey) Is Nothing = False _
                           AndAlso TypeOf (gdicPrm(strKey)) Is Dictionary(Of String, Object) Then
                            Dim _dic = New Dictionary(Of String, Object)
                            ' _val is the same object held in gdicPrm, so the changes below take
                            ' effect without assigning it back.
                            Dim _val As Dictionary(Of String, Object) = gdicPrm(strKey)
                            If sk.dicserializeReverce(0, _dic, strValue) AndAlso
                               _dic IsNot Nothing AndAlso _dic.Count > 0 Then
                                If _val.ContainsKey(strKey2) Then
                                    _val(strKey2) = _dic
                                Else
                                    _val.Add(strKey2, _dic)
                                End If
                            Else
                                If _val.ContainsKey(strKey2) Then
                                    _val(strKey2) = strValue
                                Else
                                    _val.Add(strKey2, strValue)
                                End If
                            End If
                        Else
                            ' A strKey entry that is Nothing or not a dictionary is replaced by a
                            ' new dictionary holding only strKey2; its old value is dropped.
                            Dim _val As New Dictionary(Of String, Object)
                            Dim _dic = New Dictionary(Of String, Object)
                            If sk.dicserializeReverce(0, _dic, strValue) AndAlso
                               _dic IsNot Nothing AndAlso _dic.Count > 0 Then
                                _val.Add(strKey2, _dic)
                            Else
                                _val.Add(strKey2, strValue)
                            End If
                            gdicPrm(strKey) = _val
                        End If
                    Else
                        ' When strKey is absent, a new one-entry dictionary is added under it.
                        Dim _val As New Dictionary(Of String, Object)
                        Dim _dic = New Dictionary(Of String, Object)
                        If sk.dicserializeReverce(0, _dic, strValue) AndAlso
                           _dic IsNot Nothing AndAlso _dic.Count > 0 Then
                            _val.Add(strKey2, _dic)
                        Else
                            _val.Add(strKey2, strValue)
                        End If
                        gdicPrm.Add(strKey, _val)
                    End If
                Else
                    Throw New Exception("データの復元処理に失敗しました。")
                End If
                ' Only the outer dictionary is serialized; the nested changes go with it because
                ' they sit inside it.
                If sk.dicserialize(0, gdicPrm, strPrm) = False Then
                    Throw New Exception("データの変換処理に失敗しました。")
                End If
            Catch ex As Exception
                Beep()
                ' The log is kept in the Application's properties: one is made on a host's first call.
                ApplicationSub.VB6_Application_Create()
                Dim logh = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
                If logh IsNot Nothing Then
                    Call logh.Append(ex.ToString(), System.Diagnostics.EventLogEntryType.Error)
                End If
            Finally
                ' Only the outer dictionary is cleared; the nested dictionaries are simply let go
                ' along with it.
                gdicPrm.Clear()
                gdicPrm = Nothing
                sk = Nothing
            End Try
            Return strPrm
        End Function
#End Region


#End Region
    End Class

End Namespace

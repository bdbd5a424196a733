' Compares serialized settings strings to decide whether the package settings have really changed,
' and writes them back to the 計算設定 detail row only when they have. The class holds one
' ViewModel_施工パッケージ設定 per settings group, and each group has a read-only Visibility derived from
' Global_Variable.Program_Mode and from how many rows the group holds. Update施工P設定 rebuilds the
' serialized value, checks it against _Original施工P設定, and passes the change test through
' Checkパラメータセンタ設定比較Sub before it assigns 設定値. The find logic steps through the calculation
' settings tree, then through the parameter-center results and the rounding list. It keeps its
' position in instance indexes (_検索Index, _検索完了Index, _KensakuRow and the 端数処理 pair), so each call
' resumes after the previous hit.
Imports SkClasses
Imports SkClasses.WPF.Collections
Imports SkClasses.WPF.UndoRedo

Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.ViewModel

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements System.ComponentModel.INotifyPropertyChanged, IDisposable

#Region "Find"

#End Region

#Region "１－２－２．機能設定"
    ''' <summary>
    ''' Baseline serialized package settings that Update施工P設定 compares the rebuilt value against. A
    ''' row is rewritten only when the new value differs from this baseline both as text and by
    ''' Checkパラメータセンタ設定比較Sub.
    ''' </summary>
    Private _Original施工P設定 As String

    ''' <summary>
    ''' Reports whether two serialized parameter strings differ in a way that matters. Identical
    ''' text returns False at once. Otherwise both strings are parsed into dictionaries, and every
    ''' key of either side is checked, with Nothing and "" treated as the same empty value. When
    ''' both sides hold a value for a top-level key, the two values are compared one level down by
    ''' the dictionary overload. The first difference returns True, and any exception during parsing
    ''' or comparison yields False.
    ''' </summary>
    Protected Function Checkパラメータセンタ設定比較(strPrmOld As String, strPrmNew As String) As Boolean
        Dim blnResult As Boolean = False
        Try
            If strPrmNew = strPrmOld Then
                Return False
            End If
            Dim dic As New SkClasses.Common.Dictionary
            Dim dicNew As New Dictionary(Of String, Object)
            Dim dicOld As New Dictionary(Of String, Object)
            dic.dicserializeReverce(0, dicOld, strPrmOld)
            dic.dicserializeReverce(0, dicNew, strPrmNew)
            Dim dicSubOld As Dictionary(Of String, Object)
            Dim dicSubNew As Dictionary(Of String, Object)
            ' The union visits keys that are present on only one side, and ToArray fixes the key
            ' set before the loop starts.
            For Each strKey As String In dicNew.Keys.Union(dicOld.Keys).ToArray
                If dicNew.ContainsKey(strKey) Then
                    If dicOld.ContainsKey(strKey) Then
                        ' An empty new value counts as a change only when the old side carries a
                        ' value; two empty values count as equal.
                        If dicNew(strKey) Is Nothing OrElse (TypeOf dicNew(strKey) Is String AndAlso dicNew(strKey) = "") Then
                            If dicOld(strKey) Is Nothing OrElse (TypeOf dicOld(strKey) Is String AndAlso dicOld(strKey) = "") Then
                                Continue For
                            End If
                            blnResult = True
                            Return blnResult
                        End If
                        ' A new value paired with an empty old value, e.g. old "" and new a nested
                        ' dictionary, is a change.
                        If dicOld(strKey) Is Nothing OrElse (TypeOf dicOld(strKey) Is String AndAlso dicOld(strKey) = "") Then
                            blnResult = True
                            Return blnResult
                        End If
                        ' Both values are non-empty here and are taken as nested dictionaries, so
                        ' they are compared key by key with the rules of the dictionary overload.
                        dicSubNew = TryCast(dicNew(strKey), Dictionary(Of String, Object))
                        dicSubOld = TryCast(dicOld(strKey), Dictionary(Of String, Object))
                        If Checkパラメータセンタ設定比較Sub(dicSubOld, dicSubNew) = True Then
                            blnResult = True
                            Return blnResult
                        End If
                    Else
                        ' For a key that is only in the new string, an empty value is ignored, so
                        ' adding a blank key is not a change.
                        If dicNew(strKey) Is Nothing OrElse (TypeOf dicNew(strKey) Is String AndAlso dicNew(strKey) = "") Then
                            Continue For
                        End If
                        blnResult = True
                        Return blnResult
                    End If
                Else
                    ' For a key that is only in the old string, dropping it counts as a change
                    ' only when the old value was non-empty.
                    If dicOld.ContainsKey(strKey) AndAlso dicOld(strKey) Is Nothing = False Then
                        If (TypeOf dicOld(strKey) Is String AndAlso dicOld(strKey) = "") = False Then
                            blnResult = True
                            Return blnResult
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' A parsing or comparison failure reports no change, so callers write nothing on
            ' error.
            blnResult = False
        End Try
        Return blnResult
    End Function

    ''' <summary>
    ''' Compares two flat dictionaries key by key and returns True at the first meaningful
    ''' difference. Keys ending in "_ver" follow a looser rule: two non-empty values count as equal
    ''' even when they differ, so old "1" and new "2" is no change. Other keys must hold equal
    ''' values when both sides have them. A key present on only one side matters only according to
    ''' whether its value is empty.
    ''' </summary>
    Protected Function Checkパラメータセンタ設定比較Sub(dicPrmOld As Dictionary(Of String, Object), dicPrmNew As Dictionary(Of String, Object)) As Boolean
        Dim blnResult As Boolean = False
        For Each strKey As String In dicPrmNew.Keys.Union(dicPrmOld.Keys).ToArray
            If strKey.EndsWith("_ver") Then
                If dicPrmOld.ContainsKey(strKey) Then
                    If dicPrmNew.ContainsKey(strKey) Then
                        ' Equal values pass, and so do any two non-empty versions. Old "" with new
                        ' "3", or old "3" with new "", falls through to return True.
                        If dicPrmOld(strKey) = dicPrmNew(strKey) OrElse (String.IsNullOrEmpty(CStr(dicPrmOld(strKey))) = False AndAlso String.IsNullOrEmpty(CStr(dicPrmNew(strKey))) = False) Then
                            Continue For
                        End If
                        blnResult = True
                        Return blnResult
                    End If
                    ' The version key exists only in the old dictionary. A non-empty old version
                    ' counts as no change, and an empty one is reported as a change.
                    If String.IsNullOrEmpty(CStr(dicPrmOld(strKey))) = False Then
                        Continue For
                    End If
                    blnResult = True
                    Return blnResult
                End If
                ' The version key exists only in the new dictionary. A non-empty new version
                ' passes, and an empty one is reported as a change.
                If dicPrmNew.ContainsKey(strKey) = False OrElse String.IsNullOrEmpty(CStr(dicPrmNew(strKey))) = False Then
                    Continue For
                End If
                blnResult = True
                Return blnResult
            End If

            ' Ordinary keys present on both sides are compared with late-bound =, so any
            ' difference, e.g. "0" against "1", is a change.
            If dicPrmOld.ContainsKey(strKey) Then
                If dicPrmNew.ContainsKey(strKey) Then
                    If dicPrmOld(strKey) = dicPrmNew(strKey) Then
                        Continue For
                    End If
                    blnResult = True
                    Return blnResult
                End If
                ' Removing a key whose old value was empty is not a change.
                If String.IsNullOrEmpty(CStr(dicPrmOld(strKey))) Then
                    Continue For
                End If
                blnResult = True
                Return blnResult
            End If
            ' Adding a key is a change only when its new value is non-empty.
            If dicPrmNew.ContainsKey(strKey) AndAlso String.IsNullOrEmpty(CStr(dicPrmNew(strKey))) = False Then
                blnResult = True
                Return blnResult
            End If
        Next
        Return blnResult
    End Function

    ''' <summary>
    ''' Parses both strings and hands the top-level dictionaries directly to the dictionary
    ''' overload, without the per-key unwrapping that Checkパラメータセンタ設定比較 does. Equal text returns
    ''' False. An exception is logged through myFilelog, and the default False is returned.
    ''' </summary>
    Protected Function Checkパラメータセンタ設定比較Sub(strPrmOld As String, strPrmNew As String) As Boolean
        ' This stays at the Boolean default of False, so the Catch path reports no change.
        Dim blnResult As Boolean
        Try
            If strPrmNew = strPrmOld Then
                Return False
            End If
            Dim dic As New SkClasses.Common.Dictionary
            Dim dicOld As Dictionary(Of String, Object)
            Dim dicNew As New Dictionary(Of String, Object)
            dicOld = New Dictionary(Of String, Object)
            dic.dicserializeReverce(0, dicOld, strPrmOld)
            dic.dicserializeReverce(0, dicNew, strPrmNew)
            blnResult = Checkパラメータセンタ設定比較Sub(dicOld, dicNew)
        Catch ex As Exception
            myFilelog.Append(ex.Message, EventLogEntryType.Error, 1)
        End Try
        Return blnResult
    End Function

    ''' <summary>
    ''' Visible only when Global_Variable exists, Program_Mode is 1 and the group's view model holds
    ''' at least one row; every other case collapses the group. The sibling Visibility properties
    ''' below follow the same rule unless noted.
    ''' </summary>
    Public ReadOnly Property 積み上げ設定Visibilty As System.Windows.Visibility
        Get
            If Global_Variable Is Nothing = False AndAlso Global_Variable.Program_Mode = 1 Then

                If ViewModel_積み上げ設定 Is Nothing = False AndAlso ViewModel_積み上げ設定.施工パッケージ設定Collection.Count > 0 Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If
            End If
            Return System.Windows.Visibility.Collapsed
        End Get
    End Property

    Private _ViewModel_自動計上設定 As ViewModel_施工パッケージ設定
    Public Property ViewModel_自動計上設定 As ViewModel_施工パッケージ設定
        Get
            Return _ViewModel_自動計上設定
        End Get
        Set(value As ViewModel_施工パッケージ設定)
            _ViewModel_自動計上設定 = value
        End Set
    End Property

    Public ReadOnly Property 自動計上設定Visibilty As System.Windows.Visibility
        Get
            If Global_Variable Is Nothing = False AndAlso Global_Variable.Program_Mode = 1 Then

                If ViewModel_自動計上設定 Is Nothing = False AndAlso ViewModel_自動計上設定.施工パッケージ設定Collection.Count > 0 Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If
            End If
            Return System.Windows.Visibility.Collapsed
        End Get
    End Property

    Private _ViewModel_設計書明細自動判定設定 As ViewModel_施工パッケージ設定
    Public Property ViewModel_設計書明細自動判定設定 As ViewModel_施工パッケージ設定
        Get
            Return _ViewModel_設計書明細自動判定設定
        End Get
        Set(value As ViewModel_施工パッケージ設定)
            _ViewModel_設計書明細自動判定設定 = value
        End Set
    End Property

    Public ReadOnly Property 設計書明細自動判定設定Visibilty As System.Windows.Visibility
        Get
            If Global_Variable Is Nothing = False AndAlso Global_Variable.Program_Mode = 1 Then

                If ViewModel_設計書明細自動判定設定 Is Nothing = False AndAlso ViewModel_設計書明細自動判定設定.施工パッケージ設定Collection.Count > 0 Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If
            End If
            Return System.Windows.Visibility.Collapsed
        End Get
    End Property

    Private _ViewModel_基礎単価検索機能設定 As ViewModel_施工パッケージ設定
    Public Property ViewModel_基礎単価検索機能設定 As ViewModel_施工パッケージ設定
        Get
            Return _ViewModel_基礎単価検索機能設定
        End Get
        Set(value As ViewModel_施工パッケージ設定)
            _ViewModel_基礎単価検索機能設定 = value
        End Set
    End Property

    ''' <summary>
    ''' In Program_Mode 1 the group shows when it has any rows. In other modes it shows only when
    ''' Get表示設定CountFor設定レベル finds entries for the current Program_Kubu at level 2. A missing
    ''' Global_Variable reaches the second branch and collapses.
    ''' </summary>
    Public ReadOnly Property 基礎単価検索機能設定Visibilty As System.Windows.Visibility
        Get
            If Global_Variable Is Nothing = False AndAlso Global_Variable.Program_Mode = 1 Then

                If ViewModel_基礎単価検索機能設定 Is Nothing = False AndAlso ViewModel_基礎単価検索機能設定.施工パッケージ設定Collection.Count > 0 Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If
            Else
                If Global_Variable Is Nothing = False AndAlso ViewModel_基礎単価検索機能設定 Is Nothing = False AndAlso ViewModel_基礎単価検索機能設定.Get表示設定CountFor設定レベル(Global_Variable.Program_Kubu, 2) > 0 Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If
            End If
        End Get
    End Property

    Private _ViewModel_設計書比較設定 As ViewModel_施工パッケージ設定
    Public Property ViewModel_設計書比較設定 As ViewModel_施工パッケージ設定
        Get
            Return _ViewModel_設計書比較設定
        End Get
        Set(value As ViewModel_施工パッケージ設定)
            _ViewModel_設計書比較設定 = value
        End Set
    End Property

    Public ReadOnly Property 設計書比較設定Visibilty As System.Windows.Visibility
        Get
            If Global_Variable Is Nothing = False AndAlso Global_Variable.Program_Mode = 1 Then

                If ViewModel_設計書比較設定 Is Nothing = False AndAlso ViewModel_設計書比較設定.施工パッケージ設定Collection.Count > 0 Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If
            End If
            Return System.Windows.Visibility.Collapsed
        End Get
    End Property

    ''' <summary>
    ''' This field is Protected, unlike its sibling backing fields, so other parts of the class
    ''' hierarchy can read the view model without going through the property setter and its handler
    ''' wiring.
    ''' </summary>
    Protected _ViewModel_直工機能設定 As ViewModel_施工パッケージ設定
    Private WithEvents _Settei明細種別名称 As Row_Settei_Base
    ''' <summary>
    ''' The setter caches the "明細種類リスト" setting row of the assigned view model and attaches
    ''' _Settei明細種別名称_PropertyChanged to that row's PropertyChanged.
    ''' </summary>
    Public Property ViewModel_直工機能設定 As ViewModel_施工パッケージ設定
        Get
            Return _ViewModel_直工機能設定
        End Get
        Set(value As ViewModel_施工パッケージ設定)
            _ViewModel_直工機能設定 = value
            If _ViewModel_直工機能設定 Is Nothing = False Then
                ' When Nothing is assigned, the previously cached row stays in _Settei明細種別名称, and
                ' only its handler is removed below.
                _Settei明細種別名称 = _ViewModel_直工機能設定.Get設定("明細種類リスト")
            End If

            If _Settei明細種別名称 Is Nothing = False Then
                ' Removing before adding keeps one AddHandler subscription when the same view
                ' model is assigned again. When Nothing is assigned, the handler stays detached.
                RemoveHandler _Settei明細種別名称.PropertyChanged, AddressOf _Settei明細種別名称_PropertyChanged
                If _ViewModel_直工機能設定 Is Nothing = False Then
                    AddHandler _Settei明細種別名称.PropertyChanged, AddressOf _Settei明細種別名称_PropertyChanged
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property 直工機能設定Visibilty As System.Windows.Visibility
        Get
            If Global_Variable Is Nothing = False AndAlso Global_Variable.Program_Mode = 1 Then

                If ViewModel_直工機能設定 Is Nothing = False AndAlso ViewModel_直工機能設定.施工パッケージ設定Collection.Count > 0 Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If
            End If
            Return System.Windows.Visibility.Collapsed
        End Get
    End Property

    Private _ViewModel_単価表機能設定 As ViewModel_施工パッケージ設定

    Public Property ViewModel_単価表機能設定 As ViewModel_施工パッケージ設定
        Get
            Return _ViewModel_単価表機能設定
        End Get
        Set(value As ViewModel_施工パッケージ設定)
            _ViewModel_単価表機能設定 = value
        End Set
    End Property

    ''' <summary>
    ''' Same two-branch rule as 基礎単価検索機能設定Visibilty: the row count decides in Program_Mode 1, and
    ''' the level-2 display count for Program_Kubu decides otherwise.
    ''' </summary>
    Public ReadOnly Property 単価表機能設定Visibilty As System.Windows.Visibility
        Get
            If Global_Variable Is Nothing = False AndAlso Global_Variable.Program_Mode = 1 Then

                If ViewModel_単価表機能設定 Is Nothing = False AndAlso ViewModel_単価表機能設定.施工パッケージ設定Collection.Count > 0 Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If

            Else
                If Global_Variable Is Nothing = False AndAlso ViewModel_単価表機能設定 Is Nothing = False AndAlso ViewModel_単価表機能設定.Get表示設定CountFor設定レベル(Global_Variable.Program_Kubu, 2) > 0 Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If
            End If
        End Get
    End Property

    Private _ViewModel_印刷等出力機能設定 As ViewModel_施工パッケージ設定
    Public Property ViewModel_印刷等出力機能設定 As ViewModel_施工パッケージ設定
        Get
            Return _ViewModel_印刷等出力機能設定
        End Get
        Set(value As ViewModel_施工パッケージ設定)
            _ViewModel_印刷等出力機能設定 = value
        End Set
    End Property

    ''' <summary>
    ''' Same two-branch rule as 単価表機能設定Visibilty. Here a missing Global_Variable reaches the final
    ''' Collapsed.
    ''' </summary>
    Public ReadOnly Property 印刷等出力機能設定Visibilty As System.Windows.Visibility
        Get
            If Global_Variable Is Nothing = False AndAlso Global_Variable.Program_Mode = 1 Then

                If ViewModel_印刷等出力機能設定 Is Nothing = False AndAlso ViewModel_印刷等出力機能設定.施工パッケージ設定Collection.Count > 0 Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If
            Else
                If Global_Variable Is Nothing = False Then
                    If ViewModel_印刷等出力機能設定 Is Nothing = False AndAlso ViewModel_印刷等出力機能設定.Get表示設定CountFor設定レベル(Global_Variable.Program_Kubu, 2) > 0 Then
                        Return System.Windows.Visibility.Visible
                    Else
                        Return System.Windows.Visibility.Collapsed
                    End If
                End If
            End If
            Return System.Windows.Visibility.Collapsed
        End Get
    End Property

    Private _ViewModel_基礎単価機能設定 As ViewModel_施工パッケージ設定
    Public Property ViewModel_基礎単価機能設定 As ViewModel_施工パッケージ設定
        Get
            Return _ViewModel_基礎単価機能設定
        End Get
        Set(value As ViewModel_施工パッケージ設定)
            _ViewModel_基礎単価機能設定 = value
        End Set
    End Property

    ''' <summary>
    ''' This group ignores Program_Mode. It shows in every mode once Global_Variable exists and the
    ''' view model has rows.
    ''' </summary>
    Public ReadOnly Property 基礎単価機能設定Visibilty As System.Windows.Visibility
        Get
            If Global_Variable Is Nothing = False Then

                If ViewModel_基礎単価機能設定 Is Nothing = False AndAlso ViewModel_基礎単価機能設定.施工パッケージ設定Collection.Count > 0 Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If
            End If
            Return System.Windows.Visibility.Collapsed
        End Get
    End Property

    Private _ViewModel_経費機能設定 As ViewModel_施工パッケージ設定
    Public Property ViewModel_経費機能設定 As ViewModel_施工パッケージ設定
        Get
            Return _ViewModel_経費機能設定
        End Get
        Set(value As ViewModel_施工パッケージ設定)
            _ViewModel_経費機能設定 = value
        End Set
    End Property

    Public ReadOnly Property 経費機能設定Visibilty As System.Windows.Visibility
        Get
            If Global_Variable Is Nothing = False AndAlso Global_Variable.Program_Mode = 1 Then

                If ViewModel_経費機能設定 Is Nothing = False AndAlso ViewModel_経費機能設定.施工パッケージ設定Collection.Count > 0 Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If
            End If
            Return System.Windows.Visibility.Collapsed
        End Get
    End Property

    Private _ViewModel_基本入力設定 As ViewModel_施工パッケージ設定
    Public Property ViewModel_基本入力設定 As ViewModel_施工パッケージ設定
        Get
            Return _ViewModel_基本入力設定
        End Get
        Set(value As ViewModel_施工パッケージ設定)
            _ViewModel_基本入力設定 = value
        End Set
    End Property

    Public ReadOnly Property 基本入力設定Visibilty As System.Windows.Visibility
        Get
            If Global_Variable Is Nothing = False AndAlso Global_Variable.Program_Mode = 1 Then

                If ViewModel_基本入力設定 Is Nothing = False AndAlso ViewModel_基本入力設定.施工パッケージ設定Collection.Count > 0 Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If
            End If
            Return System.Windows.Visibility.Collapsed
        End Get
    End Property

    Private _ViewModel_自動読込設定 As ViewModel_施工パッケージ設定
    Public Property ViewModel_自動読込設定 As ViewModel_施工パッケージ設定
        Get
            Return _ViewModel_自動読込設定
        End Get
        Set(value As ViewModel_施工パッケージ設定)
            _ViewModel_自動読込設定 = value
        End Set
    End Property

    ''' <summary>
    ''' Always Visible, whatever the mode and whether or not ViewModel_自動読込設定 is assigned.
    ''' </summary>
    Public ReadOnly Property 自動読込設定Visibilty As System.Windows.Visibility
        Get
            Return System.Windows.Visibility.Visible
        End Get
    End Property

    Private _ViewModel_テーブルパラメータ As ViewModel_施工パッケージ設定
    Public Property ViewModel_テーブルパラメータ As ViewModel_施工パッケージ設定
        Get
            Return _ViewModel_テーブルパラメータ
        End Get
        Set(value As ViewModel_施工パッケージ設定)
            _ViewModel_テーブルパラメータ = value
        End Set
    End Property

    Public ReadOnly Property テーブルパラメータVisibilty As System.Windows.Visibility
        Get
            If Global_Variable Is Nothing = False AndAlso Global_Variable.Program_Mode = 1 Then

                If ViewModel_テーブルパラメータ Is Nothing = False AndAlso ViewModel_テーブルパラメータ.施工パッケージ設定Collection.Count > 0 Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If
            End If
            Return System.Windows.Visibility.Collapsed
        End Get
    End Property

    Private _ViewModel_システム As ViewModel_施工パッケージ設定
    Public Property ViewModel_システム As ViewModel_施工パッケージ設定
        Get
            Return _ViewModel_システム
        End Get
        Set(value As ViewModel_施工パッケージ設定)
            _ViewModel_システム = value
        End Set
    End Property

    Public ReadOnly Property システムVisibilty As System.Windows.Visibility
        Get
            If Global_Variable Is Nothing = False AndAlso Global_Variable.Program_Mode = 1 Then

                If ViewModel_システム Is Nothing = False AndAlso ViewModel_システム.施工パッケージ設定Collection.Count > 0 Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If
            End If
            Return System.Windows.Visibility.Collapsed
        End Get
    End Property

    Private _ViewModel_T121_船舶船員供用係数 As ViewModel_T121_船舶船員供用係数
    Public Property ViewModel_T121_船舶船員供用係数 As ViewModel_T121_船舶船員供用係数
        Get
            Return _ViewModel_T121_船舶船員供用係数
        End Get
        Set(value As ViewModel_T121_船舶船員供用係数)
            _ViewModel_T121_船舶船員供用係数 = value
        End Set
    End Property

    Private _ViewModel_施工P設定 As ViewModel_施工パッケージ設定
    Public Property ViewModel_施工P設定 As ViewModel_施工パッケージ設定
        Get
            Return _ViewModel_施工P設定
        End Get
        Set(value As ViewModel_施工パッケージ設定)
            _ViewModel_施工P設定 = value
        End Set
    End Property

    Private _施工P設定 As String
    Public Property 施工P設定 As String
        Get
            Return _施工P設定
        End Get
        Set(value As String)
            _施工P設定 = value
        End Set
    End Property
    ''' <summary>
    ''' When this row is assigned, Update施工P設定 writes to it directly instead of looking up the
    ''' "施工パッケージ設定" row in _KeisanSettei_MeisaiCollection.
    ''' </summary>
    Protected _KeisanSetteiMeisai施工P As Row_KeisanSettei_Meisai
    Private _施工P設定_タイヤ損耗費引継反映後 As String
    Public Property 施工P設定_タイヤ損耗費引継反映後 As String
        Get
            Return _施工P設定_タイヤ損耗費引継反映後
        End Get
        Set(value As String)
            _施工P設定_タイヤ損耗費引継反映後 = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the current package settings back to the detail row. The value is rebuilt with
    ''' Get施工パッケージ設定値Only設定項目SaveValue(False, True) and stored into 設定値 only when it differs from
    ''' _Original施工P設定 as text and Checkパラメータセンタ設定比較Sub reports a meaningful change. For example, a
    ''' change limited to a "_ver" key between two non-empty versions leaves 設定値 untouched. Nothing
    ''' happens while ViewModel_施工P設定 is Nothing.
    ''' </summary>
    Protected Sub Update施工P設定()
        If ViewModel_施工P設定 Is Nothing = False Then
            If _KeisanSetteiMeisai施工P Is Nothing Then
                Dim targetRowMeisai施工P As Row_KeisanSettei_Meisai = Nothing
                ' The lookup result is used only for this call and is not stored in
                ' _KeisanSetteiMeisai施工P, so the lookup repeats on every call. If no row matches,
                ' nothing is written.
                targetRowMeisai施工P = (From a As Row_KeisanSettei_Meisai In Me._KeisanSettei_MeisaiCollection
                                     Where a.名称_ID = "施工パッケージ設定").FirstOrDefault
                If targetRowMeisai施工P Is Nothing = False Then
                    Dim strNewValue As String = ViewModel_施工P設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True)
                    ' The Then branch is empty, so identical text skips the comparison entirely.
                    If Me._Original施工P設定 = strNewValue Then
                    Else
                        If Checkパラメータセンタ設定比較Sub(Me._Original施工P設定, strNewValue) = True Then
                            targetRowMeisai施工P.設定値 = strNewValue
                        End If
                    End If
                End If
            Else
                ' The same rebuild-and-compare path as above, aimed at the assigned row.
                Dim strNewValue As String = ViewModel_施工P設定.Get施工パッケージ設定値Only設定項目SaveValue(False, True)
                If Me._Original施工P設定 = strNewValue Then
                Else
                    If Checkパラメータセンタ設定比較Sub(Me._Original施工P設定, strNewValue) = True Then
                        _KeisanSetteiMeisai施工P.設定値 = strNewValue
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only ever turns the "タイヤ損耗費引継" row from "あり" to "なし", and only when ViewModel_施工P設定.タイヤ損耗費引継
    ''' is False. It never sets "あり" and leaves any other value alone. ViewModel_施工P設定 is read
    ''' without a null check, so it must be assigned whenever the row holds "あり".
    ''' </summary>
    Protected Sub Update施工P_タイヤ損耗費()
        Dim targetRowMeisai施工P As Row_KeisanSettei_Meisai = Nothing
        targetRowMeisai施工P = (From a As Row_KeisanSettei_Meisai In Me._KeisanSettei_MeisaiCollection
                                Where a.名称_ID = "タイヤ損耗費引継").FirstOrDefault
        If targetRowMeisai施工P Is Nothing = False Then

            If targetRowMeisai施工P.設定値 = "あり" Then
                If ViewModel_施工P設定.タイヤ損耗費引継 = False Then
                    targetRowMeisai施工P.設定値 = "なし"
                End If
            End If

        End If

    End Sub
#End Region

#Region "Find"
    ''' <summary>
    ''' Button caption: "検索" while _検索Index is -1, and "次へ" for any other value.
    ''' </summary>
    Public ReadOnly Property 計算設定項目検索タイトル As String
        Get
            If _検索Index = -1 Then
                Return "検索"
            Else
                Return "次へ"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Advances the tree search silently. Unlike 計算設定項目検索, it builds no message and does not fall
    ''' back to the parameter-center search.
    ''' </summary>
    Public Sub Next計算設定項目検索()
        Me.Search計算設定項目()
    End Sub

    ''' <summary>
    ''' Runs one step of the find. It tries the calculation settings tree first, then the
    ''' parameter-center results, and fills strResultMessage when neither yields an item. A blank
    ''' key returns False without touching the message. True means a tree node or a parameter-center
    ''' item was selected.
    ''' </summary>
    Public Function 計算設定項目検索(ByRef strResultMessage As String) As Boolean

        If String.IsNullOrWhiteSpace(_検索キー) = True Then
            Return False
        End If
        Dim find As TreeViewModel_KeisanSettei_Komoku

        ' The search resumes from the position state kept on the instance, so repeated calls are
        ' meant to walk through successive hits.
        find = Get計算設定項目分類検索結果(_検索キー, _計算設定項目分類TreeViewRoot.Children)
        If find Is Nothing = True Then
            ' OrElse skips starting a new parameter-center search once the previous one is
            ' complete. Its results are then stepped through with _KensakuRow.
            If Me.Isパラメータセンタ設定検索Complete() OrElse Me.Kensakuパラメータセンタ設定(_検索キー) Then
                If Me.Hasパラメータセンタ設定検索結果() Then
                    ' When _KensakuRow has reached the end of _lstItemAll, every hit has been
                    ' shown. Both positions are reset so the next call starts again from the first
                    ' result.
                    If _KensakuRow < _lstItemAll.Count Then
                        Kensakuパラメータセンタ設定Current項目設定()
                        Return True
                    Else
                        strResultMessage = "検索キー：" & _検索キー & "に新たにヒットする設定項目はありません。"
                        Me._検索完了Index = -1
                        _KensakuRow = 0
                        Return False
                    End If
                End If
            End If
        End If

        If find Is Nothing Then
            ' With _検索Index at -1 and _検索完了Index set, the key matched nothing. A non-negative
            ' _検索Index means the hits are exhausted, and resetting _検索完了Index lets the next call
            ' restart. Any other state is reported as 検索エラー.
            If _検索Index = -1 AndAlso Me._検索完了Index >= 0 Then
                strResultMessage = "検索キー：" & _検索キー & "は設定項目に見つかりませんでした。"
            ElseIf _検索Index >= 0 Then
                strResultMessage = "検索キー：" & _検索キー & "に新たにヒットする設定項目はありません。"
                Me._検索完了Index = -1
            Else
                strResultMessage = "検索エラー"
            End If
            Return False
        Else
            ' Raised so bound controls re-read the caption. The hit is then made current,
            ' selected, and revealed by expanding all of its parent nodes.
            OnPropertyChanged("計算設定項目検索タイトル")
            Me.Current計算設定項目 = find
            find.IsSelected = True
            find.ParentNodeAllExpand()
            Return True
        End If
    End Function

    ''' <summary>
    ''' A tree-only step with no messages. A miss leaves the current selection unchanged.
    ''' </summary>
    Private Sub Search計算設定項目()
        If String.IsNullOrWhiteSpace(_検索キー) = True Then
            Return
        End If


        Dim find As TreeViewModel_KeisanSettei_Komoku
        find = Get計算設定項目分類検索結果(_検索キー, _計算設定項目分類TreeViewRoot.Children)
        If find Is Nothing = False Then
            Me.Current計算設定項目 = find
            find.IsSelected = True
            find.ParentNodeAllExpand()
        End If

    End Sub
    ''' <summary>
    ''' Finds the next rounding-setting entry and passes it to listeners through 端数処理設定検索表示, with
    ''' Nothing as the second argument. A miss raises nothing.
    ''' </summary>
    Private Sub Search端数処理設定項目()
        If String.IsNullOrWhiteSpace(_検索キー) = True Then
            Return
        End If

        Dim find As TreeViewModel_計算設定_端数処理
        find = Get端数処理設定項目検索結果(_検索キー, _TreeViewModel計算設定端数処理)
        If find Is Nothing = False Then
            RaiseEvent 端数処理設定検索表示(find, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' A linear, resumable search over Kensakusource. It starts just after _検索完了Index_端数処理, returns
    ''' the first entry whose 名称 or non-blank キーワード matches, and records that position in both
    ''' indexes. Example: with 5 entries and _検索完了Index_端数処理 = 1, a match at index 3 returns that
    ''' entry, and the next call starts at 4.
    ''' </summary>
    Private Function Get端数処理設定項目検索結果(KensakuKey As String, Kensakusource As IEnumerable(Of TreeViewModel_計算設定_端数処理)) As TreeViewModel_計算設定_端数処理
        If String.IsNullOrWhiteSpace(KensakuKey) Then
            Return Nothing
        End If

        If Kensakusource Is Nothing OrElse Kensakusource.Count = 0 Then
            Return Nothing
        End If

        ' Wrapping the key in * makes Like a substring match. Characters such as ?, # or [ in the
        ' key still act as Like pattern characters.
        KensakuKey = "*" & KensakuKey & "*"

        ' When no entry remains after the last completed position, e.g. a completed index of 4
        ' with 5 entries, Nothing is returned without scanning.
        If _検索完了Index_端数処理 + 1 > Kensakusource.Count - 1 Then
            Return Nothing
        End If

        For i = _検索完了Index_端数処理 + 1 To Kensakusource.Count - 1
            Dim item = Kensakusource(i)
            If item.名称 Like KensakuKey Then
                _検索Index_端数処理 = i
                _検索完了Index_端数処理 = i
                Return item
            ElseIf String.IsNullOrWhiteSpace(item.キーワード) = False AndAlso item.キーワード Like KensakuKey Then
                _検索Index_端数処理 = i
                _検索完了Index_端数処理 = i
                Return item
            End If
        Next
        ' A full scan without a hit marks the list as finished, so later calls return Nothing at
        ' once until _検索完了Index_端数処理 is reset.
        _検索完了Index_端数処理 = Kensakusource.Count - 1
        Return Nothing
    End Function

#End Region
End Class

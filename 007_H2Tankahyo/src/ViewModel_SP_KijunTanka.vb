' Builds a list of base unit prices for display and editing, overlays user overrides on it, and
' turns the edits back into a string that can be saved. The constructors parse the base data,
' merge in the user data and keep the full list. A bound collection is created from that list on
' first read and is narrowed by the name search. The save methods walk the full list, and edits
' made through collection rows reach them because both hold the same model objects. Mode保守 picks a
' newline-separated line format instead of a serialized dictionary, and it must be set before
' loading because both loading and saving branch on it.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports H2Classes.Model
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath

Public Class ViewModel_SP_KijunTanka : Implements INotifyPropertyChanged

    ''' <summary>
    ''' Shared services are read from application properties; TryCast leaves a field Nothing when
    ''' the entry is missing or is of another type.
    ''' </summary>
    Private ReadOnly myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
    Private ReadOnly myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)
    Private ReadOnly myMessagelog As SKMessageLog = TryCast(Application.Current.Properties("messagelog"), SKMessageLog)
    Private ReadOnly Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Private ReadOnly Global_Variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
    Private ReadOnly Global_CultureInfo As Globalization.CultureInfo = TryCast(Application.Current.Properties("ci"), Globalization.CultureInfo)
    Private ReadOnly _dsSys As DataSet_Sys = TryCast(Application.Current.Properties("dataset_sys"), DataSet_Sys)
    Private ReadOnly _dsHyoujyun As DataSet_Hyoujyun = TryCast(Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)

    Private ReadOnly skData As SkStringData

    Protected _str_SP_KijunTankaData As String
    ''' <summary>
    ''' The user data exactly as passed in, kept so IsCheckUserKijunTankaChanged can compare a fresh
    ''' re-serialization against it.
    ''' </summary>
    Protected _str_SP_UserKijunTankaData As String
    ''' <summary>
    ''' The full list of rows in sorted order; the save methods always read this list, never the
    ''' filtered collection.
    ''' </summary>
    Protected _lst_SP_KijunTankaData As List(Of Model_SP_KijunTanka)
    ''' <summary>
    ''' The rows shown to the view; it is created on the first read of SP_KijunTankaCollection and
    ''' cleared and refilled by 検索_名称規格.
    ''' </summary>
    Protected _SP_KijunTankaDataCollection As ObservableCollection(Of Model_SP_KijunTanka)
    ''' <summary>
    ''' The 表示する= line taken out of the base data while loading; the maintenance save writes it back
    ''' as the first line.
    ''' </summary>
    Private _表示するData As String

    Private _Mode保守 As Boolean

    ''' <summary>
    ''' The list stays Nothing here, so SP_KijunTankaCollection returns Nothing and the search and
    ''' save methods end in their Catch blocks or early exits and return False.
    ''' </summary>
    Public Sub New()
        skData = New SkStringData

    End Sub
    ''' <summary>
    ''' Mode保守 stays False here, so the user data is read in the serialized-dictionary format.
    ''' </summary>
    Public Sub New(strKijunTankaData As String, strUserKijunData As String)
        skData = New SkStringData

        _str_SP_KijunTankaData = strKijunTankaData
        _str_SP_UserKijunTankaData = strUserKijunData
        _lst_SP_KijunTankaData = GetList_SP_KijunTanka(strKijunTankaData, strUserKijunData)
        OnPropertyChanged("SP_KijunTankaCollection")
    End Sub
    Public Sub New(strKijunTankaData As String, strUserKijunData As String, bln保守 As Boolean)
        skData = New SkStringData

        ' Set before loading because GetList_SP_KijunTanka and the save methods branch on it.
        Mode保守 = bln保守
        _str_SP_KijunTankaData = strKijunTankaData
        _str_SP_UserKijunTankaData = strUserKijunData
        If bln保守 Then
            _lst_SP_KijunTankaData = GetList_SP_KijunTanka保守(strKijunTankaData, strUserKijunData)
        Else
            _lst_SP_KijunTankaData = GetList_SP_KijunTanka(strKijunTankaData, strUserKijunData)
        End If

        OnPropertyChanged("SP_KijunTankaCollection")
    End Sub


    Public Sub RefreshSP_KijunTanka()
        OnPropertyChanged("SP_KijunTankaCollection")

    End Sub

    ''' <summary>
    ''' Collects only rows whose 基準単価編集 has a value and maps each コード to a "単価=...;A001=...;計算式=..."
    ''' string, the form the non-maintenance loader reads back.
    ''' </summary>
    Public Function Get_SP_UserKijunTankaData(ByRef dicUser基準単価 As Dictionary(Of String, Object)) As Boolean
        Try
            ' Rows can only be edited through the collection, so if it was never built there is
            ' nothing to save and False is returned.
            If _SP_KijunTankaDataCollection Is Nothing Then Return False
            Dim dicNew As New Dictionary(Of String, Object)

            For Each mdl In _lst_SP_KijunTankaData
                If mdl.基準単価編集 IsNot Nothing Then
                    ' The first character of the code, then "0 ", then the full code; for example,
                    ' B12 becomes "B0 B12".
                    Dim strコード As String = mdl.基準コード.Substring(0, 1) & "0 " & mdl.基準コード
                    Dim strData As String = String.Format("単価={0};A001={1};計算式={2}", mdl.基準単価編集.Value, strコード, mdl.計算式)
                    ' A duplicate コード makes Add throw, and the Catch block then returns False.
                    dicNew.Add(mdl.コード, strData)
                End If
            Next
            '保存する
            dicUser基準単価.Clear()
            dicUser基準単価 = Nothing
            dicUser基準単価 = dicNew
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show(ex.StackTrace)

            Return False
        End Try


        Return True
    End Function

    ''' <summary>
    ''' Writes every row in its own line format, separated by newlines, after any saved 表示する= line,
    ''' in the same shape that Get_SP_UserKijunTanka保守 parses.
    ''' </summary>
    Public Function Get_SP_UserKijunTankaData保守(ByRef strUser基準単価 As String) As Boolean
        Try
            Dim strData As String = ""
            If Not String.IsNullOrWhiteSpace(_表示するData) Then
                strData = _表示するData
            End If
            ' This walks the full list, so rows hidden by 検索_名称規格 are written too.
            For Each mdl In _lst_SP_KijunTankaData
                ' A newline is added only once something is already in the string, so the output
                ' has no leading blank line.
                If Not String.IsNullOrWhiteSpace(strData) Then strData &= vbNewLine
                strData &= mdl.Get基準単価データ()
            Next
            strUser基準単価 = strData
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try


        Return True
    End Function
    ''' <summary>
    ''' Without Mode保守, the edited rows are serialized with Common.Dictionary and their keywords
    ''' converted to words; when it fails, strUser基準単価 is left as it was.
    ''' </summary>
    Public Function Get_SP_UserKijunTankaData(ByRef strUser基準単価 As String) As Boolean

        If Mode保守 Then
            Return Get_SP_UserKijunTankaData保守(strUser基準単価)
        End If

        Dim dicUser基準単価 As Dictionary(Of String, Object)
        Dim sData As String
        Try
            dicUser基準単価 = New Dictionary(Of String, Object)
            If Get_SP_UserKijunTankaData(dicUser基準単価) = False Then Return False

            ' An empty edit set and a failed serialization both give an empty string, which still
            ' counts as success.
            If dicUser基準単価.Count > 0 Then
                Dim dic As New Common.Dictionary
                sData = ""
                If dic.dicserialize(0, dicUser基準単価, sData) Then
                    sData = New SkStringData().KeywordHenkanToWord(sData)
                Else
                    sData = ""
                End If
            Else
                sData = ""
            End If

        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show(ex.StackTrace)

            Return False
        End Try


        strUser基準単価 = sData


        Return True
    End Function
    ''' <summary>
    ''' Skips blank and 表示する= lines, parses each remaining line into a model, and keys it by コード;
    ''' when a code repeats, the first line wins.
    ''' </summary>
    Private Function Get_SP_UserKijunTanka保守(strUserKijunData As String) As Dictionary(Of String, Model_SP_KijunTanka)
        Dim dic As New Dictionary(Of String, Model_SP_KijunTanka)
        Dim aryUser基準単価 As String() = Split(strUserKijunData, vbNewLine)
        Dim dicUserKijunTanka As New Dictionary(Of String, Model_SP_KijunTanka)
        Dim mdl基準単価 As Model_SP_KijunTanka

        dicUserKijunTanka.Clear()
        For Each strLine In aryUser基準単価
            If String.IsNullOrWhiteSpace(strLine) Then Continue For
            If strLine.StartsWith("表示する=") Then
                Continue For
            End If

            mdl基準単価 = New Model_SP_KijunTanka
            mdl基準単価.Setユーザー保守基準単価データ(strLine)
            If dicUserKijunTanka.ContainsKey(mdl基準単価.コード) = False Then
                dicUserKijunTanka.Add(mdl基準単価.コード, mdl基準単価)
            End If
        Next
        Return dicUserKijunTanka
    End Function
    ''' <summary>
    ''' Reverses the save path: keywords are turned back into keys, then the string is deserialized
    ''' into a dictionary whose values may be strings or nested dictionaries.
    ''' </summary>
    Private Function Get_SP_UserKijunTanka(strUserKijunData As String) As Dictionary(Of String, Object)
        Dim dic As New Common.Dictionary
        Dim sk As New SkStringData
        Dim dicUserKijunTanka As New Dictionary(Of String, Object)
        Dim strSerializedData As String = sk.KeywordHenkanToKey(strUserKijunData)       'シリアライズ
        dic.dicserializeReverce(0, dicUserKijunTanka, strSerializedData)

        Return dicUserKijunTanka
    End Function
    ''' <summary>
    ''' Re-serializes the current state and compares it with the original user string; if
    ''' serialization fails, the data is reported as unchanged.
    ''' </summary>
    Public Function IsCheckUserKijunTankaChanged() As Boolean

        Dim strChecking As String = ""

        If Get_SP_UserKijunTankaData(strChecking) Then
            If strChecking = _str_SP_UserKijunTankaData Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Loader for Mode保守: base lines are sorted as whole strings, and each row is matched with its
    ''' user entry by コード.
    ''' </summary>
    Private Function GetList_SP_KijunTanka保守(strKijunTankaData As String, strUserKijunData As String) As List(Of Model_SP_KijunTanka)

        Dim lstReturn As New List(Of Model_SP_KijunTanka)
        Dim aryStringData As String() = Split(strKijunTankaData, vbNewLine)
        ' OrderBy is deferred, so the sort actually runs in the loop inside the Try block.
        Dim ord = aryStringData.OrderBy(Function(a) a)

        Try

            _表示するData = ""

            Dim dicUserKijunTanka As Dictionary(Of String, Model_SP_KijunTanka) = Get_SP_UserKijunTanka保守(strUserKijunData)

            For Each strLine In ord

                If String.IsNullOrWhiteSpace(strLine) Then Continue For
                If strLine.StartsWith("表示する=") Then
                    ' If several such lines exist, the last one in sorted order is kept.
                    _表示するData = strLine
                    Continue For
                End If

                Dim mdl = New Model_SP_KijunTanka(strLine)

                If dicUserKijunTanka.ContainsKey(mdl.コード) Then
                    If dicUserKijunTanka(mdl.コード) Is Nothing Then
                        mdl.基準単価編集 = Nothing
                    Else
                        ' A user price equal to the base price is treated as not edited, so 基準単価編集
                        ' stays Nothing.
                        If mdl.基準単価 = dicUserKijunTanka(mdl.コード).基準単価 Then
                            mdl.基準単価編集 = Nothing
                        Else
                            mdl.基準単価編集 = dicUserKijunTanka(mdl.コード).基準単価
                        End If
                        mdl.計算式 = skData.KeywordHenkanToKey(dicUserKijunTanka(mdl.コード).計算式)
                    End If

                Else
                    mdl.基準単価編集 = Nothing
                End If
                lstReturn.Add(mdl)

            Next

            Return lstReturn

        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show(ex.StackTrace)

            Throw
        End Try


    End Function
    ''' <summary>
    ''' Non-maintenance loader; it hands off to the maintenance loader when Mode保守 is set, and
    ''' otherwise accepts several shapes of stored user value for each code.
    ''' </summary>
    Private Function GetList_SP_KijunTanka(strKijunTankaData As String, strUserKijunData As String) As List(Of Model_SP_KijunTanka)

        If Mode保守 Then
            Return GetList_SP_KijunTanka保守(strKijunTankaData, strUserKijunData)
        End If

        Dim lstReturn As New List(Of Model_SP_KijunTanka)
        Dim aryStringData As String() = Split(strKijunTankaData, vbNewLine)
        Dim ord = aryStringData.OrderBy(Function(a) a)

        Try

            _表示するData = ""

            Dim dicUserKijunTanka As Dictionary(Of String, Object) = Get_SP_UserKijunTanka(strUserKijunData)

            For Each strLine In ord

                If String.IsNullOrWhiteSpace(strLine) Then Continue For
                If strLine.StartsWith("表示する=") Then
                    _表示するData = strLine
                    Continue For
                End If

                Dim mdl = New Model_SP_KijunTanka(strLine)

                If dicUserKijunTanka.ContainsKey(mdl.コード) Then
                    If dicUserKijunTanka(mdl.コード) Is Nothing Then
                        mdl.基準単価編集 = Nothing
                    ElseIf TypeOf (dicUserKijunTanka(mdl.コード)) Is Dictionary(Of String, Object) Then
                        Dim dic As Dictionary(Of String, Object) = dicUserKijunTanka(mdl.コード)
                        If dic.ContainsKey("基準単価") Then
                            Dim cad基準単価 As Decimal
                            If Decimal.TryParse(dic("基準単価"), cad基準単価) Then
                                mdl.基準単価編集 = cad基準単価
                            Else
                                mdl.基準単価編集 = Nothing
                            End If
                        Else
                            mdl.基準単価編集 = Nothing
                        End If

                    ElseIf dicUserKijunTanka(mdl.コード).ToString.Contains("単価=") Then
                        Dim sq As New SkStringData
                        Dim cad基準単価 As Decimal
                        If Decimal.TryParse(sq.PrmGet(dicUserKijunTanka(mdl.コード), "単価"), cad基準単価) Then
                            mdl.基準単価編集 = cad基準単価
                        Else
                            mdl.基準単価編集 = Nothing
                        End If

                        mdl.計算式 = skData.KeywordHenkanToKey(sq.PrmGet(dicUserKijunTanka(mdl.コード), "計算式"))
                    ElseIf dicUserKijunTanka(mdl.コード).ToString.Contains("[,]") Then
                        Dim strTanka As String = Split(dicUserKijunTanka(mdl.コード), "[,]")(0)
                        Dim cad基準単価 As Decimal
                        If Decimal.TryParse(strTanka, cad基準単価) Then
                            mdl.基準単価編集 = cad基準単価
                        Else
                            mdl.基準単価編集 = Nothing
                        End If
                    Else
                        Dim cad基準単価 As Decimal
                        If Decimal.TryParse(dicUserKijunTanka(mdl.コード), cad基準単価) Then
                            mdl.基準単価編集 = cad基準単価
                        Else
                            mdl.基準単価編集 = Nothing
                        End If
                    End If


                Else
                    mdl.基準単価編集 = Nothing
                End If
                lstReturn.Add(mdl)

            Next

            Return lstReturn

        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show(ex.StackTrace)

            ' After logging, the exception is rethrown, so a constructor that loads data fails as
            ' well.
            Throw
        End Try


    End Function


    ''' <summary>
    ''' Unlike the two-argument overload, lines keep their input order, blank lines are not skipped,
    ''' and no user values are merged.
    ''' </summary>
    Private Function GetList_SP_KijunTanka(strKijunTankaData As String) As List(Of Model_SP_KijunTanka)
        Dim lstReturn As New List(Of Model_SP_KijunTanka)
        Dim aryStringData As String() = Split(strKijunTankaData, vbNewLine)
        Try

            For Each strLine In aryStringData
                If strLine.StartsWith("表示する=") Then
                    _表示するData = strLine
                    Continue For
                End If

                Dim mdl = New Model_SP_KijunTanka(strLine)
                lstReturn.Add(mdl)
            Next
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Throw
        End Try

        Return lstReturn
    End Function

    ''' <summary>
    ''' Empty text matches every row, because no search terms remain and the hit flag stays True.
    ''' </summary>
    Public Function 検索_名称規格(ByRef strText As String) As Boolean

        Try

            _SP_KijunTankaDataCollection.Clear()

            For Each mdl In _lst_SP_KijunTankaData
                Dim blnHitFlag As Boolean = True
                ' Full-width spaces become half-width first, so either kind separates search
                ' terms.
                For Each strTemp In Split(skData.skReplace(strText, "　", " "), " ")
                    If String.IsNullOrWhiteSpace(strTemp) Then Continue For
                    ' Both sides are widened and lower-cased, so "ａｂ c" matches the name "ABC-1":
                    ' it becomes "ａｂｃ－１", which contains both "ａｂ" and "ｃ".
                    If LCase(StrConv(mdl.名称規格, vbWide)).Contains(LCase(StrConv(strTemp.Trim, vbWide))) = False Then
                        blnHitFlag = False
                        Exit For
                    End If

                Next

                If blnHitFlag Then
                    _SP_KijunTankaDataCollection.Add(mdl)
                End If

            Next

            RefreshSP_KijunTanka()
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

#Region "PROPERTY"
    ''' <summary>
    ''' Changing this after construction does not reload the list; it only changes which format the
    ''' next save uses.
    ''' </summary>
    Public Property Mode保守 As Boolean
        Get
            Return _Mode保守
        End Get
        Set(bln As Boolean)
            _Mode保守 = bln
        End Set
    End Property

    ''' <summary>
    ''' Built once from the list, holding the same model objects, so an edit made through the view
    ''' is seen by the save methods.
    ''' </summary>
    Public ReadOnly Property SP_KijunTankaCollection As ObservableCollection(Of Model_SP_KijunTanka)
        Get
            If _SP_KijunTankaDataCollection Is Nothing AndAlso _lst_SP_KijunTankaData IsNot Nothing Then
                _SP_KijunTankaDataCollection = New ObservableCollection(Of Model_SP_KijunTanka)(_lst_SP_KijunTankaData)
            End If

            Return _SP_KijunTankaDataCollection
        End Get

    End Property

#End Region

#Region "プロパティ変更通知処理"
    ''' <summary>
    ''' プロパティ変更通知処理
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal ChangedPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(ChangedPropertyName))
    End Sub
    Public Event PropertyChanged As PropertyChangedEventHandler _
                 Implements INotifyPropertyChanged.PropertyChanged
#End Region

End Class

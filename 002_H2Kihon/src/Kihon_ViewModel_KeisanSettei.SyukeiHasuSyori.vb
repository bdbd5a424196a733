' Keeps two editable lists of aggregation rounding rows in step with setting strings held in rows
' of _KeisanSettei_MeisaiCollection. The first list comes from the row named "経費対象外集計端数処理" and is
' parsed with ID prefix "60". The second comes from "端数処理_集計". Each list is built lazily the first
' time its property is read and is cached after that. Changing any property of a row rebuilds the
' whole setting string from the list and writes it back to the detail row. The serializers return
' "" while a backing field is still Nothing, so a list's property must be read before edits to it
' can be saved.
Imports System.Windows.Media.Animation
Imports H2.Kihon.Kihon_Model
Imports H2Classes.Model
Imports H2Classes.Model.SkDBDataTemplate
Imports SkClasses.WPF
Imports SkClasses.WPF.Collections

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements System.ComponentModel.INotifyPropertyChanged, IDisposable


#Region "計算設定 - 金額計算設定 集計端数処理"
    Private Sub _経費対象外集計端数処理設定Collection_ItemPropertyChanged(sender As Object, args As ItemPropertyChangedEventArgs) Handles _経費対象外集計端数処理設定Collection.ItemPropertyChanged
        経費対象外集計端数処理設定Changed(sender, args)
    End Sub
    ''' <summary>
    ''' Writes the serialized list back into the "経費対象外集計端数処理" detail row. An empty stored value is
    ''' replaced only when the list produces text. Otherwise the values are compared without
    ''' trailing semicolons, so "a;" and "a" count as equal and cause no write.
    ''' </summary>
    Private Sub 経費対象外集計端数処理設定Changed(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        Try
            If _KeisanSettei_MeisaiCollection Is Nothing Then Return

            Dim rowM = _KeisanSettei_MeisaiCollection _
                .FirstOrDefault(Function(x) x.名称_ID = "経費対象外集計端数処理")
            If rowM IsNot Nothing Then
                Dim dt = Get経費対象外集計端数処理設定値()
                If String.IsNullOrEmpty(rowM.設定値) Then
                    If Not String.IsNullOrEmpty(dt) Then
                        rowM.設定値 = dt
                    End If
                Else
                    ' dt is never Nothing here, because Get経費対象外集計端数処理設定値 returns "" on every
                    ' early exit and on any exception.
                    If rowM.設定値.TrimEnd(";") <> dt.TrimEnd(";") Then
                        rowM.設定値 = dt
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Next 設定Index to hand out to added rows. The property getter seeds it with the parsed row
    ''' count, so three parsed rows mean the next added row gets 4.
    ''' </summary>
    Private _経費対象外集計端数処理設定Index As Integer
    Private Sub _経費対象外集計端数処理設定Collection_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _経費対象外集計端数処理設定Collection.CollectionChanged
        ' Only Add assigns an index. Removed rows leave gaps, which are closed only when
        ' Get経費対象外集計端数処理設定値 renumbers the rows.
        Select Case e.Action
            Case Specialized.NotifyCollectionChangedAction.Add
                Dim row = e.NewItems.Cast(Of row_KeisanSettei_SyukeiHasuSyori)
                For Each item In row
                    _経費対象外集計端数処理設定Index += 1
                    item.設定Index = _経費対象外集計端数処理設定Index
                Next
            Case Specialized.NotifyCollectionChangedAction.Remove
            Case Specialized.NotifyCollectionChangedAction.Replace
            Case Specialized.NotifyCollectionChangedAction.Move
        End Select
    End Sub

    ''' <summary>
    ''' Removes every ";"-separated entry that starts with "{IDNo}-" and makes sure the result ends
    ''' with ";". For example, "60-A;70-B" with IDNo "60" becomes "70-B;". An empty input becomes
    ''' ";".
    ''' </summary>
    Private Sub 経費対象外集計端数処理設定DataClear(ByRef str集計Data As String, ByVal IDNo As String)
        Dim ids = str集計Data.Split(";").Where(Function(x) Not x.StartsWith($"{IDNo}-"))
        str集計Data = String.Join(";", ids)
        If str集計Data Is Nothing Then
            str集計Data = ""
        Else
            If Not str集計Data.EndsWith(";") Then
                str集計Data &= ";"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns only the entries that start with "60-", joined with ";" and with no trailing ";". It
    ''' returns "" when no entry matches.
    ''' </summary>
    Private Function Get経費対象外集計端数処理設定Data(ByVal str集計Data As String) As String
        Dim ids = str集計Data.Split(";")
        Dim strs = ids.Where(Function(x) x.StartsWith("60-")).ToArray
        Dim st = ""
        If strs.Length = 0 Then
            st = ""
        Else
            st = String.Join(";", strs)
        End If
        Return st
    End Function
    ''' <summary>
    ''' Renumbers 設定Index in list order and appends Get設定値Value("60") for each row whose 集計区分 is not
    ''' blank. A blank row still receives the current number but does not advance it. For rows [A,
    ''' blank, B] the indexes are A=1, blank=2, B=2, and only A and B are serialized. Any exception
    ''' gives "".
    ''' </summary>
    Public Function Get経費対象外集計端数処理設定値() As String
        Try
            Dim val = ""
            Dim i = 0
            If _経費対象外集計端数処理設定Collection Is Nothing Then Return ""
            If _経費対象外集計端数処理設定Collection.Count = 0 Then
                Return ""
            Else
                val = ""
                i = 1
                For Each item In _経費対象外集計端数処理設定Collection
                    item.設定Index = i
                    If Not String.IsNullOrWhiteSpace(item.集計区分) Then
                        val &= item.Get設定値Value("60")
                        i += 1
                    End If
                Next
            End If
            Return val
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Private WithEvents _経費対象外集計端数処理設定Collection As ItemPropertyChangedObservableCollection(Of Kihon.Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)

    ''' <summary>
    ''' Reads the flag by parsing 設定値 of _経費対象外集計Meisai as a Boolean. A missing row or unparsable
    ''' text reads as False. The setter stores "True" or "False" and does nothing while the row is
    ''' Nothing.
    ''' </summary>
    Public Property 経費対象外集計Check As Boolean
        Get
            If _経費対象外集計Meisai Is Nothing Then Return False
            Dim 経費対象外集計 As Boolean
            If Not Boolean.TryParse(_経費対象外集計Meisai.設定値, 経費対象外集計) Then
                経費対象外集計 = False
            End If
            Return 経費対象外集計
        End Get
        Set(value As Boolean)
            If _経費対象外集計Meisai Is Nothing Then Return
            _経費対象外集計Meisai.設定値 = value.ToString()
        End Set
    End Property
    Dim _経費対象外集計Meisai As Row_KeisanSettei_Meisai

    ''' <summary>
    ''' Returns Nothing without caching while the detail collection is absent, so a later read tries
    ''' again. When the named detail row is missing, the getter creates an empty list.
    ''' </summary>
    Public ReadOnly Property 経費対象外集計端数処理設定Collection As ItemPropertyChangedObservableCollection(Of Kihon.Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
        Get
            If _KeisanSettei_MeisaiCollection Is Nothing Then Return Nothing
            If _経費対象外集計端数処理設定Collection Is Nothing Then
                Dim rowM = _KeisanSettei_MeisaiCollection.FirstOrDefault(Function(x) x.名称_ID = "経費対象外集計端数処理")
                If rowM Is Nothing Then
                    _経費対象外集計端数処理設定Collection =
                        New ItemPropertyChangedObservableCollection(Of Kihon.Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
                Else
                    Dim tables = GetList集計端数処理(rowM.設定値, "60")
                    _経費対象外集計端数処理設定Index = tables.Count
                    _経費対象外集計端数処理設定Collection =
                        New ItemPropertyChangedObservableCollection(Of Kihon.Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)(tables)
                End If
                ' Assigning the WithEvents field already wires the Handles method. Removing and
                ' then re-adding that same delegate leaves exactly one CollectionChanged
                ' subscription instead of two.
                RemoveHandler _経費対象外集計端数処理設定Collection.CollectionChanged, AddressOf _経費対象外集計端数処理設定Collection_CollectionChanged
                AddHandler _経費対象外集計端数処理設定Collection.CollectionChanged, AddressOf _経費対象外集計端数処理設定Collection_CollectionChanged
                Return _経費対象外集計端数処理設定Collection
            Else
                Return _経費対象外集計端数処理設定Collection
            End If
        End Get
    End Property
    ''' <summary>
    ''' Reads rows from the setting string by looking up the keys "{IDNo}-TE-i", "-BM-i", "-BH-i",
    ''' "-HM-i" and "-HH-i" with PrmGet, for i = 1, 2 and so on. The first blank TE value ends the
    ''' scan. If TE-1 and TE-2 exist but TE-3 does not, two rows come back with indexes 1 and 2,
    ''' even if TE-4 exists.
    ''' </summary>
    Private Function GetList集計端数処理(M031_端数処理_集計 As String, ByVal IDNo As String) As List(Of Kihon.Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
        Dim sk = New SkClasses.Common.SkStringMath.SkStringData

        Try
            Dim rValue As String
            Dim rIndex As String
            Dim i = 1
            Dim value As String
            Dim 明細_金額_丸め桁 As Integer
            Dim 表題_単位当り金額_丸め桁 As Integer
            Dim Items As New List(Of Kihon.Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
            ' A blank setting string yields an empty list before any lookup is made.
            If String.IsNullOrWhiteSpace(M031_端数処理_集計) Then Return Items
            Do
                rValue = sk.PrmGet(M031_端数処理_集計, $"{IDNo}-TE-{i}")
                If String.IsNullOrWhiteSpace(rValue) Then
                    Exit Do
                End If
                Dim item = New Kihon.Kihon_Model.row_KeisanSettei_SyukeiHasuSyori
                item.設定Index = i
                item.集計区分 = rValue
                value = sk.PrmGet(M031_端数処理_集計, $"{IDNo}-BM-{i}")
                ' The BM and HM values are parsed as integers. Text that is not numeric assigns
                ' Nothing. The BH and HH values are stored unchanged.
                If Integer.TryParse(value, 明細_金額_丸め桁) Then
                    item.明細_金額_丸め桁 = 明細_金額_丸め桁
                Else
                    item.明細_金額_丸め桁 = Nothing
                End If
                value = sk.PrmGet(M031_端数処理_集計, $"{IDNo}-BH-{i}")
                item.明細_金額_端数処理方法 = value
                value = sk.PrmGet(M031_端数処理_集計, $"{IDNo}-HM-{i}")
                If Integer.TryParse(value, 表題_単位当り金額_丸め桁) Then
                    item.表題_単位当り金額_丸め桁 = 表題_単位当り金額_丸め桁
                Else
                    item.表題_単位当り金額_丸め桁 = Nothing
                End If
                value = sk.PrmGet(M031_端数処理_集計, $"{IDNo}-HH-{i}")
                item.表題_単位当り金額_端数処理方法 = value
                Items.Add(item)
                i += 1
            Loop While Not String.IsNullOrWhiteSpace(rValue)
            Return Items
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public ReadOnly Property 集計端数処理Title As String
        Get
            Return "明細ユーザー集計端数処理"
        End Get
    End Property
    ''' <summary>
    ''' The description text is looked up with the same "端数処理_集計" key that names the detail row the
    ''' second list is built from.
    ''' </summary>
    Public ReadOnly Property 集計端数処理_説明 As String
        Get
            Return Get計算設定説明("端数処理_集計")
        End Get
    End Property

#Region "計算設定 - 金額計算設定 集計端数処理 with 設定Index as Key"
    ''' <summary>
    ''' Backing list for the "端数処理_集計" setting. Like the first list, it is created lazily by
    ''' 集計端数処理設定Collection.
    ''' </summary>
    Private WithEvents _集計端数処理設定Collection As ItemPropertyChangedObservableCollection(Of Kihon.Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
    ''' <summary>
    ''' Gives each added row the next value of _明細ユーザー集計端数処理設定Index. Remove, Replace and Move leave
    ''' the indexes as they are until serialization renumbers them.
    ''' </summary>
    Private Sub _集計端数処理設定Collection_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _集計端数処理設定Collection.CollectionChanged
        Select Case e.Action
            Case Specialized.NotifyCollectionChangedAction.Add
                Dim row = e.NewItems.Cast(Of row_KeisanSettei_SyukeiHasuSyori)
                For Each item In row
                    _明細ユーザー集計端数処理設定Index += 1
                    item.設定Index = _明細ユーザー集計端数処理設定Index
                Next
            Case Specialized.NotifyCollectionChangedAction.Remove
            Case Specialized.NotifyCollectionChangedAction.Replace
            Case Specialized.NotifyCollectionChangedAction.Move
        End Select
    End Sub
    Private Sub _集計端数処理設定Collection_ItemPropertyChanged(sender As Object, args As ItemPropertyChangedEventArgs) Handles _集計端数処理設定Collection.ItemPropertyChanged
        集計端数処理設定Changed(sender, args)
    End Sub
    ''' <summary>
    ''' Same write-back rule as 経費対象外集計端数処理設定Changed, applied to the "端数処理_集計" row. An empty stored
    ''' value is filled only by non-empty output. Otherwise the values are compared without trailing
    ''' ";".
    ''' </summary>
    Private Sub 集計端数処理設定Changed(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        Try
            If _KeisanSettei_MeisaiCollection Is Nothing Then Return

            Dim rowM = _KeisanSettei_MeisaiCollection _
                .FirstOrDefault(Function(x) x.名称_ID = "端数処理_集計")
            If rowM IsNot Nothing Then
                Dim dt = Get明細ユーザー集計端数処理設定値()
                If String.IsNullOrEmpty(rowM.設定値) Then
                    If Not String.IsNullOrEmpty(dt) Then
                        rowM.設定値 = dt
                    End If
                Else
                    If rowM.設定値.TrimEnd(";") <> dt.TrimEnd(";") Then
                        rowM.設定値 = dt
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private _明細ユーザー集計端数処理設定Index As Integer
    ''' <summary>
    ''' Lazy getter for the second list, and Overridable. It parses the stored value with
    ''' GetListユーザー集計端数処理 and applies the same remove-then-add step, which leaves a single
    ''' CollectionChanged subscription.
    ''' </summary>
    Public Overridable ReadOnly Property 集計端数処理設定Collection As ItemPropertyChangedObservableCollection(Of Kihon.Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
        Get
            If _KeisanSettei_MeisaiCollection Is Nothing Then Return Nothing
            If _集計端数処理設定Collection Is Nothing Then
                Dim rowM = _KeisanSettei_MeisaiCollection.FirstOrDefault(Function(x) x.名称_ID = "端数処理_集計")
                If rowM Is Nothing Then
                    _集計端数処理設定Collection =
                        New ItemPropertyChangedObservableCollection(Of Kihon.Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
                Else
                    Dim tables = GetListユーザー集計端数処理(rowM.設定値)
                    _集計端数処理設定Collection =
                        New ItemPropertyChangedObservableCollection(Of Kihon.Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)(tables)
                End If
                RemoveHandler _集計端数処理設定Collection.CollectionChanged, AddressOf _集計端数処理設定Collection_CollectionChanged
                AddHandler _集計端数処理設定Collection.CollectionChanged, AddressOf _集計端数処理設定Collection_CollectionChanged
                Return _集計端数処理設定Collection
            Else
                Return _集計端数処理設定Collection
            End If
        End Get
    End Property
    ''' <summary>
    ''' Removes every entry that starts with "110-" and makes sure the remainder ends with ";". For
    ''' example, "110-A;60-B" becomes "60-B;".
    ''' </summary>
    Private Sub 明細ユーザー集計端数処理設定DataClear(ByRef str明細ユーザー集計Data As String)
        Dim ids = str明細ユーザー集計Data.Split(";").Where(Function(x) Not x.StartsWith($"110-"))
        str明細ユーザー集計Data = String.Join(";", ids)
        If str明細ユーザー集計Data Is Nothing Then
            str明細ユーザー集計Data = ""
        Else
            If Not str明細ユーザー集計Data.EndsWith(";") Then
                str明細ユーザー集計Data &= ";"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps only the "110-" entries. Unlike Get経費対象外集計端数処理設定Data, it adds a trailing ";", so
    ''' "110-A;60-B" gives "110-A;".
    ''' </summary>
    Private Function Get明細ユーザー集計端数処理設定Data(str明細ユーザー集計Data As String) As String
        Dim ids = str明細ユーザー集計Data.Split(";")
        Dim strs = ids.Where(Function(x) x.StartsWith("110-")).ToArray
        Dim st = ""
        If strs.Length = 0 Then
            st = ""
        Else
            st = String.Join(";", strs)
            If Not st.EndsWith(";") Then
                st &= ";"
            End If
        End If
        Return st
    End Function
    ''' <summary>
    ''' Same renumbering and blank-row skipping as Get経費対象外集計端数処理設定値, but it calls Get設定値Value with
    ''' no argument. It returns "" when the list has not been built, is empty, or throws.
    ''' </summary>
    Public Function Get明細ユーザー集計端数処理設定値() As String
        Try
            Dim val = ""
            Dim i = 0
            If _集計端数処理設定Collection Is Nothing Then Return ""
            If _集計端数処理設定Collection.Count = 0 Then
                Return ""
            Else
                val = ""
                i = 1
                For Each item In _集計端数処理設定Collection
                    item.設定Index = i
                    If Not String.IsNullOrWhiteSpace(item.集計区分) Then
                        val &= item.Get設定値Value
                        i += 1
                    End If
                Next
            End If
            Return val
        Catch ex As Exception
            Return ""
        End Try
    End Function

#End Region

#End Region

End Class

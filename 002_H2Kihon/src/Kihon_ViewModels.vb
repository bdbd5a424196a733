' Supporting types for the Kihon screens: event-argument classes that carry a changed setting row
' to listeners, a notifying holder for a select view model, two WPF converters that turn keys into
' display text, and a lookup that resolves a 単価地区 ID to a named row. Several classes read shared
' logging and data objects from Application.Current.Properties when they are constructed. TryCast
' leaves such a field Nothing if the key is missing or holds a different type.
Imports H2Classes
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.View
Imports H2Classes.WPF.Design

Imports System.Windows
Imports System.ComponentModel

Imports H2.Select

''' <summary>
''' Each constructor fills one payload property, so listeners must check which of
''' row_KeisanSettei_HasuSyori, row_KeisanSettei_Meisai or TreeViewModel_計算設定_端数処理 is not Nothing.
''' </summary>
Public Class CurrentHasuSyoriMeisaiChangedEventArgs
    Inherits EventArgs

    Private _項目名 As String
    Private _item_HasuSyori As row_KeisanSettei_HasuSyori
    Private _item_meisai As Row_KeisanSettei_Meisai
    Private _item_tvm_計算設定_端数処理 As TreeViewModel_計算設定_端数処理

    Sub New(設定項目名 As String, Changed_row_KeisanSettei_HasuSyori As row_KeisanSettei_HasuSyori)
        _項目名 = 設定項目名
        _item_HasuSyori = Changed_row_KeisanSettei_HasuSyori
    End Sub

    Sub New(設定項目名 As String, Changed_row_KeisanSettei_Meisai As Row_KeisanSettei_Meisai)
        _項目名 = 設定項目名
        _item_meisai = Changed_row_KeisanSettei_Meisai
    End Sub

    ''' <summary>
    ''' 項目名 comes from the tree view model's 設定対象項目, so a Nothing argument throws here.
    ''' </summary>
    Sub New(tvm_計算設定_端数処理 As TreeViewModel_計算設定_端数処理)
        _項目名 = tvm_計算設定_端数処理.設定対象項目
        _item_tvm_計算設定_端数処理 = tvm_計算設定_端数処理
        _item_HasuSyori = Nothing
        _item_meisai = Nothing
    End Sub

    ReadOnly Property row_KeisanSettei_HasuSyori As row_KeisanSettei_HasuSyori
        Get
            Return _item_HasuSyori
        End Get
    End Property

    ReadOnly Property row_KeisanSettei_Meisai As Row_KeisanSettei_Meisai
        Get
            Return _item_meisai
        End Get
    End Property

    ReadOnly Property TreeViewModel_計算設定_端数処理 As TreeViewModel_計算設定_端数処理
        Get
            Return _item_tvm_計算設定_端数処理
        End Get
    End Property

    ReadOnly Property 項目名 As String
        Get
            Return _項目名
        End Get
    End Property

End Class

''' <summary>
''' The setter raises PropertyChanged on every assignment, even of the same instance, so bound views
''' re-read the select view model.
''' </summary>
Public Class Kihon_ViewModel_港湾供用係数ランク
    Implements INotifyPropertyChanged

    Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ChangedPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(ChangedPropertyName))
    End Sub
    Protected _Select_ViewModel_港湾供用係数ランク As H2.Select.Select_ViewModel_港湾供用係数ランク
    Public Property Select_ViewModel_港湾供用係数ランク As H2.Select.Select_ViewModel_港湾供用係数ランク
        Get
            Return _Select_ViewModel_港湾供用係数ランク
        End Get
        Set(value As H2.Select.Select_ViewModel_港湾供用係数ランク)
            _Select_ViewModel_港湾供用係数ランク = value
            OnPropertyChanged("Select_ViewModel_港湾供用係数ランク")
        End Set
    End Property


End Class

Public Class 明細種類名称Converter
    Implements System.Windows.Data.IMultiValueConverter


    ''' <summary>
    ''' values(0) is the 明細 name and values(1) an optional name-to-label dictionary. For example,
    ''' {"A", {"A"→"X"}} returns "X". A missing or blank entry returns "A". An empty array returns
    ''' "", and a Nothing first value returns Nothing.
    ''' </summary>
    Function Convert(values() As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements Data.IMultiValueConverter.Convert
        Try
            If values Is Nothing OrElse values.Length = 0 Then Return ""
            If values(0) Is Nothing Then Return values(0)


            ' Without a dictionary in the second slot, the name passes through unchanged.
            If values.Length > 1 AndAlso TypeOf values(1) Is Dictionary(Of String, String) Then
                Dim dic As Dictionary(Of String, String) = values(1)
                Dim meisaiName As String = values(0)
                If dic.ContainsKey(meisaiName) Then
                    If Not String.IsNullOrWhiteSpace(dic(meisaiName)) Then Return dic(meisaiName)
                End If
                Return values(0)
            End If
            Return values(0)
        Catch ex As Exception
            ' Any failure, such as a key that does not convert to String, falls back to the raw
            ' first value so the binding still shows something.
            Return values(0)
        End Try
    End Function


    ''' <summary>
    ''' The binding is display-only, so converting back is rejected.
    ''' </summary>
    Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As Globalization.CultureInfo) As Object() Implements Data.IMultiValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class

Public Class 端数処理説明Converter
    Implements System.Windows.Data.IValueConverter

    Private _dic端数処理 As 端数処理Items説明
    Private _vm_明細種類別端数処理 As Kihon_ViewModel_明細種類別端数処理

    Sub New()
        _dic端数処理 = New 端数処理Items説明
    End Sub

    ''' <summary>
    ''' Known values return their description from 端数処理Items説明. A string that is not a known key but
    ''' contains "数値" returns a prefix line followed by the value itself. Every other value returns
    ''' "".
    ''' </summary>
    Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements Data.IValueConverter.Convert
        If value Is Nothing Then Return "端数処理が設定されていません。"
        If _dic端数処理.ContainsKey(value) Then
            Return _dic端数処理(value)
        ElseIf TypeOf (value) Is String AndAlso CType(value, String).Contains("数値") Then
            If _vm_明細種類別端数処理 Is Nothing Then _vm_明細種類別端数処理 = New Kihon_ViewModel_明細種類別端数処理
            Return "条件付端数処理設定です。" & vbCrLf & value
        End If
        Return ""
    End Function

    Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements Data.IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class

''' <summary>
''' Pairs a 種類 string with the setting row to show. The parameterless constructor leaves both
''' Nothing.
''' </summary>
Public Class ShowParemaeterSetteiEventArgs
    Inherits EventArgs

    Sub New()

    End Sub

    Sub New(Syurui As String, Item As Row_Settei_Base)
        _種類 = Syurui
        _SetteiItem = Item
    End Sub

    Protected _SetteiItem As Row_Settei_Base
    ReadOnly Property SetteiItem As Row_Settei_Base
        Get
            Return _SetteiItem
        End Get
    End Property

    Protected _種類 As String
    ReadOnly Property 種類 As String
        Get
            Return _種類
        End Get
    End Property

End Class

''' <summary>
''' Holds the shared event log, file log, global variables and the two datasets, all taken from
''' application properties when the instance is created.
''' </summary>
Public Class Kihon_ViewModel_Sonota_SanshoData


    Private myEventlog As SkEventLog = TryCast(Application.Current.Properties("eventlog"), SkEventLog)
    Private myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)
    Private Global_Variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)

    Public _dsSagyo As DataSet_Sagyo = TryCast(Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
    Private _dsSonota As DataSet_Sonota = TryCast(Application.Current.Properties("dataset_sonota"), DataSet_Sonota)


    Sub New()


    End Sub

End Class

Public Class Kihon_ViewModel_単価地区

    Protected myEventlog As SkEventLog = TryCast(Application.Current.Properties("eventlog"), SkEventLog)
    Protected myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)

    Sub New()

    End Sub

    ''' <summary>
    ''' Searches only the latest-area tanka names for a matching 地区コード. The first match fills Name
    ''' and ID and sets HyoujyunUser to 0. If there is no match or an exception occurs, the method
    ''' still returns a new, unfilled Row_Select_Base rather than Nothing, so callers test its
    ''' fields instead of checking for Nothing.
    ''' </summary>
    Friend Function get単価地区(ID As String) As Row_Select_Base

        Dim result As New Row_Select_Base
        Dim vm_Tanka As New ViewModel_Tanka

        Try
            ' FirstOrDefault yields Nothing when no row has this ID, which leaves result unfilled.
            Dim row_単価地区 = vm_Tanka.GetList_TankaName_最新地区のみ.Where(Function(u) u.TableName_地区コード = ID).FirstOrDefault
            If row_単価地区 IsNot Nothing Then
                result.Name = row_単価地区.ChikuName
                result.HyoujyunUser = 0
                result.ID = ID
            End If
        Catch ex As Exception
            ' Errors are written as warnings with id 1 to both the event log and the file log, and
            ' execution continues to return the partial result.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

        Return result
    End Function

End Class

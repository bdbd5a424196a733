' Builds the district (地区) choices for a unit-price selection window from unit-price name rows.
' getItemsSource takes either the rows whose TableName_年月 equals 単価_適用日 or the latest-district
' list, narrows them by 単価種類No and optionally by prefecture code, and adds one Row_Select_Base per
' distinct district code to lstMeisai. The four public properties act as the query, so they must
' be set before getItemsSource runs. The remaining overrides add nothing to the list.
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Model.Collections

Public Class Select_ViewModel_単価地区
    Inherits Select_ViewModel_Base

    Public Property 単価区分_文字 As String = ""
    Public Property 単価_県コード As String = ""
    Public Property 単価_適用日 As Integer = 0
    Public Property 単価種類No As Integer = 0
    Public Sub New()
        MyBase.New()
        WindowTitle = "地区名選択"
        GcSpreadGrid_DocumentUri = "/H2.Select;component/Views/Select_単価地区View.sgxml"
    End Sub

    Protected Overrides Function createMeisai() As Row_Select_Base
        Return New Row_Select_Base
    End Function
    Public Overrides Function getItemRow(ID As String) As Row_Select_Base
        Return Nothing
    End Function
    Public Overrides Function getItemsSource() As Boolean
        Try
            lstMeisai.Clear()
            Dim tanka As New ViewModel_Tanka

            Dim lst0 As IEnumerable(Of Row_TankaName)
            ' Values of 200000 or below, including the default 0, fall back to the latest-district
            ' list instead of an exact match on TableName_年月.
            If 単価_適用日 > 200000 Then
                lst0 = tanka._lstTankaName.Where(Function(c) c.TableName_年月 = 単価_適用日)
            Else
                lst0 = tanka.GetList_TankaName_最新地区のみ().Select(Function(c) c)
            End If

            lst0 = lst0.Where(Function(a) a.TankaSyuruiNo = 単価種類No)
            ' Only when a prefecture code is set and IsGr is false: keeps district codes longer
            ' than two characters whose first two characters equal 単価_県コード. For example, with code
            ' "13", "13101" is kept and "13" itself is dropped.
            If (Not String.IsNullOrEmpty(単価_県コード)) And Not IsGr Then
                lst0 = lst0.Where(Function(a) Not String.IsNullOrEmpty(a.TableName_地区コード) AndAlso a.TableName_地区コード.Length > 2 AndAlso a.TableName_地区コード.Substring(0, 2) = 単価_県コード)

            End If


            ' The return value is discarded. lst0 is still a deferred query, so the filters above
            ' are evaluated again when the loop enumerates it.
            tanka.GetList_TankaName_Where地区対応表(lst0, 単価区分_文字, 単価_県コード)

            For Each c In lst0
                ' The first row seen for a district code wins, and later duplicates are skipped.
                ' The check scans lstMeisai linearly for every row.
                If lstMeisai.Where(Function(a) a.ID = c.TableName_地区コード).FirstOrDefault Is Nothing Then
                    Dim d As New Row_Select_Base
                    d.ID = c.TableName_地区コード
                    ' The display name is the text after the first space. For example, with "AB
                    ' CD" the space is at index 2, so index0 becomes 3 and the name is "CD". With
                    ' no space, the whole name is used.
                    Dim index0 As Integer = c.ChikuName.IndexOf(" ")
                    If index0 < 0 Then
                        index0 = 0
                    Else
                        index0 += 1
                    End If
                    d.Name = c.ChikuName.Substring(index0)
                    ' A non-blank alias from ViewModel_Haccyuusya replaces that name. A new
                    ' instance is created for each added row.
                    Dim ikisakiName As String = New ViewModel_Haccyuusya().Get_地区別名(単価_県コード, c.TableName_地区コード)
                    If Not String.IsNullOrWhiteSpace(ikisakiName) Then
                        d.Name = ikisakiName
                    End If
                    d.HyoujyunUser = "0"
                    d.KeyWord = c.TableName_単価区分_文字
                    lstMeisai.Add(d)
                End If
            Next
        Catch ex As Exception
            ' Any exception ends the load with False, and lstMeisai keeps whatever rows were added
            ' before the failure.
            Return False
        End Try
        Return True
    End Function

    Public Overrides Function addlstMeisai(parentID As String) As Boolean
        Return True
    End Function

    Public Overrides Function getKaisou_ParentID(KaisouID As String, Kaisou_HyoujyunUser As String) As String

    End Function

    Public Overrides Function 表示状態の保存(lstTvModel As List(Of TreeView_Model)) As Boolean

    End Function
End Class

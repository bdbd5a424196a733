' Turns a dictionary of report-pattern settings into the flat list of tree rows shown in the
' report-pattern selection window. The constructor reads each entry into a 並び record, orders the
' records by 表示順, drops hidden ones and maps the rest to TreeTable_Model rows. Those rows are kept
' in _listTreeTable and handed to TreeTableConverter, and getKaisou_ParentID later looks parents
' up in that same list.
Imports H2Classes.Model
Imports SkClasses.Model.Collections

''' <summary>
''' 帳票パターン選択ウィンドウの帳票選択
''' </summary>
''' <remarks>excel版を参照、汎用的</remarks>
Public Class Select_ViewModel_CyouhyouPattern
    Inherits Select_ViewModel_Base

    Public Sub New(dic帳票 As System.Collections.Generic.Dictionary(Of String, Object))

        Try

            Me.WindowTitle = "帳票パターン選択"
            Me.GcSpreadGrid_DocumentUri = "/H2.Select;component/Views/Select_HaccyuusyaView.sgxml"

            ' dic holds no data here; it only reads named settings out of each entry's value
            ' through ValueGet.
            Dim dic As New SkClasses.Common.Dictionary
            Dim lstTreeTable_Model As New List(Of TreeTable_Model)

            Dim LstOrder = New List(Of 並び)

            For Each item In dic帳票
                Dim obj = New 並び With {
                    .key = item.Key,
                    .表示 = dic.ValueGet(item.Value, "表示", ""),
                    .分類2 = dic.ValueGet(item.Value, "分類2", ""),
                    .分類3 = dic.ValueGet(item.Value, "分類3", ""),
                    .パターン名 = dic.ValueGet(item.Value, "パターン名", ""),
                    .社内備考 = dic.ValueGet(item.Value, "社内備考", "")}

                ' 表示順 stays 0 when the setting is missing or not a whole number, so such entries
                ' sort ahead of any positive order; for example, orders "3", "x" and "1" become 3,
                ' 0 and 1, and the rows are listed x, 1, 3.
                Dim HyoujiJyun As Integer
                If Integer.TryParse(dic.ValueGet(item.Value, "表示順", ""), HyoujiJyun) Then
                    obj.表示順 = HyoujiJyun
                End If

                LstOrder.Add(obj)
            Next

            ' OrderBy is a stable sort, so entries with equal 表示順 keep the order in which dic帳票
            ' enumerated them.
            For Each row In LstOrder.OrderBy(Function(a) a.表示順)
                ' An entry is hidden only when 表示 reads False in any letter case; an empty or any
                ' other value keeps it.
                If LCase(row.表示) = LCase("False") Then Continue For

                Dim obj = New TreeTable_Model
                obj.ID = row.key
                obj.Level1 = row.分類2
                obj.Level2 = row.分類3
                ' The literal 表示しない in either category level also hides the entry, even when 表示
                ' allowed it.
                If obj.Level1 = "表示しない" Or obj.Level2 = "表示しない" Then
                    Continue For
                End If

                ' A blank or whitespace-only パターン名 falls back to the dictionary key, so the row
                ' still has a name to show.
                If Trim(row.パターン名) = "" Then
                    obj.Name = row.key
                Else
                    obj.Name = row.パターン名
                End If
                obj.KeyWord = row.社内備考

                lstTreeTable_Model.Add(obj)
            Next

            ' The filtered, ordered list is kept so that getKaisou_ParentID resolves parents
            ' against exactly the rows that are shown.
            Me._listTreeTable = lstTreeTable_Model

            Me.TreeTableConverter(lstTreeTable_Model)

        Catch ex As Exception

        End Try
    End Sub


    Private _listTreeTable As List(Of TreeTable_Model)

    ''' <summary>
    ''' ツリービュー基盤改修ver2025(仮称)に向けての要素
    ''' </summary>
    Private Structure 並び
        ''' <summary>
        ''' key is the dictionary key and becomes both the row ID and the fallback Name.
        ''' </summary>
        Public Property key As String
        Public Property 表示 As String
        Public Property 分類3 As String
        Public Property 分類2 As String
        Public Property パターン名 As String
        Public Property 社内備考 As String
        Public Property 表示順 As Integer
    End Structure

    ''' <summary>
    ''' These overrides do no lookup or loading, because every row comes from the constructor.
    ''' </summary>
    Public Overrides Function getItemRow(ID As String) As Row_Select_Base
        Return Nothing
    End Function

    Public Overrides Function getItemsSource() As Boolean

        Return True
    End Function

    'リストセレクト用（フィルタ&全件取得）追加メソッド
    Public Overrides Function addlstMeisai(parentID As String) As Boolean

        Return True

    End Function

    ''' <summary>
    ''' Kaisou_HyoujyunUser is not used; the parent is found from KaisouID in _listTreeTable alone.
    ''' </summary>
    Public Overrides Function getKaisou_ParentID(ByVal KaisouID As String, ByVal Kaisou_HyoujyunUser As String) As String

        Return TreeTable_getKaisou_ParentID(_listTreeTable, KaisouID)

    End Function

    Protected Overrides Function createMeisai() As Row_Select_Base
        Return New Row_CyouhyouPatternMaster
    End Function

    Public Overrides Function 表示状態の保存(lstTvModel As List(Of TreeView_Model)) As Boolean
        Return Nothing
    End Function
End Class

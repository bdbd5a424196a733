Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' The master search of the unit-price search (006 Select_ViewModel_Kensaku and the data view models): it
    ''' turns a master table row into a search entry (KensakuTaisyoMeisai_Model) and a search entry into a
    ''' result row (Row_Select_検索結果) of the lists. The subclasses are the masters (基礎単価, 単価表, 単価表
    ''' 機械運転, 損料単価, user 基礎単価). Written from its callers in 006.
    ''' Entry fields as the parts read them: A001 code, A006 区分, A007 標準/ユーザー, A008 種類, A010 shown name,
    ''' A011 名称・規格, A014 単位, M900 the row's parameters (コード=…), DicItiran the list values (名称=…, 規格=…).
    ''' </summary>
    Public Class ViewModel_マスター検索

        ''' <summary>True when a code search must match the whole code (else the code's start).</summary>
        Public Property blnコード検索完全一致 As Boolean

        ''' <summary>
        ''' A master row as a search entry: every column whose name starts with an entry field name (A001_…, L002_…,
        ''' M900_…) fills that field; name and spec (A011), unit (A014), 名称, 単位 and 階層名 are taken from M900 where it holds
        ''' them, as the read-back of the kept text takes them (ViewModel_Kensaku.M900名称単位).
        ''' </summary>
        Public Overridable Function DataSetRow_To_KensakuTaisyoMeisai_Model(ByVal row As DataRow) As KensakuTaisyoMeisai_Model
            Dim model As New KensakuTaisyoMeisai_Model
            If row Is Nothing Then Return model
            Dim t = GetType(KensakuTaisyoMeisai_Model)
            For Each col As DataColumn In row.Table.Columns
                If row.IsNull(col) Then Continue For
                Dim field As String = col.ColumnName.Split("_"c)(0)
                Dim p = t.GetProperty(field)
                If p Is Nothing OrElse Not p.CanWrite Then Continue For
                Try
                    p.SetValue(model, Convert.ChangeType(row(col), p.PropertyType))
                Catch ex As InvalidCastException
                Catch ex As FormatException
                End Try
            Next
            If String.IsNullOrEmpty(model.A010) Then model.A010 = model.A011
            ViewModel_Kensaku.M900名称単位(model)
            Return model
        End Function

        ''' <summary>A search entry as a result row of the lists (code, 区分, 標準/ユーザー, 種類, 名称・規格, 単位, 階層, ポイント).</summary>
        Public Overridable Function KensakuTaisyoMeisai_Model_To_Row_Select_検索結果(ByVal model As KensakuTaisyoMeisai_Model) As Row_Select_検索結果
            Dim row As New Row_Select_検索結果
            FillRow(row, model)
            Return row
        End Function

        ''' <summary>
        ''' The fields every result row takes from its entry; the row is its own obj (the lists hand it back). A master
        ''' detail, which has no A001, is named by its ID (A010); its hierarchy is its own count (L001) under its parent
        ''' (L002), by which the lists' hierarchy view shows it (H2.Select Select_View_Base.ExColumnView_Kaisou_ConfirmValue).
        ''' </summary>
        Protected Sub FillRow(ByVal row As Row_Select_検索結果, ByVal model As KensakuTaisyoMeisai_Model)
            Dim sk As New SkClasses.Common.SkStringMath.SkStringData
            row.ID = If(String.IsNullOrEmpty(model.A001), model.A010, model.A001)
            row.Kubun = model.A006
            row.HyoujyunUser = model.A007
            row.Type = model.A008
            row.Name = If(String.IsNullOrEmpty(model.A011), model.A010, model.A011)
            row.Kikaku = sk.PrmGet(model.DicItiran, "規格")
            row.単位 = model.A014
            row.KeyWord = model.A010
            row.Kaisou_ID = model.L001.ToString
            row.Kaisou_ParentID = model.L002.ToString
            row.Kaisou_HyoujyunUser = model.A007
            row.階層名 = model.階層名
            Dim point As Integer
            If Integer.TryParse(model.ポイント, point) Then row.ポイント = point
            Dim code As String = sk.PrmGet(model.M900, "コード")
            row.単価コード = If(String.IsNullOrEmpty(code), model.A001, code)
            row.Bikou = model.備考
            row.obj = row
        End Sub

    End Class

End Namespace

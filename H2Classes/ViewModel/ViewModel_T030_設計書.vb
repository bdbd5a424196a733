Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' A design document's title (T030/U030) and estimates (T031/U031) as the base-settings screens
    ''' edit them. The rows come from the design-document database (DataManager_Sekkeisyo) when
    ''' Global_Variable.Sekkeisyo_Data is set, else from the work database (DataManager_Sagyo), into
    ''' the application's DataSet ("dataset_sekkeisyo" / "dataset_sagyo") or a new one.
    ''' </summary>
    Public Class ViewModel_T030_設計書

        Public Property 設計書No As Integer
        Public Property _T030_設計書 As Row_T030_設計書
        Public Property childViewModel_T031_設計書_積算 As New ViewModel_T031_設計書_積算
        Public Property _dsSekkeisyo As DataSet_Sekkeisyo
        Public Property _dsSagyo As DataSet_Sagyo

        Private _titleRow As DataRow

        Public Sub New(ByVal int設計書No As Integer)
            設計書No = int設計書No
        End Sub

        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Private Shared Function AppProperty(ByVal key As String) As Object
            If System.Windows.Application.Current Is Nothing Then Return Nothing
            Return System.Windows.Application.Current.Properties(key)
        End Function

        ''' <summary>Reads the title and estimates of the document and makes the models.</summary>
        Public Function Fill_And_SetInstance() As Boolean
            Try
                Dim title As DataTable, sekisan As DataTable
                If Global_Variable.Sekkeisyo_Data Then
                    If _dsSekkeisyo Is Nothing Then _dsSekkeisyo = If(TryCast(AppProperty("dataset_sekkeisyo"), DataSet_Sekkeisyo), New DataSet_Sekkeisyo)
                    Dim dm As New DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)
                    If Not (dm.T030_FillBy_L000(_dsSekkeisyo, 設計書No) AndAlso dm.T031_FillBy_L000(_dsSekkeisyo, 設計書No)) Then Return False
                    title = _dsSekkeisyo.T030 : sekisan = _dsSekkeisyo.T031
                Else
                    If _dsSagyo Is Nothing Then _dsSagyo = If(TryCast(AppProperty("dataset_sagyo"), DataSet_Sagyo), New DataSet_Sagyo)
                    Dim dm As New DataManager_Sagyo(Global_Variable.CS_Sagyo)
                    If Not (dm.U030_FillBy_L000(_dsSagyo, 設計書No) AndAlso dm.U031_FillBy_L000(_dsSagyo, 設計書No)) Then Return False
                    title = _dsSagyo.U030 : sekisan = _dsSagyo.U031
                End If
                Return SetInstance(title, sekisan)
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>Makes the models from title and estimate tables already read.</summary>
        Public Function SetInstance(ByVal title As DataTable, ByVal sekisan As DataTable) As Boolean
            _titleRow = title.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) r.RowState <> DataRowState.Deleted AndAlso Not r.IsNull("L000_設計書No") AndAlso CInt(r("L000_設計書No")) = 設計書No)
            If _titleRow Is Nothing Then Return False
            Dim m As New Row_T030_設計書
            ViewModel_RowMapper.RowToModel(_titleRow, m, "T030_")
            m.設計書No = 設計書No
            m.ID = 設計書No.ToString()
            Dim m015 As DataColumn = M015Column()
            If m015 IsNot Nothing AndAlso Not _titleRow.IsNull(m015) Then m.T030_M015 = CStr(_titleRow(m015))
            ' The M015 items that are no T030_M015_* property are the added 工事情報 items (Kihon_ViewModel Update_active_設計書_積算).
            Dim sk As New SkClasses.Common.SkStringMath.SkStringData
            For Each kv In SkClasses.Common.SkStringMath.SkStringData.PrmToDictionary(m.T030_M015)
                If GetType(Row_T030_設計書).GetProperty("T030_M015_" & kv.Key) Is Nothing Then m.T030_M015_dic追加項目(kv.Key) = sk.KeywordHenkanToWord(kv.Value)
            Next
            _T030_設計書 = m
            childViewModel_T031_設計書_積算.設計書 = Me
            childViewModel_T031_設計書_積算.SetT031_設計書_積算From_DataTable(sekisan, 設計書No)
            ' The title of each estimate is its row's A011 (…事業名称タイトル) text.
            For Each t In childViewModel_T031_設計書_積算.lstT031_設計書_積算
                m.積算タイトル(t.T031_L001_積算ID) = If(t.T031_A011_経費区分名称_子設計書基本情報_事業名称タイトル, "")
            Next
            Return True
        End Function

        ''' <summary>The title row's M015 parameter column (T030 M015_M_予備1), or Nothing.</summary>
        Private Function M015Column() As DataColumn
            Return _titleRow.Table.Columns.Cast(Of DataColumn)().FirstOrDefault(Function(c) c.ColumnName.StartsWith("M015_"))
        End Function

        ''' <summary>Sets the title of the estimate (index 0-3) in the title model and in the estimate.</summary>
        Public Sub set積算タイトル(ByVal index As Integer, ByVal strTitle As String)
            If _T030_設計書 Is Nothing Then Return
            _T030_設計書.積算タイトル(index) = strTitle
            Dim t = childViewModel_T031_設計書_積算.lstT031_設計書_積算.FirstOrDefault(Function(x) x.T031_L001_積算ID = index)
            If t IsNot Nothing Then t.T031_A011_経費区分名称_子設計書基本情報_事業名称タイトル = strTitle
        End Sub

        ''' <summary>Writes the models back into the DataSet rows and saves title and estimates.</summary>
        Public Function save_DataSet() As Boolean
            Try
                If _titleRow Is Nothing OrElse _T030_設計書 Is Nothing Then Return False
                ViewModel_RowMapper.ModelToRow(_T030_設計書, _titleRow, "T030_")
                Dim m015 As DataColumn = M015Column()
                If m015 IsNot Nothing Then
                    Dim sk As New SkClasses.Common.SkStringMath.SkStringData
                    Dim text As String = If(_titleRow.IsNull(m015), "", CStr(_titleRow(m015)))
                    For Each kv In _T030_設計書.T030_M015_dic追加項目
                        text = sk.PrmSet(text, kv.Key & "=" & sk.KeywordHenkanToKey(kv.Value))
                    Next
                    If _titleRow.IsNull(m015) OrElse text <> CStr(_titleRow(m015)) Then _titleRow(m015) = text
                    _T030_設計書.T030_M015 = text
                End If
                childViewModel_T031_設計書_積算.ModelsToRows()
                If Global_Variable.Sekkeisyo_Data Then
                    Dim dm As New DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)
                    Return dm.T030_Update(_dsSekkeisyo) AndAlso dm.T031_Update(_dsSekkeisyo)
                Else
                    Dim dm As New DataManager_Sagyo(Global_Variable.CS_Sagyo)
                    Return dm.U030_Update(_dsSagyo) AndAlso dm.U031_Update(_dsSagyo)
                End If
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

    End Class

End Namespace

Namespace H2Classes.Model
    Partial Public Class DataManager_Hyoujyun
        ''' <summary>
        ''' T121 (船舶船員供用係数) rows valid on the date (D000 運用開始 on or before, D001 有効終了 on or after)
        ''' into a table named T121 (002's ViewModel_T121_船舶船員供用係数 reads it without a typed table).
        ''' </summary>
        Public Function T121_Fill_UNDER_D000_AND_ORVER_D001(ByVal table As Global.System.Data.DataTable, ByVal dat As Date) As Boolean
            table.TableName = "T121"
            Return Run(Function() FillTable(table, "[" & Col(table, "D000") & "] <= ? AND [" & Col(table, "D001") & "] >= ?", Nothing, True, dat, dat))
        End Function
    End Class
End Namespace

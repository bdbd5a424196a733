Imports System.Data
Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' Reading side of the printing settings (report patterns 帳票, templates/definitions 定義, code
    ''' reassignment コード付替, setting values 設定値). The saving side is part 001's Innsatu_ViewModel
    ''' (Save_To_DataSet, Save_Cyouhyou, Save_Cyouhyou_Patern) and H2_Insatu_ViewModel
    ''' (TemplateSave_toField_fromObj); every read here follows the same tables, keys and text forms:
    ''' T180/T280 (M010_備考 = serialized dictionary, keyed by L000_設計書No = category and
    ''' A000_帳票パターンカウントID = data ID) and T182/T282 (template pages E010..E013 and the definition
    ''' serialized under "定義" in M010_計算式, keyed by L000 = 2, A000 = pattern ID, A001 = template ID).
    ''' DicPrmRead merges the stored standard / user / design-document parameter texts (M015_M_予備1 of
    ''' T130 / T230 / U030 or T030) as part 005's VB6_Innsatu.DicPrmRead does.
    ''' </summary>
    Public Class ViewModel_Innsatu

        ''' <summary>Category number Save_Cyouhyou stores patterns under.</summary>
        Private Const intKubun_Cyouhyou As Integer = 2
        ''' <summary>Report division of the template rows (TemplateSave_toField_fromObj).</summary>
        Private Const intL000_Template As Integer = 2

        Private ReadOnly Property DsHyoujyun As DataSet_Hyoujyun
            Get
                Return TryCast(System.Windows.Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
            End Get
        End Property

        Private ReadOnly Property DsUser As DataSet_User
            Get
                Return TryCast(System.Windows.Application.Current.Properties("dataset_user"), DataSet_User)
            End Get
        End Property

        ''' <summary>Loads the pattern rows (T180 standard, T280 user) valid today. blnReload reads them again when already loaded.</summary>
        Public Function Get_Cyouhyou(ByVal blnReload As Boolean) As Boolean
            Try
                Dim ds1 As DataSet_Hyoujyun = DsHyoujyun
                Dim ds2 As DataSet_User = DsUser
                If blnReload OrElse ds1.T180.Rows.Count = 0 Then
                    Dim dm As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
                    If Not dm.T180_Fill_UNDER_D000_AND_ORVER_D001(ds1, Today, Today) Then Return False
                End If
                If blnReload OrElse ds2.T280.Rows.Count = 0 Then
                    Dim dm As New DataManager_User(Global_Variable.CS_User)
                    If Not dm.T280_Fill_UNDER_D000_AND_ORVER_D001(ds2, Today, Today) Then Return False
                End If
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Loads the template/definition rows (T182, T282) of every template the stored patterns name
        ''' (the "[DIC]" entries Save_To_DataSet leaves in place of each template).
        ''' blnReload reads a row again even when it is already loaded.
        ''' </summary>
        Public Function Get_Teigi(ByVal blnReload As Boolean) As Boolean
            Try
                For Each strKanrikubun As String In New String() {"標準", "ユーザー"}
                    Dim dic帳票 As New Dictionary(Of String, Object)
                    Load_From_DataSet(strKanrikubun, intKubun_Cyouhyou, dic帳票, "Cyouhyou", "dic帳票")
                    For Each kvpPattern As KeyValuePair(Of String, Object) In dic帳票
                        Dim dicPattern As Dictionary(Of String, Object) = TryCast(kvpPattern.Value, Dictionary(Of String, Object))
                        If dicPattern Is Nothing Then Continue For
                        For Each kvp As KeyValuePair(Of String, Object) In dicPattern
                            If TypeOf kvp.Value Is String AndAlso CStr(kvp.Value) = "[DIC]" Then
                                If strKanrikubun = "標準" Then
                                    Dim dm As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
                                    Dim row As DataSet_Hyoujyun.T182Row = Nothing
                                    If blnReload OrElse Not dm.Get_T182_L000_A000_I000_A001_L001(DsHyoujyun, row, intL000_Template, kvpPattern.Key, 0, kvp.Key, 0) Then
                                        dm.T182_FillBy_Key(DsHyoujyun, intL000_Template, kvpPattern.Key, 0, kvp.Key, 0)
                                    End If
                                Else
                                    Dim dm As New DataManager_User(Global_Variable.CS_User)
                                    Dim row As DataSet_User.T282Row = Nothing
                                    If blnReload OrElse Not dm.Get_T282_L000_A000_I000_A001_L001(DsUser, row, intL000_Template, kvpPattern.Key, 0, kvp.Key, 0) Then
                                        dm.T282_FillBy_Key(DsUser, intL000_Template, kvpPattern.Key, 0, kvp.Key, 0)
                                    End If
                                End If
                            End If
                        Next
                    Next
                Next
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Reads what Save_To_DataSet stored: the row of T180 (標準) or T280 (ユーザー) with
        ''' L000_設計書No = intL000 and A000_帳票パターンカウントID = strID; the section strKey of its
        ''' serialized M010_備考 is merged into dic (later keys replace earlier ones).
        ''' </summary>
        Public Function Load_From_DataSet(ByVal strKanrikubun As String, ByVal intL000 As Integer, ByRef dic As Dictionary(Of String, Object), ByVal strID As String, ByVal strKey As String) As Boolean
            Try
                Dim table As DataTable
                Select Case strKanrikubun
                    Case "標準"
                        table = DsHyoujyun.T180
                    Case "ユーザー"
                        table = DsUser.T280
                    Case Else
                        Return False
                End Select
                Dim myDic As New SkClasses.Common.Dictionary
                For Each row As DataRow In table.Rows
                    If row.RowState = DataRowState.Deleted Then Continue For
                    If row.IsNull("L000_設計書No") OrElse row.IsNull("A000_帳票パターンカウントID") Then Continue For
                    If CInt(row("L000_設計書No")) <> intL000 OrElse CStr(row("A000_帳票パターンカウントID")) <> strID Then Continue For
                    If row.IsNull("M010_備考") Then Return False
                    If dic Is Nothing Then dic = New Dictionary(Of String, Object)
                    Return myDic.DicReverse(strKey, CStr(row("M010_備考")), dic)
                Next
                Return False
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Reads the stored patterns: standard first, then user (a user pattern replaces a standard one of the same ID).
        ''' With strMode "テンプレート" every template of each pattern is read back from its field (Load_CyouhyouPattern).
        ''' </summary>
        Public Function Load_Cyouhyou(ByVal strMode As String, ByRef dic帳票 As Dictionary(Of String, Object)) As Boolean
            Try
                If dic帳票 Is Nothing Then dic帳票 = New Dictionary(Of String, Object)
                Dim dicRead As New Dictionary(Of String, Object)
                Load_From_DataSet("標準", intKubun_Cyouhyou, dicRead, "Cyouhyou", "dic帳票")
                Load_From_DataSet("ユーザー", intKubun_Cyouhyou, dicRead, "Cyouhyou", "dic帳票")
                For Each kvp As KeyValuePair(Of String, Object) In dicRead
                    Dim value As Object = kvp.Value
                    If strMode = "テンプレート" AndAlso TypeOf value Is Dictionary(Of String, Object) Then
                        Dim dicPattern As New Dictionary(Of String, Object)
                        Load_CyouhyouPattern(CType(value, Dictionary(Of String, Object)), dicPattern)
                        value = dicPattern
                    End If
                    dic帳票(kvp.Key) = value
                Next
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Copies one pattern into dicOut; each template entry (stored as "[DIC]", or a definition
        ''' dictionary) is read back from its field (TemplateRead_fromField_toObj) in the pattern's 分類1.
        ''' </summary>
        Public Function Load_CyouhyouPattern(ByVal dicPattern As Dictionary(Of String, Object), ByRef dicOut As Dictionary(Of String, Object)) As Boolean
            Try
                If dicOut Is Nothing Then dicOut = New Dictionary(Of String, Object)
                If dicPattern Is Nothing Then Return False
                Dim strKanrikubun As String = If(dicPattern.ContainsKey("分類1"), CStr(dicPattern("分類1")), "")
                Dim strPatternID As String = If(dicPattern.ContainsKey("パターンID"), CStr(dicPattern("パターンID")), "")
                For Each kvp As KeyValuePair(Of String, Object) In dicPattern
                    Dim isTemplate As Boolean = TypeOf kvp.Value Is Dictionary(Of String, Object) OrElse
                        (TypeOf kvp.Value Is String AndAlso CStr(kvp.Value) = "[DIC]")
                    If isTemplate Then
                        Dim strKubun As String = strKanrikubun
                        Dim strTemplateID As String = kvp.Key
                        Dim dicOld As Dictionary(Of String, Object) = TryCast(kvp.Value, Dictionary(Of String, Object))
                        If dicOld IsNot Nothing Then
                            If dicOld.ContainsKey("分類1") Then strKubun = CStr(dicOld("分類1"))
                            If dicOld.ContainsKey("テンプレートID") Then strTemplateID = CStr(dicOld("テンプレートID"))
                        End If
                        Dim dic定義 As New Dictionary(Of String, Object)
                        If TemplateRead_fromField_toObj(strKubun, strPatternID, strTemplateID, Nothing, Nothing, Nothing, Nothing, dic定義) AndAlso dic定義.Count > 0 Then
                            dicOut(kvp.Key) = dic定義
                        Else
                            dicOut(kvp.Key) = kvp.Value
                        End If
                    Else
                        dicOut(kvp.Key) = kvp.Value
                    End If
                Next
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Reads one template row (T182 標準 / T282 ユーザー; key L000 = 2, A000 = pattern ID, I000 = 0,
        ''' A001 = template ID, L001 = 0): the pages E010..E013 into objE010..objE013 and the definition
        ''' stored under "定義" in M010_計算式 into dic定義. The reverse of TemplateSave_toField_fromObj.
        ''' </summary>
        Public Function TemplateRead_fromField_toObj(ByVal strKanrikubun As String, ByVal strPaternID As String, ByVal strTemplateID As String,
                                                     ByRef objE010 As Object, ByRef objE011 As Object, ByRef objE012 As Object, ByRef objE013 As Object,
                                                     ByRef dic定義 As Dictionary(Of String, Object)) As Boolean
            Try
                Dim row As DataRow = Nothing
                Select Case strKanrikubun
                    Case "標準"
                        Dim dm As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
                        Dim rec As DataSet_Hyoujyun.T182Row = Nothing
                        If dm.Get_T182_L000_A000_I000_A001_L001(DsHyoujyun, rec, intL000_Template, strPaternID, 0, strTemplateID, 0) Then row = rec
                    Case "ユーザー"
                        Dim dm As New DataManager_User(Global_Variable.CS_User)
                        Dim rec As DataSet_User.T282Row = Nothing
                        If dm.Get_T282_L000_A000_I000_A001_L001(DsUser, rec, intL000_Template, strPaternID, 0, strTemplateID, 0) Then row = rec
                End Select
                If row Is Nothing Then Return False

                objE010 = If(row.IsNull("E010_テンプレート１"), Nothing, row("E010_テンプレート１"))
                objE011 = If(row.IsNull("E011_テンプレート２"), Nothing, row("E011_テンプレート２"))
                objE012 = If(row.IsNull("E012_テンプレート３"), Nothing, row("E012_テンプレート３"))
                objE013 = If(row.IsNull("E013_テンプレート４"), Nothing, row("E013_テンプレート４"))

                If dic定義 Is Nothing Then dic定義 = New Dictionary(Of String, Object)
                If Not row.IsNull("M010_計算式") Then
                    Dim myDic As New SkClasses.Common.Dictionary
                    myDic.DicReverse("定義", CStr(row("M010_計算式")), dic定義)
                End If
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Reads field strFieldName of the open design document's row: T030 (設計書データ, blnSekkeisyo_Data)
        ''' or U030 (作業データ). strAtai gets the value ("" when empty), strType the field's data type name.
        ''' </summary>
        Public Function SekkeisyoKihonkoumoku_Read_sub_atai(ByVal strFieldName As String, ByVal blnSekkeisyo_Data As Boolean,
                                                           ByVal dsSekkeisyo As DataSet_Sekkeisyo, ByVal dsSagyo As DataSet_Sagyo,
                                                           ByRef strAtai As String, ByRef strType As String) As Boolean
            Try
                Dim table As DataTable = If(blnSekkeisyo_Data, CType(dsSekkeisyo.T030, DataTable), CType(dsSagyo.U030, DataTable))
                strAtai = ""
                strType = ""
                If Not table.Columns.Contains(strFieldName) Then Return False
                strType = table.Columns(strFieldName).DataType.Name
                Dim row As DataRow = table.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) r.RowState <> DataRowState.Deleted)
                If row Is Nothing Then Return False
                If Not row.IsNull(strFieldName) Then strAtai = CStr(row(strFieldName))
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Merges the stored parameter texts (M015_M_予備1) of the standard set (T130), the user set
        ''' (T230) and the design document (T030 or U030, by blnSekkeisyo_Data), row 行No = intSekkeisyoNo,
        ''' in that order, as part 005's VB6_Innsatu.DicPrmRead: dic帳票 and dicコード付替 from all three,
        ''' dic設定値 and dic広島内訳書 (into dic設定) from the design document only; the stored display order
        ''' ("dicその他", design document before user) reorders dic帳票 and dicコード付替.
        ''' dicコード付替org receives a copy of the merged dicコード付替, strM015 the design document's text.
        ''' </summary>
        Public Function DicPrmRead(ByVal strKey As String,
                                   ByRef dic帳票 As Dictionary(Of String, Object),
                                   ByRef dicコード付替 As Dictionary(Of String, Object),
                                   ByRef dicコード付替org As Dictionary(Of String, Object),
                                   ByRef dic設定値 As Dictionary(Of String, Object),
                                   ByRef dic定数 As Dictionary(Of String, Object),
                                   ByRef dic設定 As Dictionary(Of String, Object),
                                   ByVal intSekkeisyoNo As Integer,
                                   ByVal dsSekkeisyo As DataSet_Sekkeisyo,
                                   ByVal dsSagyo As DataSet_Sagyo,
                                   ByVal dsHyoujyun As DataSet_Hyoujyun,
                                   ByVal dsUser As DataSet_User,
                                   ByVal blnSekkeisyo_Data As Boolean,
                                   ByRef strM015 As String) As Boolean
            Try
                Dim cDic As New SkClasses.Common.Dictionary
                If dic帳票 Is Nothing Then dic帳票 = New Dictionary(Of String, Object)
                If dicコード付替 Is Nothing Then dicコード付替 = New Dictionary(Of String, Object)
                If dic設定値 Is Nothing Then dic設定値 = New Dictionary(Of String, Object)
                If dic設定 Is Nothing Then dic設定 = New Dictionary(Of String, Object)

                Dim sWK As String = Read_M015(dsHyoujyun.T130, intSekkeisyoNo)
                If sWK <> "" Then
                    cDic.DicReverse("dic帳票", sWK, dic帳票)
                    cDic.DicReverse("dicコード付替", sWK, dicコード付替)
                End If

                Dim dicその他 As New Dictionary(Of String, Object)
                sWK = Read_M015(dsUser.T230, intSekkeisyoNo)
                If sWK <> "" Then
                    cDic.DicReverse("dic帳票", sWK, dic帳票)
                    cDic.DicReverse("dicコード付替", sWK, dicコード付替)
                    cDic.DicReverse("dicその他", sWK, dicその他)
                End If

                Dim dicその他2 As New Dictionary(Of String, Object)
                sWK = Read_M015(If(blnSekkeisyo_Data, CType(dsSekkeisyo.T030, DataTable), CType(dsSagyo.U030, DataTable)), intSekkeisyoNo)
                strM015 = sWK
                If sWK <> "" Then
                    cDic.DicReverse("dic帳票", sWK, dic帳票)
                    cDic.DicReverse("dicコード付替", sWK, dicコード付替)
                    cDic.DicReverse("dic設定値", sWK, dic設定値)
                    cDic.DicReverse("dicその他", sWK, dicその他2)
                    cDic.DicReverse("dic広島内訳書", sWK, dic設定)
                End If

                Dim dicSPrint As Dictionary(Of String, Object) = If(dicその他2.Count = 0, dicその他, dicその他2)
                If dicSPrint.Count > 0 Then
                    Dim dic帳票Temp As New Dictionary(Of String, Object)
                    Dim dicコード付替Temp As New Dictionary(Of String, Object)
                    For Each item As KeyValuePair(Of String, Object) In CType(dicSPrint("帳票"), Dictionary(Of String, Object))
                        If item.Key <> "分類1" AndAlso dic帳票.ContainsKey(item.Key) Then dic帳票Temp.Add(item.Key, dic帳票(item.Key))
                    Next
                    For Each item As KeyValuePair(Of String, Object) In CType(dicSPrint("コード付替"), Dictionary(Of String, Object))
                        If item.Key <> "分類1" AndAlso dicコード付替.ContainsKey(item.Key) Then dicコード付替Temp.Add(item.Key, dicコード付替(item.Key))
                    Next
                    dic帳票 = dic帳票Temp
                    dicコード付替 = dicコード付替Temp
                End If

                dicコード付替org = New Dictionary(Of String, Object)
                cDic.dicCopy(dicコード付替org, dicコード付替)
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>M015_M_予備1 of the row 行No = intRowNo, "" when there is none.</summary>
        Private Function Read_M015(ByVal table As DataTable, ByVal intRowNo As Integer) As String
            If table Is Nothing Then Return ""
            For Each row As DataRow In table.Rows
                If row.RowState = DataRowState.Deleted OrElse row.IsNull("行No") Then Continue For
                If CInt(row("行No")) = intRowNo Then
                    If row.IsNull("M015_M_予備1") Then Return ""
                    Return CStr(row("M015_M_予備1"))
                End If
            Next
            Return ""
        End Function

    End Class

End Namespace

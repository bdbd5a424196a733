' Loads and saves print-pattern settings stored as serialized text in the M015_M_予備1 column of
' three tables, each looked up by row number: T130 in the standard dataset, T230 in the user
' dataset and U030 in the work dataset. DicPrmRead reads the three strings in that order and has
' DicReverse deserialize each one and merge named sections into the caller's dictionaries, so each
' later layer overrides the earlier ones. It then reorders the report and code-reassignment
' patterns by a stored order list. The three save methods write a string back to the same column.
' Show_KiniriView adapts a Scripting.Dictionary caller to the Dictionary(Of String, Object)
' overload and converts the result back.
Imports System.Printing
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports SkClasses

Namespace H2.Sekisan
    Partial Public Class VB6_Innsatu

        ''' <summary>
        ''' 帳票パターンと付け替えパターンを読み込む
        ''' </summary>
        ''' <param name="dic帳票"></param>
        ''' <param name="dicコード付替"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DicPrmRead(ByRef dic帳票 As Dictionary(Of String, Object),
                                   ByRef dicコード付替 As Dictionary(Of String, Object),
                                   ByRef dic設定値 As Dictionary(Of String, Object),
                                   ByVal L000 As Integer,
                                   Optional ByVal CS_Hyoujyun As String = Nothing) As Boolean
            ' Any exception in the body returns False, including one from the table lookups or
            ' from an order list with no "帳票" or "コード付替" entry. By then the ByRef dictionaries may
            ' already hold partly merged data.
            Try
                ' Only when a standard-book connection string is passed is it stored on the shared
                ' Global_Variable from the application properties, before Hyoujyun_T130_M015 reads
                ' CS_Hyoujyun.
                If IsNothing(CS_Hyoujyun) = False Then
                    Global_Variable = DirectCast(Application.Current.Properties("variable"), Global_Variable)
                    Global_Variable.CS_Hyoujyun = CS_Hyoujyun
                End If

                Dim sWK As String

                ' Layer one: the standard-book row supplies defaults for the report and
                ' code-reassignment patterns only. An empty string, meaning no row or a null
                ' column, skips the layer.
                sWK = Hyoujyun_T130_M015(L000)

                If sWK <> "" Then
                    DicReverse("dic帳票", sWK, dic帳票)
                    DicReverse("dicコード付替", sWK, dicコード付替)
                End If

                ' Layer two: the user-settings row overrides keys from layer one, because
                ' DicReverse replaces existing keys. Its "dicその他" section is kept apart as a
                ' candidate order list.
                sWK = User_T230_M015(L000)

                Dim dicその他 As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

                If sWK <> "" Then
                    DicReverse("dic帳票", sWK, dic帳票)
                    DicReverse("dicコード付替", sWK, dicコード付替)
                    DicReverse("dicその他", sWK, dicその他)

                End If

                ' Layer three: the work row overrides both earlier layers and is the only source
                ' of dic設定値. For example, if T130 gives 帳票 key A=1 and U030 gives A=2, A ends as
                ' 2.
                sWK = Sekkei_U030_M015(L000)

                Dim dicその他2 As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                If sWK <> "" Then
                    DicReverse("dic帳票", sWK, dic帳票)
                    DicReverse("dicコード付替", sWK, dicコード付替)
                    DicReverse("dic設定値", sWK, dic設定値)
                    DicReverse("dicその他", sWK, dicその他2)
                End If

                Dim dicSPrint As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                ' The work row's order list wins whenever it has any entry. Otherwise the user
                ' row's list is used, even when that one is empty too.
                If dicその他2.Count = 0 Then
                    dicSPrint = dicその他
                Else
                    dicSPrint = dicその他2
                End If

                ' With an order list, both pattern dictionaries are rebuilt in the list's key
                ' order. Keys absent from the list are dropped, and listed keys missing from the
                ' merged data are reported and skipped. With no list, the merged dictionaries are
                ' returned unchanged.
                If dicSPrint.Count > 0 Then
                    Dim dic帳票Temp As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                    Dim dicコード付替Temp As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

                    ' Keys are taken in the list's order, skipping "分類1". For example, a list of
                    ' 分類1, B, A over merged keys A and B adds B and then A to dic帳票Temp.
                    For Each item In dicSPrint("帳票")
                        If item.Key <> "分類1" Then
                            If dic帳票.ContainsKey(item.Key) Then
                                dic帳票Temp.Add(item.Key, dic帳票(item.Key))
                            Else
                                MessageBox.Show("帳票パターン表示順情報が不正です。⇒" & item.Key)
                            End If
                        End If
                    Next

                    For Each item In dicSPrint("コード付替")
                        If item.Key <> "分類1" Then
                            If dicコード付替.ContainsKey(item.Key) Then
                                dicコード付替Temp.Add(item.Key, dicコード付替(item.Key))
                            Else
                                MessageBox.Show("コード付替パターン表示順情報が不正です。⇒" & item.Key)
                            End If
                        End If
                    Next

                    ' Reassigning the ByRef parameters hands the caller new dictionary objects.
                    ' The objects passed in keep their merged content.
                    dic帳票 = dic帳票Temp
                    dicコード付替 = dicコード付替Temp
                End If

                Return True

            Catch ex As Exception
                Return False
            End Try


        End Function


        ''' <summary>
        ''' U030の内容からM015（予備1）を読み込む
        ''' </summary>
        ''' <param name="L000"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Sekkei_U030_M015(ByVal L000 As Integer) As String
            ' Returns the serialized settings of the first U030 row whose 行No equals L000, or ""
            ' when no row matches or the column is null. The dataset comes from the
            ' "dataset_sagyo" application property. Exceptions are not caught here and reach
            ' DicPrmRead's Catch.
            Dim wRowNo As Integer

            wRowNo = L000


            'データ取得
            Dim ds As DataSet_Sagyo = TryCast(Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
            Dim sekkei As New DataManager_Sekkeisyo(Global_Variable.CS_Sagyo)

            ' rows is a deferred query, so Count and rows(0) each run it over U030 again.
            Dim rows = From p In ds.U030 Where p.行No = wRowNo
            'データの存在チェック
            If rows.Count > 0 AndAlso rows(0).IsM015_M_予備1Null() = False Then
                Return rows(0).M015_M_予備1
            Else
                Return ""
            End If

        End Function

        ''' <summary>
        ''' {基準書｛社員/会社/託送企画｝への反映穴抜き}
        ''' </summary>
        ''' <param name="L000"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function User_T230_M015(ByVal L000 As Integer) As String
            ' Same lookup against T230 of the "dataset_user" property. It returns "" when nothing
            ' is stored for the row.
            Dim wRowNo As Integer

            wRowNo = L000


            'データ取得
            Dim ds As DataSet_User = TryCast(Application.Current.Properties("dataset_user"), DataSet_User)
            Dim sekkei As New DataManager_Sekkeisyo(Global_Variable.CS_User)

            Dim rows = From p In ds.T230 Where p.行No = wRowNo
            'データの存在チェック
            If rows.Count > 0 AndAlso rows(0).IsM015_M_予備1Null() = False Then
                Return rows(0).M015_M_予備1
            Else
                Return ""
            End If

        End Function

        ''' <summary>
        ''' {標準書｛社員/会社/託送企画｝}
        ''' </summary>
        ''' <param name="L000"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Hyoujyun_T130_M015(ByVal L000 As Integer) As String
            ' Same lookup against T130 of the "dataset_hyoujyun" property. Its DataManager uses
            ' CS_Hyoujyun, which DicPrmRead may have just set.
            Dim wRowNo As Integer

            wRowNo = L000

            'データ取得
            Dim ds As DataSet_Hyoujyun = TryCast(Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
            Dim sekkei As New DataManager_Sekkeisyo(Global_Variable.CS_Hyoujyun)

            Dim rows = From p In ds.T130 Where p.行No = wRowNo
            'データの存在チェック
            If rows.Count > 0 AndAlso rows(0).IsM015_M_予備1Null() = False Then
                Return rows(0).M015_M_予備1
            Else
                Return ""
            End If

        End Function

        ''' DicReverse：ディクショナリデータに戻す
        Private Function DicReverse(strKey As String, strPrm As String, ByRef dic As Dictionary(Of String, Object))
            ' Deserializes strPrm into a dictionary of named sections and merges into dic only the
            ' section whose name equals strKey with spaces trimmed. Each inner key is added or
            ' overwritten, so the string processed last wins. Returns True, or False on any
            ' exception, in which case dic may be partly updated.
            Try
                Dim cDic As New Common.Dictionary
                Dim strdicTemp As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dim intNo As Integer
                cDic.dicserializeReverce(intNo, strdicTemp, strPrm)
                For Each kvp In strdicTemp
                    Dim strdicKihon As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                    ' Every top-level value, matching or not, is converted to a dictionary here. A
                    ' section whose value is not one therefore ends the merge with False.
                    strdicKihon = strdicTemp(kvp.Key)
                    If kvp.Key = Trim(strKey) Then
                        ' キーが存在した場合の処理
                        For Each kvp2 In strdicKihon
                            'Key=分類3 、Value={ 分類4:01,分類5:8821 }
                            If dic.ContainsKey(kvp2.Key) Then
                                dic(kvp2.Key) = kvp2.Value
                            Else
                                dic.Add(kvp2.Key, kvp2.Value)
                            End If
                        Next
                    End If
                Next

                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' U030のM015（予備1）にdic帳票を保管する
        ''' </summary>
        ''' <param name="strPrm"></param>
        ''' <param name="L000"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function dicPrnSaveSekkei(ByRef strPrm As String, ByVal L000 As Integer) As Boolean
            ' Writes strPrm into the first U030 row with 行No = L000 in the in-memory dataset only;
            ' unlike the T130 and T230 savers, no update method is called here. Returns True even
            ' when no row matches.
            Dim wRowNo As Integer
            wRowNo = L000
            Try

                'データ取得
                Dim ds As DataSet_Sagyo = TryCast(Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
                Dim sekkei As New DataManager_Sekkeisyo(Global_Variable.CS_Sagyo)

                Dim rows = From p In ds.U030 Where p.行No = wRowNo
                'データの存在チェック
                If rows.Count > 0 Then
                    rows(0).M015_M_予備1 = strPrm
                End If

                Return True

            Catch ex As Exception
                Return False
            End Try

        End Function

        ''' <summary>
        ''' 標準書変更履歴D.T130にdic帳票を保管する
        ''' </summary>
        ''' <param name="strPrm"></param>
        ''' <param name="L000"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function dicPrnSaveHyojyun(ByRef strPrm As String, ByVal L000 As Integer) As Boolean
            ' Sets the column on the matching T130 row, then passes the whole dataset to
            ' T130_Update. The update runs even when no row matched, and any exception gives
            ' False.
            Dim wRowNo As Integer
            wRowNo = L000
            Try
                Dim ds As DataSet_Hyoujyun = TryCast(Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
                Dim cls As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
                Dim rows = From p In ds.T130 Where p.行No = wRowNo
                'データの存在チェック
                If rows.Count > 0 Then
                    rows(0).M015_M_予備1 = strPrm
                End If
                cls.T130_Update(ds)

                Return True

            Catch ex As Exception
                Return False
            End Try

        End Function

        ''' <summary>
        ''' ユーザー設定書T230のM015（予備1）にstrPrmを保管する
        ''' </summary>
        ''' <param name="strPrm"></param>
        ''' <param name="L000"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function dicPrnSaveUser(ByRef strPrm As String, ByVal L000 As Integer) As Boolean
            ' Same as the T130 saver but for T230 in the user dataset, persisted through
            ' T230_Update.
            Dim wRowNo As Integer
            wRowNo = L000
            Try
                'データ取得
                Dim ds As DataSet_User = TryCast(Application.Current.Properties("dataset_user"), DataSet_User)
                Dim cls As New DataManager_User(Global_Variable.CS_User)

                Dim rows = From p In ds.T230 Where p.行No = wRowNo
                'データの存在チェック
                If rows.Count > 0 Then
                    rows(0).M015_M_予備1 = strPrm
                End If
                cls.T230_Update(ds)

                Return True

            Catch ex As Exception
                Return False
            End Try

        End Function

        ''' <summary>
        ''' 引数内にユーザー設定書を保存する
        ''' </summary>
        ''' <param name="sdicPrm">
        '''   dic帳票={KEY:タブ名,VALUE:{Key='分類3';Value={ DUMMY:'' }},KEY:一覧,VALUE:{}}
        ''' </param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Show_KiniriView(ByRef sdicPrm As Scripting.Dictionary) As Boolean
            'ディクショナリのキーと値の例
            'mvarParameter = {KEY:タブNO,                 VALUE:"エラーフラグ"}
            'dic帳票={KEY:タブ名,                         VALUE:{Key='分類3';Value={ DUMMY:'' }},
            '       ,KEY:一覧名,                         VALUE:{}}
            'dicプリンタ={KEY:プリンタ名,                    VALUE:{KEY:既定プリンタ,VALUE:"1"},
            '            KEY:用紙名,VALUE:{KEY:用紙サイズ,VALUE:"A4"},{KEY:用紙方向,VALUE:"1"},
            '            {KEY:印刷品質,VALUE:"Highest"},{KEY:片面/両面,VALUE:"片面"},
            '            {KEY:部単位で印刷,VALUE:"1"},{KEY:校合印刷,VALUE:1},,{KEY:部数,VALUE:"1"},,{KEY:配置,VALUE:{}},,{KEY:両面印刷(短辺),VALUE:"1"}
            'dic詳細  ={KEY:ダイアログ表示, VALUE:{KEY:y座標,  VALUE:390},{KEY:左方向,VALUE:fasle},{KEY:行間隔,VALUE:"1"},
            '		   {KEY:倍率,        VALUE:"0.721795318465932576"},{KEY:幅合わせ,VALUE:1},{KEY:高さ合わせ,VALUE:1},
            '		   {KEY:x座標,       VALUE:244},{KEY:上方向,VALUE:false},{KEY:列間隔,VALUE:"1"},{KEY:反転,VALUE:"0"},
            '		   {KEY:dataGUI_Height,VALUE:412},{KEY:dataGUI_Width,VALUE:810},{KEY:タイトル,VALUE:"印刷設定編集"}}

            Dim dicPrm As New Common.Dictionary
            ' prm starts as Nothing so the Finally block has a defined value even if the first
            ' conversion fails.
            Dim prm As Dictionary(Of String, Object) = Nothing
            Dim blnReturnUICHanged As Boolean = False
            Try

                '文字型の辞書を、オブジェクト型に詰め替え - ユーザー設定書
                prm = dicPrm.ConvertFromScriptingDictionary(sdicPrm)

                ' Calls the Dictionary(Of String, Object) overload, which works on prm, and
                ' returns its Boolean result unchanged.
                blnReturnUICHanged = Show_KiniriView(prm)

                Return blnReturnUICHanged
            Catch ex As Exception
                Return False
            Finally
                'オブジェクト型の辞書を、文字型に詰め替え直し
                Dim tempsdicPrm As Scripting.Dictionary = sdicPrm
                Try
                    ' sdicPrm is ByRef, so the caller receives the new Scripting.Dictionary. Only
                    ' after that succeeds is the old object emptied with RemoveAll, and any other
                    ' reference to it then sees it empty. If the conversion fails, the caller
                    ' keeps the old object unchanged and the error is swallowed.
                    sdicPrm = dicPrm.ConvertToScriptingDictionary(prm)
                    tempsdicPrm.RemoveAll()
                Catch ex As Exception
                End Try
                tempsdicPrm = Nothing
            End Try
        End Function

    End Class

End Namespace

' Loads and saves the data behind the "Sonota" tab, using datasets and logs shared through
' Application.Current.Properties. GetRow_Sonota copies the first U030 row of the Sagyo dataset
' into a new row_Sonota, and PutRow_Sonota writes a row_Sonota back into a U030 row. Five extra
' values travel inside the single M900_M_予備2 string as named parameters, read with PrmGet and
' merged back with PrmSet. GetCollection_SanshouData refills a collection with T400 rows fetched
' by DataManager_Sonota for a given key. Each method logs any exception to both logs and returns
' False instead of rethrowing.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports H2Classes.Model
Imports H2.Kihon.Kihon_Model
Imports SkClasses.Common.Convert
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath

Public Class Kihon_ViewModel_Sonota

    ''' <summary>
    ''' These lookups run when the instance is created, so the shared objects must already be in
    ''' Application.Current.Properties by then; TryCast leaves a field Nothing if a key holds no
    ''' object of the expected type.
    ''' </summary>
    Dim myEventlog As SkEventLog = TryCast(Application.Current.Properties("eventlog"), SkEventLog)
    Dim myFilelog As SkFileLog = TryCast(Application.Current.Properties("filelog"), SkFileLog)
    Dim myConvert As Convert = New Convert
    Dim Global_Variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
    Public _dsSagyo As DataSet_Sagyo = TryCast(Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
    Dim _dsSonota As DataSet_Sonota = TryCast(Application.Current.Properties("dataset_sonota"), DataSet_Sonota)

    Public _rowSonota As New row_Sonota
    ''' <summary>
    ''' GetCollection_SanshouData clears and refills whichever collection it is given, so each
    ''' instance stays the same object while its contents change.
    ''' </summary>
    Public _Collection_Sonota_SanshoData_A020 As New ObservableCollection(Of row_Sonota_SanshoData)
    Public _Collection_Sonota_SanshoData_A026 As New ObservableCollection(Of row_Sonota_SanshoData)
    Public _Collection_Sonota_SanshoData_A033 As New ObservableCollection(Of row_Sonota_SanshoData)

    ''' <summary>
    ''' 「参照データ」をコレクションにセットする
    ''' </summary>
    ''' <param name="obsSanshouData"></param>
    ''' <param name="strSanshou"></param>
    ''' <returns></returns>
    Public Function GetCollection_SanshouData(ByRef obsSanshouData As ObservableCollection(Of row_Sonota_SanshoData), strSanshou As String) As Boolean
        Try
            ' Clearing first means a key with no data, or an exception partway through, leaves the
            ' collection empty or only partly filled rather than holding the previous key's rows.
            obsSanshouData.Clear()

            Dim lstSanshouData As New List(Of DataSet_Sonota.T400Row)

            ' A new DataManager_Sonota is built on every call from the CS_Sonota setting held in
            ' Global_Variable.
            Dim cls As New DataManager_Sonota(Global_Variable.CS_Sonota)
            ' When the lookup returns False, nothing is added and the method still returns True
            ' with an empty collection.
            If cls.GetList_T400_A000(_dsSonota, lstSanshouData, strSanshou) Then
                For Each r As DataSet_Sonota.T400Row In lstSanshouData
                    Dim row As New row_Sonota_SanshoData
                    ' Only the row number and list text are carried over from each T400 row.
                    row.L003 = r.L003_行
                    row.A010 = r.A010_リストデータ
                    obsSanshouData.Add(row)
                Next
            Else
                '何もしない
            End If
            ' True means no exception occurred, not that any rows were found.
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 「その他」タブの内容をセットする
    ''' </summary>
    ''' <returns></returns>
    Public Function GetRow_Sonota(ByRef rowSonota As row_Sonota) As Boolean
        Try
            Dim ss As New SkStringData
            Dim row_U030 As DataSet_Sagyo.U030Row

            ' Because rowSonota is ByRef, the caller's variable is replaced by this new object,
            ' even when U030 has no rows and every property stays at its default.
            rowSonota = New row_Sonota

            ' Only the first U030 row is read; any later rows are ignored.
            If _dsSagyo.U030.Count > 0 Then
                row_U030 = _dsSagyo.U030(0)
                ' Each null column is skipped, leaving the matching property at the default of the
                ' new row_Sonota.
                If row_U030.IsA015_事業名_タイトルNull Then
                Else
                    rowSonota.JigyoNameTitle = row_U030.A015_事業名_タイトル
                End If
                If row_U030.IsA020_事業名Null Then
                Else
                    rowSonota.JigyoName = row_U030.A020_事業名
                End If
                If row_U030.IsA032_路線名Null Then
                Else
                    rowSonota.RosenName = row_U030.A032_路線名
                End If
                If row_U030.IsD010_事業年度Null Then
                Else
                    rowSonota.Year = row_U030.D010_事業年度
                End If
                If row_U030.IsD011_起工年度Null Then
                Else
                    rowSonota.KikouDate = row_U030.D011_起工年度
                End If
                If row_U030.IsA026_事業者名Null Then
                Else
                    rowSonota.Jigyosha = row_U030.A026_事業者名
                End If
                If row_U030.IsA033_代理人Null Then
                Else
                    rowSonota.Dairinin = row_U030.A033_代理人
                End If
                If row_U030.IsA030_設計書番号Null Then
                Else
                    rowSonota.SekkeishoNo = row_U030.A030_設計書番号
                End If
                If row_U030.IsM010_備考_表紙Null Then
                Else
                    rowSonota.HyoshiBikou = row_U030.M010_備考_表紙
                End If
                If row_U030.IsD014_設計日Null Then
                Else
                    rowSonota.Sekkeibi = row_U030.D014_設計日
                End If
                If row_U030.IsA029_設計者名Null Then
                Else
                    rowSonota.SekkeishaName = row_U030.A029_設計者名
                End If
                If row_U030.IsM011_備考Null Then
                Else
                    rowSonota.Bikou = row_U030.M011_備考
                End If
                ' A null M900 column gives an empty string, so each PrmGet below searches an empty
                ' parameter string.
                Dim prmstr As String = String.Empty
                If row_U030.IsM900_M_予備2Null Then
                Else
                    prmstr = row_U030.M900_M_予備2
                End If
                '納期=
                rowSonota.DeliveryTime = ss.PrmGet(prmstr, "納期")
                '支払条件=
                rowSonota.ShiharaiJoken = ss.PrmGet(prmstr, "支払条件")
                '受渡方法=
                rowSonota.Ukewatashi = ss.PrmGet(prmstr, "受渡方法")
                '見積有効期限=
                rowSonota.MYukoKigen = ss.PrmGet(prmstr, "見積有効期限")
                ' These five names must match the keys PutRow_Sonota writes with PrmSet, or saved
                ' values will not be read back.
                rowSonota.Tanto = ss.PrmGet(prmstr, "担当者")
            End If


            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 「その他」タブの内容をセットする
    ''' </summary>
    ''' <returns></returns>
    Public Function PutRow_Sonota(ByRef row_U030 As DataSet_Sagyo.U030Row, rowSonota As row_Sonota) As Boolean
        Try
            Dim ss As New SkStringData

            ' All twelve mapped columns are overwritten unconditionally from rowSonota, with no
            ' null checks as in GetRow_Sonota.
            With rowSonota
                row_U030.A015_事業名_タイトル = .JigyoNameTitle
                row_U030.A020_事業名 = .JigyoName
                row_U030.A032_路線名 = .RosenName
                row_U030.D010_事業年度 = .Year
                row_U030.D011_起工年度 = .KikouDate
                row_U030.A026_事業者名 = .Jigyosha
                row_U030.A033_代理人 = .Dairinin
                row_U030.A030_設計書番号 = .SekkeishoNo
                row_U030.M010_備考_表紙 = .HyoshiBikou
                row_U030.D014_設計日 = .Sekkeibi
                row_U030.A029_設計者名 = .SekkeishaName
                row_U030.M011_備考 = .Bikou
                ' The existing M900 string is used as the starting point, so PrmSet works on the
                ' current contents rather than on a new string.
                Dim prmstr As String = String.Empty
                If row_U030.IsM900_M_予備2Null Then
                Else
                    prmstr = row_U030.M900_M_予備2
                End If
                '納期=
                prmstr = ss.PrmSet(prmstr, "納期=" & .DeliveryTime)
                '支払条件=
                prmstr = ss.PrmSet(prmstr, "支払条件=" & .ShiharaiJoken)
                '受渡方法=
                prmstr = ss.PrmSet(prmstr, "受渡方法=" & .Ukewatashi)
                '見積有効期限=
                prmstr = ss.PrmSet(prmstr, "見積有効期限=" & .MYukoKigen)
                ' Each PrmSet result feeds the next call, and every value is passed in
                ' "name=value" form under the same names GetRow_Sonota reads.
                prmstr = ss.PrmSet(prmstr, "担当者=" & .Tanto)

                ' The column is written once, after all five values have been merged.
                row_U030.M900_M_予備2 = prmstr

            End With

            Return True

        Catch ex As Exception
            ' On failure, any columns already assigned above keep their new values, because
            ' nothing is rolled back.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function


End Class

' Builds and saves the calculation-settings rows for one detail line, identified by 設計書No, 積算No
' and 明細ID, on top of Kihon_ViewModel_KeisanSettei. Construction either reads the line from the
' Sagyo database through GetKeisanSetteiMeisai_Sagyo, unless Global_Variable.Sekkeisyo_Data is
' True, or wraps rows the caller already has; both paths then call Set率掛け設定モード. Loading fills
' _Row_KeisanSettei_Header from the settings string held in the U040 row's M032_M_予備1. It fills
' _KeisanSettei_MeisaiCollection with a fixed set of rows, each taken from that stored header when
' present and otherwise made from U040 and U041 values. Save writes the edited collection back
' into the header, and GetKeisanSetteiKoumokuList supplies the tab tree for these settings.
Imports H2.Kihon.Kihon_ViewModel_KeisanSettei
Imports FenleTra
Imports FenleTra.HELPER
Imports FenleTra.WPF.Collections
Imports SekisanCls
Imports SyunoCls

Imports H2Classes
Imports H2Classes.H2DataSets
Imports H2Classes.Model
Imports H2Classes.ViewModel

Imports System.Collections.ObjectModel

Public Class Kihon_ViewModel_KeisanSettei_Meisai
    Inherits Kihon_ViewModel_KeisanSettei



    ''' <summary>
    ''' Only runs the base constructor; the other constructors chain here first, so base set-up is
    ''' done before the keys and rows are assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Loads the line from the database. When Global_Variable.Sekkeisyo_Data is True nothing is
    ''' read here and Set率掛け設定モード still runs. The Boolean result of the load is dropped, so a failed
    ''' read, after its message box, still yields an object.
    ''' </summary>
    Public Sub New(SekkeisyoNo As Integer, SekisanNo As Integer, MeisaiID As Integer)
        Me.New()

        _L000_SekkeisyoNo = SekkeisyoNo
        _L001_SekisanNo = SekisanNo
        If Global_Variable.Sekkeisyo_Data = False Then
            Call GetKeisanSetteiMeisai_Sagyo(SekkeisyoNo, SekisanNo, MeisaiID)
        End If

        Call Set率掛け設定モード()

    End Sub
    ''' <summary>
    ''' Uses rows supplied by the caller instead of reading the database; the sequence is wrapped in
    ''' a new ItemPropertyChangedObservableCollection so that edits to items raise change
    ''' notifications. _Row_KeisanSettei_Header is not assigned in this constructor.
    ''' </summary>
    Public Sub New(SekkeisyoID As Integer, SekisanNo As Integer, MeisaiID As Integer, EnumKeisanSetteiMeisai As IEnumerable(Of Row_KeisanSettei_Meisai))
        Me.New()

        _L000_SekkeisyoNo = SekkeisyoID
        _L001_SekisanNo = SekisanNo

        Dim objcol As New ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)(EnumKeisanSetteiMeisai)
        _KeisanSettei_MeisaiCollection = objcol

        Call Set率掛け設定モード()

    End Sub


    ''' <summary>The line's settings string after a save (the result Show_MeisaiProperty hands its caller).</summary>
    Public Property 明細計算設定 As String

    ''' <summary>
    ''' Saves the line's settings: the edited rows go into the header read from its U040 row and the header is
    ''' serialised into 明細計算設定 (Kihon_View_KeisanSettei hands it on as its Tag). False when it cannot be written.
    ''' </summary>
    Public Overrides Function Save_KeisanSettei_ViewModel設計書() As Boolean
        ' ToList copies the current rows in display order, so the header holds a snapshot; edits
        ' made after this call reach the header only when Save runs again.
        _Row_KeisanSettei_Header.Row_KeisanSettei_Meisai1 = _KeisanSettei_MeisaiCollection.ToList
        Return New KeisanSettei_LoadAndSave().Keisansetei_Hozon_Main(明細計算設定, _Row_KeisanSettei_Header)
    End Function

    ''' <summary>
    ''' Backing field for 明細プロパティCollection; within this class it is assigned only by
    ''' MeisaiPropertyLoad.
    ''' </summary>
    Protected Friend WithEvents _MeisaiProperty_Collection As ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)
    Public ReadOnly Property 明細プロパティCollection As ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)
        Get
            ' Both branches return the field itself; callers must cope with Nothing when no
            ' database load has reached MeisaiPropertyLoad.
            If _MeisaiProperty_Collection Is Nothing Then
                Return Nothing
            Else
                Return _MeisaiProperty_Collection
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads the line's settings from the Sagyo database and rebuilds _Row_KeisanSettei_Header and
    ''' _KeisanSettei_MeisaiCollection. Returns False when the U040 row for the three keys is
    ''' missing (after telling the user) or when building the rows throws; otherwise True.
    ''' </summary>
    Private Function GetKeisanSetteiMeisai_Sagyo(SekkeisyoNo As Integer, SekisanNo As Integer, MeisaiID As Integer) As Boolean

        ' The connection string comes from Global_Variable.CS_Sagyo; every fill and lookup below
        ' goes through this manager and the single dataset sds.
        Dim sdm As New DataManager_Sagyo(Global_Variable.CS_Sagyo)

        Dim U041List_L004_0 As New List(Of DataSet_Sagyo.U041Row)
        Dim U041List_L004_1 As New List(Of DataSet_Sagyo.U041Row)
        Dim sds As New DataSet_Sagyo
        Dim 端数処理桁数Items_Kin As New 金額端数処理桁数Items
        Dim 端数処理桁数Items_Mei As New 明細金額端数処理桁数Items

        ' 作業兼機械
        Call sdm.U040_FillBy_L000(sds, SekkeisyoNo)
        Call sdm.U042_FillBy_L000_L001_L002(sds, SekkeisyoNo, SekisanNo, MeisaiID)
        Call sdm.U041_FillBy_L000_L001(sds, SekkeisyoNo, SekisanNo)
        Dim rowU040 As DataSet_Sagyo.U040Row = Nothing
        ' The U040 row is required: every later step reads from rowU040, so without it the method
        ' stops before touching the header or the collection.
        If sdm.GetRow_U040_L000_L001_L002(sds, rowU040, SekkeisyoNo, SekisanNo, MeisaiID) = False Then
            System.Windows.MessageBox.Show("基本情報計算パラメータの取得に失敗しました。" & _
                            "⇒設計書No" & SekkeisyoNo & " 積算No：" & SekisanNo)
            Return False

        End If

        ' Two ordered U041 lists: the one fetched with 5 feeds the nine 基礎単価 rows of case 2, the
        ' one fetched with 6 feeds the six 損料単価 rows of case 3.
        sdm.GetList_U041_L000_L001_L002_I000_ORDERBY_L004(sds, U041List_L004_0, SekkeisyoNo, SekisanNo, MeisaiID, 5)
        sdm.GetList_U041_L000_L001_L002_I000_ORDERBY_L004(sds, U041List_L004_1, SekkeisyoNo, SekisanNo, MeisaiID, 6)

        ' ダイアログでの選択のための
        Call Get_端数処理選択リストFromT400()


        ' Rows are gathered in this new collection and replace _KeisanSettei_MeisaiCollection only
        ' once the whole loop has succeeded.
        Dim objcol As New ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)
        ' 計算設定明細データ構築
        Dim CC As String
        ' Holds the rows read from the stored settings string; Get計算設定明細 searches it, so a stored
        ' row is used in place of one rebuilt from the database.
        Dim ListRow_KeisanSettei_Header As List(Of Row_KeisanSettei_Meisai)

        ' With no stored settings string, a fresh header is made with 階層ID 0 and the current keys,
        ' and the lookup list is empty, so every row below is built from database values.
        If rowU040.IsM032_M_予備1Null = True Then
            CC = ""
            ListRow_KeisanSettei_Header = New List(Of Row_KeisanSettei_Meisai)

            Dim row As New Row_KeisanSettei_Header
            row.階層ID = 0
            row.設計書No = SekkeisyoNo
            row.積算No = SekisanNo
            row.計算設定ID = ""
            _Row_KeisanSettei_Header = row
        Else
            CC = rowU040.M032_M_予備1
            Dim rowHeader As New Row_KeisanSettei_Header

            Dim ksd As New KeisanSettei_LoadAndSave
            ' When the string cannot be read, the lookup list is empty and all rows come from the
            ' database, while rowHeader still becomes the header.
            If ksd.Keisansetei_Read_Main(CC, rowHeader) = True Then
                ' 計算設定情報は完全である想定
                ListRow_KeisanSettei_Header = rowHeader.Row_KeisanSettei_Meisai1
            Else
                ' 計算設定ファイルは現場にないので作る
                ListRow_KeisanSettei_Header = New List(Of Row_KeisanSettei_Meisai)
            End If
            ' The stored header's numbers are overwritten with this load's keys, so a later save
            ' carries the 設計書No and 積算No of this line.
            If rowHeader.設計書No <> SekkeisyoNo Then
                rowHeader.設計書No = SekkeisyoNo
            End If
            If rowHeader.積算No <> SekisanNo Then
                rowHeader.積算No = SekisanNo
            End If
            _Row_KeisanSettei_Header = rowHeader
        End If

        ' Any exception while building rows returns False; by then _Row_KeisanSettei_Header has
        ' already been replaced, but the row collection and the property collection keep their
        ' previous values.
        Try

            ' Only cases 2, 3, 15, 16 and 110 to 115 add rows, so they land in this order: nine
            ' 基礎単価 rows, six 損料単価 rows, two 率掛け rows, then six per-cost rows, 23 in all. Every
            ' other value of i, including 0 and 1, adds nothing.
            For i = 0 To 175
                Select Case i

                    Case 0, 1

                    Case 2

                        ' 基本単価補正
                        Dim sa() As String = {"稼動状態補正", "賃料地域補正", "長期貸与補正", "賃料夜間割増率", "亜熱帯補正", "冬期補正", "通勤補正", "賃料休日割増率", "機械賃貸長期割引"}
                        For Each j As Integer In {0, 1, 2, 3, 4, 5, 6, 7, 8}
                            ' This is the first U041 row whose L004_区分行 equals the position j.
                            ' When there is none, the new row gets an empty 設定値.
                            Dim U041List = U041List_L004_0.Where(Function(item) item.L004_区分行 = j).FirstOrDefault
                            Dim name = sa(j)
                            ' Example: j = 1 picks 賃料地域補正 and gives the id 基礎単価_賃料地域補正, the key
                            ' looked up among the stored rows.
                            Dim t_id = "基礎単価_" & name
                            Dim row As Row_KeisanSettei_Meisai = Me.Get計算設定明細(t_id, ListRow_KeisanSettei_Header)
                            ' A stored row is added unchanged; only a newly made row takes its 設定値
                            ' from the U041 column M010_データ4, with a null column giving an empty
                            ' string.
                            If row Is Nothing Then
                                row = New Row_KeisanSettei_Meisai
                                With row
                                    .名称 = name
                                    .名称_ID = t_id

                                    .分類１ = "基礎単価"
                                    .分類２ = name
                                    .区分 = ""
                                    .設定区分 = "単価補正"
                                    .集計区分 = ""

                                    If U041List Is Nothing Then
                                        .設定値 = ""
                                    Else
                                        If U041List.IsM010_データ4Null = True Then
                                            .設定値 = ""
                                        Else
                                            .設定値 = U041List.M010_データ4
                                        End If
                                    End If

                                End With
                            End If
                            ' Added whether found or made, so the collection gets exactly one row
                            ' per entry of sa, in the order of sa.
                            objcol.Add(row)


                        Next

                    Case 3

                        ' 損料単価補正
                        Dim sa() As String = {"風浪海域補正", "豪雪地域補正", "交替制作業補正", "組合せ機械補正", "公害補正", "現場条件補正"}
                        For Each j As Integer In {0, 1, 2, 3, 4, 5}
                            ' Same pattern as case 2 but drawn from the second U041 list; for
                            ' example, j = 4 gives the id 損料単価_公害補正.
                            Dim U041List = U041List_L004_1.Where(Function(item) item.L004_区分行 = j).FirstOrDefault
                            Dim name = sa(j)
                            Dim t_id = "損料単価_" & name
                            Dim row As Row_KeisanSettei_Meisai = Me.Get計算設定明細(t_id, ListRow_KeisanSettei_Header)
                            If row Is Nothing Then
                                row = New Row_KeisanSettei_Meisai
                                With row
                                    .名称 = name
                                    .名称_ID = t_id

                                    .分類１ = "損料単価"
                                    .分類２ = name
                                    .区分 = ""
                                    .設定区分 = "単価補正"
                                    .集計区分 = ""

                                    If U041List Is Nothing Then
                                        .設定値 = ""
                                    Else
                                        If U041List.IsM010_データ4Null = True Then
                                            .設定値 = ""
                                        Else
                                            .設定値 = U041List.M010_データ4
                                        End If
                                    End If

                                End With
                            End If
                            objcol.Add(row)

                        Next

                    Case 15

                        ' 率掛処理:明細の設定
                        Dim row As Row_KeisanSettei_Meisai
                        row = Me.Get計算設定明細("", ListRow_KeisanSettei_Header)
                        If row Is Nothing Then
                            row = New Row_KeisanSettei_Meisai
                            With row
                                .名称 = "率掛け処理-明細の設定"
                                .名称_ID = "率掛け_明細の設定"

                                .設定区分 = "率掛け処理"
                                .集計区分 = "明細の設定"
                                ' A null flag gives "0"; otherwise the value passes through CInt
                                ' before CStr, so the text holds an integer.
                                If rowU040.IsI051_率掛処理_明細の設定_対象にする_対象にしないNull = True Then
                                    .設定値 = CStr(0)
                                Else
                                    .設定値 = CStr(CInt(rowU040.I051_率掛処理_明細の設定_対象にする_対象にしない))
                                End If

                            End With


                        End If
                        objcol.Add(row)

                    Case 16

                        ' 率掛処理:種類
                        Dim row As Row_KeisanSettei_Meisai = Me.Get計算設定明細("", ListRow_KeisanSettei_Header)
                        If row Is Nothing Then
                            row = New Row_KeisanSettei_Meisai
                            With row
                                .名称 = "率掛け処理-種類"
                                .名称_ID = "率掛け_種類"

                                .設定区分 = "率掛け処理"
                                .集計区分 = "指定方法"
                                ' A null 率掛処理区分 gives "0"; otherwise its integer value is stored
                                ' as text.
                                If rowU040.IsI052_率掛処理区分Null = True Then
                                    .設定値 = CStr(0)
                                Else
                                    .設定値 = CStr(CInt(rowU040.I052_率掛処理区分))
                                End If

                            End With
                        End If
                        objcol.Add(row)

                    ' Cases 110 to 115 each make one row for a cost category (材料費, 労務費, 経費, 損料,
                    ' 市場単価, 実行単価) from the U040 columns S030 to S035. Each has 設定区分 率掛け処理, and "0"
                    ' when its column is null.
                    Case 110
                        ' 率掛処理:費目別指定
                        Dim row As New Row_KeisanSettei_Meisai
                        row = Me.Get計算設定明細("", ListRow_KeisanSettei_Header)
                        If row Is Nothing Then
                            row = New Row_KeisanSettei_Meisai
                            With row
                                .名称 = "率掛け処理-費目別指定"
                                .名称_ID = "率掛処理_材料"

                                .設定区分 = "率掛け処理"
                                .集計区分 = "材料費"

                                If rowU040.IsS030_率掛処理_材料Null = True Then
                                    .設定値 = CStr(0)
                                Else
                                    ' Here CStr is applied straight to the column, unlike cases 15
                                    ' and 16, which convert with CInt first.
                                    .設定値 = CStr(rowU040.S030_率掛処理_材料)
                                End If

                            End With
                        End If
                        objcol.Add(row)

                    Case 111
                        ' 率掛処理:費目別指定
                        Dim row As New Row_KeisanSettei_Meisai
                        row = Me.Get計算設定明細("", ListRow_KeisanSettei_Header)
                        If row Is Nothing Then
                            row = New Row_KeisanSettei_Meisai
                            With row
                                .名称 = "率掛け処理-費目別指定"
                                .名称_ID = "率掛処理_労務"

                                .設定区分 = "率掛け処理"
                                .集計区分 = "労務費"

                                If rowU040.IsS031_率掛処理_労務費Null = True Then
                                    .設定値 = CStr(0)
                                Else
                                    .設定値 = CStr(rowU040.S031_率掛処理_労務費)
                                End If

                            End With
                        End If
                        objcol.Add(row)

                    Case 112
                        ' 率掛処理:費目別指定
                        Dim row As Row_KeisanSettei_Meisai = Me.Get計算設定明細("", ListRow_KeisanSettei_Header)
                        If row Is Nothing Then
                            row = New Row_KeisanSettei_Meisai
                            With row
                                .名称 = "率掛け処理-費目別指定"
                                .名称_ID = "率掛処理_経費"

                                .設定区分 = "率掛け処理"
                                .集計区分 = "経費"

                                If rowU040.IsS032_率掛処理_経費Null = True Then
                                    .設定値 = CStr(0)
                                Else
                                    .設定値 = CStr(rowU040.S032_率掛処理_経費)
                                End If

                            End With
                        End If
                        objcol.Add(row)

                    Case 113
                        ' 率掛処理:費目別指定
                        Dim row As Row_KeisanSettei_Meisai = Me.Get計算設定明細("", ListRow_KeisanSettei_Header)
                        If row Is Nothing Then
                            row = New Row_KeisanSettei_Meisai
                            With row
                                .名称 = "率掛け処理-費目別指定"
                                .名称_ID = "率掛処理_損料"

                                .設定区分 = "率掛け処理"
                                .集計区分 = "損料"

                                If rowU040.IsS033_率掛処理_損料Null = True Then
                                    .設定値 = CStr(0)
                                Else
                                    .設定値 = CStr(rowU040.S033_率掛処理_損料)
                                End If

                            End With
                        End If
                        objcol.Add(row)

                    Case 114
                        ' 率掛処理:費目別指定
                        Dim row As New Row_KeisanSettei_Meisai
                        row = Me.Get計算設定明細("", ListRow_KeisanSettei_Header)
                        If row Is Nothing Then
                            row = New Row_KeisanSettei_Meisai
                            With row
                                .名称 = "率掛け処理-費目別指定"
                                .名称_ID = "率掛処理_市場単価"

                                .設定区分 = "率掛け処理"
                                .集計区分 = "市場単価"

                                If rowU040.IsS034_率掛処理_市場単価Null = True Then
                                    .設定値 = CStr(0)
                                Else
                                    .設定値 = CStr(rowU040.S034_率掛処理_市場単価)
                                End If

                            End With
                        End If
                        objcol.Add(row)

                    Case 115
                        ' 率掛処理:費目別指定
                        Dim row As Row_KeisanSettei_Meisai = Me.Get計算設定明細("", ListRow_KeisanSettei_Header)
                        If row Is Nothing Then
                            row = New Row_KeisanSettei_Meisai
                            With row
                                .名称 = "率掛け処理-費目別指定"
                                .名称_ID = "率掛処理_実行単価"

                                .設定区分 = "率掛け処理"
                                .集計区分 = "実行単価"

                                If rowU040.IsS035_率掛処理_実行単価Null = True Then
                                    .設定値 = CStr(0)
                                Else
                                    .設定値 = CStr(rowU040.S035_率掛処理_実行単価)
                                End If

                            End With
                        End If
                        objcol.Add(row)


                End Select
            Next

            Me._KeisanSettei_MeisaiCollection = objcol


            ' Runs last, so 明細プロパティCollection is refreshed only by a load that got this far
            ' without an exception.
            Call MeisaiPropertyLoad(rowU040)

            Return True
        Catch ex As Exception
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Replaces the property collection with a new one built from an empty list. Whatever rowU040
    ''' holds, 明細プロパティCollection ends up empty but no longer Nothing.
    ''' </summary>
    Public Sub MeisaiPropertyLoad(rowU040 As DataSet_Sagyo.U040Row)

        Dim ListRow_KeisanSettei_Properties As New List(Of Row_KeisanSettei_Meisai)


        Me._MeisaiProperty_Collection = New ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)(ListRow_KeisanSettei_Properties)


    End Sub

    '当初の設計では積算をかけるごとにIDをあたえていたが、IDなしで再構成する　20220920
    Protected Overrides Function GetKeisanSetteiKoumokuList() As List(Of Row_KeisanSettei_Koumoku)
        ' A flat list of tab-tree nodes: each node names its parent through 親ID, and タブIndex
        ' selects the tab it belongs to.
        Dim CurentList As New List(Of Row_KeisanSettei_Koumoku)

        '計算設定タブ：指定項目リスト
        Dim Header As New Row_KeisanSettei_Koumoku With {.タブIndex = -1, .項目名 = "明細プロパティ計算設定", .ID = 1, .親ID = -1}

        Dim ObservableCollection = New ObservableCollection(Of Row_KeisanSettei_Koumoku)
        ' This is the root node, with ID 1 and 親ID -1. Every top-level group (10, 11, 12, 14, 16,
        ' 17, 18 and 19) points to it.
        CurentList.Add(Header)
        With CurentList

            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 5, .項目名 = "端数処理設定", .ID = 10, .親ID = 1})
            ' The children of 端数処理設定 take IDs 1010 to 1015, all with 親ID 10.
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 5, .項目名 = "明細_数量", .ID = 1010, .親ID = 10})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 5, .項目名 = "明細_単価", .ID = 1011, .親ID = 10})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 5, .項目名 = "明細_金額", .ID = 1012, .親ID = 10})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 5, .項目名 = "単位当り金額", .ID = 1013, .親ID = 10})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 5, .項目名 = "共通", .ID = 1014, .親ID = 10})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 5, .項目名 = "その他", .ID = 1015, .親ID = 10})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 2, .項目名 = "率掛け処理", .ID = 11, .親ID = 1})

            Dim th = New Row_KeisanSettei_Koumoku With {.タブIndex = 3, .項目名 = "労務補正", .区分 = "労務補正", .ID = 12, .親ID = 1}
            .Add(th)

            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "賃料地域補正", .区分 = "基礎単価補正", .ID = 1401, .親ID = 14})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "冬期補正", .区分 = "基礎単価補正", .ID = 1402, .親ID = 14})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "通勤補正", .区分 = "基礎単価補正", .ID = 1403, .親ID = 14})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "機械賃貸長期割引", .区分 = "基礎単価補正", .ID = 1404, .親ID = 14})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "賃料夜間割増率", .区分 = "基礎単価補正", .ID = 1405, .親ID = 14})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "賃料休日割増率", .区分 = "基礎単価補正", .ID = 1406, .親ID = 14})
            ' Group 14 is created here but added at the .Add(tf) further down, after its children
            ' 1401 to 1406 and after group 17. The list is therefore not ordered parents-first,
            ' and a parent must be found by ID.
            Dim tf = New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "基礎単価補正", .区分 = "基礎単価補正", .ID = 14, .親ID = 1}
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 7, .項目名 = "損料単価補正", .区分 = "損料単価補正", .ID = 17, .親ID = 1})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 7, .項目名 = "風浪海域補正", .区分 = "損料単価補正", .ID = 1701, .親ID = 17})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 7, .項目名 = "豪雪地域補正", .区分 = "損料単価補正", .ID = 1702, .親ID = 17})

            .Add(tf)
            ' 1407 and 1408 sit under group 14 but carry the 区分 補正設定② instead of 基礎単価補正.
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "供用係数ランク", .区分 = "補正設定②", .ID = 1407, .親ID = 14})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "歩掛指定", .区分 = "補正設定②", .ID = 1408, .親ID = 14})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 6, .項目名 = "明細プロパティ", .区分 = "明細プロパティM900", .ID = 16, .親ID = 1})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 9, .項目名 = "機械運転（港湾・漁港）", .区分 = "機械運転補正", .ID = 19, .親ID = 1})
            ' 1901 reuses the name 供用係数ランク but has a different parent, タブIndex and 区分 than 1407.
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 9, .項目名 = "供用係数ランク", .区分 = "機械運転補正", .ID = 1901, .親ID = 19})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 8, .項目名 = "その他", .区分 = "その他補正設定", .ID = 18, .親ID = 1})

        End With

        ' A new list is built on each call, so a caller may change the returned list without
        ' affecting later calls.
        Return CurentList


    End Function
End Class

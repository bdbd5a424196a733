Imports System.Collections
Imports System.IO
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common.SkStringMath
Imports Xunit

''' <summary>
''' The unit-price search of part 006 over a master's search text, as the 基礎単価 list writes and reads it
''' (Select_ViewModel_Data_基礎単価.明細_Fillとテキスト保存, Select_ViewModel_Base.getItemsSource_Meisai_テキスト対応版)
''' and as the search hands it to its engine (Select_ViewModel_Kensaku.検索エンジン呼出し_自動再検索_キーワード分解モード).
''' The kept details go to a store of the test instead of the WPF application's properties.
''' </summary>
Public Class SelectSearchTests

    ''' <summary>A small 基礎単価 master text: four T116 details (the last without hierarchy) written line by line as the list writes them, and their hierarchy names as the list writes its "_dic階層" file; gives the freshly built details.</summary>
    Private Shared Function マスターテキスト作成(ByVal txt As String) As List(Of KensakuTaisyoMeisai_Model)
        Dim ds As New DataSet_Hyoujyun
        Dim details = {
            ({"D0100010", "コード=B3K00007;名称_規格=生コンクリート[:]18-8-40 高炉;単位=m3;一覧定義名=生コン,舗装;階層=生コン"}),
            ({"D0100020", "コード=B3K00008;名称_規格=生コンクリート[:]21-8-40 高炉;単位=m3;階層=生コン"}),
            ({"D0100030", "コード=B3K00009;名称_規格=生コンクリート[:]18-8-40 高炉;単位=t;一覧定義名=舗装;階層=舗装"}),
            ({"D0300010", "コード=C0001;名称_規格=生コンクリート[:]試験練り;単位=m3"})}
        Dim i As Integer = 0
        For Each d In details
            i += 1
            Dim r = ds.T116.NewT116Row
            r.L000_設計書No = 0
            r.L001_カウントNo = 100 + i
            r.L002_親No = 10
            r.L003_行 = i
            r.L004_0階層1明細 = 1
            r.A007_標準ユーザー = "0"
            r.A010_基礎単価ID = d(0)
            r.M900_M_予備1 = d(1)
            ds.T116.AddT116Row(r)
        Next
        Dim vm_Marster As New ViewModel_マスター検索_基礎単価
        Dim vmKensaku As New ViewModel_Kensaku
        Dim ss As New SkStringData
        Dim dic階層All As New Dictionary(Of String, Integer)
        Dim intKaisouCount As Integer = 0
        Dim fresh As New List(Of KensakuTaisyoMeisai_Model)
        Using sw As New StreamWriter(txt, False, System.Text.Encoding.GetEncoding("shift_jis"))
            For Each r In ds.T116
                Dim mdlKensaku As KensakuTaisyoMeisai_Model = vm_Marster.DataSetRow_To_KensakuTaisyoMeisai_Model(r)
                mdlKensaku.pdfコード = ss.PrmGet(mdlKensaku.M900, "コード")
                fresh.Add(mdlKensaku)
                vmKensaku.テキストファイル_行書出し(sw, mdlKensaku, "D", dic階層All, intKaisouCount)
            Next
        End Using
        File.WriteAllLines(txt.Replace(".txt", "") & "_dic階層.txt", dic階層All.Select(Function(k) k.Value & vbTab & k.Key.Substring(k.Key.IndexOf("_") + 1)), System.Text.Encoding.GetEncoding("shift_jis"))
        Return fresh
    End Function

    ''' <summary>
    ''' The master text is kept for the next run: the list keeps the file only when its first line splits into 11 tab
    ''' fields (Select_ViewModel_Base.getItemsSource_Meisai_テキスト対応版; else it deletes and rebuilds it) and reads it back
    ''' with the names, units and hierarchy names the freshly built details have (all from their parameters), which the
    ''' hierarchy view shows; a list definition's condition with 階層= finds the details under that hierarchy in both,
    ''' with or without the kept hierarchy names, and a detail without hierarchy written after them gets none (nor by code).
    ''' A keyword search finds the master's rows its words and unit name, though the caller hands the engine no
    ''' candidates: the engine takes the details the list read from the master text. The rows become result rows
    ''' that carry the detail's ID (what the chosen row hands back), name and spec, unit and code. A search by list
    ''' definition (the 一覧定義 viewer's) gives the rows of that definition.
    ''' </summary>
    <Fact>
    Public Sub KeywordSearchOverMasterTextGivesItsRows()
        Dim txt = Path.Combine(Path.GetTempPath(), "i20_" & Guid.NewGuid.ToString("N") & "_T116_基礎単価_明細.txt")
        Dim store As New Hashtable
        ViewModel_Kensaku.検索対象保存先 = store
        Try
            Dim fresh = マスターテキスト作成(txt)
            Assert.Equal(11, Split(File.ReadLines(txt, System.Text.Encoding.GetEncoding("shift_jis")).First, vbTab).Length)
            Dim lst検索対象 As New List(Of 検索対象)
            Call New ViewModel_Kensaku().テキストファイル_To_KensakuTaisyoMeisai_Model(txt, lst検索対象, "T116_基礎単価_明細")
            Dim 名称単位 = Function(m As KensakuTaisyoMeisai_Model) String.Join("|", m.A010, m.A011, m.A014, m.名称, m.単位, m.階層名)
            Assert.Equal(fresh.Select(名称単位).ToArray, lst検索対象.Select(名称単位).ToArray)
            Dim vm As New ViewModel_Kensaku
            Dim dic階層 = DirectCast(store("T116_基礎単価_明細_dic階層"), Dictionary(Of Integer, String))
            For Each lst In {vm.lstKensakuTaisyoMeisai_to_lst検索対象(fresh), lst検索対象}
                For Each dic In {dic階層, Nothing}
                    Assert.Equal({"D0100010", "D0100020"}, vm.一覧定義検索実行(lst, "キーワード=生コンクリート;階層=生コン", "", "", "", Nothing, dic).Select(Function(m) m.A010).ToArray)
                Next
                Assert.True(String.IsNullOrEmpty(vm.二分探索による検索("C0001", lst, Nothing, dic階層, New Row_Select_検索キーワード With {.コード = "C0001"}).Single.階層名))
            Next
            ' A detail of the hierarchy view (Select_ViewModel_Data_基礎単価.addlstMeisai): its ID, name and unit, under its parent.
            Dim tree = New ViewModel_マスター検索_基礎単価().KensakuTaisyoMeisai_Model_To_Row_Select_検索結果(fresh(1))
            Assert.Equal({"D0100020", "生コンクリート" & vbCrLf & "21-8-40 高炉", "m3", "10"}, {tree.ID, tree.Name, tree.単位, tree.Kaisou_ParentID})

            ' The search's call of its engine (検索エンジン呼出し_自動再検索_キーワード分解モード): its settings and the
            ' candidate lists it keeps between calls, empty at the first search.
            Dim kiniri As New H2.Kiniri.Kiniri_ViewModel
            kiniri.dic設定("マスター区分") = "D"
            kiniri.dic設定("A011") = "コンクリート　18-8"
            kiniri.dic設定("A014") = "m3"
            kiniri.lstTankahyoItiran_金入DB = New List(Of KensakuTaisyoMeisai_Model)
            kiniri.lstTankahyoItiran_Master = New List(Of KensakuTaisyoMeisai_Model)
            Assert.True(kiniri.Yobidashi_Shiborikomi())

            Dim rows As New List(Of Row_Select_検索結果)
            For Each row In kiniri.lstTankahyoItiran_Hyoji_All
                row.A010 = row.A001
                rows.Add(New ViewModel_マスター検索_基礎単価().KensakuTaisyoMeisai_Model_To_Row_Select_検索結果(row))
            Next
            Assert.Equal({"D0100010"}, rows.Select(Function(r) r.ID).ToArray)
            Assert.Equal("生コンクリート" & vbCrLf & "18-8-40 高炉", rows(0).Name)
            Assert.Equal("m3", rows(0).単位)
            Assert.Equal("B3K00007", rows(0).単価コード)

            ' The master's candidates stay with the caller for its next search; the kept details are not changed.
            Assert.Equal(4, kiniri.lstTankahyoItiran_Master.Count)
            Assert.True(String.IsNullOrEmpty(DirectCast(store("T116_基礎単価_明細"), List(Of 検索対象))(0).A001))

            ' The 一覧定義 viewer's search: no keyword, the rows of one list definition (一覧定義名 of their parameters).
            kiniri.dic設定("A011") = ""
            kiniri.dic設定("A014") = ""
            kiniri.dic設定("一覧定義名") = "舗装"
            kiniri.Yobidashi_Shiborikomi()
            Assert.Equal({"D0100010", "D0100030"}, kiniri.lstTankahyoItiran_Hyoji_All.Select(Function(r) r.A001).ToArray)
        Finally
            ViewModel_Kensaku.検索対象保存先 = Nothing
            File.Delete(txt)
            File.Delete(txt.Replace(".txt", "") & "_dic階層.txt")
        End Try
    End Sub

    ''' <summary>
    ''' The code search (複数コード名称取得) finds a master detail by the code of its parameters, which the list keeps
    ''' in pdfコード since the master tables have no A001.
    ''' </summary>
    <Fact>
    Public Sub CodeSearchFindsMasterDetailByItsCode()
        Dim txt = Path.Combine(Path.GetTempPath(), "i20_" & Guid.NewGuid.ToString("N") & "_T116_基礎単価_明細.txt")
        Try
            マスターテキスト作成(txt)
            Dim vm As New ViewModel_Kensaku
            Dim lst検索対象 As New List(Of 検索対象)
            vm.テキストファイル_To_KensakuTaisyoMeisai_Model(txt, lst検索対象, "")
            Dim found = vm.二分探索による検索("B3K00008", lst検索対象, Nothing, Nothing, New Row_Select_検索キーワード With {.コード = "B3K00008"})
            Assert.Equal({"D0100020"}, found.Select(Function(t) t.A010).ToArray)
            Assert.Empty(vm.二分探索による検索("B3K00099", lst検索対象, Nothing, Nothing, New Row_Select_検索キーワード))
        Finally
            File.Delete(txt)
            File.Delete(txt.Replace(".txt", "") & "_dic階層.txt")
        End Try
    End Sub

End Class

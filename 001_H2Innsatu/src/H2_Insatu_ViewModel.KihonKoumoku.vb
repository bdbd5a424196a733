' Reads a design document's header items into string dictionaries for editing, and writes the
' edited values back into the document data. The Read method fills dic基本項目 with three kinds of
' items: fixed document fields, parameters packed in the M900_M_予備2 field, and environment
' constants. Each is stored as a "項目値=…;属性=…" string, and the method then rebuilds the 任意登録項目
' setting from its records. The Update method reverses this: it refreshes 項目値 in each record,
' writes the fixed items back through Update_sub and Update_sub_Atai, repacks M900_M_予備2 and
' copies values into dic定数. When writing, the Boolean flag picks T030 of dsSekkeisyo if True and
' U030 of dsSagyo if False. Each method catches any exception, logs it as a warning and returns
' False instead of throwing.
Imports System.ComponentModel
Imports System.Windows
Imports H2Classes.Model
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF
Imports SkClasses.WPF.Design

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged, IDisposable


    '基本情報の項目名と、タイトル文字のディクショナリー

#Region "Read"


    ''' <summary>
    ''' 様式別ヘッダー項目ファイル読込
    ''' </summary>
    Public Function SekkeisyoKihonkoumoku_Read(ByRef dic設定値 As Dictionary(Of String, Object), dsSekkeisyo As DataSet_Sekkeisyo, dsSagyo As DataSet_Sagyo, ByRef dic定数 As Dictionary(Of String, Object), ByRef dic基本項目 As Dictionary(Of String, String), ByRef dic追加項目 As Dictionary(Of String, String), blnSekkeisyo_Data As Boolean) As Boolean

        ' Fills dic基本項目 in a fixed order, then merges the 任意登録項目 records with it and writes that
        ' setting back, so the dictionaries hold what the Update method later consumes. The ByRef
        ' dictionaries are filled in place.
        Try

            Dim Sk1 As New SkClasses.Common.SkStringMath.SkStringData
            Dim Dic1 As New SkClasses.Common.Dictionary

            Dim S As String
            Dim strモード As String
            Dim mode As String
            Dim strType As String

            ' Guarantees the key exists, so the CStr read below and the final ValueSet both work
            ' on a setting never saved before. An empty setting splits into one empty record,
            ' which the merge loop skips.
            If Not dic設定値.ContainsKey("任意登録項目") Then dic設定値.Add("任意登録項目", "")
            Dim Inner_Dic_strArray() As String
            ' Records are split at "[改行]" only where the next record starts with "フィールド名", so any
            ' other "[改行]" inside a value stays in its record. Example:
            ' "フィールド名=A;項目値=x[改行]y[改行]フィールド名=B" splits into "フィールド名=A;項目値=x[改行]y" and "フィールド名=B".
            Inner_Dic_strArray = Split(Replace(CStr(dic設定値("任意登録項目")), "[改行]フィールド名", "[[改行]]フィールド名"), "[[改行]]")

            ' Keyed by field name, this collects one entry per distinct field name of 任意登録項目 and
            ' becomes the new value of that setting at the end.
            Dim dic備考 As New Dictionary(Of String, String)
            S = ""

            strモード = "基本情報"

            ' Each call reads the document field named second and stores it under the item name
            ' given first as "項目値=…;属性=基本情報;タイプ=…", replacing any earlier entry with that name.
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "初期値名称", "A008_初期値名称", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "積算1_タイトル", "A010_積算1_タイトル", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "積算2_タイトル", "A011_積算2_タイトル", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "積算3_タイトル", "A012_積算3_タイトル", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "積算4_タイトル", "A013_積算4_タイトル", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "事業名_タイトル", "A015_事業名_タイトル", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "工事名_タイトル", "A016_工事名_タイトル", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "工事場所_タイトル", "A017_工事場所_タイトル", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "事業名", "A020_事業名", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "工事名1", "A021_工事名1", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "工事名2", "A022_工事名2", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "工事場所1", "A023_工事場所1", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "工事場所2", "A024_工事場所2", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "発注者名", "A025_発注者名", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "事業者名", "A026_事業者名", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "設計者名", "A029_設計者名", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "設計書番号", "A030_設計書番号", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "工事区分", "A031_工事区分", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "路線名", "A032_路線名", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "代理人", "A033_代理人", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "積算表示", "A035_積算表示", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "備考_表紙", "M010_備考_表紙", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            ' These five items all read M010_備考_表紙. When _BikouItemNameAndTitleDictionary has a
            ' title for an item name, the 7-arg overload cuts the value down to the bracketed part
            ' after that title, so each item can get a different piece of the same field.
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "備考_表紙_工事番号[*]のみ", "M010_備考_表紙", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "備考_表紙_概要[*]のみ", "M010_備考_表紙", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "備考_表紙_変更概要[*]のみ", "M010_備考_表紙", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "備考_表紙_理由[*]のみ", "M010_備考_表紙", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "備考_表紙_備考[*]のみ", "M010_備考_表紙", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "入札備考", "M013_入札備考", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "備考", "M011_備考", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "設計日", "D014_設計日", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "入札日", "D018_入札日", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "工期開始", "D012_工期開始", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "工期終了", "D013_工期終了", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            ' Here the item name 起工年月日 reads from the D011_起工年度 field; Update uses the same
            ' pairing, so both lists must change together.
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "起工年月日", "D011_起工年度", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)
            SekkeisyoKihonkoumoku_Read_sub(dic基本項目, "事業年度", "D010_事業年度", strモード, blnSekkeisyo_Data, dsSekkeisyo, dsSagyo)

            Dim strArray1() As String

            ' These keys are looked up inside the M900_M_予備2 parameter string rather than in
            ' separate fields, and Update writes the same keys back into it.
            strArray1 = Split("納期,支払条件,受渡方法,見積有効期限,担当者", ",")

            ' Cleared before being passed in to receive the packed parameter string and its type.
            mode = ""
            strType = ""
            ' mode receives the whole packed parameter string of M900_M_予備2 and strType its type,
            ' which is not used afterwards.
            _ViewModel_Innsatu1.SekkeisyoKihonkoumoku_Read_sub_atai("M900_M_予備2",
                                                           blnSekkeisyo_Data,
                                                           dsSekkeisyo, dsSagyo,
                                                           mode, strType)
            '/////////////////////////////////////////
            Dic1.ValueSet(dic定数, "PDF読込パス", Sk1.PrmGet(mode, "PDF読込ﾊﾟｽ"))
            ' Takes the 明細種類リスト entry from the 直工機能設定 section of the serialized パラメータセンタ設定
            ' parameter and stores it in dic定数 after KeywordHenkanToKey conversion.
            Dim パラメータセンタ設定 As String = Sk1.Get_dicserializeValue(Sk1.PrmGet(mode, "パラメータセンタ設定"), "直工機能設定", "明細種類リスト")
            Dic1.ValueSet(dic定数, "明細種類リスト", Sk1.KeywordHenkanToKey(パラメータセンタ設定))
            Dim 内訳表_表題_列設定 As String = Sk1.Get_dicserializeValue(Sk1.PrmGet(mode, "パラメータセンタ設定"), "直工機能設定", "内訳表_表題_列設定")
            Dic1.ValueSet(dic定数, "内訳表_表題_列設定", Sk1.KeywordHenkanToKey(内訳表_表題_列設定))

            ' Unlike the two entries above, this value is stored in dic定数 without conversion.
            Dim ESTIMA As String = Sk1.Get_dicserializeValue(Sk1.PrmGet(mode, "パラメータセンタ設定"), "自動読込設定", "エスティマ様式の集計行対応")
            Dic1.ValueSet(dic定数, "エスティマ様式の集計行対応", ESTIMA)

            '/////////////////////////////////////////

            For Each S1 As String In strArray1

                S = Sk1.PrmGet(mode, S1)
                ' The 4-arg overload escapes "=" and ";" and writes no タイプ, so Update_sub will not
                ' convert these values. They are saved only through the M900_M_予備2 repacking in
                ' Update.
                SekkeisyoKihonkoumoku_Read_sub(dic基本項目, S1, S, "基本情報")

            Next

            ' Environment constants are copied only when dic定数 already has the key, and they are
            ' tagged 環境設定. Update copies edited values back into the same keys.
            For Each S1 As String In Split("出力ファックス,出力電話,出力会社名,出力住所,出力氏名,出力回答者氏名,歩掛年月日", ",")
                If dic定数.ContainsKey(S1) = True Then

                    S = CStr(dic定数(S1))

                    SekkeisyoKihonkoumoku_Read_sub(dic基本項目, S1, S, "環境設定")
                End If
            Next


            For Each item1 As String In Inner_Dic_strArray

                ' Blank records, such as the one produced by an empty setting, are dropped here
                ' and so vanish from the rewritten setting.
                If Trim(item1) <> "" Then

                    Dim 項目名 As String = item1
                    ' A record without 項目名 gets its フィールド名 as item name, so a record that names
                    ' only a field is matched by that field name.
                    If Sk1.PrmGet(項目名, "項目名") = "" Then
                        項目名 = Sk1.PrmSet(項目名, "項目名=" & Sk1.PrmGet(item1, "フィールド名"))
                    End If

                    Dim strItemNameTemp As String = Sk1.PrmGet(項目名, "項目名")
                    Dim strFieldNameTemp As String = Sk1.PrmGet(項目名, "フィールド名")
                    ' Skips the record with exactly this field name, records with a blank field
                    ' name and repeated field names; for a repeated field name the first record
                    ' wins.
                    If strFieldNameTemp <> "備考_表紙[改行]項目名" AndAlso Not String.IsNullOrWhiteSpace(strFieldNameTemp) AndAlso dic備考.ContainsKey(strFieldNameTemp) = False Then
                        If dic基本項目.ContainsKey(strItemNameTemp) Then
                            ' For a known item the entry is rebuilt from the current dic基本項目
                            ' value, so its 項目値, 属性 and タイプ come from the document, not the stored
                            ' record. Example: for field F, item 事業名 and dic基本項目("事業名") =
                            ' "項目値=X;属性=基本情報;タイプ=T", the entry is "項目名=事業名;項目値=X;属性=基本情報;タイプ=T".
                            dic備考.Add(strFieldNameTemp, "項目名=" & strItemNameTemp & ";" & dic基本項目(strItemNameTemp))
                        Else
                            ' For an unknown item the record's own 項目値 is kept, and the entry is
                            ' marked 追加項目 in both dictionaries.
                            dic追加項目.Add(strFieldNameTemp, "項目名=" & strItemNameTemp & ";項目値=" & Sk1.PrmGet(項目名, "項目値") & ";属性=追加項目")
                            dic備考.Add(strFieldNameTemp, "項目名=" & strItemNameTemp & ";項目値=" & Sk1.PrmGet(項目名, "項目値") & ";属性=追加項目")
                        End If
                    End If
                End If
            Next


            ' Rebuilds the setting from dic備考, joined with "[改行]" and with each entry prefixed by
            ' "フィールド名=", which the split at the top recognises as a record boundary.
            Dim str任意登録項目 As String = ""
            For Each d1 As KeyValuePair(Of String, String) In dic備考
                If str任意登録項目 <> "" Then
                    str任意登録項目 &= "[改行]"
                End If
                str任意登録項目 &= "フィールド名=" & d1.Key & ";" & d1.Value
            Next
            ' Overwrites the setting. Fixed items that no record names are not added to it.
            Dic1.ValueSet(dic設定値, "任意登録項目", str任意登録項目)

            Return True
        Catch ex As Exception
            ' After a failure the caller sees only False, and the ByRef dictionaries may be partly
            ' filled.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 様式別ヘッダー項目　項目名、data、属性をディクショナリ―に格納する
    ''' </summary>
    ''' <param name="dic基本項目"></param>
    ''' <param name="strKomokumei"></param>
    ''' <param name="strAtai"></param>
    ''' <param name="strZokusei"></param>
    ''' <returns></returns>
    Public Function SekkeisyoKihonkoumoku_Read_sub(dic基本項目 As Dictionary(Of String, String), strKomokumei As String, strAtai As String, strZokusei As String) As Boolean

        ' Stores one item from a plain value, without reading document data, and with no タイプ part.
        Try
            ' Keeps a later PrmGet of 項目値 from splitting inside the value. Example: "a=b;c"
            ' becomes "a", TAB, "[イコール]", TAB, "b", TAB, "[セミコロン]", TAB, "c".
            strAtai = Replace(strAtai, "=", vbTab & "[イコール]" & vbTab) '属性まで読んだときに誤認減益を抑制
            strAtai = Replace(strAtai, ";", vbTab & "[セミコロン]" & vbTab) '属性まで読んだときに誤認減益を抑制

            ' Adds or replaces, so repeated calls with the same item name keep only the last
            ' value.
            If dic基本項目.ContainsKey(strKomokumei) Then

                dic基本項目(strKomokumei) = "項目値=" & strAtai & ";属性=" & strZokusei

            Else
                dic基本項目.Add(strKomokumei, "項目値=" & strAtai & ";属性=" & strZokusei)

            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 様式別ヘッダー項目　項目名、data、属性をディクショナリ―に格納する(オーバーロード)
    ''' </summary>
    ''' <param name="dic基本項目"></param>
    ''' <param name="strKomokumei"></param>
    ''' <param name="strFiledMei"></param>
    ''' <param name="strZokusei"></param>
    ''' <returns></returns>
    Public Function SekkeisyoKihonkoumoku_Read_sub(ByRef dic基本項目 As Dictionary(Of String, String),
                                       strKomokumei As String,
                                       strFiledMei As String,
                                       strZokusei As String,
                                       bln As Boolean,
                                       dsSekkeisyo As DataSet_Sekkeisyo,
                                       dsSagyo As DataSet_Sagyo) As Boolean

        '/////////////
        'この関数を呼ぶ時点で、strZokuseiは　基本情報　に決まっています。
        '/////////////

        Try

            ' Reads one document field and stores it under strKomokumei together with its type.
            ' The value and type come from Read_sub_atai on _ViewModel_Innsatu1, with bln and the
            ' two data sets passed through.
            Dim sysAtai As String = ""
            Dim systype As String = ""
            _ViewModel_Innsatu1.SekkeisyoKihonkoumoku_Read_sub_atai(strFiledMei,
                                                           bln,
                                                           dsSekkeisyo, dsSagyo,
                                                           sysAtai, systype)
            Dim sk1 As New SkStringData

            ' Extraction happens only for a non-blank value whose item name maps to a non-blank
            ' title; otherwise the whole value is kept.
            If String.IsNullOrWhiteSpace(sysAtai) = False Then
                Dim strItemName As String = ""
                If _BikouItemNameAndTitleDictionary.ContainsKey(strKomokumei) = True Then
                    strItemName = _BikouItemNameAndTitleDictionary(strKomokumei)
                End If

                If String.IsNullOrWhiteSpace(strItemName) = False Then
                    ' The value is converted to key form before searching, so the title and
                    ' brackets are matched in that form, and the extracted piece stays in key
                    ' form.
                    sysAtai = sk1.KeywordHenkanToKey(sysAtai)
                    ' Example: title "T" and value "S[1]T[22]U[3]" give a start just after "T["
                    ' and an end at the next "]", so sysAtai becomes "22".
                    Dim i項目開始 As Integer = sysAtai.IndexOf(strItemName & "[")
                    If i項目開始 > -1 Then
                        i項目開始 = i項目開始 + (strItemName & "[").Length
                        Dim i項目終了 As Integer = sysAtai.IndexOf("]", i項目開始)
                        ' With no closing "]", IndexOf returns -1 and the converted value is kept
                        ' whole.
                        If i項目終了 > 0 Then
                            sysAtai = sysAtai.Substring(i項目開始, i項目終了 - i項目開始)
                        End If
                    Else
                        ' A value that does not contain the title yields an empty item, not the
                        ' whole field.
                        sysAtai = ""
                    End If
                End If
            End If


            ' Types containing "string" in any letter case are turned back to word form.
            ' Update_sub applies KeywordHenkanToKey to the same types before saving.
            If LCase(systype).Contains("string") = True Then
                sysAtai = sk1.KeywordHenkanToWord(sysAtai)
            End If

            If dic基本項目.ContainsKey(strKomokumei) Then

                ' The タイプ stored here is what Update_sub later checks to decide on conversion.
                dic基本項目(strKomokumei) = "項目値=" & sysAtai & ";属性=" & strZokusei & ";タイプ=" & systype

            Else
                dic基本項目.Add(strKomokumei, "項目値=" & sysAtai & ";属性=" & strZokusei & ";タイプ=" & systype)

            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

#End Region

#Region "Update"

    ''' <summary>
    ''' 表⑪　内訳書ヘッダー項目
    ''' </summary>
    Public Function SekkeisyoKihonkoumoku_Update(ByRef dic設定値 As Dictionary(Of String, Object),
                                          dic基本項目 As Dictionary(Of String, String),
                                          dic追加項目 As Dictionary(Of String, String),
                                          ByRef dic定数 As Dictionary(Of String, Object),
                                          ByRef dsSekkeisyo As DataSet_Sekkeisyo,
                                          ByRef dsSagyo As DataSet_Sagyo,
                                          blnSekkeisyo_Data As Boolean) As Boolean

        ' Writes the edited items back in four stages: 任意登録項目 records, fixed document fields, the
        ' packed M900_M_予備2 string, and dic定数. It returns False if any field write fails, but
        ' still attempts the rest.
        Try

            Dim sk1 As New SkClasses.Common.SkStringMath.SkStringData
            Dim dic1 As New SkClasses.Common.Dictionary


            If Not dic設定値.ContainsKey("任意登録項目") Then dic設定値.Add("任意登録項目", "")
            Dim Inner_Dic_strArray() As String
            ' Uses the same record split as Read.
            Inner_Dic_strArray = Split(Replace(CStr(dic設定値("任意登録項目")), "[改行]フィールド名", "[[改行]]フィールド名"), "[[改行]]")

            For i As Integer = 0 To Inner_Dic_strArray.Length - 1
                Dim item1 As String = Inner_Dic_strArray(i)

                Dim 項目名 As String = sk1.PrmGet(item1, "項目名")
                If 項目名 = "" Then
                    項目名 = sk1.PrmGet(item1, "フィールド名")
                End If

                ' dic基本項目 is checked first, so an item in both dictionaries takes its value from
                ' dic基本項目. Records that match neither keep their text unchanged.
                If dic基本項目.ContainsKey(項目名) Then
                    ' PrmSet replaces only 項目値; the other parameters in the record stay as they
                    ' were.
                    Inner_Dic_strArray(i) = sk1.PrmSet(item1, "項目値=" & sk1.PrmGet(dic基本項目(項目名), "項目値"))
                ElseIf dic追加項目.ContainsKey(項目名) Then
                    Inner_Dic_strArray(i) = sk1.PrmSet(item1, "項目値=" & sk1.PrmGet(dic追加項目(項目名), "項目値"))
                End If
            Next

            ' Rejoined with "[改行]" in the original order. Blank records are kept here, whereas
            ' Read drops them.
            Dim 任意登録項目 As String = ""
            For Each item1 As String In Inner_Dic_strArray
                If 任意登録項目 <> "" Then
                    任意登録項目 &= "[改行]"
                End If
                任意登録項目 &= item1
            Next
            dic設定値("任意登録項目") = 任意登録項目


            Dim blnOk As Boolean = True
            ' The call sits left of And, which does not short-circuit, so every field is written
            ' even after a failure, while blnOk stays False once any write fails.
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "初期値名称", "A008_初期値名称", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "積算1_タイトル", "A010_積算1_タイトル", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "積算2_タイトル", "A011_積算2_タイトル", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "積算3_タイトル", "A012_積算3_タイトル", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "積算4_タイトル", "A013_積算4_タイトル", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "事業名_タイトル", "A015_事業名_タイトル", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "工事名_タイトル", "A016_工事名_タイトル", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "工事場所_タイトル", "A017_工事場所_タイトル", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "事業名", "A020_事業名", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "工事名1", "A021_工事名1", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "工事名2", "A022_工事名2", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "工事場所1", "A023_工事場所1", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "工事場所2", "A024_工事場所2", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "発注者名", "A025_発注者名", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "事業者名", "A026_事業者名", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "設計者名", "A029_設計者名", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "設計書番号", "A030_設計書番号", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "工事区分", "A031_工事区分", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "路線名", "A032_路線名", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "代理人", "A033_代理人", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "積算表示", "A035_積算表示", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            ' Only 備考_表紙 writes M010_備考_表紙; the 備考_表紙_…[*]のみ pieces read in Read are not written
            ' back.
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "備考_表紙", "M010_備考_表紙", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "入札備考", "M013_入札備考", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "備考", "M011_備考", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "入札日", "D018_入札日", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "工期開始", "D012_工期開始", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "工期終了", "D013_工期終了", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "起工年月日", "D011_起工年度", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk
            blnOk = SekkeisyoKihonkoumoku_Update_sub(dic基本項目, "事業年度", "D010_事業年度", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk

            Dim strArray1() As String
            Dim strTemp1 As String
            Dim atai As String

            ' The list includes 最終子設計書フラグ, which Read does not put in dic基本項目, so that key is
            ' written only when the caller has added it.
            strArray1 = Split("納期,支払条件,受渡方法,見積有効期限,担当者,最終子設計書フラグ", ",")

            atai = ""
            strTemp1 = ""
            ' The current packed string is read first, so keys not listed here, such as PDF読込ﾊﾟｽ
            ' and パラメータセンタ設定, survive the rewrite. strTemp1 receives the type and is not used.
            _ViewModel_Innsatu1.SekkeisyoKihonkoumoku_Read_sub_atai("M900_M_予備2",
                                                           blnSekkeisyo_Data,
                                                           dsSekkeisyo, dsSagyo,
                                                           atai,
                                                           strTemp1)

            For Each S1 As String In strArray1
                If dic基本項目.ContainsKey(S1) = True Then
                    ' PrmSet replaces or adds this one key in the packed string, using the item's
                    ' stored 項目値.
                    atai = sk1.PrmSet(atai, S1 & "=" & sk1.PrmGet(dic基本項目(S1), "項目値"))
                End If
            Next
            blnOk = SekkeisyoKihonkoumoku_Update_sub_Atai(atai, "M900_M_予備2", blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) And blnOk

            '環境設定更新
            For Each d1 As KeyValuePair(Of String, String) In dic基本項目
                ' Only keys already present in dic定数 are updated. This covers the 環境設定 items Read
                ' copied from it, and any other item whose name matches a constant.
                If dic定数.ContainsKey(d1.Key) = True Then
                    dic定数(d1.Key) = sk1.PrmGet(d1.Value, "項目値")
                End If

            Next

            Return blnOk
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes one fixed item to its document field. An item missing from dic基本項目 is skipped and
    ''' counts as success.
    ''' </summary>
    Public Function SekkeisyoKihonkoumoku_Update_sub(ByRef dic基本項目 As Dictionary(Of String, String), strKomokumei As String, strFiledMei As String, bln As Boolean, dsSekkeisyo As DataSet_Sekkeisyo, dsSagyo As DataSet_Sagyo) As Boolean

        Try
            Dim sk1 As New SkClasses.Common.SkStringMath.SkStringData

            Dim atai As String = ""
            If dic基本項目.ContainsKey(strKomokumei) Then
                atai = sk1.PrmGet(dic基本項目(strKomokumei), "項目値")

                If LCase(sk1.PrmGet(dic基本項目(strKomokumei), "タイプ")).Contains("string") = True Then
                    ' Reverses the KeywordHenkanToWord conversion that the 7-arg read overload
                    ' applied to string types, so the field gets back its key form.
                    atai = sk1.KeywordHenkanToKey(atai)
                End If

                If SekkeisyoKihonkoumoku_Update_sub_Atai(atai, strFiledMei, bln, dsSekkeisyo, dsSagyo) = False Then Return False


            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes strAtai into field strFiledMei through Field_Update, targeting T030 of dsSekkeisyo
    ''' when bln is True and U030 of dsSagyo otherwise. The table is held as Object so either one
    ''' goes through the same call.
    ''' </summary>
    Public Function SekkeisyoKihonkoumoku_Update_sub_Atai(ByRef strAtai As String, strFiledMei As String, bln As Boolean, dsSekkeisyo As DataSet_Sekkeisyo, dsSagyo As DataSet_Sagyo) As Boolean

        Try
            Dim DT030 As Object
            If bln = True Then
                DT030 = dsSekkeisyo.T030
            Else
                DT030 = dsSagyo.U030
            End If

            ' A False from Field_Update is passed on to the caller.
            If Field_Update(strAtai, strFiledMei, DT030, 0) = False Then Return False

            Return True
        Catch ex As Exception
            ' Unlike the other methods, this one also shows a message box before logging, with the
            ' global Sekkeisyo_Data mode and the string being saved.
            MessageBox.Show("モード:" & CStr(Global_Variable.Sekkeisyo_Data) & " err:" & ex.Message & vbCrLf & "  保存文字列：" & strAtai)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

#End Region

End Class

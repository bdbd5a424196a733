Partial Public Class H2_HiroshimaUtiwake
    ''' <summary>
    ''' 項目名表示値を返す
    ''' </summary>
    Public Function Get項目名表示値(strKomokuMei As String) As String
        ' Footnote returned as note 1 by regional upkeep and the Case Else branch for every
        ' edition except 202309. Its wording differs from the 202309 text, which also carries the
        ' "※１" number.
        Dim 表示文字列 As String = "※総合評価落札方式の適用工事のうち，技術評価２型，技術評価１型及び高度技術提案型により実施する工事においては，調査基準価格以上で入札する場合は，該当するレベル３の工種の下に，調査基準価格未満で入札する場合は，該当するレベル４の工種の下に技術技術内容及びこれに係る経費等を記入すること。"
        ' Placeholder for the result. The first statement inside the Try replaces it with the
        ' input name, so a name that no branch maps comes back unchanged rather than as this text.
        Dim 返却文字列 As String = "error"

        ' On any exception the input name is returned, so this method never throws to its caller.
        Try
            返却文字列 = strKomokuMei

            ' 帳票種類 selects the form kind. Kinds without their own branch take the Case Else
            ' wording.
            Select Case 帳票種類
                ' Planting upkeep renames only the title, place, cost heading, file names, sheet
                ' tabs and notes. Labels such as 下請負人, 元請負人 and 建設業許可番号 have no case here, so they
                ' keep their construction wording, unlike the two 業務委託 kinds below.
                Case 広島県内訳書種類.植栽管理業務
                    ' Keys must match the whole name. A Nothing name matches no key in any branch
                    ' and comes back as Nothing.
                    Select Case strKomokuMei
                        Case "工事名"
                            返却文字列 = "業務名"

                        Case "工事場所"
                            返却文字列 = "業務場所"

                        Case "工事費の内訳"
                            返却文字列 = "植栽管理業務費の内訳"

                        Case "「工事費の内訳」及び「下請負人及び見積額」"
                            返却文字列 = "「植栽管理業務費の内訳」及び「下請負人及び見積額」"

                        Case "工事費内訳書.xls"
                            返却文字列 = "業務費内訳書.xls"

                        Case "工事費内訳書.xlsx"
                            返却文字列 = "業務費内訳書.xlsx"

                        ' Sheet keys carry a full-width colon after "Sheet" and map to the tab
                        ' title. Example: with 帳票種類 set to 植栽管理業務, "Sheet：工事費内訳書" returns the
                        ' title naming 植栽管理業務 and its 施工体制. 労務賃金調書 and 誓約書 keep the plain 様式３ and
                        ' 様式４ titles that the default branch also uses.
                        Case "Sheet：表紙"
                            返却文字列 = "様式１（表紙）"

                        Case "Sheet：工事費内訳書"
                            返却文字列 = "様式２（植栽管理業務費の内訳及び植栽管理業務の施工体制）"

                        Case "Sheet：労務賃金調書"
                            返却文字列 = "様式３（労務賃金調書）"

                        Case "Sheet：誓約書"
                            返却文字列 = "様式４（誓約書）"

                        ' This kind has no note 1 in any edition, whatever 書式年版 holds, so its
                        ' 202309 note 2 is unnumbered.
                        Case "様式２注意書き1"
                            Dim _書式 As Integer = 書式年版
                            返却文字列 = ""

                        Case "様式２注意書き2"
                            Dim _書式 As Integer = 書式年版
                            ' 書式年版 is compared by exact value. Only 202309 gets the attachment
                            ' note, and any other edition gets an empty string.
                            Select Case _書式
                                Case 202309
                                    返却文字列 = "※　下請負人及び見積額の記入を要する場合は、全ての１次下請予定者からの見積書の写しを添付してください。"

                                Case Else
                                    返却文字列 = ""
                            End Select
                        ' Leaves the input name in place for any name not listed above.
                        Case Else

                    End Select

                ' Civil service contracts rename the most labels, changing the bidder and
                ' subcontractor wording as well as the titles. Trace: with 帳票種類 = 業務委託土木, "下請負人"
                ' returns "再委託先", and the bare "工事費内訳書" (no extension) returns "業務費内訳書", a key
                ' that planting upkeep does not map.
                Case 広島県内訳書種類.業務委託土木
                    Select Case strKomokuMei
                        Case "工事名"
                            返却文字列 = "業務名"

                        Case "工事場所"
                            返却文字列 = "業務場所"

                        Case "工事費の内訳"
                            返却文字列 = "業務費の内訳"

                        ' In this branch every subcontractor label becomes 再委託先, and the bidder
                        ' label becomes 入札者.
                        Case "下請負人及び見積額"
                            返却文字列 = "再委託先及び見積額"

                        Case "「工事費の内訳」及び「下請負人及び見積額」"
                            返却文字列 = "「業務費の内訳」及び「再委託先及び見積額」"

                        Case "費目・工種明細など"
                            返却文字列 = "費目・工種・施工名称など"

                        ' Returns the four-letter text "NULL", not Nothing, so callers must
                        ' compare against that string to detect the spec columns that this service
                        ' form does not use.
                        Case "規格１・規格２"
                            返却文字列 = "NULL"

                        ' Both 業務委託 kinds and all three 福山市 kinds return this registration-number
                        ' label. Planting upkeep, regional upkeep, the simplified disaster form
                        ' and the default branch leave "建設業許可番号" as it is.
                        Case "建設業許可番号"
                            返却文字列 = "登録番号（入札参加資格）"

                        ' For service forms this column's label becomes the head office
                        ' prefecture, so the cell holds a different kind of value from the
                        ' construction form.
                        Case "配置技術者相当職の年収(万円)"
                            返却文字列 = "本店所在地（都道府県）"

                        ' The same period label appears in five branches (both 業務委託 kinds and all
                        ' three 福山市 kinds), and each branch holds its own copy of the text.
                        Case "所要工期(日数)"
                            返却文字列 = "所要履行期間(日数）"

                        Case "元請負人"
                            返却文字列 = "入札者"

                        Case "下請負人"
                            返却文字列 = "再委託先"

                        Case "工事費内訳書"
                            返却文字列 = "業務費内訳書"

                        Case "Sheet：表紙"
                            返却文字列 = "様式１（表紙）"

                        ' Civil and building services title the cost tab "様式２（業務費内訳書）". The
                        ' planting, regional upkeep and construction titles add the 施工体制 wording
                        ' instead.
                        Case "Sheet：工事費内訳書"
                            返却文字列 = "様式２（業務費内訳書）"

                        Case "Sheet：労務賃金調書"
                            返却文字列 = "様式３（労務賃金調書）"

                        Case "Sheet：誓約書"
                            返却文字列 = "様式４（誓約書）"

                        Case "工事費内訳書.xls"
                            返却文字列 = "業務費内訳書.xls"

                        Case "工事費内訳書.xlsx"
                            返却文字列 = "業務費内訳書.xlsx"

                        ' As with planting upkeep, there is no note 1 in any edition.
                        Case "様式２注意書き1"
                            Dim _書式 As Integer = 書式年版
                            返却文字列 = ""

                        ' This follows the same edition rule as planting upkeep. The 202309
                        ' wording speaks of 再委託予定者 instead of １次下請予定者, which matches the 再委託先
                        ' labels above.
                        Case "様式２注意書き2"
                            Dim _書式 As Integer = 書式年版
                            Select Case _書式
                                Case 202309
                                    返却文字列 = "※　再委託先及び見積額の記入を要する場合は、全ての再委託予定者からの見積書の写しを添付してください。"

                                Case Else
                                    返却文字列 = ""
                            End Select

                    End Select

                Case 広島県内訳書種類.業務委託建築営繕
                    ' This branch lists no note keys, so "様式２注意書き1" and "様式２注意書き2" come back as
                    ' the key text itself.
                    Select Case strKomokuMei
                        Case "工事名"
                            返却文字列 = "業務名"

                        Case "工事場所"
                            返却文字列 = "業務場所"

                        Case "工事費の内訳"
                            返却文字列 = "業務費の内訳"

                        Case "下請負人及び見積額"
                            返却文字列 = "再委託先及び見積額"

                        Case "「工事費の内訳」及び「下請負人及び見積額」"
                            返却文字列 = "「業務費の内訳」及び「再委託先及び見積額」"

                        ' Building services break costs down by special expenses, where civil
                        ' services use construction-type names.
                        Case "費目・工種明細など"
                            返却文字列 = "費目・特別経費の内訳"

                        ' Same "NULL" text as civil services; callers treat both kinds alike here.
                        Case "規格１・規格２"
                            返却文字列 = "NULL"

                        Case "建設業許可番号"
                            返却文字列 = "登録番号（入札参加資格）"

                        Case "配置技術者相当職の年収(万円)"
                            返却文字列 = "本店所在地（都道府県）"

                        Case "所要工期(日数)"
                            返却文字列 = "所要履行期間(日数）"

                        Case "元請負人"
                            返却文字列 = "入札者"

                        Case "下請負人"
                            返却文字列 = "再委託先"

                        ' Unlike civil services, this branch has no case for the bare "工事費内訳書", so
                        ' building services get that key back unchanged.
                        Case "工事費内訳書.xls"
                            返却文字列 = "業務費内訳書.xls"

                        Case "工事費内訳書.xlsx"
                            返却文字列 = "業務費内訳書.xlsx"

                        Case "Sheet：表紙"
                            返却文字列 = "様式１（表紙）"

                        Case "Sheet：工事費内訳書"
                            返却文字列 = "様式２（業務費内訳書）"

                        Case "Sheet：労務賃金調書"
                            返却文字列 = "様式３（労務賃金調書）"

                        Case "Sheet：誓約書"
                            返却文字列 = "様式４（誓約書）"

                    End Select
                ' Fukuyama forms keep most construction wording; names mapped to themselves pass
                ' through just as Case Else would. Only the titles, addressee and some column
                ' labels change.
                Case 広島県内訳書種類.福山市土木
                    Select Case strKomokuMei
                        Case "工事名"
                            返却文字列 = strKomokuMei
                        Case "工事場所"
                            返却文字列 = strKomokuMei
                        Case "工事費の内訳"
                            返却文字列 = strKomokuMei
                        ' All three 福山市 kinds share this subcontractor heading. The kinds differ
                        ' in the work-category suffix of titles and sheet tabs, in the addressee,
                        ' and in the header words that only water spaces out.
                        Case "下請負人及び見積額"
                            返却文字列 = "元請負人，一次下請負人及び見積額"
                        ' Trace across the three 福山市 kinds: this key returns the low-bid survey
                        ' title ending in （土木）, （下水道工事） or （水道施設工事）. The same suffix is added to
                        ' 労務賃金調書 and to the 様式第２号 and 様式第３号 tab titles, while 様式第１号 and 様式第４号 stay
                        ' identical.
                        Case "「工事費の内訳」及び「下請負人及び見積額」"
                            返却文字列 = "低入札価格調査制度用工事費内訳書（土木）"
                        ' Civil works are addressed to the mayor, while the sewer and water forms
                        ' are addressed to the waterworks manager.
                        Case "発注者"
                            返却文字列 = "福山市長　様"
                        Case "費目・工種明細など"
                            返却文字列 = strKomokuMei

                        Case "規格１・規格２"
                            返却文字列 = strKomokuMei

                        Case "建設業許可番号"
                            返却文字列 = "登録番号（入札参加資格）"

                        Case "配置技術者相当職の年収(万円)"
                            返却文字列 = "本店所在地（都道府県）"

                        Case "所要工期(日数)"
                            返却文字列 = "所要履行期間(日数）"

                        Case "元請負人"
                            返却文字列 = strKomokuMei

                        Case "下請負人"
                            返却文字列 = strKomokuMei

                        Case "工事費内訳書"
                            返却文字列 = strKomokuMei

                        ' The bare "労務賃金調書" key has a case only in the 福山市 kinds, so every other
                        ' kind returns it unchanged.
                        Case "労務賃金調書"
                            返却文字列 = "労務賃金調書（土木）"

                        Case "Sheet：表紙"
                            返却文字列 = "様式第１号　低入札価格調査書類提出書"

                        Case "Sheet：工事費内訳書"
                            返却文字列 = "様式第２号（低入用工事費内訳書）（土木）"

                        Case "Sheet：労務賃金調書"
                            返却文字列 = "様式第３号（労務賃金調書）（土木）"

                        Case "Sheet：誓約書"
                            返却文字列 = "様式第４号（誓約書）"

                        Case "工事費内訳書.xls"
                            返却文字列 = strKomokuMei

                        Case "工事費内訳書.xlsx"
                            返却文字列 = strKomokuMei

                        ' This explicit Case Else repeats the assignment made before Select Case.
                        ' Branches without one reach the same result through that earlier value.
                        Case Else
                            返却文字列 = strKomokuMei
                    End Select
                Case 広島県内訳書種類.福山市下水
                    Select Case strKomokuMei
                        Case "工事名"
                            返却文字列 = strKomokuMei
                        Case "工事場所"
                            返却文字列 = strKomokuMei
                        Case "工事費の内訳"
                            返却文字列 = strKomokuMei
                        Case "下請負人及び見積額"
                            返却文字列 = "元請負人，一次下請負人及び見積額"
                        Case "「工事費の内訳」及び「下請負人及び見積額」"
                            返却文字列 = "低入札価格調査制度用工事費内訳書（下水道工事）"
                        Case "発注者"
                            返却文字列 = "福山市上下水道事業管理者　様"
                        Case "費目・工種明細など"
                            返却文字列 = strKomokuMei

                        Case "規格１・規格２"
                            返却文字列 = strKomokuMei

                        Case "建設業許可番号"
                            返却文字列 = "登録番号（入札参加資格）"

                        Case "配置技術者相当職の年収(万円)"
                            返却文字列 = "本店所在地（都道府県）"

                        Case "所要工期(日数)"
                            返却文字列 = "所要履行期間(日数）"

                        Case "元請負人"
                            返却文字列 = strKomokuMei

                        Case "下請負人"
                            返却文字列 = strKomokuMei

                        Case "工事費内訳書"
                            返却文字列 = strKomokuMei

                        Case "労務賃金調書"
                            返却文字列 = "労務賃金調書（下水道工事）"

                        Case "Sheet：表紙"
                            返却文字列 = "様式第１号　低入札価格調査書類提出書"

                        Case "Sheet：工事費内訳書"
                            返却文字列 = "様式第２号（低入用工事費内訳書）（下水道工事）"

                        Case "Sheet：労務賃金調書"
                            返却文字列 = "様式第３号（労務賃金調書）（下水道工事）"

                        Case "Sheet：誓約書"
                            返却文字列 = "様式第４号（誓約書）"

                        Case "工事費内訳書.xls"
                            返却文字列 = strKomokuMei

                        Case "工事費内訳書.xlsx"
                            返却文字列 = strKomokuMei

                        Case Else
                            返却文字列 = strKomokuMei
                    End Select
                Case 広島県内訳書種類.福山市水道
                    Select Case strKomokuMei
                        Case "工事名"
                            返却文字列 = strKomokuMei
                        Case "工事場所"
                            返却文字列 = strKomokuMei
                        Case "工事費の内訳"
                            返却文字列 = strKomokuMei
                        Case "下請負人及び見積額"
                            返却文字列 = "元請負人，一次下請負人及び見積額"
                        Case "「工事費の内訳」及び「下請負人及び見積額」"
                            返却文字列 = "低入札価格調査制度用工事費内訳書（水道施設工事）"
                        Case "発注者"
                            返却文字列 = "福山市上下水道事業管理者　様"
                        Case "費目・工種明細など"
                            返却文字列 = strKomokuMei

                        Case "規格１・規格２"
                            返却文字列 = strKomokuMei

                        Case "建設業許可番号"
                            返却文字列 = "登録番号（入札参加資格）"

                        Case "配置技術者相当職の年収(万円)"
                            返却文字列 = "本店所在地（都道府県）"

                        Case "所要工期(日数)"
                            返却文字列 = "所要履行期間(日数）"

                        Case "元請負人"
                            返却文字列 = strKomokuMei

                        ' Returns the literal "下請負人", which is the same text as the key, so the
                        ' result matches the other two 福山市 kinds.
                        Case "下請負人"
                            返却文字列 = "下請負人"

                        Case "工事費内訳書"
                            返却文字列 = strKomokuMei

                        Case "労務賃金調書"
                            返却文字列 = "労務賃金調書（水道施設工事）"

                        Case "Sheet：表紙"
                            返却文字列 = "様式第１号　低入札価格調査書類提出書"

                        Case "Sheet：工事費内訳書"
                            返却文字列 = "様式第２号（低入用工事費内訳書）（水道施設工事）"

                        Case "Sheet：労務賃金調書"
                            返却文字列 = "様式第３号（労務賃金調書）（水道施設工事）"

                        Case "Sheet：誓約書"
                            返却文字列 = "様式第４号（誓約書）"

                        Case "工事費内訳書.xls"
                            返却文字列 = strKomokuMei

                        Case "工事費内訳書.xlsx"
                            返却文字列 = strKomokuMei

                        ' Only water forms space out these header words with full-width spaces and
                        ' extend 細別 to include 規格.
                        Case "費目"
                            返却文字列 = "費　目"

                        Case "工種"
                            返却文字列 = "工　種"

                        Case "種別"
                            返却文字列 = "種　別"

                        Case "細別"
                            返却文字列 = "細別/規格"

                        Case Else
                            返却文字列 = strKomokuMei
                    End Select

                ' Unlike the other service kinds, regional upkeep keeps both numbered construction
                ' footnotes.
                Case 広島県内訳書種類.地域維持業務

                    ' Regional upkeep has no Case Else, so subcontractor and bidder labels, and
                    ' any unlisted key, keep the input name set before Select Case.
                    Select Case strKomokuMei
                        Case "工事名"
                            返却文字列 = "業務名"

                        Case "工事場所"
                            返却文字列 = "業務場所"

                        ' Planting and regional upkeep both put their own service name into the
                        ' cost heading, the combined heading and the 様式２ tab, while keeping
                        ' "下請負人及び見積額" in the combined heading.
                        Case "工事費の内訳"
                            返却文字列 = "地域維持業務費の内訳"

                        Case "「工事費の内訳」及び「下請負人及び見積額」"
                            返却文字列 = "「地域維持業務費の内訳」及び「下請負人及び見積額」"

                        Case "工事費内訳書.xls"
                            返却文字列 = "業務費内訳書.xls"

                        Case "工事費内訳書.xlsx"
                            返却文字列 = "業務費内訳書.xlsx"

                        Case "Sheet：表紙"
                            返却文字列 = "様式１（表紙）"

                        Case "Sheet：工事費内訳書"
                            返却文字列 = "様式２（地域維持業務費の内訳及び地域維持業務の施工体制）"

                        Case "Sheet：労務賃金調書"
                            返却文字列 = "様式３（労務賃金調書）"

                        Case "Sheet：誓約書"
                            返却文字列 = "様式４（誓約書）"

                        ' Trace: 書式年版 = 202309 returns the numbered "※１" text. Any other value
                        ' returns 表示文字列, the unnumbered wording declared at the top of the method.
                        Case "様式２注意書き1"
                            Dim _書式 As Integer = 書式年版
                            Select Case _書式
                                Case 202309
                                    返却文字列 = "※１　総合評価落札方式の適用工事のうち、技術評価２型、技術評価１型及び高度技術提案型により実施する工事においては、入札価格が調査基準価格以上の場合は、該当するレベル３の工種の下に、調査基準価格未満の場合は、該当するレベル４の工種の下に技術内容及びこれに係る経費等を記入すること。"

                                Case Else
                                    返却文字列 = 表示文字列
                            End Select

                        ' Paired with note 1 above: in 202309 this note carries "※２". For other
                        ' editions it is empty, so only the unnumbered note 1 shows.
                        Case "様式２注意書き2"
                            Dim _書式 As Integer = 書式年版
                            Select Case _書式
                                Case 202309
                                    返却文字列 = "※２　下請負人及び見積額の記入を要する場合は、全ての１次下請予定者からの見積書の写しを添付してください。"

                                Case Else
                                    返却文字列 = ""
                            End Select

                    End Select

                ' The simplified disaster form renames only sheets and notes. All other names pass
                ' through unchanged.
                Case 広島県内訳書種類.土木災害簡略版
                    ' Only the exact 土木災害簡略版 value reaches this branch. The 越戸ダムあり and 越戸ダムなし
                    ' variants have no case of their own and take the default branch, where 202309
                    ' gives them both numbered notes.
                    Select Case strKomokuMei
                        Case "Sheet：表紙"
                            返却文字列 = "様式１（表紙）"

                        Case "Sheet：工事費内訳書"
                            返却文字列 = "様式２（工事費の内訳及び工事の施工体制）"

                        Case "Sheet：労務賃金調書"
                            返却文字列 = "様式３（労務賃金調書）"

                        Case "Sheet：誓約書"
                            返却文字列 = "様式４（誓約書）"

                        ' No note 1 in any edition, so note 2 below is unnumbered.
                        Case "様式２注意書き1"
                            返却文字列 = ""

                        Case "様式２注意書き2"
                            Dim _書式 As Integer = 書式年版
                            Select Case _書式
                                Case 202309
                                    返却文字列 = "※　下請負人及び見積額の記入を要する場合は、全ての１次下請予定者からの見積書の写しを添付してください。"
                                Case Else
                                    返却文字列 = ""
                            End Select

                        Case Else
                            返却文字列 = strKomokuMei
                    End Select

                ' Default construction wording: sheets, both numbered notes and the body marker
                ' depend on the edition.
                Case Else
                    ' Any kind without its own branch lands here, including 農林, 治山林道 and 電気通信.
                    ' Here 書式年版 affects only the note and marker keys.
                    Select Case strKomokuMei
                        Case "Sheet：表紙"
                            返却文字列 = "様式１（表紙）"

                        Case "Sheet：工事費内訳書"
                            返却文字列 = "様式２（工事費の内訳及び工事の施工体制）"

                        Case "Sheet：労務賃金調書"
                            返却文字列 = "様式３（労務賃金調書）"

                        Case "Sheet：誓約書"
                            返却文字列 = "様式４（誓約書）"

                        ' Shares its two texts with regional upkeep: 202309 gives the "※１" wording
                        ' and other editions get 表示文字列. A change to either wording has to be made
                        ' in both branches to keep them alike.
                        Case "様式２注意書き1"
                            Dim _書式 As Integer = 書式年版
                            Select Case _書式
                                Case 202309
                                    返却文字列 = "※１　総合評価落札方式の適用工事のうち、技術評価２型、技術評価１型及び高度技術提案型により実施する工事においては、入札価格が調査基準価格以上の場合は、該当するレベル３の工種の下に、調査基準価格未満の場合は、該当するレベル４の工種の下に技術内容及びこれに係る経費等を記入すること。"

                                Case Else
                                    返却文字列 = 表示文字列
                            End Select

                        ' For 202309 this branch prefixes note 2 with "※２" because note 1 here is
                        ' numbered "※１". Kinds that have no note 1 use an unnumbered "※" instead.
                        Case "様式２注意書き2"
                            Dim _書式 As Integer = 書式年版
                            Select Case _書式
                                Case 202309
                                    Select Case 帳票種類
                                        Case 広島県内訳書種類.土木災害簡略版
                                            返却文字列 = "※　下請負人及び見積額の記入を要する場合は、全ての１次下請予定者からの見積書の写しを添付してください。"

                                        ' The 越戸ダム variants and every other default kind get the
                                        ' numbered "※２" text here, which matches their "※１" note
                                        ' 1.
                                        Case Else
                                            返却文字列 = "※２　下請負人及び見積額の記入を要する場合は、全ての１次下請予定者からの見積書の写しを添付してください。"

                                    End Select

                                Case Else
                                    返却文字列 = ""
                            End Select

                        ' The marker in the sheet body is numbered only for 202309, which keeps it
                        ' matched to the "※１" footnote. Other editions keep "(※)".
                        Case "(※)"
                            ' Only the default branch maps this key, so every named kind returns
                            ' "(※)" unchanged whatever 書式年版 holds.
                            Dim _書式 As Integer = 書式年版
                            Select Case _書式
                                Case 202309
                                    返却文字列 = "(※１)"

                                Case Else
                                    返却文字列 = strKomokuMei
                            End Select

                        Case Else
                            返却文字列 = strKomokuMei
                    End Select

            End Select

        Catch ex As Exception
            返却文字列 = strKomokuMei
        End Try

        ' The fall-through path and the Catch path both leave the input name here, so an unmapped
        ' key and a failed lookup look the same to the caller.
        Return 返却文字列

    End Function


End Class

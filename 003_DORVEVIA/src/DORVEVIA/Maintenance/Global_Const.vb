' Holds the maintenance side's shared constants, code tables and small lookup helpers. Each lookup
' method maps a short code to a display name or another code with Select Case, and returns an
' empty string for any code it does not list. The CT_*_TBL properties return
' Global_Const_TableTaiouhyou objects that describe a file: its password, its table names and its
' kind. The 基礎 and 損料 variants copy their password from the standard or user descriptor, so the
' two always match. Several code families are declared in the same order, such as 基礎単価区分 "0" to
' "5" and SYUUKEI 0 to 5, so a digit in one lines up with the integer in the other.
Namespace DORVEVIA.Maintenance
Public Class Global_Const

    Public Const MANUFACTURER As String = "CalvaNor"
    Public Const COMPANY_ID As String = "SK"
    Public Const PROJECT_ID As String = "CT"
    Public Const PROJECT_NO As String = "0820"
    Public Const PROJECT_ID_MIGRATION As String = "IH"                                                              ' マイグレーション時のシステムID
    Public Const PROJECT_EXE_MIGRATION As String = "IH.Sekisan.exe"
    Public Const PROGRAM_MODE_SYANAI As String = "（社内モード）"

    Public Const 土木マスター７ As String = "土木マスター７"
    Public Const 土木マスター８ As String = "土木マスター８"
    Public Const 土木マスター１０ As String = "土木マスター１０"
    Public Const 建築マスター As String = "建築マスター"
    Public Const ピラミッド As String = "ピラミッド"
    Public Const 土木積算ＣＯＲＥ As String = "土木積算ＣＯＲＥ"
    Public Const 土木マスター５ＣＥＡＤ広島市レンタル版 As String = "土木マスター５ＣＥＡＤ広島市レンタル版"
    Public Const ピラミッドＮＥＯ As String = "ピラミッドＮＥＯ"
    Public Const IPH積算システム As String = "IPH積算システム"
    Public Const 積算システム As String = "積算システム"
    ''' <summary>
    ''' The name ends in a full-width ２, but the value uses the Roman numeral Ⅱ, and ピラミッド3 likewise
    ''' holds Ⅲ. Compare against these constants rather than retyping the text.
    ''' </summary>
    Public Const ピラミッド２ As String = "ピラミッドⅡ"
    ''' <summary>
    ''' Unlike the other product names, this value has a space before 業務委託版, so an exact match needs
    ''' that space too.
    ''' </summary>
    Public Const 土木マスター８業務委託版 As String = "土木マスター８ 業務委託版"
    Public Const ピラミッド3 As String = "ピラミッドⅢ"
    Public Const マイグレーション版 As String = "マイグレーション版"
    Public Const 土木マスター１１ As String = "土木マスター１１"


    Public Const ID_SENYOU As String = "O"

    ''' <summary>
    ''' ID_NULL is a single space, not an empty string, so a value that was trimmed before
    ''' comparison will not equal it.
    ''' </summary>
    Public Const ID_NULL As String = " "
    Public Const ID_HYOUJYUN As String = "0"
    Public Const ID_USER As String = "Z"

    Public Const KUBUN_HYOUJYUN As String = "標準"
    ''' <summary>
    ''' This is half-width katakana. The same text becomes FILE_SYURUI of CT_USER_TBL and
    ''' HYOUJYUN_OR_USER of the user 基礎/損料 descriptors, so changing it changes all three.
    ''' </summary>
    Public Const KUBUN_USER As String = "ﾕｰｻﾞｰ"

    ''' <summary>
    ''' TYPE_NULL is not handled in タイプ_アルファベットTo名称, so a blank type falls to Case Else and gets an
    ''' empty name.
    ''' </summary>
    Public Const TYPE_NULL As String = " "
    Public Const TYPE_K As String = "K"
    Public Const TYPE_N As String = "N"
    Public Const TYPE_U As String = "U"

    ''' <summary>
    ''' Turns a detail-kind code into its Japanese display name. Single letters come from the 明細区分
    ''' constants; base-price codes are two characters, the kind letter followed by a 基礎単価区分 digit.
    ''' This is an instance method, so callers need a Global_Const object.
    ''' </summary>
    Public Function 明細区分_アルファベットTo名称(ByVal 明細区分_アルファベット As String) As String
        Dim res As String = ""
        Select Case 明細区分_アルファベット
            ' Select Case compares whole strings, so each Case needs an exact match. Putting "B"
            ' before "BS" therefore does not capture "BS".
            Case 明細区分_内訳表
                res = "内訳表"
            Case 明細区分_単価表
                res = "標準単価表"
            ' "BS" is written as a literal rather than a constant. It is the only two-letter code
            ' here that is not built from a letter and a digit.
            Case "BS"
                res = "施工パッケージ"
            Case 明細区分_特別単価表
                res = "特別単価表"
            Case 明細区分_機械運転
                res = "機械運転単価表"
            ' The key is built by concatenation. For example, 明細区分_標準基礎単価 "D" & 基礎単価区分_材料費 "0"
            ' gives "D0", which maps to 材料費, and "D5" maps to 実行単価.
            Case 明細区分_標準基礎単価 & 基礎単価区分_材料費
                res = "材料費"
            Case 明細区分_標準基礎単価 & 基礎単価区分_労務費
                res = "労務費"
            Case 明細区分_標準基礎単価 & 基礎単価区分_経費
                res = "経費"
            Case 明細区分_標準基礎単価 & 基礎単価区分_損料
                res = "損料"
            Case 明細区分_標準基礎単価 & 基礎単価区分_市場単価
                res = "市場単価"
            Case 明細区分_標準基礎単価 & 基礎単価区分_実行単価
                res = "実行単価"
            ' The "E" codes return the same names as the "D" codes, e.g. "E0" and "D0" both give
            ' 材料費. The returned name alone cannot tell standard from special base prices.
            Case 明細区分_特殊基礎単価 & 基礎単価区分_材料費
                res = "材料費"
            Case 明細区分_特殊基礎単価 & 基礎単価区分_労務費
                res = "労務費"
            Case 明細区分_特殊基礎単価 & 基礎単価区分_経費
                res = "経費"
            Case 明細区分_特殊基礎単価 & 基礎単価区分_損料
                res = "損料"
            Case 明細区分_特殊基礎単価 & 基礎単価区分_市場単価
                res = "市場単価"
            Case 明細区分_特殊基礎単価 & 基礎単価区分_実行単価
                res = "実行単価"
            ' The bare letters "H" and "I" map to names, but a bare "D" or "E" has no Case and
            ' returns an empty string.
            Case 明細区分_標準損料単価
                res = "損料単価"
            Case 明細区分_特殊損料単価
                res = "特殊損料"
            ' The calculation-settings code "W" is shown as メモ.
            Case 明細区分_計算設定
                res = "メモ"
            ' Codes such as K, N, V, X and Y have constants declared but no Case here, so they
            ' also end up with an empty string.
            Case Else
                res = ""
        End Select
        Return res
    End Function

    ''' <summary>
    ''' Maps a one-letter type code to its field name: K gives 建設, N gives 農林 and U gives 港湾. Any
    ''' other input, including TYPE_NULL, gives an empty string.
    ''' </summary>
    Public Function タイプ_アルファベットTo名称(ByVal タイプ_アルファベット As String) As String
        Dim res As String = ""
        Select Case タイプ_アルファベット
            Case TYPE_K
                res = "建設"
            Case TYPE_N
                res = "農林"
            Case TYPE_U
                res = "港湾"
            Case Else
                res = ""
        End Select
        Return res
    End Function

    ''' <summary>
    ''' Each Get builds a new descriptor, so a caller that edits the returned object changes only
    ''' its own copy, and the next read returns the values below again. Properties not set in the
    ''' initializer stay Nothing.
    ''' </summary>
    Public Shared ReadOnly Property CT_SYS_TBL As Global_Const_TableTaiouhyou
        Get
            Return New Global_Const_TableTaiouhyou With {.PASSWORD = "YOUR_SYS_FILE_PASSWORD", .FILE_SYURUI = "ｼｽﾃﾑ"}
        End Get
    End Property

    Public Shared ReadOnly Property CT_SAGYO_TBL As Global_Const_TableTaiouhyou
        Get
            ' Only CT_SAGYO_TBL's KIJUN_TABLE starts with a backslash. Code that joins it to a
            ' path or table name has to allow for that.
            Return New Global_Const_TableTaiouhyou With {.PASSWORD = "YOUR_LINK_FILE_PASSWORD", .KIJUN_TABLE = "\LINK", .FILE_SYURUI = "作業"}
        End Get
    End Property

    Public Shared ReadOnly Property CT_SEKKEISYO_TBL As Global_Const_TableTaiouhyou
        Get
            Return New Global_Const_TableTaiouhyou With {.PASSWORD = "YOUR_DATA_A_FILE_PASSWORD", .KIJUN_TABLE = "T030", .FILE_SYURUI = "設計書"}
        End Get
    End Property

    Public Shared ReadOnly Property CT_HYOUJYUN_TBL As Global_Const_TableTaiouhyou
        Get
            ' FILE_SYURUI reuses KUBUN_HYOUJYUN, so this file's kind text equals the 標準 label.
            Return New Global_Const_TableTaiouhyou With {.PASSWORD = "YOUR_DATA_B_FILE_PASSWORD", .KIJUN_TABLE = "T154", .FILE_SYURUI = KUBUN_HYOUJYUN}
        End Get
    End Property

    Public Shared ReadOnly Property CT_USER_TBL As Global_Const_TableTaiouhyou
        Get
            Return New Global_Const_TableTaiouhyou With {.PASSWORD = "YOUR_DATA_C_FILE_PASSWORD", .KIJUN_TABLE = "T254", .FILE_SYURUI = KUBUN_USER}
        End Get
    End Property

    Public Shared ReadOnly Property CT_GAKUSYU_TBL As Global_Const_TableTaiouhyou
        Get
            Return New Global_Const_TableTaiouhyou With {.PASSWORD = "YOUR_DATA_D_FILE_PASSWORD", .KIJUN_TABLE = "T330", .FILE_SYURUI = "学習"}
        End Get
    End Property

    Public Shared ReadOnly Property CT_SONOTA_TBL As Global_Const_TableTaiouhyou
        Get
            Return New Global_Const_TableTaiouhyou With {.PASSWORD = "YOUR_DATA_E_FILE_PASSWORD", .KIJUN_TABLE = "T400", .FILE_SYURUI = "その他"}
        End Get
    End Property

    Public Shared ReadOnly Property CT_LIST_TBL As Global_Const_TableTaiouhyou
        Get
            ' Only PASSWORD is set. KIJUN_TABLE, FILE_SYURUI and the other fields are Nothing, not
            ' empty strings.
            Return New Global_Const_TableTaiouhyou With {.PASSWORD = "YOUR_DOWNLOAD_FILE_PASSWORD"}
        End Get
    End Property

    Public Shared ReadOnly Property CT_HYOUJYUN_KISOTANKA_TBL As Global_Const_TableTaiouhyou
        Get
            ' The password is read through CT_HYOUJYUN_TBL, which builds and discards a temporary
            ' descriptor on each access, so the standard password is written in one place only.
            ' The three table names share one number and differ only in the T, X or V prefix.
            Return New Global_Const_TableTaiouhyou With {.PASSWORD = CT_HYOUJYUN_TBL.PASSWORD, .KIJUN_TABLE = "T110", .TANKA_TABLE = "X110", .TANKAHOSYU_TABLE = "V110", .FILE_SYURUI = SYURUI_KISO, .HYOUJYUN_OR_USER = KUBUN_HYOUJYUN}
        End Get
    End Property

    Public Shared ReadOnly Property CT_HYOUJYUN_SONRYOUTANKA_TBL As Global_Const_TableTaiouhyou
        Get
            Return New Global_Const_TableTaiouhyou With {.PASSWORD = CT_HYOUJYUN_TBL.PASSWORD, .KIJUN_TABLE = "T120", .TANKA_TABLE = "X120", .TANKAHOSYU_TABLE = "V120", .FILE_SYURUI = SYURUI_SONRYOU, .HYOUJYUN_OR_USER = KUBUN_HYOUJYUN}
        End Get
    End Property

    Public Shared ReadOnly Property CT_USER_KISOTANKA_TBL As Global_Const_TableTaiouhyou
        Get
            ' The user variants copy CT_USER_TBL's password and use 210 and 220 where the standard
            ' ones use 110 and 120. HYOUJYUN_OR_USER tells the two sets apart.
            Return New Global_Const_TableTaiouhyou With {.PASSWORD = CT_USER_TBL.PASSWORD, .KIJUN_TABLE = "T210", .TANKA_TABLE = "X210", .TANKAHOSYU_TABLE = "V210", .FILE_SYURUI = SYURUI_KISO, .HYOUJYUN_OR_USER = KUBUN_USER}
        End Get
    End Property

    Public Shared ReadOnly Property CT_USER_SONRYOUTANKA_TBL As Global_Const_TableTaiouhyou
        Get
            Return New Global_Const_TableTaiouhyou With {.PASSWORD = CT_USER_TBL.PASSWORD, .KIJUN_TABLE = "T220", .TANKA_TABLE = "X220", .TANKAHOSYU_TABLE = "V220", .FILE_SYURUI = SYURUI_SONRYOU, .HYOUJYUN_OR_USER = KUBUN_USER}
        End Get
    End Property

    ''' <summary>
    ''' Maps a detail kind to a single-letter code: 細目 gives B, 別紙明細 gives J and 代価表 gives C.
    ''' Anything else gives an empty string. Unlike the other lookups this one is Shared, so it can
    ''' be called without an instance.
    ''' </summary>
    Public Shared Function 明細種類To特単種別(ByVal 明細種類 As String) As String
        Dim res As String = ""
        Select Case 明細種類
            Case "細目"
                res = "B"
            Case "別紙明細"
                res = "J"
            Case "代価表"
                res = "C"
            Case Else
                res = ""
        End Select
        Return res
    End Function

    ''' <summary>
    ''' Single-letter detail-kind codes used in the Select Case above. VB constants are usable
    ''' anywhere in the class, so they can be declared after the methods that use them.
    ''' </summary>
    Public Const 明細区分_内訳表 As String = "A"
    Public Const 明細区分_単価表 As String = "B"
    Public Const 明細区分_特別単価表 As String = "C"
    Public Const 明細区分_標準基礎単価 As String = "D"
    Public Const 明細区分_特殊基礎単価 As String = "E"
    Public Const 明細区分_標準損料単価 As String = "H"
    Public Const 明細区分_特殊損料単価 As String = "I"
    Public Const 明細区分_機械運転 As String = "J"
    Public Const 明細区分_経費区分 As String = "K"
    Public Const 明細区分_帳票パターン As String = "N"
    Public Const 明細区分_発注者 As String = "V"
    Public Const 明細区分_計算設定 As String = "W"
    Public Const 明細区分_PDF読み込み定義 As String = "X"
    Public Const 明細区分_単価パターン As String = "Y"
    ''' <summary>
    ''' These digits are appended to "D" or "E" to form the two-character base-price codes read by
    ''' 明細区分_アルファベットTo名称.
    ''' </summary>
    Public Const 基礎単価区分_材料費 As String = "0"
    Public Const 基礎単価区分_労務費 As String = "1"
    Public Const 基礎単価区分_経費 As String = "2"
    Public Const 基礎単価区分_損料 As String = "3"
    Public Const 基礎単価区分_市場単価 As String = "4"
    Public Const 基礎単価区分_実行単価 As String = "5"


    ''' <summary>
    ''' The MASTER codes reuse the 明細区分 letters. MASTER_KISOTANKA_User "DZ" is MASTER_KISOTANKA "D"
    ''' followed by ID_USER "Z".
    ''' </summary>
    Public Const MASTER_KISOTANKA As String = "D"
    Public Const MASTER_KISOTANKA_User As String = "DZ"
    Public Const MASTER_SONRYOUTANKA As String = "H"
    Public Const MASTER_UCHIWAKE As String = "A"
    Public Const MASTER_TANKAHYOU As String = "B"
    Public Const MASTER_KIKAIUNTEN As String = "J"
    Public Const MASTER_KIKAIUNTEN_PATTERN As String = "P"
    Public Const MASTER_KEIHIKUBUN As String = "K"
    Public Const MASTER_CYOUHYOU As String = "O"
    Public Const MASTER_CYOUHYOU_PATTERN As String = "N"

    Public Const MEISAI_NULL As String = " "
    Public Const MEISAI_HYOUJYUN_KISOTANKA As String = "D"
    Public Const MEISAI_TOKUSYU_KISOTANKA As String = "E"
    Public Const MEISAI_HYOUJYUN_SONRYOUTANKA As String = "H"
    Public Const MEISAI_TOKUSYU_SONRYOUTANKA As String = "I"
    Public Const MEISAI_HYOUJYUN_TANKAHYOU As String = "B"
    Public Const MEISAI_TOKUBETU_TANKAHYOU As String = "C"
    Public Const MEISAI_UCHIWAKEHYOU As String = "A"
    Public Const MEISAI_KIKAIUNTEN As String = "J"
    Public Const MEISAI_MEMO As String = "M"

    ''' <summary>
    ''' The six totals follow the order of 基礎単価区分: 材料費 0, 労務費 1, 経費 2, 損料 3, 市場単価 4 and 実行単価 5.
    ''' Converting a code digit to its integer gives the matching total index.
    ''' </summary>
    Public Const SYUUKEI_ZAIRYOUHI As Integer = 0
    Public Const SYUUKEI_ROUMUHI As Integer = 1
    Public Const SYUUKEI_KEIHI As Integer = 2
    Public Const SYUUKEI_SONRYOU As Integer = 3
    Public Const SYUUKEI_SIJYOUTANKA As Integer = 4
    Public Const SYUUKEI_JIKKOUTANKA As Integer = 5

    ''' <summary>
    ''' These values go into an OLE DB connection string. Microsoft.ACE.OLEDB.12.0 is the Access
    ''' Database Engine provider, and it must be installed with the same 32- or 64-bit width as the
    ''' running process.
    ''' </summary>
    Public Const CT_MDB_USERID As String = "CTﾕｰｻﾞｰ"
    Public Const CT_MDB_PASSWORD As String = "YOUR_MDB_PASSWORD"
    Public Const CT_MDB_PROVIDER As String = "Microsoft.ACE.OLEDB.12.0"

    Public Const SEKKEISYO_FILES_PATHNAME As String = "files"
    Public Const ct設計書files As String = "ct設計書files"

    ''' <summary>
    ''' These values become FILE_SYURUI of the 基礎単価 and 損料単価 descriptors above.
    ''' </summary>
    Public Const SYURUI_KISO As String = "基礎"
    Public Const SYURUI_SONRYOU As String = "損料"

    Public Const TABLE_ASSYUKU As String = "圧縮"

    Public Const Wildcard_Percent As String = "%"

    ''' <summary>
    ''' Key names for calculation data. Each 基礎 or 損料 group, split into 名称 and 単価, has three entries
    ''' with the same suffixes: Senyou_Hyoujyun_User, Dataset_No and Data_Index.
    ''' </summary>
    Public Const CALC_SEKKEISYO_SEKISAN_DATASET_NO As String = "Sekkeisyo_Sekisan_Dataset_No"
    Public Const CALC_SEKKEISYO_SEKISAN_DATA_INDEX As String = "Sekkeisyo_Sekisan_Data_Index"
    Public Const CALC_KISOTANKA_MEISYOU_SENYOU_HYOUJYUN_USER As String = "Kisotanka_Meisyou_Senyou_Hyoujyun_User"
    Public Const CALC_KISOTANKA_MEISYOU_DATASET_NO As String = "Kisotanka_Meisyou_Dataset_No"
    Public Const CALC_KISOTANKA_MEISYOU_DATA_INDEX As String = "Kisotanka_Meisyou_Data_Index"

    Public Const CALC_KISOTANKA_TANKA_SENYOU_HYOUJYUN_USER As String = "Kisotanka_Tanka_Senyou_Hyoujyun_User"
    Public Const CALC_KISOTANKA_TANKA_DATASET_NO As String = "Kisotanka_Tanka_Dataset_No"
    Public Const CALC_KISOTANKA_TANKA_DATA_INDEX As String = "Kisotanka_Tanka_Data_Index"

    Public Const CALC_SONRYOUTANKA_MEISYOU_SENYOU_HYOUJYUN_USER As String = "Sonryoutanka_Meisyou_Senyou_Hyoujyun_User"
    Public Const CALC_SONRYOUTANKA_MEISYOU_DATASET_NO As String = "Sonryoutanka_Meisyou_Dataset_No"
    Public Const CALC_SONRYOUTANKA_MEISYOU_DATA_INDEX As String = "Sonryoutanka_Meisyou_Data_Index"

    Public Const CALC_SONRYOUTANKA_TANKA_SENYOU_HYOUJYUN_USER As String = "Sonryoutanka_Tanka_Senyou_Hyoujyun_User"
    Public Const CALC_SONRYOUTANKA_TANKA_DATASET_NO As String = "Sonryoutanka_Tanka_Dataset_No"
    Public Const CALC_SONRYOUTANKA_TANKA_DATA_INDEX As String = "Sonryoutanka_Tanka_Data_Index"

    Public Const PROPERTY_GET_DONE As String = "_"
    Public Const PROPERTY_GET_NOT_DONE As String = ""
    Public Const PROPERTY_ZERO_STRING As String = "0"
    Public Const PROPERTY_EQUAL_STRING As String = "="

    ''' <summary>
    ''' Numeric property names. Codes 5000 to 5007 and 6000 to 6005 follow the same order as the
    ''' Japanese labels below, e.g. 5000 matches 稼動状態補正 and 6005 matches 現場条件補正. 5008 has no label
    ''' in that list.
    ''' </summary>
    Public Const PROPERTY_NAME_KISOTANKA_CODE_OKIKAE As String = "T007"
    Public Const PROPERTY_NAME_SONRYOUTANKA_CODE_OKIKAE As String = "T008"
    Public Const PROPERTY_NAME_KADOUJYOUTAI_HOSEI As String = "5000"
    Public Const PROPERTY_NAME_CHINRYOUCHIIKI_HOSEI As String = "5001"
    Public Const PROPERTY_NAME_CYOUKITAIYO_HOSEI As String = "5002"
    Public Const PROPERTY_NAME_CHINRYOUYAKAN_WARIMASHIRITU As String = "5003"
    Public Const PROPERTY_NAME_ANETTAI_HOSEI As String = "5004"
    Public Const PROPERTY_NAME_TOUKI_HOSEI As String = "5005"
    Public Const PROPERTY_NAME_TUUKIN_HOSEI As String = "5006"
    Public Const PROPERTY_NAME_CHINRYOUKYUUJITU_WARIMASHIRITU As String = "5007"
    Public Const PROPERTY_NAME_KIKAICHINTAI_CYOUKIWARIBIKI As String = "5008"
    Public Const PROPERTY_NAME_FUUROUKAIIKI_HOSEI As String = "6000"
    Public Const PROPERTY_NAME_GOUSETUCHIIKI_HOSEI As String = "6001"
    Public Const PROPERTY_NAME_KOUTAISEI_SAGYOUHOSEI As String = "6002"
    Public Const PROPERTY_NAME_KOMIAWASE_KIKAIHOSEI As String = "6003"
    Public Const PROPERTY_NAME_KOUGAI_HOSEI As String = "6004"
    Public Const PROPERTY_NAME_GENBA_JYOUKENHOSEI As String = "6005"

    Public Const PROPERTY_SETTEI_SHINAI As String = "設定しない"
    Public Const PROPERTY_TAISYOU_SURU As String = "対象にする"
    Public Const PROPERTY_TAISYOU_SHINAI As String = "対象にしない"

    Public Const PROPERTY_ROUMUHI_IKKATUWARIMASHI As String = "労務費一括割増"
    Public Const PROPERTY_JIKANGAI_JIKAN As String = "時間外時間"
    Public Const PROPERTY_SHINYA_JIKAN As String = "深夜時間"
    Public Const PROPERTY_KYUUJITU_JIKAN As String = "休日時間"

    Public Const PROPERTY_KADOUJYOUTAI_HOSEI As String = "稼動状態補正"
    Public Const PROPERTY_CHINRYOUCHIIKI_HOSEI As String = "賃料地域補正"
    Public Const PROPERTY_CYOUKITAIYO_HOSEI As String = "長期貸与補正"
    Public Const PROPERTY_CHINRYOUYAKAN_WARIMASHIRITU As String = "賃料夜間割増率"
    Public Const PROPERTY_ANETTAI_HOSEI As String = "亜熱帯補正"
    Public Const PROPERTY_TOUKI_HOSEI As String = "冬期補正"
    Public Const PROPERTY_TUUKIN_HOSEI As String = "通勤補正"
    Public Const PROPERTY_CHINRYOUKYUUJITU_WARIMASHIRITU As String = "賃料休日割増率"
    Public Const PROPERTY_FUUROUKAIIKI_HOSEI As String = "風浪海域補正"
    Public Const PROPERTY_GOUSETUCHIIKI_HOSEI As String = "豪雪地域補正"
    Public Const PROPERTY_KOUTAISEISAGYOU_HOSEI As String = "交替制作業補正"
    Public Const PROPERTY_KUMIAWASEKIKAI_HOSEI As String = "組合せ機械補正"
    Public Const PROPERTY_KOUGAI_HOSEI As String = "公害補正"
    Public Const PROPERTY_GENBAJYOUKEN_HOSEI As String = "現場条件補正"
    Public Const 報告済み As String = "報告済み"

    Public Const REG_KEY_MAINTE As String = "mainte"
    Public Const REG_NAME_MAINTE_CHECKCOUNT As String = "Mainte.CheckCount"

End Class

''' <summary>
''' A plain data holder filled only through object initializers by the CT_*_TBL properties. All
''' fields are strings and default to Nothing when a property leaves them out.
''' </summary>
Public Class Global_Const_TableTaiouhyou
    Public Property PASSWORD As String
    Public Property KIJUN_TABLE As String
    Public Property FILE_SYURUI As String
    Public Property HYOUJYUN_OR_USER As String
    Public Property TANKA_TABLE As String
    Public Property TANKAHOSYU_TABLE As String
End Class

Public Class Global_Const_製品種類
    Public Const 土木 As String = "土木"
    Public Const 業務委託 As String = "業務委託"
    Public Const 建築 As String = "建築"
End Class

Public Class Global_Const_マスター選択モード
    '検索情報のモード
    Public Const 選択画面表示 As String = "選択画面表示"
    Public Const 置換画面表示 As String = "置換画面表示"
    Public Const 置換候補取得 As String = "置換候補取得" '置換候補用の情報を取得する
    Public Const 複数コード名称取得 As String = "複数コード名称取得"
    Public Const Ct標準テキスト作成_読込 As String = "Ct標準テキスト作成_読込"

    Public Const 一覧取得 As String = "一覧取得"
    Public Const 一覧定義Viewer As String = "一覧定義Viewer"
    Public Const 登録単価_マスター照合 As String = "登録単価_マスター照合"
    Public Const 検索対象明細文字列_絞込 As String = "検索対象明細文字列_絞込"                                '工事件名入力機能より
    Public Const 自動計上コード検索 As String = "自動計上コード検索"
    Public Const 検索対象_名称 As String = "検索対象_名称"
    Public Const 検索対象_規格 As String = "検索対象_規格"
End Class

Public Class Global_Const_自動再検索モード
    Public Const 無効 As String = ""
    Public Const 自動再検索_後ろからカットモード As String = "自動再検索_後ろからカットモード"
    Public Const 自動再検索_キーワード分解モード As String = "自動再検索_キーワード分解モード"
End Class

Public Class Global_Const_検索結果返却モード
    Public Const 検索結果を全返却 As String = "検索結果を全返却"
    Public Const ヒットしたら直ぐ返却 As String = "ヒットしたら直ぐ返却"
End Class

''' <summary>
''' The values descend in steps of 1000, from 金入りコード 6000 to 残り 1000, so sorting by value keeps the
''' declared order.
''' </summary>
Public Class Global_Const_HK検索結果_優先度
    Public Const 金入りコード As Integer = 6000
    Public Const 金入り As Integer = 5000
    Public Const 完全一致 As Integer = 4000
    Public Const 最優先 As Integer = 3000
    Public Const 優先 As Integer = 2000
    Public Const 残り As Integer = 1000
End Class

Public Class Global_Const_起動モード
    Public Const 基本情報取得 As String = "基本情報取得"
    Public Const 単価パターンによる単価詳細設定の更新と保存 As String = "単価パターンによる単価詳細設定の更新と保存"
    Public Const 単価取得_テーブル名指定 As String = "単価取得_テーブル名指定"
End Class

Public Class Global_Const_PDF変換ライブラリ_起動モード
    ' 通常（指定なし）、v2、auto
    Public Const PDFCONV_NORMAL As String = "通常"
    Public Const PDFCONV_VERSION_2 As String = "v2"
    Public Const PDFCONV_VERSION_AUTO As String = "auto"
    Public Const PDFCONV_UNKNOWEN As String = ""
End Class

''' <summary>
''' Print modes for a sheet. The 施工パッケージ variant differs from the plain mode only by its suffix.
''' </summary>
Public Class シート印刷モード
    Public Const 印刷単価表 As String = "印刷単価表"
    Public Const 印刷単価表_施工パッケージ As String = "印刷単価表_施工パッケージ"

End Class

''' <summary>
''' The display-setting texts below are the only inputs get施工パッケージコード recognises.
''' </summary>
Public Class 施工パッケージ表示設定
    Public Const 表示設定_201610版 As String = "201610版"
    Public Const 表示設定_201510版 As String = "201510版"
    Public Const 表示設定_207P版 As String = "207P版"
    Public Const 表示設定_63P版 As String = "63P版"
    Public Const 表示設定_積上 As String = "積上"

    ''' <summary>
    ''' Maps a display-setting text to a package code by exact match, e.g. "201610版" gives "B3K3"
    ''' and "積上" gives "B0K". Any other text gives an empty string. This is an instance method, so
    ''' callers need a 施工パッケージ表示設定 object.
    ''' </summary>
    Public Function get施工パッケージコード(ByVal str表示設定文字 As String) As String
        Dim 返り値 As String = ""
        Select Case str表示設定文字
            Case 表示設定_201610版
                返り値 = "B3K3"
            Case 表示設定_201510版
                返り値 = "B3K2"
            Case 表示設定_207P版
                返り値 = "B3K0"
            Case 表示設定_63P版
                返り値 = "B3K1"
            Case 表示設定_積上
                返り値 = "B0K"
            Case Else
                返り値 = ""
        End Select
        Return 返り値
    End Function

End Class

Public Class 週休補正
    Public Const 週休補正区分 As String = "週休補正区分"
    Public Const 階層 As String = "階層"
    Public Const 週休補正係数Keyword As String = "週休補正係数_"

    ''' <summary>
    ''' Builds a new dictionary that keeps only the entries of strM900 whose keys start with
    ''' 週休補正係数Keyword. For example, "週休補正係数_A" is kept and "階層" is dropped.
    ''' </summary>
    Public Shared Function Generate週休補正係数Dictionary(ByVal strM900 As String) As Dictionary(Of String, String)
        Dim 週休補正係数変数辞書 As New Dictionary(Of String, String)
        ' The parameter text is turned into key/value pairs by SkStringData.PrmToDictionary. Only
        ' this filtered copy is returned.
        Dim open計算式 As Dictionary(Of String, String) = SkClasses.Common.SkStringMath.SkStringData.PrmToDictionary(strM900)

        For Each key As String In open計算式.Keys
            ' String.StartsWith with a single argument uses a culture-sensitive comparison and is
            ' case-sensitive, so the key prefix must match the constant exactly.
            If key.StartsWith(週休補正係数Keyword) Then
                ' The keys come from a Dictionary and are unique, so the Add below cannot hit a
                ' duplicate key.
                Dim value As String = open計算式.Item(key)
                週休補正係数変数辞書.Add(key, value)
            End If
        Next
        ' If strM900 has no matching keys, the result is an empty dictionary, not Nothing.
        Return 週休補正係数変数辞書
    End Function
End Class
End Namespace

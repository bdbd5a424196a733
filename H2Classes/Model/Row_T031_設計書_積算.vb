Imports SkClasses.Common.SkStringMath

Namespace H2Classes.Model

    ''' <summary>
    ''' One estimate (積算) of a design document as the settings screens edit it: the T031 row's
    ''' fields under T031_* names. The T031_M900_* items are parameters kept in the row's
    ''' M900_M_予備8 text (key=value;...), read with SetT031_M900_予備8. The unit-price detail
    ''' settings (基礎 1-20, 損料 1-10) are kept by priority.
    ''' </summary>
    <Global.System.Serializable()>
    Public Class Row_T031_設計書_積算

        ''' <summary>
        ''' The A001, A006, A007, A008 and A044 fields, with D010 and I050 below, are what
        ''' get経費区分マスター copies into a Row_KeihikubunMaster; changing one of them changes the master
        ''' that method returns.
        ''' </summary>
        Public Property T031_A001_経費区分マスター_ID As String
        Public Property T031_A006_経費区分マスター_区分 As String
        Public Property T031_A007_経費区分マスター_標準ユーザー As String
        Public Property T031_A008_経費区分マスター_タイプ As String
        Public Property T031_A010_工事費番号 As String
        Public Property T031_A011_経費区分名称_子設計書基本情報_事業名称タイトル As String
        Public Property T031_A015_単価パターン名称 As String
        Public Property T031_A016_県別仕様区分_子設計書基本情報_事業名称 As String
        Public Property T031_A017_工事費名 As String
        Public Property T031_A018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2 As String
        Public Property T031_A019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1 As String
        Public Property T031_A020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2 As String
        Public Property T031_A021_単価表_明細数量端数処理2_機械運転 As String
        Public Property T031_A022_単価表_明細数量端数処理3_基礎単価_材料費 As String
        Public Property T031_A023_単価表_明細数量端数処理4_基礎単価_労務 As String
        Public Property T031_A024_単価表_明細数量端数処理5_基礎単価_経費 As String
        Public Property T031_A025_単価表_明細数量端数処理6_基礎単価_損料単価 As String
        Public Property T031_A026_単価表_明細数量端数処理7_基礎単価_市場単価 As String
        Public Property T031_A027_単価表_明細数量端数処理8_基礎単価_実行単価 As String
        Public Property T031_A028_単価表_明細数量端数処理9_損料単価 As String
        Public Property T031_A030_グループ名 As String
        Public Property T031_A030_機械運転_明細数量端数処理1_損料 As String
        Public Property T031_A031_機械運転_明細数量端数処理2_燃料 As String
        Public Property T031_A032_機械運転_明細数量端数処理3_損耗費 As String
        Public Property T031_A033_機械運転_明細数量端数処理4_賃料 As String
        Public Property T031_A034_機械運転_明細数量端数処理5_労務費 As String
        ''' <summary>
        ''' The A035 hierarchy pair and the A036 ID pair are the four values get発注者マスター puts into
        ''' the orderer master.
        ''' </summary>
        Public Property T031_A035_発注者マスター_階層ID As String
        Public Property T031_A035_発注者マスター_階層標準ユーザー As String
        Public Property T031_A036_発注者マスター_ID As String
        Public Property T031_A036_発注者マスター_標準ユーザー As String
        ''' <summary>
        ''' Nullable, so an estimate with no unit-price date holds Nothing rather than 0.
        ''' </summary>
        Public Property T031_A037_単価適用日 As Nullable(Of Integer)
        Public Property T031_A038_労務補正の端数処理 As String
        Public Property T031_A039_単価地区 As String
        ''' <summary>
        ''' get計算設定マスター reads only the ID and the 標準ユーザー value; the _元 ID is not used by this class.
        ''' </summary>
        Public Property T031_A042_計算設定マスター_ID As String
        Public Property T031_A042_計算設定マスター_ID_元 As String
        Public Property T031_A042_計算設定マスター_標準ユーザー As String
        Public Property T031_A044_経費区分マスター_階層ID As String
        Public Property T031_A044_経費区分マスター_階層標準ユーザー As String
        ''' <summary>
        ''' The dates are nullable and Nothing means not set; get経費区分マスター turns a Nothing D010 into
        ''' Date.MinValue.
        ''' </summary>
        Public Property T031_D000_歩掛年月日 As Nullable(Of Date)
        Public Property T031_D001_経費区分マスター_対象年月日 As Nullable(Of Date)
        Public Property T031_D010_経費区分マスター_更新日 As Nullable(Of Date)
        ''' <summary>
        ''' The rounding and fraction settings are nullable, so Nothing (no value) stays distinct
        ''' from a setting of 0.
        ''' </summary>
        Public Property T031_I010_明細_直工_内訳表_含右大_N階層_丸め桁 As Nullable(Of Integer)
        Public Property T031_I011_明細_直工_内訳表_含右大_階層_端数処理 As Nullable(Of Integer)
        Public Property T031_I012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁 As Nullable(Of Integer)
        Public Property T031_I013_明細_共通仮設費_内訳表_含右大_N階層_端数処理 As Nullable(Of Integer)
        Public Property T031_I015_明細_直工_内訳表_左大_N階層_丸め桁 As Nullable(Of Integer)
        Public Property T031_I016_明細_直工_内訳表_左大_N階層_端数処理 As Nullable(Of Integer)
        Public Property T031_I017_明細_共通仮設費_内訳表_左大_N階層_丸め桁 As Nullable(Of Integer)
        Public Property T031_I018_明細_共通仮設費_内訳表_左大_N階層_端数処理 As Nullable(Of Integer)
        Public Property T031_I020_明細_標準単価表_丸め桁 As Nullable(Of Integer)
        Public Property T031_I021_明細_標準単価表_端数処理 As Nullable(Of Integer)
        Public Property T031_I022_表題_標準単価表_端数処理 As Nullable(Of Integer)
        Public Property T031_I023_表題_標準単価表_有効桁数 As Nullable(Of Integer)
        Public Property T031_I030_明細_特別単価表_丸め桁 As Nullable(Of Integer)
        Public Property T031_I031_明細_特別単価表_端数処理 As Nullable(Of Integer)
        Public Property T031_I032_表題_特別単価表_端数処理 As Nullable(Of Integer)
        Public Property T031_I033_表題_特別単価表_有効桁数 As Nullable(Of Integer)
        Public Property T031_I040_明細_機械運転_丸め桁 As Nullable(Of Integer)
        Public Property T031_I041_明細_機械運転_端数処理 As Nullable(Of Integer)
        Public Property T031_I042_表題_機械運転_端数処理 As Nullable(Of Integer)
        Public Property T031_I043_表題_機械運転_有効桁数 As Nullable(Of Integer)
        Public Property T031_I050_経費区分マスター_更新番号 As Nullable(Of Integer)
        Public Property T031_I052_率掛処理区分 As Nullable(Of Integer)
        Public Property T031_I056_マイナス金額端数処理 As Nullable(Of Integer)
        Public Property T031_I060_単価表_歩掛_項目値 As Nullable(Of Integer)
        Public Property T031_I061_表題_直工_内訳表_含右大_N階層_端数処理 As Nullable(Of Integer)
        Public Property T031_I062_表題_直工_内訳表_左大_N階層_端数処理 As Nullable(Of Integer)
        Public Property T031_I063_表題_共通仮設費_含右大_N階層_端数処理 As Nullable(Of Integer)
        Public Property T031_I064_表題_共通仮設費_左大_N階層_端数処理 As Nullable(Of Integer)
        Public Property T031_I066_諸雑費端数処理 As Nullable(Of Integer)
        Public Property T031_I067_特殊製品費自動設定_0_自動設定する_1_自動設定しない As Nullable(Of Integer)
        Public Property T031_I070_単価表_明細数量端数処理強制_単価表 As Nullable(Of Integer)
        Public Property T031_I071_単価表_明細数量端数処理強制_機械運転 As Nullable(Of Integer)
        Public Property T031_I072_単価表_明細数量端数処理強制_基礎単価_材料費 As Nullable(Of Integer)
        Public Property T031_I073_単価表_明細数量端数処理強制_基礎単価_労務費 As Nullable(Of Integer)
        Public Property T031_I074_単価表_明細数量端数処理強制_基礎単価_経費 As Nullable(Of Integer)
        Public Property T031_I075_単価表_明細数量端数処理強制_基礎単価_損料単価 As Nullable(Of Integer)
        Public Property T031_I076_単価表_明細数量端数処理強制_基礎単価_市場単価 As Nullable(Of Integer)
        Public Property T031_I077_単価表_明細数量端数処理強制_基礎単価_実行単価 As Nullable(Of Integer)
        Public Property T031_I078_単価表_明細数量端数処理強制_損料単価 As Nullable(Of Integer)
        Public Property T031_I080_機械運転_明細数量端数処理強制_損料 As Nullable(Of Integer)
        Public Property T031_I081_機械運転_明細数量端数処理強制_燃料 As Nullable(Of Integer)
        Public Property T031_I082_機械運転_明細数量端数処理強制_損耗費 As Nullable(Of Integer)
        Public Property T031_I083_機械運転_明細数量端数処理強制_賃料 As Nullable(Of Integer)
        Public Property T031_I084_機械運転_明細数量端数処理強制_労務費 As Nullable(Of Integer)
        Public Property T031_I085_諸雑費端数処理_合計金額1円の桁を0円に As Nullable(Of Integer)
        Public Property T031_I089_I_予備1 As Nullable(Of Integer)
        ''' <summary>
        ''' Unlike most numeric fields here, the estimate ID is a plain Integer and reads 0 until it
        ''' is set.
        ''' </summary>
        Public Property T031_L001_積算ID As Integer
        Public Property T031_L010_明細_直工_内訳表_含右大_N階層_階層数 As Nullable(Of Integer)
        Public Property T031_L011_明細_共通仮設費_内訳表_含右大_N階層_階層数 As Nullable(Of Integer)
        Public Property T031_M010_基礎単価_賃料地域補正 As String
        Public Property T031_M011_基礎単価_亜熱帯補正 As String
        Public Property T031_M012_基礎単価_冬期補正 As String
        Public Property T031_M013_基礎単価_通勤補正 As String
        Public Property T031_M014_基礎単価_機械賃貸長期割引 As String
        Public Property T031_M020_損料単価_風浪海域補正 As String
        Public Property T031_M021_損料単価_豪雪補正 As String
        Public Property T031_M022_損料単価_被災地補正 As String
        Public Property T031_M025_歩掛年月日_履歴 As String
        Public Property T031_M030_機械運転_港湾船舶供用ランク As String
        Public Property T031_M031_端数処理_集計 As String
        Public Property T031_M033_労務費一括割増 As String
        Public Property T031_M035_M_予備7 As String
        ''' <summary>
        ''' Holds the whole key=value; parameter text. The T031_M900_* properties after it are
        ''' copies read from this text, and they follow it only when it is set through
        ''' SetT031_M900_予備8 or Set週休補正係数; assigning this property directly leaves them as they
        ''' were.
        ''' </summary>
        Public Property T031_M900_M_予備8 As String
        Public Property T031_M900_単価パターン_更新日 As String
        Public Property T031_M900_単価詳細設定_手動更新 As String
        ''' <summary>
        ''' Kept as text like the other M900 items, separate from the nullable T031_D000_歩掛年月日 date.
        ''' </summary>
        Public Property T031_M900_工種別歩掛年度 As String
        Public Property T031_M900_施工パッケージ設定 As String
        Public Property T031_M900_発注者_部局名 As String
        Public Property T031_M900_絞込キーワード As String
        Public Property T031_M900_計算設定マスター_更新日 As String
        Public Property T031_M900_週休補正区分 As String
        ''' <summary>
        ''' The rate and labour-correction figures are nullable Decimals, so an unset figure is
        ''' Nothing, not 0.
        ''' </summary>
        Public Property T031_S010_率掛処理_Percent As Nullable(Of Decimal)
        Public Property T031_S020_労務補正_時間外 As Nullable(Of Decimal)
        Public Property T031_S021_労務補正_深夜 As Nullable(Of Decimal)
        Public Property T031_S022_労務補正_休日 As Nullable(Of Decimal)
        Public Property T031_S030_率掛処理_材料 As Nullable(Of Decimal)
        Public Property T031_S031_率掛処理_労務費 As Nullable(Of Decimal)
        Public Property T031_S032_率掛処理_経費 As Nullable(Of Decimal)
        Public Property T031_S033_率掛処理_損料 As Nullable(Of Decimal)
        Public Property T031_S034_率掛処理_市場単価 As Nullable(Of Decimal)
        Public Property T031_S035_率掛処理_実行単価 As Nullable(Of Decimal)
        ''' <summary>
        ''' Both dictionaries start empty and are keyed by priority (1-20 for 基礎, 1-10 for 損料);
        ''' nothing in this class fills them or checks those ranges.
        ''' </summary>
        Public Property T031_単価詳細設定_基礎01_20 As New Dictionary(Of Integer, String)
        Public Property T031_単価詳細設定_損料01_10 As New Dictionary(Of Integer, String)
        Public Property T041_コードの置き換え As String

        ''' <summary>Sets the M900_M_予備8 parameter text and the T031_M900_* items read from it.</summary>
        Public Sub SetT031_M900_予備8(ByVal strM900 As String)
            ' The raw text is stored first and then each of the eight items is read from that same
            ' text by its key, so after the call all eight T031_M900_* properties match strM900;
            ' an item the text lacks gets whatever PrmGet returns for a missing key.
            Dim sk As New SkStringData
            T031_M900_M_予備8 = strM900
            T031_M900_単価パターン_更新日 = sk.PrmGet(strM900, "単価パターン_更新日")
            T031_M900_単価詳細設定_手動更新 = sk.PrmGet(strM900, "単価詳細設定_手動更新")
            T031_M900_工種別歩掛年度 = sk.PrmGet(strM900, "工種別歩掛年度")
            T031_M900_施工パッケージ設定 = sk.PrmGet(strM900, "施工パッケージ設定")
            T031_M900_発注者_部局名 = sk.PrmGet(strM900, "発注者_部局名")
            T031_M900_絞込キーワード = sk.PrmGet(strM900, "絞込キーワード")
            T031_M900_計算設定マスター_更新日 = sk.PrmGet(strM900, "計算設定マスター_更新日")
            T031_M900_週休補正区分 = sk.PrmGet(strM900, "週休補正区分")
        End Sub

        ''' <summary>Replaces the 週休補正係数_* items of M900_M_予備8 with the given ones (keys with their prefix).</summary>
        Public Sub Set週休補正係数(ByVal dic週休補正係数 As Dictionary(Of String, String))
            ' Rebuilds the parameter text: the old text is split on ";", parts that are blank or
            ' start with the 週休補正係数 keyword are dropped, and each dictionary entry is appended as
            ' key=value. With the keyword written as K, "A=1;K1=2;" and {K2: "3"} give
            ' "A=1;K2=3;". Other items keep their order.
            Dim items As New List(Of String)
            ' A Nothing parameter text is read as "", so the loop then sees a single empty part
            ' and keeps nothing.
            For Each s As String In Split(If(T031_M900_M_予備8, ""), ";")
                ' Blank parts are skipped so the empty part after the trailing ";" does not become
                ' an empty item; a key that lacks the keyword prefix would survive the next call,
                ' so callers pass keys with their prefix.
                If String.IsNullOrWhiteSpace(s) OrElse s.StartsWith(Global_Const_発注者マスター.週休補正.週休補正係数Keyword) Then Continue For
                items.Add(s)
            Next
            ' A Nothing dictionary only removes the old 週休補正係数 items.
            If dic週休補正係数 IsNot Nothing Then
                For Each kv In dic週休補正係数
                    items.Add(kv.Key & "=" & kv.Value)
                Next
            End If
            ' The text keeps a trailing ";" after the last item, or is "" when no item remains;
            ' going through SetT031_M900_予備8 refreshes the T031_M900_* copies from the new text.
            SetT031_M900_予備8(If(items.Count = 0, "", String.Join(";", items) & ";"))
        End Sub

        ''' <summary>The overhead-classification master (経費区分マスター) this estimate uses.</summary>
        Public Function get経費区分マスター() As Row_KeihikubunMaster
            ' Each call builds a new master from the estimate's fields; the nullable date and
            ' update number fall back to Date.MinValue and 0 when unset, so a Nothing D010 gives
            ' 更新日 = Date.MinValue.
            Dim r As New Row_KeihikubunMaster
            r.ID = T031_A001_経費区分マスター_ID
            r.Kubun = T031_A006_経費区分マスター_区分
            r.HyoujyunUser = T031_A007_経費区分マスター_標準ユーザー
            r.Type = T031_A008_経費区分マスター_タイプ
            r.Kaisou_ID = T031_A044_経費区分マスター_階層ID
            r.Kaisou_HyoujyunUser = T031_A044_経費区分マスター_階層標準ユーザー
            r.更新日 = T031_D010_経費区分マスター_更新日.GetValueOrDefault()
            r.更新番号 = T031_I050_経費区分マスター_更新番号.GetValueOrDefault()
            Return r
        End Function

        ''' <summary>The orderer master this estimate uses.</summary>
        Public Function get発注者マスター() As row_HaccyuusyaMaster
            ' Only the ID, standard/user value and hierarchy pair are set; every other field of
            ' the new master keeps its default.
            Return New row_HaccyuusyaMaster With {.ID = T031_A036_発注者マスター_ID, .HyoujyunUser = T031_A036_発注者マスター_標準ユーザー, .Kaisou_ID = T031_A035_発注者マスター_階層ID, .Kaisou_HyoujyunUser = T031_A035_発注者マスター_階層標準ユーザー}
        End Function

        ''' <summary>The calculation-settings detail (計算設定詳細) edited for this estimate.</summary>
        Public Property Row_計算設定詳細 As Row_KeisanSettei_Header

        ''' <summary>The calculation-settings master this estimate uses.</summary>
        Public Function get計算設定マスター() As Row_KeisanSetteiMaster
            ' The ID is copied into Name as well, so a list that shows Name shows the ID; the
            ' returned master carries no design number or names.
            Return New Row_KeisanSetteiMaster With {.ID = T031_A042_計算設定マスター_ID, .Name = T031_A042_計算設定マスター_ID, .HyoujyunUser = T031_A042_計算設定マスター_標準ユーザー}
        End Function

        ''' <summary>The code replacement (コードの置き換え) item of the estimate's parameters.</summary>
        Public ReadOnly Property get計算設定_コード置き換え As String
            Get
                ' Reads the コードの置き換え item from the parameter text on every access, with Nothing
                ' read as ""; since it is not one of the copies made by SetT031_M900_予備8, it also
                ' reflects text assigned directly to T031_M900_M_予備8.
                Return New SkStringData().PrmGet(If(T031_M900_M_予備8, ""), "コードの置き換え")
            End Get
        End Property

    End Class

End Namespace

' One line of a design document's detail (U000 hierarchy record joined with its U040 detail record),
' as the printing, comparison and calculation jobs hand it around. Member names are <table>_<column>.
Namespace H2Classes.Model

    ''' <summary>
    ''' Serializable takes in the compiler-made backing field of every auto-property (_U040_C010_数量
    ''' and so on), so renaming a property changes what field-based serializers write and read back.
    ''' </summary>
    <Global.System.Serializable()>
    Public Class Row_U000_U040

        ''' <summary>
        ''' Every numeric and date member is Nullable, so a column left empty stays Nothing instead
        ''' of 0; read these with HasValue or GetValueOrDefault rather than assuming a number.
        ''' </summary>
        Public Property U000_B000_制御 As Nullable(Of Byte)
        Public Property U000_L000_設計書No As Nullable(Of Integer)
        Public Property U000_L001_設計書階層積算No As Nullable(Of Integer)
        Public Property U000_L002_設計書階層カウントNo As Nullable(Of Integer)
        Public Property U000_L004_設計書階層親No As Nullable(Of Integer)
        Public Property U000_L003_設計書階層行 As Nullable(Of Integer)
        ''' <summary>
        ''' U000_L005_設計書階引用ID and the next member share the L005 code but are separate properties;
        ''' a value set on one is not seen through the other.
        ''' </summary>
        Public Property U000_L005_設計書階引用ID As Nullable(Of Integer)
        Public Property U000_L005_設計書階層ID As Nullable(Of Integer)
        Public Property U000_L006_設計書新積算_階層ID As Nullable(Of Integer)
        Public Property U000_L007_子設計書ID As Nullable(Of Integer)
        Public Property U000_L008_孫設計書ID As Nullable(Of Integer)
        ''' <summary>
        ''' Short codes like this one hold plain numbers and the class checks no range, so any Short
        ''' can be stored, including values outside those the name lists.
        ''' </summary>
        Public Property U000_I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可 As Nullable(Of Short)
        Public Property U000_I001_設計書新積算_0_選択可能_1_選択不可_2_必須 As Nullable(Of Short)
        Public Property U000_I006_設計書新積算_0_通常_1_標準_2_ユーザー As Nullable(Of Short)
        Public Property U000_I010_設計書新積算階層条件の有無_0_なし_1_あり As Nullable(Of Short)
        Public Property U000_I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり As Nullable(Of Short)
        Public Property U000_L010_設計書新積算階層条件の明細行 As Nullable(Of Integer)
        ''' <summary>
        ''' String members (A and M codes) are not wrapped in Nullable, so Nothing is their empty
        ''' state and an empty string is a different value.
        ''' </summary>
        Public Property U000_M900_M_予備1 As String
        ''' <summary>
        ''' The U040 block repeats the document number and control byte of the U000 block, and
        ''' nothing in this class keeps the two copies equal.
        ''' </summary>
        Public Property U040_B000_制御 As Nullable(Of Byte)
        Public Property U040_L000_設計書No As Nullable(Of Integer)
        Public Property U040_L001_積算No As Nullable(Of Integer)
        Public Property U040_L002_階層ID As Nullable(Of Integer)
        Public Property U040_L003_親ID As Nullable(Of Integer)
        Public Property U040_L004_費用項目 As Nullable(Of Integer)
        Public Property U040_L005_実行単価カウントNo As Nullable(Of Integer)
        Public Property U040_D000_対象年月日 As Nullable(Of Date)
        Public Property U040_I000_条件完了_経費明細_積上区分 As Nullable(Of Short)
        Public Property U040_I001_再計算_経費明細_手修正区分 As Nullable(Of Short)
        Public Property U040_I002_単価表更新区分 As Nullable(Of Short)
        ''' <summary>
        ''' U040_A000_カウントID and U040_A001_明細ID are strings while the U000 hierarchy keys are
        ''' Nullable Integers, so comparing across them needs a conversion.
        ''' </summary>
        Public Property U040_A000_カウントID As String
        Public Property U040_A001_明細ID As String
        Public Property U040_A003_ユーザー_標準ユーザー As String
        Public Property U040_A004_ユーザーID As String
        Public Property U040_A006_区分 As String
        Public Property U040_A007_標準ユーザー As String
        Public Property U040_A008_Type As String
        Public Property U040_A010_カナ名 As String
        Public Property U040_A011_名称 As String
        Public Property U040_A012_規格 As String
        Public Property U040_A013_備考 As String
        Public Property U040_A014_単位 As String
        Public Property U040_A015_キーワード_経費明細_最低制限価格_調整変数 As String
        Public Property U040_A016_明細備考 As String
        Public Property U040_A017_数量計算式端数処理 As String
        Public Property U040_A018_施工箇所_メモ As String
        Public Property U040_A019_施工方法等 As String
        Public Property U040_D010_更新日 As Nullable(Of Date)
        Public Property U040_D011_D_予備1 As Nullable(Of Date)
        Public Property U040_D012_D_予備2 As Nullable(Of Date)
        Public Property U040_D013_D_予備3 As Nullable(Of Date)
        ''' <summary>
        ''' C-coded amounts are Decimal, which keeps base-10 values exact: 0.1 + 0.2 gives exactly
        ''' 0.3, where Double gives 0.30000000000000004.
        ''' </summary>
        Public Property U040_C010_数量 As Nullable(Of Decimal)
        Public Property U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる As Nullable(Of Decimal)
        Public Property U040_C012_金額 As Nullable(Of Decimal)
        Public Property U040_C013_表題数量_経費明細_最低制限価格_調整率 As Nullable(Of Decimal)
        Public Property U040_C014_表題合計_経費明細_最低制限価格_調整金額 As Nullable(Of Decimal)
        Public Property U040_C015_C_予備1 As Nullable(Of Decimal)
        ''' <summary>
        ''' O-coded hierarchy quantities are Double, unlike the Decimal C members. Under Option
        ''' Strict On, mixing them needs CDec or CDbl, and CDec throws OverflowException for a
        ''' Double beyond Decimal's range.
        ''' </summary>
        Public Property U040_O010_階層数量 As Nullable(Of Double)
        Public Property U040_C020_係数 As Nullable(Of Decimal)
        Public Property U040_C030_労務補正_時間外 As Nullable(Of Decimal)
        Public Property U040_C031_労務補正_深夜 As Nullable(Of Decimal)
        Public Property U040_C032_労務補正_休日 As Nullable(Of Decimal)
        ''' <summary>
        ''' U040_C033 and C034 are Decimal while U040_A052 and A053 carry the same 低入札 words as
        ''' strings; this class links neither pair to the other.
        ''' </summary>
        Public Property U040_C033_低入札用元数量 As Nullable(Of Decimal)
        Public Property U040_C034_低入札用元単価 As Nullable(Of Decimal)
        Public Property U040_C035_水替え数量 As Nullable(Of Decimal)
        Public Property U040_O030_階層時間外数量 As Nullable(Of Double)
        Public Property U040_O031_階層深夜数量 As Nullable(Of Double)
        Public Property U040_O035_階層水替え数量 As Nullable(Of Double)
        ''' <summary>
        ''' I-coded members are Short (16-bit), so assigning an Integer needs CShort, which
        ''' overflows above 32767.
        ''' </summary>
        Public Property U040_I010_被系 As Nullable(Of Short)
        Public Property U040_I011_集計 As Nullable(Of Short)
        Public Property U040_I012_出力フラグ_出力する_出力しない As Nullable(Of Short)
        Public Property U040_I013_分割 As Nullable(Of Short)
        Public Property U040_I014_レベル3印刷_する_しない As Nullable(Of Short)
        Public Property U040_I015_置換え候補_経費明細_最低制限価格_調整項目 As Nullable(Of Short)
        ''' <summary>
        ''' The M-coded formula texts are only held as strings; this class neither parses nor
        ''' evaluates them and computes nothing from them.
        ''' </summary>
        Public Property U040_M010_名称計算式 As String
        Public Property U040_M011_規格計算式 As String
        Public Property U040_M012_数量計算式 As String
        Public Property U040_M013_単位計算式 As String
        Public Property U040_M014_単価計算式_経費明細_金額計算式 As String
        Public Property U040_M015_係数計算式_経費明細_最低制限価格計算式 As String
        Public Property U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 As Nullable(Of Short)
        Public Property U040_I021_特殊製品_標準_特殊製品 As Nullable(Of Short)
        Public Property U040_I022_一覧優先_設定しない_する_一覧で上にくるかどうか As Nullable(Of Short)
        Public Property U040_I023_単価区分_基礎価格区分 As Nullable(Of Short)
        Public Property U040_I024_共通仮設費_設定する_しない As Nullable(Of Short)
        Public Property U040_I025_現場管理費_設定する_しない As Nullable(Of Short)
        Public Property U040_I026_一般管理費_設定する_しない As Nullable(Of Short)
        Public Property U040_I027_燃料区分_計算式区分 As Nullable(Of Short)
        Public Property U040_I028_歩掛集計分類 As Nullable(Of Short)
        Public Property U040_A020_ユーザー集計区分_経費明細_変数名 As String
        Public Property U040_C040_労務歩掛_集計区分eq市場単価のときのみ As Nullable(Of Decimal)
        Public Property U040_O040_階層労務歩掛 As Nullable(Of Double)
        Public Property U040_M100_最優先基礎単価 As String
        Public Property U040_M150_最優先損料単価 As String
        Public Property U040_A030_外注 As String
        Public Property U040_I030_諸雑費計上_する_しない As Nullable(Of Short)
        Public Property U040_I031_水替対象_しない_する As Nullable(Of Short)
        Public Property U040_I032_水替明細_しない_水替え日数計算 As Nullable(Of Integer)
        Public Property U040_M030_船舶供用係数 As String
        Public Property U040_M031_施工日数集計フラグ As String
        Public Property U040_M032_M_予備1 As String
        Public Property U040_M033_労務費一括割増 As String
        Public Property U040_M034_機械損料一括補正 As String
        Public Property U040_I033_共通仮設費_明細の設定_対象にする_対象にしない As Nullable(Of Short)
        Public Property U040_I034_現場管理費_明細の設定_対象にする_対象にしない As Nullable(Of Short)
        Public Property U040_I035_一般管理費_明細の設定_対象にする_対象にしない As Nullable(Of Short)
        Public Property U040_A040_明細ユーザー集計区分 As String
        Public Property U040_I040_設計区分 As Nullable(Of Short)
        Public Property U040_I041_管理費区分_経費明細_最低制限価格_表示明細 As Nullable(Of Short)
        Public Property U040_I042_主たる工種 As Nullable(Of Short)
        Public Property U040_I043_集計区分 As Nullable(Of Short)
        Public Property U040_I044_設備分類番号 As Nullable(Of Short)
        Public Property U040_I045_処分費_0_設定しない_1_設定する As Nullable(Of Short)
        Public Property U040_I046_スクラップ費_0_設定しない_1_設定する As Nullable(Of Short)
        Public Property U040_I047_I_予備1 As Nullable(Of Short)
        Public Property U040_I048_I_予備2 As Nullable(Of Short)
        Public Property U040_I049_I_予備3 As Nullable(Of Short)
        Public Property U040_A050_総括表用単位 As String
        Public Property U040_A051_明細メモ As String
        Public Property U040_A052_低入札用数量 As String
        Public Property U040_A053_低入札用単価 As String
        Public Property U040_C050_総括表用数量 As Nullable(Of Decimal)
        ''' <summary>
        ''' C051 to C053 and the rates S036 and S037 are separate stored members; this class derives
        ''' none from another, so setting a rate updates no amount.
        ''' </summary>
        Public Property U040_C051_単位当り_ユニットプライス_ As Nullable(Of Decimal)
        Public Property U040_C052_共通仮設費率額_ユニットプライス As Nullable(Of Decimal)
        Public Property U040_C053_現場管理費率額_ユニットプライス As Nullable(Of Decimal)
        Public Property U040_I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない As Nullable(Of Short)
        Public Property U040_I051_率掛処理_明細の設定_対象にする_対象にしない As Nullable(Of Short)
        Public Property U040_I052_率掛処理区分 As Nullable(Of Short)
        Public Property U040_I053_諸経費_設定する_しない As Nullable(Of Short)
        Public Property U040_I054_諸経費_明細の設定_対象にする_対象にしない As Nullable(Of Short)
        Public Property U040_I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方 As Nullable(Of Short)
        Public Property U040_C060_日当施工数量 As Nullable(Of Decimal)
        Public Property U040_C061_施工日数 As Nullable(Of Decimal)
        Public Property U040_C062_施工日数_編集 As Nullable(Of Decimal)
        Public Property U040_C063_施工日数補正率 As Nullable(Of Decimal)
        Public Property U040_C064_補正後施工日数 As Nullable(Of Decimal)
        Public Property U040_C065_誘導員配置人数 As Nullable(Of Decimal)
        ''' <summary>
        ''' S-coded rates are Single, about seven significant digits. Widening to Double shows
        ''' binary error (0.1F becomes 0.10000000149011612), while CDec rounds the Single to seven
        ''' digits and gives 0.1.
        ''' </summary>
        Public Property U040_S010_率掛処理Percent As Nullable(Of Single)
        Public Property U040_S030_率掛処理_材料 As Nullable(Of Single)
        Public Property U040_S031_率掛処理_労務費 As Nullable(Of Single)
        Public Property U040_S032_率掛処理_経費 As Nullable(Of Single)
        Public Property U040_S033_率掛処理_損料 As Nullable(Of Single)
        Public Property U040_S034_率掛処理_市場単価 As Nullable(Of Single)
        Public Property U040_S035_率掛処理_実行単価 As Nullable(Of Single)
        Public Property U040_S036_共通仮設費率_ユニットプライス As Nullable(Of Single)
        Public Property U040_S037_現場管理費率_ユニットプライス As Nullable(Of Single)
        Public Property U040_S038_S_予備1 As Nullable(Of Single)
        Public Property U040_S039_S_予備2 As Nullable(Of Single)
        ''' <summary>
        ''' U040_M900_M_予備2 and U000_M900_M_予備1 are distinct members despite sharing the M900 code,
        ''' and each block keeps its own.
        ''' </summary>
        Public Property U040_M900_M_予備2 As String

    End Class

End Namespace

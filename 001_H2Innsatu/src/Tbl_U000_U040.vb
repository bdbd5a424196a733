''' <summary>
''' Holds the schema and the single-record copy for the combined U000/U040 table. The column list in
''' ColumnData and the names used in Copytbl_U000_U040_FromList must stay in step. A name present in
''' one and missing from the other makes the copy throw.
''' </summary>
Public Class Tbl_U000_U040
    ''' <summary>
    ''' Appends every column from ColumnData to Table1 in list order. Table1 must not already hold
    ''' any of these names, since adding a duplicate column name throws. Call this once per table,
    ''' before Copytbl_U000_U040_FromList.
    ''' </summary>
    Sub DecleretblU000_U040(ByRef Table1 As System.Data.DataTable)

        ' データテーブルに列を定義
        Dim tblColumn As String = ""
        ' ColumnData fills the string with "name,type" entries joined by ";". For
        ' "a,System.Int32;b,System.String" the split gives two entries, and each is split again on
        ' "," into name and type.
        ColumnData(tblColumn)

        ' ; で分割
        Dim words As String() = Split(tblColumn, ";")

        ' Each entry must contain a comma, because Split(word, ",")(1) reads the second part and
        ' an entry without one indexes past the end of the array and throws. For
        ' "U000_L000_設計書No,System.Int32", index 0 gives the column name and index 1 gives
        ' "System.Int32". Type.GetType resolves a name with no assembly part only from the calling
        ' assembly or the core library, which holds every System type used in ColumnData.
        Try
            ' One column is created per entry, and columns keep the list order.
            For Each word As String In words
                ' 列を作成
                Dim column As New System.Data.DataColumn
                ' 型
                column.DataType = System.Type.GetType(Split(word, ",")(1))
                ' 列名
                column.ColumnName = Split(word, ",")(0)
                ' データテーブルに列を追加
                Table1.Columns.Add(column)
            Next

        Catch ex As Exception
            ' Columns are added one at a time, so columns added before a failing entry are not
            ' removed. Table1 is left with a partial schema, and a second call on the same table
            ' would then fail on a duplicate name.
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' This appends to whatever the caller passes, so strColumn must arrive empty. Any existing
    ''' text would merge into the first entry.
    ''' </summary>
    Private Sub ColumnData(ByRef strColumn As String)
        '0001fビットフィールド制御
        strColumn = strColumn & "U000_B000_制御,System.Byte"
        ' The first entry has no leading ";" and each later one has one, so the joined string
        ' neither starts nor ends with an empty entry. If the leading ";" were dropped from any
        ' line here, two entries would fuse: the first part would become the name, and the rest of
        ' the text would be read as one type string.
        strColumn = strColumn & ";U000_L000_設計書No,System.Int32"
        strColumn = strColumn & ";U000_L001_設計書階層積算No,System.Int32"
        strColumn = strColumn & ";U000_L002_設計書階層カウントNo,System.Int32"
        ' Column positions follow append order, not the code number. B000 is at index 0, L000 to
        ' L002 are at 1 to 3, this L004 column is at 4, and L003 comes after it at 5.
        strColumn = strColumn & ";U000_L004_設計書階層親No,System.Int32" '設計書階層親Noの追加２０２０．０６．０４
        strColumn = strColumn & ";U000_L003_設計書階層行,System.Int32"
        strColumn = strColumn & ";U000_L005_設計書階引用ID,System.Int32"
        strColumn = strColumn & ";U000_L006_設計書新積算_階層ID,System.Int32"
        ' L007 and L008 are the only U000 columns the copy fills through a HasValue check, so they
        ' are the only U000 columns that can hold DBNull. DataColumn.AllowDBNull defaults to True
        ' and is left unchanged here.
        strColumn = strColumn & ";U000_L007_子設計書ID,System.Int32"
        strColumn = strColumn & ";U000_L008_孫設計書ID,System.Int32"

        ' The I-coded U000 columns are Int16, so the values stored in them have to fit the range
        ' -32768 to 32767.
        strColumn = strColumn & ";U000_I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可,System.Int16"
        strColumn = strColumn & ";U000_I001_設計書新積算_0_選択可能_1_選択不可_2_必須,System.Int16"
        strColumn = strColumn & ";U000_I006_設計書新積算_0_通常_1_標準_2_ユーザー,System.Int16"
        strColumn = strColumn & ";U000_I010_設計書新積算階層条件の有無_0_なし_1_あり,System.Int16"
        strColumn = strColumn & ";U000_I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり,System.Int16"
        strColumn = strColumn & ";U000_L010_設計書新積算階層条件の明細行,System.Int32"
        ' This String column closes the U000 block. The 17 U000 columns occupy indexes 0 to 16,
        ' and the U040 columns start at index 17.
        strColumn = strColumn & ";U000_M900_M_予備1,System.String"

        ' The U040 block repeats field codes already used in U000, such as B000 and L000. Only the
        ' table prefix keeps these names distinct, and a duplicate name would make the column add
        ' throw.
        strColumn = strColumn & ";U040_B000_制御,System.Byte"
        ' The copy fills this column and U000_L000 from two separate record properties, so nothing
        ' in this class keeps the two values equal.
        strColumn = strColumn & ";U040_L000_設計書No,System.Int32"
        strColumn = strColumn & ";U040_L001_積算No,System.Int32"
        strColumn = strColumn & ";U040_L002_階層ID,System.Int32"
        strColumn = strColumn & ";U040_L005_実行単価カウントNo,System.Int32"
        ' This is the first of five DateTime columns: D000 here, and D010 to D013 further down.
        ' The copy assigns all five directly, with no null check.
        strColumn = strColumn & ";U040_D000_対象年月日,System.DateTime"

        ' These three Int16 columns are copied straight from the record, with no DBNull handling.
        strColumn = strColumn & ";U040_I000_条件完了_経費明細_積上区分,System.Int16"
        strColumn = strColumn & ";U040_I001_再計算_経費明細_手修正区分,System.Int16"
        strColumn = strColumn & ";U040_I002_単価表更新区分,System.Int16"

        ' The String columns keep the DataColumn default MaxLength of -1, so the table enforces no
        ' length limit on the text copied in.
        strColumn = strColumn & ";U040_A000_カウントID,System.String"
        strColumn = strColumn & ";U040_A001_明細ID,System.String"
        strColumn = strColumn & ";U040_A003_ユーザー_標準ユーザー,System.String"
        strColumn = strColumn & ";U040_A004_ユーザーID,System.String"
        strColumn = strColumn & ";U040_A006_区分,System.String"
        strColumn = strColumn & ";U040_A007_標準ユーザー,System.String"
        strColumn = strColumn & ";U040_A008_Type,System.String"
        strColumn = strColumn & ";U040_A010_カナ名,System.String"
        strColumn = strColumn & ";U040_A011_名称,System.String"
        strColumn = strColumn & ";U040_A012_規格,System.String"
        strColumn = strColumn & ";U040_A013_備考,System.String"
        strColumn = strColumn & ";U040_A014_単位,System.String"
        ' A column name can contain any character except "," and ";", because those two characters
        ' drive the splitting. A name containing either one would be cut at that point, and its
        ' name and type would no longer pair up.
        strColumn = strColumn & ";U040_A015_キーワード_経費明細_最低制限価格_調整変数,System.String"
        strColumn = strColumn & ";U040_A016_明細備考,System.String"
        strColumn = strColumn & ";U040_A017_数量計算式端数処理,System.String"
        strColumn = strColumn & ";U040_A018_施工箇所_メモ,System.String"
        strColumn = strColumn & ";U040_A019_施工方法等,System.String"

        strColumn = strColumn & ";U040_D010_更新日,System.DateTime"
        strColumn = strColumn & ";U040_D011_D_予備1,System.DateTime"
        strColumn = strColumn & ";U040_D012_D_予備2,System.DateTime"
        strColumn = strColumn & ";U040_D013_D_予備3,System.DateTime"

        ' The Decimal columns store base-10 values exactly, so a value such as 0.1 survives
        ' unchanged. The Double O columns below do not keep that exactness.
        strColumn = strColumn & ";U040_C010_数量,System.Decimal"
        strColumn = strColumn & ";U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる,System.Decimal"
        strColumn = strColumn & ";U040_C012_金額,System.Decimal"
        strColumn = strColumn & ";U040_C013_表題数量_経費明細_最低制限価格_調整率,System.Decimal"
        strColumn = strColumn & ";U040_C014_表題合計_経費明細_最低制限価格_調整金額,System.Decimal"
        strColumn = strColumn & ";U040_C015_C_予備1,System.Decimal"

        ' The O columns are Double while the nearby quantity and price columns are Decimal. Values
        ' here carry binary floating-point rounding, not exact decimal digits.
        strColumn = strColumn & ";U040_O010_階層数量,System.Double"

        ' The type switches back to Decimal after the single Double column. Each entry carries its
        ' own type, so neighbouring columns need not match.
        strColumn = strColumn & ";U040_C020_係数,System.Decimal"
        strColumn = strColumn & ";U040_C030_労務補正_時間外,System.Decimal"
        strColumn = strColumn & ";U040_C031_労務補正_深夜,System.Decimal"
        strColumn = strColumn & ";U040_C032_労務補正_休日,System.Decimal"
        strColumn = strColumn & ";U040_C033_低入札用元数量,System.Decimal"
        strColumn = strColumn & ";U040_C034_低入札用元単価,System.Decimal"
        strColumn = strColumn & ";U040_C035_水替え数量,System.Decimal"

        ' These three, together with O010 and O040, make up all five Double columns in the table.
        ' Every O-coded column is Double, and no column with another letter is.
        strColumn = strColumn & ";U040_O030_階層時間外数量,System.Double"
        strColumn = strColumn & ";U040_O031_階層深夜数量,System.Double"
        strColumn = strColumn & ";U040_O035_階層水替え数量,System.Double"

        ' I010 to I015 are Int16 columns. The copy assigns them directly, with no null check.
        strColumn = strColumn & ";U040_I010_被系,System.Int16"
        strColumn = strColumn & ";U040_I011_集計,System.Int16"
        strColumn = strColumn & ";U040_I012_出力フラグ_出力する_出力しない,System.Int16"
        strColumn = strColumn & ";U040_I013_分割,System.Int16"
        strColumn = strColumn & ";U040_I014_レベル3印刷_する_しない,System.Int16"
        strColumn = strColumn & ";U040_I015_置換え候補_経費明細_最低制限価格_調整項目,System.Int16"

        ' The M-coded columns are String. Whatever text the record holds is stored as given, and
        ' nothing in this class parses or checks it.
        strColumn = strColumn & ";U040_M010_名称計算式,System.String"
        strColumn = strColumn & ";U040_M011_規格計算式,System.String"
        strColumn = strColumn & ";U040_M012_数量計算式,System.String"
        strColumn = strColumn & ";U040_M013_単位計算式,System.String"
        strColumn = strColumn & ";U040_M014_単価計算式_経費明細_金額計算式,System.String"
        strColumn = strColumn & ";U040_M015_係数計算式_経費明細_最低制限価格計算式,System.String"

        ' I020 to I028 are Int16 columns copied without a null check, unlike I050 to I055 further
        ' down.
        strColumn = strColumn & ";U040_I020_集計区分_材料費_労務費_経費_損料_市場単価,System.Int16"
        strColumn = strColumn & ";U040_I021_特殊製品_標準_特殊製品,System.Int16"
        strColumn = strColumn & ";U040_I022_一覧優先_設定しない_する_一覧で上にくるかどうか,System.Int16"
        strColumn = strColumn & ";U040_I023_単価区分_基礎価格区分,System.Int16"
        strColumn = strColumn & ";U040_I024_共通仮設費_設定する_しない,System.Int16"
        strColumn = strColumn & ";U040_I025_現場管理費_設定する_しない,System.Int16"
        strColumn = strColumn & ";U040_I026_一般管理費_設定する_しない,System.Int16"
        strColumn = strColumn & ";U040_I027_燃料区分_計算式区分,System.Int16"
        strColumn = strColumn & ";U040_I028_歩掛集計分類,System.Int16"

        strColumn = strColumn & ";U040_A020_ユーザー集計区分_経費明細_変数名,System.String"

        ' This Decimal column is followed by the Double O040. A value moved from one to the other
        ' changes between exact decimal and binary floating-point.
        strColumn = strColumn & ";U040_C040_労務歩掛_集計区分eq市場単価のときのみ,System.Decimal"
        strColumn = strColumn & ";U040_O040_階層労務歩掛,System.Double"

        strColumn = strColumn & ";U040_M100_最優先基礎単価,System.String"
        strColumn = strColumn & ";U040_M150_最優先損料単価,System.String"

        strColumn = strColumn & ";U040_A030_外注,System.String"

        strColumn = strColumn & ";U040_I030_諸雑費計上_する_しない,System.Int16"
        strColumn = strColumn & ";U040_I031_水替対象_しない_する,System.Int16"
        ' Unlike the other I-prefixed columns, this one is declared Int32.
        strColumn = strColumn & ";U040_I032_水替明細_しない_水替え日数計算,System.Int32" 'M000_I024_水替明細ID_しない_水替え日数計算_水替日数の計上_する_しない_施工日数に計上_する_しない_施工日
        ' M030 to M034 are String columns, copied directly with no null check.
        strColumn = strColumn & ";U040_M030_船舶供用係数,System.String"
        strColumn = strColumn & ";U040_M031_施工日数集計フラグ,System.String"
        strColumn = strColumn & ";U040_M032_M_予備1,System.String"
        strColumn = strColumn & ";U040_M033_労務費一括割増,System.String" 'U040_B010_制御_算出処理区分の連番 U040_M020_歩掛調整率の連番 U020_M035_積算時保存項目_計算式_数量 この項目番号だけ抜けている
        strColumn = strColumn & ";U040_M034_機械損料一括補正,System.String"

        ' I033 to I035 are plain Int16 columns, copied without DBNull handling.
        strColumn = strColumn & ";U040_I033_共通仮設費_明細の設定_対象にする_対象にしない,System.Int16"
        strColumn = strColumn & ";U040_I034_現場管理費_明細の設定_対象にする_対象にしない,System.Int16"
        strColumn = strColumn & ";U040_I035_一般管理費_明細の設定_対象にする_対象にしない,System.Int16"

        strColumn = strColumn & ";U040_A040_明細ユーザー集計区分,System.String"
        strColumn = strColumn & ";U040_I040_設計区分,System.Int16"
        strColumn = strColumn & ";U040_I041_管理費区分_経費明細_最低制限価格_表示明細,System.Int16"

        strColumn = strColumn & ";U040_I042_主たる工種,System.Int16"
        strColumn = strColumn & ";U040_I043_集計区分,System.Int16"
        strColumn = strColumn & ";U040_I044_設備分類番号,System.Int16"

        ' I045 to I049 are Int16 columns. The copy assigns each one directly.
        strColumn = strColumn & ";U040_I045_処分費_0_設定しない_1_設定する,System.Int16"
        strColumn = strColumn & ";U040_I046_スクラップ費_0_設定しない_1_設定する,System.Int16"
        strColumn = strColumn & ";U040_I047_I_予備1,System.Int16"
        strColumn = strColumn & ";U040_I048_I_予備2,System.Int16"
        strColumn = strColumn & ";U040_I049_I_予備3,System.Int16"

        ' A050 to A053 are String columns, whatever their contents look like. The copy does no
        ' conversion on them.
        strColumn = strColumn & ";U040_A050_総括表用単位,System.String"
        strColumn = strColumn & ";U040_A051_明細メモ,System.String"
        strColumn = strColumn & ";U040_A052_低入札用数量,System.String"
        strColumn = strColumn & ";U040_A053_低入札用単価,System.String"

        ' C050 to C053 are the last Decimal columns before the nullable block. The copy fills them
        ' directly, just before it starts the HasValue checks.
        strColumn = strColumn & ";U040_C050_総括表用数量,System.Decimal"
        strColumn = strColumn & ";U040_C051_単位当り_ユニットプライス_,System.Decimal"
        strColumn = strColumn & ";U040_C052_共通仮設費率額_ユニットプライス,System.Decimal"
        strColumn = strColumn & ";U040_C053_現場管理費率額_ユニットプライス,System.Decimal"

        ' Among the I-coded columns, only I050 to I055 can receive DBNull from the copy. Each
        ' column keeps the default AllowDBNull of True, which lets the DBNull.Value assignments in
        ' the copy succeed.
        strColumn = strColumn & ";U040_I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない,System.Int16"
        strColumn = strColumn & ";U040_I051_率掛処理_明細の設定_対象にする_対象にしない,System.Int16"
        strColumn = strColumn & ";U040_I052_率掛処理区分,System.Int16"
        strColumn = strColumn & ";U040_I053_諸経費_設定する_しない,System.Int16"
        strColumn = strColumn & ";U040_I054_諸経費_明細の設定_対象にする_対象にしない,System.Int16"
        strColumn = strColumn & ";U040_I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方,System.Int16"

        ' C060 to C065 are Decimal columns. The copy writes them directly, after the nullable I050
        ' to I055 block.
        strColumn = strColumn & ";U040_C060_日当施工数量,System.Decimal"
        strColumn = strColumn & ";U040_C061_施工日数,System.Decimal"
        strColumn = strColumn & ";U040_C062_施工日数_編集,System.Decimal"
        strColumn = strColumn & ";U040_C063_施工日数補正率,System.Decimal"
        strColumn = strColumn & ";U040_C064_補正後施工日数,System.Decimal"
        strColumn = strColumn & ";U040_C065_誘導員配置人数,System.Decimal"

        ' The S columns are Single, so rates stored here keep about seven significant digits.
        strColumn = strColumn & ";U040_S010_率掛処理Percent,System.Single"
        ' S010 and S030 to S035 are copied without a null check. S036 to S039, which follow, can
        ' be DBNull.
        strColumn = strColumn & ";U040_S030_率掛処理_材料,System.Single"
        strColumn = strColumn & ";U040_S031_率掛処理_労務費,System.Single"
        strColumn = strColumn & ";U040_S032_率掛処理_経費,System.Single"
        strColumn = strColumn & ";U040_S033_率掛処理_損料,System.Single"
        strColumn = strColumn & ";U040_S034_率掛処理_市場単価,System.Single"
        strColumn = strColumn & ";U040_S035_率掛処理_実行単価,System.Single"
        strColumn = strColumn & ";U040_S036_共通仮設費率_ユニットプライス,System.Single"
        strColumn = strColumn & ";U040_S037_現場管理費率_ユニットプライス,System.Single"
        strColumn = strColumn & ";U040_S038_S_予備1,System.Single"
        strColumn = strColumn & ";U040_S039_S_予備2,System.Single"
        ' This is the last entry. No ";" follows it, so the split yields no empty trailing word
        ' that would fail on index (1). By the count in this list, it is column 145, at index 144.
        strColumn = strColumn & ";U040_M900_M_予備2,System.String"

    End Sub
    '2018/09/27メソッド追加
    Function Copytbl_U000_U040_FromList(ByVal rec As H2Classes.Model.Row_U000_U040, ByRef tblU000_U040 As DataTable) As Boolean
        ' Everything from Clear to Rows.Add runs inside this Try. A failure at any step, including
        ' a column name that does not match, reaches the caller as the ApplicationException raised
        ' in the Catch.
        Try
            'テーブルクリア
            tblU000_U040.Clear()
            ' 行を作成
            Dim dr As System.Data.DataRow = tblU000_U040.NewRow()
            ' NewRow returns a detached row that already has the table's columns, and the table
            ' has no rows until Rows.Add runs. If any assignment below fails, tblU000_U040 stays
            ' cleared and empty. Each assignment finds its column by name, so the order of
            ' assignments here does not have to follow ColumnData.
            dr("U000_B000_制御") = rec.U000_B000_制御
            dr("U000_L000_設計書No") = rec.U000_L000_設計書No
            dr("U000_L001_設計書階層積算No") = rec.U000_L001_設計書階層積算No
            dr("U000_L002_設計書階層カウントNo") = rec.U000_L002_設計書階層カウントNo
            dr("U000_L004_設計書階層親No") = rec.U000_L004_設計書階層親No
            dr("U000_L003_設計書階層行") = rec.U000_L003_設計書階層行
            dr("U000_L005_設計書階引用ID") = rec.U000_L005_設計書階引用ID
            dr("U000_L006_設計書新積算_階層ID") = rec.U000_L006_設計書新積算_階層ID
            ' A DataRow rejects Nothing for a value-type column, so an empty Nullable is written
            ' as DBNull.Value. Every HasValue check below follows the same rule.
            If rec.U000_L007_子設計書ID.HasValue = False Then
                dr("U000_L007_子設計書ID") = DBNull.Value
            Else
                ' A Nullable that has a value is boxed as its underlying value, so the column
                ' receives a plain number and not a Nullable wrapper.
                dr("U000_L007_子設計書ID") = rec.U000_L007_子設計書ID
            End If
            If rec.U000_L008_孫設計書ID.HasValue = False Then
                dr("U000_L008_孫設計書ID") = DBNull.Value
            Else
                dr("U000_L008_孫設計書ID") = rec.U000_L008_孫設計書ID
            End If
            ' The U000 I-coded flags are copied straight across. In this block, only L007 and L008
            ' get null handling.
            dr("U000_I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可") = rec.U000_I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可
            dr("U000_I001_設計書新積算_0_選択可能_1_選択不可_2_必須") = rec.U000_I001_設計書新積算_0_選択可能_1_選択不可_2_必須
            dr("U000_I006_設計書新積算_0_通常_1_標準_2_ユーザー") = rec.U000_I006_設計書新積算_0_通常_1_標準_2_ユーザー
            dr("U000_I010_設計書新積算階層条件の有無_0_なし_1_あり") = rec.U000_I010_設計書新積算階層条件の有無_0_なし_1_あり
            dr("U000_I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり") = rec.U000_I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり
            dr("U000_L010_設計書新積算階層条件の明細行") = rec.U000_L010_設計書新積算階層条件の明細行
            dr("U000_M900_M_予備1") = rec.U000_M900_M_予備1

            ' The U040 block starts here. Every field down to C053 is assigned directly, and this
            ' one goes into the single U040 Byte column.
            dr("U040_B000_制御") = rec.U040_B000_制御
            dr("U040_L000_設計書No") = rec.U040_L000_設計書No
            dr("U040_L001_積算No") = rec.U040_L001_積算No
            dr("U040_L002_階層ID") = rec.U040_L002_階層ID
            dr("U040_L005_実行単価カウントNo") = rec.U040_L005_実行単価カウントNo
            ' This date and D010 to D013 below are written without a HasValue or Is Nothing test.
            dr("U040_D000_対象年月日") = rec.U040_D000_対象年月日
            dr("U040_I000_条件完了_経費明細_積上区分") = rec.U040_I000_条件完了_経費明細_積上区分
            dr("U040_I001_再計算_経費明細_手修正区分") = rec.U040_I001_再計算_経費明細_手修正区分
            dr("U040_I002_単価表更新区分") = rec.U040_I002_単価表更新区分
            dr("U040_A000_カウントID") = rec.U040_A000_カウントID
            dr("U040_A001_明細ID") = rec.U040_A001_明細ID
            dr("U040_A003_ユーザー_標準ユーザー") = rec.U040_A003_ユーザー_標準ユーザー
            dr("U040_A004_ユーザーID") = rec.U040_A004_ユーザーID
            dr("U040_A006_区分") = rec.U040_A006_区分
            dr("U040_A007_標準ユーザー") = rec.U040_A007_標準ユーザー
            dr("U040_A008_Type") = rec.U040_A008_Type
            dr("U040_A010_カナ名") = rec.U040_A010_カナ名
            dr("U040_A011_名称") = rec.U040_A011_名称
            dr("U040_A012_規格") = rec.U040_A012_規格
            dr("U040_A013_備考") = rec.U040_A013_備考
            dr("U040_A014_単位") = rec.U040_A014_単位
            dr("U040_A015_キーワード_経費明細_最低制限価格_調整変数") = rec.U040_A015_キーワード_経費明細_最低制限価格_調整変数
            dr("U040_A016_明細備考") = rec.U040_A016_明細備考
            dr("U040_A017_数量計算式端数処理") = rec.U040_A017_数量計算式端数処理
            dr("U040_A018_施工箇所_メモ") = rec.U040_A018_施工箇所_メモ
            dr("U040_A019_施工方法等") = rec.U040_A019_施工方法等
            dr("U040_D010_更新日") = rec.U040_D010_更新日
            dr("U040_D011_D_予備1") = rec.U040_D011_D_予備1
            dr("U040_D012_D_予備2") = rec.U040_D012_D_予備2
            dr("U040_D013_D_予備3") = rec.U040_D013_D_予備3
            dr("U040_C010_数量") = rec.U040_C010_数量
            dr("U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる") = rec.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる
            dr("U040_C012_金額") = rec.U040_C012_金額
            dr("U040_C013_表題数量_経費明細_最低制限価格_調整率") = rec.U040_C013_表題数量_経費明細_最低制限価格_調整率
            dr("U040_C014_表題合計_経費明細_最低制限価格_調整金額") = rec.U040_C014_表題合計_経費明細_最低制限価格_調整金額
            dr("U040_C015_C_予備1") = rec.U040_C015_C_予備1
            dr("U040_O010_階層数量") = rec.U040_O010_階層数量
            dr("U040_C020_係数") = rec.U040_C020_係数
            dr("U040_C030_労務補正_時間外") = rec.U040_C030_労務補正_時間外
            dr("U040_C031_労務補正_深夜") = rec.U040_C031_労務補正_深夜
            dr("U040_C032_労務補正_休日") = rec.U040_C032_労務補正_休日
            dr("U040_C033_低入札用元数量") = rec.U040_C033_低入札用元数量
            dr("U040_C034_低入札用元単価") = rec.U040_C034_低入札用元単価
            dr("U040_C035_水替え数量") = rec.U040_C035_水替え数量
            dr("U040_O030_階層時間外数量") = rec.U040_O030_階層時間外数量
            dr("U040_O031_階層深夜数量") = rec.U040_O031_階層深夜数量
            dr("U040_O035_階層水替え数量") = rec.U040_O035_階層水替え数量
            dr("U040_I010_被系") = rec.U040_I010_被系
            dr("U040_I011_集計") = rec.U040_I011_集計
            dr("U040_I012_出力フラグ_出力する_出力しない") = rec.U040_I012_出力フラグ_出力する_出力しない
            dr("U040_I013_分割") = rec.U040_I013_分割
            dr("U040_I014_レベル3印刷_する_しない") = rec.U040_I014_レベル3印刷_する_しない
            dr("U040_I015_置換え候補_経費明細_最低制限価格_調整項目") = rec.U040_I015_置換え候補_経費明細_最低制限価格_調整項目
            dr("U040_M010_名称計算式") = rec.U040_M010_名称計算式
            dr("U040_M011_規格計算式") = rec.U040_M011_規格計算式
            dr("U040_M012_数量計算式") = rec.U040_M012_数量計算式
            dr("U040_M013_単位計算式") = rec.U040_M013_単位計算式
            dr("U040_M014_単価計算式_経費明細_金額計算式") = rec.U040_M014_単価計算式_経費明細_金額計算式
            dr("U040_M015_係数計算式_経費明細_最低制限価格計算式") = rec.U040_M015_係数計算式_経費明細_最低制限価格計算式
            dr("U040_I020_集計区分_材料費_労務費_経費_損料_市場単価") = rec.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価
            dr("U040_I021_特殊製品_標準_特殊製品") = rec.U040_I021_特殊製品_標準_特殊製品
            dr("U040_I022_一覧優先_設定しない_する_一覧で上にくるかどうか") = rec.U040_I022_一覧優先_設定しない_する_一覧で上にくるかどうか
            dr("U040_I023_単価区分_基礎価格区分") = rec.U040_I023_単価区分_基礎価格区分
            dr("U040_I024_共通仮設費_設定する_しない") = rec.U040_I024_共通仮設費_設定する_しない
            dr("U040_I025_現場管理費_設定する_しない") = rec.U040_I025_現場管理費_設定する_しない
            dr("U040_I026_一般管理費_設定する_しない") = rec.U040_I026_一般管理費_設定する_しない
            dr("U040_I027_燃料区分_計算式区分") = rec.U040_I027_燃料区分_計算式区分
            dr("U040_I028_歩掛集計分類") = rec.U040_I028_歩掛集計分類
            dr("U040_A020_ユーザー集計区分_経費明細_変数名") = rec.U040_A020_ユーザー集計区分_経費明細_変数名
            dr("U040_C040_労務歩掛_集計区分eq市場単価のときのみ") = rec.U040_C040_労務歩掛_集計区分eq市場単価のときのみ
            dr("U040_O040_階層労務歩掛") = rec.U040_O040_階層労務歩掛
            dr("U040_M100_最優先基礎単価") = rec.U040_M100_最優先基礎単価
            dr("U040_M150_最優先損料単価") = rec.U040_M150_最優先損料単価
            dr("U040_A030_外注") = rec.U040_A030_外注
            dr("U040_I030_諸雑費計上_する_しない") = rec.U040_I030_諸雑費計上_する_しない
            dr("U040_I031_水替対象_しない_する") = rec.U040_I031_水替対象_しない_する
            ' This assignment goes to the Int32 column, the only I-coded column declared wider
            ' than Int16.
            dr("U040_I032_水替明細_しない_水替え日数計算") = rec.U040_I032_水替明細_しない_水替え日数計算
            dr("U040_M030_船舶供用係数") = rec.U040_M030_船舶供用係数
            dr("U040_M031_施工日数集計フラグ") = rec.U040_M031_施工日数集計フラグ
            dr("U040_M032_M_予備1") = rec.U040_M032_M_予備1
            dr("U040_M033_労務費一括割増") = rec.U040_M033_労務費一括割増
            dr("U040_M034_機械損料一括補正") = rec.U040_M034_機械損料一括補正
            dr("U040_I033_共通仮設費_明細の設定_対象にする_対象にしない") = rec.U040_I033_共通仮設費_明細の設定_対象にする_対象にしない
            dr("U040_I034_現場管理費_明細の設定_対象にする_対象にしない") = rec.U040_I034_現場管理費_明細の設定_対象にする_対象にしない
            dr("U040_I035_一般管理費_明細の設定_対象にする_対象にしない") = rec.U040_I035_一般管理費_明細の設定_対象にする_対象にしない
            dr("U040_A040_明細ユーザー集計区分") = rec.U040_A040_明細ユーザー集計区分
            dr("U040_I040_設計区分") = rec.U040_I040_設計区分
            dr("U040_I041_管理費区分_経費明細_最低制限価格_表示明細") = rec.U040_I041_管理費区分_経費明細_最低制限価格_表示明細
            dr("U040_I042_主たる工種") = rec.U040_I042_主たる工種
            dr("U040_I043_集計区分") = rec.U040_I043_集計区分
            dr("U040_I044_設備分類番号") = rec.U040_I044_設備分類番号
            dr("U040_I045_処分費_0_設定しない_1_設定する") = rec.U040_I045_処分費_0_設定しない_1_設定する
            dr("U040_I046_スクラップ費_0_設定しない_1_設定する") = rec.U040_I046_スクラップ費_0_設定しない_1_設定する
            dr("U040_I047_I_予備1") = rec.U040_I047_I_予備1
            dr("U040_I048_I_予備2") = rec.U040_I048_I_予備2
            dr("U040_I049_I_予備3") = rec.U040_I049_I_予備3
            dr("U040_A050_総括表用単位") = rec.U040_A050_総括表用単位
            dr("U040_A051_明細メモ") = rec.U040_A051_明細メモ
            dr("U040_A052_低入札用数量") = rec.U040_A052_低入札用数量
            dr("U040_A053_低入札用単価") = rec.U040_A053_低入札用単価
            dr("U040_C050_総括表用数量") = rec.U040_C050_総括表用数量
            dr("U040_C051_単位当り_ユニットプライス_") = rec.U040_C051_単位当り_ユニットプライス_
            dr("U040_C052_共通仮設費率額_ユニットプライス") = rec.U040_C052_共通仮設費率額_ユニットプライス
            ' C053 is the last field before the nullable block. From here down to S039, only
            ' selected fields get HasValue checks.
            dr("U040_C053_現場管理費率額_ユニットプライス") = rec.U040_C053_現場管理費率額_ユニットプライス
            ' Among the U040 fields, only I050 to I055 and S036 to S039 get this null check. When
            ' empty they read back as DBNull rather than 0.
            If rec.U040_I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない.HasValue = False Then
                dr("U040_I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない") = DBNull.Value
            Else
                dr("U040_I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない") = rec.U040_I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない
            End If
            If rec.U040_I051_率掛処理_明細の設定_対象にする_対象にしない.HasValue = False Then
                dr("U040_I051_率掛処理_明細の設定_対象にする_対象にしない") = DBNull.Value
            Else
                dr("U040_I051_率掛処理_明細の設定_対象にする_対象にしない") = rec.U040_I051_率掛処理_明細の設定_対象にする_対象にしない
            End If
            If rec.U040_I052_率掛処理区分.HasValue = False Then
                dr("U040_I052_率掛処理区分") = DBNull.Value
            Else
                dr("U040_I052_率掛処理区分") = rec.U040_I052_率掛処理区分
            End If
            If rec.U040_I053_諸経費_設定する_しない.HasValue = False Then
                dr("U040_I053_諸経費_設定する_しない") = DBNull.Value
            Else
                dr("U040_I053_諸経費_設定する_しない") = rec.U040_I053_諸経費_設定する_しない
            End If
            If rec.U040_I054_諸経費_明細の設定_対象にする_対象にしない.HasValue = False Then
                dr("U040_I054_諸経費_明細の設定_対象にする_対象にしない") = DBNull.Value
            Else
                dr("U040_I054_諸経費_明細の設定_対象にする_対象にしない") = rec.U040_I054_諸経費_明細の設定_対象にする_対象にしない
            End If
            If rec.U040_I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方.HasValue = False Then
                dr("U040_I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方") = DBNull.Value
            Else
                dr("U040_I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方") = rec.U040_I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方
            End If
            ' From C060 onward the assignments go back to direct copies. They stay that way until
            ' S036.
            dr("U040_C060_日当施工数量") = rec.U040_C060_日当施工数量
            dr("U040_C061_施工日数") = rec.U040_C061_施工日数
            dr("U040_C062_施工日数_編集") = rec.U040_C062_施工日数_編集
            dr("U040_C063_施工日数補正率") = rec.U040_C063_施工日数補正率
            dr("U040_C064_補正後施工日数") = rec.U040_C064_補正後施工日数
            dr("U040_C065_誘導員配置人数") = rec.U040_C065_誘導員配置人数
            ' S010 to S035 are written without null checks. Single values go into the Single
            ' columns without any widening.
            dr("U040_S010_率掛処理Percent") = rec.U040_S010_率掛処理Percent
            dr("U040_S030_率掛処理_材料") = rec.U040_S030_率掛処理_材料
            dr("U040_S031_率掛処理_労務費") = rec.U040_S031_率掛処理_労務費
            dr("U040_S032_率掛処理_経費") = rec.U040_S032_率掛処理_経費
            dr("U040_S033_率掛処理_損料") = rec.U040_S033_率掛処理_損料
            dr("U040_S034_率掛処理_市場単価") = rec.U040_S034_率掛処理_市場単価
            dr("U040_S035_率掛処理_実行単価") = rec.U040_S035_率掛処理_実行単価
            If rec.U040_S036_共通仮設費率_ユニットプライス.HasValue = False Then
                dr("U040_S036_共通仮設費率_ユニットプライス") = DBNull.Value
            Else
                dr("U040_S036_共通仮設費率_ユニットプライス") = rec.U040_S036_共通仮設費率_ユニットプライス
            End If
            If rec.U040_S037_現場管理費率_ユニットプライス.HasValue = False Then
                dr("U040_S037_現場管理費率_ユニットプライス") = DBNull.Value
            Else
                dr("U040_S037_現場管理費率_ユニットプライス") = rec.U040_S037_現場管理費率_ユニットプライス
            End If
            If rec.U040_S038_S_予備1.HasValue = False Then
                dr("U040_S038_S_予備1") = DBNull.Value
            Else
                dr("U040_S038_S_予備1") = rec.U040_S038_S_予備1
            End If
            If rec.U040_S039_S_予備2.HasValue = False Then
                dr("U040_S039_S_予備2") = DBNull.Value
            Else
                dr("U040_S039_S_予備2") = rec.U040_S039_S_予備2
            End If
            ' This field is a reference, so the test is Is Nothing rather than HasValue. Nothing
            ' becomes DBNull.Value.
            If rec.U040_M900_M_予備2 Is Nothing Then
                dr("U040_M900_M_予備2") = DBNull.Value
            Else
                ' The earlier U000_M900 String column has no such check. This is the only field
                ' the copy tests for Nothing.
                dr("U040_M900_M_予備2") = rec.U040_M900_M_予備2
            End If

            ' With the Clear above, Rows.Count is 1 after a successful call.
            tblU000_U040.Rows.Add(dr)
            ' Every path through the Try either returns True here or throws from the Catch, so a
            ' caller never receives False from this method.
            Return True
        Catch ex As Exception
            ' Callers receive an ApplicationException carrying only the original message text. The
            ' original exception type and stack trace are not passed on.
            Throw New ApplicationException(ex.Message)
        End Try
    End Function

End Class

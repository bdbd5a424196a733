' Holds the process-wide state and shared services for the unit-price table caller, and bridges a
' COM-style caller to the generic-dictionary form of Renkei. Each instance reads its loggers,
' protection object, global variable model, culture and the system and standard datasets from the
' WPF application's Properties when it is constructed. The many Friend Shared fields are one copy
' for the whole process, so values written during one call are still there for later calls and for
' other instances. The Renkei shown converts a Scripting.Dictionary in, runs the generic overload,
' then converts the result back into the caller's ByRef variable.
#Region "インポート"

Imports H2.Sekisan.Common.SekisanFunctions
Imports H2.Sekisan.H2_SekiSan_Tool
Imports H2.Sekisan.H2_SekiSan_Tool.Class_InterFace
Imports H2.Tankahyo.BuhinHinsyu

#End Region

#Region "クラス"

Partial Public Class H2_SP_Yobidashi
Implements IDisposable

''' <summary>
''' TryCast gives Nothing when a key is absent or holds another type, so each of these fields can be
''' Nothing. These initializers run on every construction and need Application.Current to be set, or
''' construction fails with a NullReferenceException.
''' </summary>
Private myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
Private myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
Private myMessagelog As SkClasses.Common.SkLog.SKMessageLog = TryCast(System.Windows.Application.Current.Properties("messagelog"), SkClasses.Common.SkLog.SKMessageLog)

''' <summary>
''' Protection, global variable and culture objects are read from the application properties in the
''' same way as the loggers above, with the same Nothing outcome for a missing key.
''' </summary>
Private Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(System.Windows.Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
Private Global_Variable As H2Classes.Model.Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
Private Global_CultureInfo As System.Globalization.CultureInfo = TryCast(System.Windows.Application.Current.Properties("ci"), System.Globalization.CultureInfo)
''' <summary>
''' The datasets are read from shared application properties, so every instance sees the same
''' objects rather than copies it loads itself.
''' </summary>
Private _dsSys As H2Classes.Model.DataSet_Sys = TryCast(System.Windows.Application.Current.Properties("dataset_sys"), H2Classes.Model.DataSet_Sys)
Private _dsHyoujyun As H2Classes.Model.DataSet_Hyoujyun = TryCast(System.Windows.Application.Current.Properties("dataset_hyoujyun"), H2Classes.Model.DataSet_Hyoujyun)
''' <summary>
''' Unlike the fields above, skData is a new object for each instance and is not shared through the
''' application properties.
''' </summary>
Private skData As SkClasses.Common.SkStringMath.SkStringData = New SkClasses.Common.SkStringMath.SkStringData()


#Region " モジュールレベル変数宣言 "

''' <summary>
''' Shared fields live for the whole process and are common to all instances. Nothing here resets
''' them, so any code that needs a fresh state must clear them itself.
''' </summary>
Friend Shared glstJyokenMeisai As List(Of Jyoken_Meisai) = New List(Of Jyoken_Meisai)()
Friend Shared gdicKeisan As Dictionary(Of String, String) = New Dictionary(Of String, String)() 'DBキー計算層用
Friend Shared gdicT040 As Dictionary(Of String, String) = New Dictionary(Of String, String)() 'T040画面選択条件 
Friend Shared gdicT041 As Dictionary(Of String, String) = New Dictionary(Of String, String)() 'T041
Friend Shared gdicT055 As Dictionary(Of String, String) = New Dictionary(Of String, String)() 'Ｔ055
Friend Shared gdict420 As Dictionary(Of String, String) = New Dictionary(Of String, String)()
Friend Shared gdict421 As Dictionary(Of String, String) = New Dictionary(Of String, String)()
Friend Shared gdicGakusyu As Dictionary(Of String, String) = New Dictionary(Of String, String)() '個人の学習情報
Friend Shared gdicJyokenKakutei As Dictionary(Of String, String) = New Dictionary(Of String, String)() '条件項目確定
Friend Shared gdict423 As Dictionary(Of String, String) = New Dictionary(Of String, String)()
Friend Shared gdict424 As Dictionary(Of String, String) = New Dictionary(Of String, String)()
Friend Shared gdict427 As Dictionary(Of String, String) = New Dictionary(Of String, String)()
Friend Shared gdicT010 As Dictionary(Of String, String) = New Dictionary(Of String, String)()
Friend Shared gdic参照コード As Dictionary(Of String, String) = New Dictionary(Of String, String)() '歩車道境界ブロック等の参照用
Friend Shared gdicSelectedJoken As Dictionary(Of String, String) = New Dictionary(Of String, String)() '選択した条件
Friend Shared gdicSelecteditiran As Dictionary(Of String, String) = New Dictionary(Of String, String)()
Friend Shared gdicHikitugiJyoken As Dictionary(Of String, String) = New Dictionary(Of String, String)() '前回採用した単価表の条件
''' <summary>
''' Starts at -1, not 0, while the counters below start at 0.
''' </summary>
Friend Shared gintHikitugiJyoken As Integer = (- 1)
Friend Shared gintautotan As Integer = 0
Friend Shared gintautotan_新規 As Integer = 0
Friend Shared gintautotan_自動計上 As Integer = 0
Friend Shared gstrSaiKeisanOkikaeInfo As String
Friend Shared gstrSaiKeisanMitumoriTanka As String
Friend Shared gstrPDF条件 As String
Friend Shared gstrPDF条件_表示 As String
Friend Shared gstrM900_表題 As String
Friend Shared gstrPDF条件_Work As String
Friend Shared gstrＩＣＴ活用文字列 As String
''' <summary>
''' Declared as Object despite its string prefix, so it can hold a value of any type.
''' </summary>
Friend Shared gstr失敗理由 As Object
Friend Shared glstsp_Keisu As List(Of H2Classes.Model.JyokenClass) = New List(Of H2Classes.Model.JyokenClass)()
Friend Shared gstrMode As String = ""
Friend Shared gstrMode_sub As String = ""
Friend Shared gintMitumjoriHyoji As Integer = 0
Friend Shared gintSyanaiMode As Integer = 1
Friend Shared gintProKubu As Integer = 0
Friend Shared gintモード As Integer = 0
Friend Shared gstr標準mdb As String = ""
Friend Shared gstrﾕｰｻﾞｰmdb As String = ""
Friend Shared gstr支給品費設定 As String = ""
Friend Shared gintjyoukensentaku As Integer = 0 '1=選択型、未設定=全条件選択
Friend Shared gintGamenNo As Integer = (- 1) '呼び出し元に戻す画面NO
Friend Shared gintjyoukentab As Integer = 0
Friend Shared gblnSaiKeisanMitumoriTankaNG As Boolean = False
Friend Shared gstr単価表名 As String = ""
Friend Shared gstr単価表コード As String = ""
Friend Shared gstr単価表コードA004 As String = ""
Friend Shared gstrＩＣＴ活用規格 As String = ""
Friend Shared gdic設定 As Dictionary(Of String, Object) = New Dictionary(Of String, Object)() '選択項目の設定内容を保持する
Friend Shared gint条件グリッド_フォントサイズ As Integer
Friend Shared gint条件グリッド_行の高さ As Integer
Friend Shared gint発注者条件_フォントサイズ As Integer
Friend Shared gint単価表_表題_フォントサイズ As Integer
Friend Shared gint単価表_明細_フォントサイズ As Integer
Friend Shared gint単価表_登録単価_フォントサイズ As Integer
Friend Shared gstr条件_発注者 As String = ""
Friend Shared gintMode_EH東京土木 As Integer = 0
Friend Shared gstr歩掛年月 As String = ""
Friend Shared gdic土木マスター置換用リスト As Dictionary(Of String, String) = New Dictionary(Of String, String)() '発注者によって変わる文字を置換する
Friend Shared gdic発注者別_追加データ置換 As Dictionary(Of String, String) = New Dictionary(Of String, String)() '発注者によって追加するデータを置換する
Friend Shared gdic追加コンボリスト As Dictionary(Of String, String) = New Dictionary(Of String, String)() '追加コンボ(T12)
Friend Shared gdic発注者別_基準単価 As Dictionary(Of String, String) = New Dictionary(Of String, String)()
Friend Shared gdic条件 As Dictionary(Of String, Object) = New Dictionary(Of String, Object)() '条件登録
Friend Shared gdic登録単価 As Dictionary(Of String, String) = New Dictionary(Of String, String)() '取得した登録単価(T040)
Friend Shared gstr補正区分文字列 As String = ""
''' <summary>
''' Fixed list of fourteen keyword strings, built once and shared by all instances.
''' </summary>
Friend Shared gstr条件明細属性KeyWordArray() As String = New String() {"締固め密度", "変数_締固め密度", "厚み", "変数_厚み", "散布量補正", "乳剤補正", "全明細補正", "削除", "絞込", "下限", "上限", "表示", "単価係数", "使用量"}
Friend Shared gintＩＣＴ活用フラグ As Integer = 0
Friend Shared gintProKiniri As Integer = 0
Friend Shared gstrKaihatuMoe As String = ""
Friend Shared gintProJidoSekisan As Integer = 0
Friend Shared gint名称表示 As Integer = 0
Friend Shared gint規格表示 As Integer = 0
Friend Shared gint名称規格単位変更 As Integer = 0
Friend Shared gdic基準単価_編集 As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()
Friend Shared gdic基準単価 As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()

Friend Shared gblnTopMost As Boolean = True

Friend Shared gblnJyokenMeisaiChangeF As Boolean = False
Private _gstr更新区分 As String = ""
Private _strgakusyujyoken As String
Friend Shared gdic条件置換_タイトル As Dictionary(Of String, String) = New Dictionary(Of String, String)()
Friend Shared gdic条件置換_選択項目 As Dictionary(Of String, String) = New Dictionary(Of String, String)()
Friend Shared gbln変更更新 As Boolean = False
Friend Shared gblnbtnOK_Enabled As Boolean = False
Friend Shared glstKisotanka As List(Of KisoTanka) = New List(Of KisoTanka)() '2021.12.02
Friend Shared gbln選択条件F As Boolean = False
Friend Shared gbln詳細な指定_データF As Boolean = False
Friend Shared gblnEH公土研 As Boolean = False

    Friend Shared gblnテスト As Boolean = False
    Friend Shared gstrOSVersion As String = ""
    ''' <summary>
    ''' Comma-separated list of ten correction names held as a single string.
    ''' </summary>
    Friend Shared gstrHosei As String = "夜間割増,小型車割増,冬季割増,山岳割増,賃料補正,賃料長期補正,損率補正,鉄筋工補正,生ｺﾝ打設量夜間割増,豪雪割増"
    ''' <summary>
    ''' Has no initializer, so it stays Nothing until some code assigns it. Reading it before then
    ''' throws.
    ''' </summary>
    Friend Shared gdicHosei As Dictionary(Of String, Decimal)
    Friend Shared gblnH2Mode As Boolean = True '2025.06.10 H2固定でいいかな?
    Friend Shared gblnIH速度改善 As Boolean = False
    Friend Shared gstr自動確定ログ As String = ""

    ''' <summary>
    ''' Starts as the TorokuTankaHyoji value 0, whether or not the enum names a member with that
    ''' value.
    ''' </summary>
    Friend Shared gint登録単価表示 As TorokuTankaHyoji = 0
    Friend Shared gstrpdf登録単価参照 As String = Nothing '精算書の単価参照時の値退避用
    Friend Shared gstr自動計上時の条件照合レベル指定フラグ As String = ""
    Friend Shared gbln積上単価表の直接照合に継続を適用する単価表 As Boolean = False
    Friend Shared gint歩車道境界ブロック各種ｍ表示 As Integer = 0
    Friend Shared gintgakusyujoken As Integer = 0

#Enable Warning BC42353, BC42105, BC42106, BC42376, BC42322

#End Region

#Region "関数"





#End Region

#Region " モジュールワーク変数定義 "


''' <summary>
''' The work variables from here down are per instance, so each new object starts with empty strings
''' and empty collections.
''' </summary>
Private _strCSV As String = ""
Private _strCSV追加 As String = ""
Private _strキーワード As String = ""
Private _str施工パッケージ設定 As String = ""
Private _strパラメータセンタ設定_優先順 As String = ""
Private _str追加コンボリスト As String = "" '追加コンボ(T12)
Private _str基準単価_編集 As String = ""
Private _str基準単価 As String = ""
Private _str置換コード As String = ""
Private _Str明細ユーザー集計区分 As String = ""
Private _Str県土木部単価 As String = ""
Private _strjyoukentab As String = ""
Private _intdebug As Integer = 0
Private _str参照リスト As String = ""
Private _str追加構成 As String
Private _lstKensakuTaisyoMeisai As List(Of H2Classes.Model.KensakuTaisyoMeisai_Model) = New List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)()
Private _dicAtaiKijyun As Dictionary(Of String, Decimal) = New Dictionary(Of String, Decimal)()
Private _dicAtaiTiku As Dictionary(Of String, Decimal) = New Dictionary(Of String, Decimal)()
Private _dic設定ワーク As Dictionary(Of String, String) = New Dictionary(Of String, String)()
'IHメモ 20190507 設定が2つあるため
'            設定ファイル(要望)側(つまり Parameter_Setting.xml)は1つしか出来ないので「IqSekiSan_mitumor_t04」が複数存在した時にちゃんと動くか-->存在しないはず
Private _str施工P条件名対応 As String = ""
Private _strErr As String = ""
Private _strErrorToroku As String
Private disposedValue As Boolean


''' <summary>
''' Sets the shared test flag for the whole process and returns an empty mode string. The flag stays
''' set after the call returns.
''' </summary>
Private Function getTestMode_2() As String
Dim strMode As String = ""
gblnテスト = True
Return strMode
End Function

#End Region

#Region "項目変更通知"

    ''' <summary>
    ''' Same side effect as getTestMode_2, but it returns the mode "新規" instead of an empty string.
    ''' </summary>
    Private Function getTestMode() As String
        Dim strMode As String = "新規"
        gblnテスト = True
        Return strMode
    End Function

#End Region

''' <summary>
''' Both parameters are ByRef. strMode_w is passed straight to the inner overload, so changes made
''' there reach the caller. dicVb is replaced by a new Scripting.Dictionary built from the converted
''' result.
''' </summary>
Public Function Renkei(ByRef strMode_w As String, ByRef dicVb As Scripting.Dictionary) As Boolean
        Dim dicList As Dictionary(Of String, Object) = Nothing
        Dim co As New SkClasses.Common.Dictionary
        Dim blnret As Boolean = False

        Try

            '【VB】 Scripting．Dictionary →  【C#】Dictionary
            dicList = co.ConvertFromScriptingDictionary(dicVb)
            ' VB picks the overload that takes a Dictionary(Of String, Object) by argument type,
            ' and its result becomes this method's return value.
            blnret = Renkei(strMode_w, dicList)

        Catch ex As Exception
            ' Any exception from the conversion or from the inner call returns False. The Finally
            ' block still runs before the return, so the write-back below is still attempted.
            Return False

        Finally
            ' Keeps a reference to the caller's original object so it can be emptied once dicVb
            ' points to the new one.
            Dim dicOld As Scripting.Dictionary = dicVb
            Try
                ' 【C#】Dictionary　 →  【VB】 Scripting．Dictionary
                dicVb = co.ConvertToScriptingDictionary(dicList)
                ' Runs only after the new dictionary has been built and assigned. Any other
                ' reference the caller holds to the old object will then see it empty.
                dicOld.RemoveAll()
            Catch ex As Exception
            Finally
                ' The inner Catch discards errors from the write-back, so they never change the
                ' return value. If the conversion throws, dicVb still refers to the caller's
                ' original dictionary, which has not been cleared.
                dicOld = Nothing
            End Try

        End Try

        ' Reached only when no exception occurred, and returns the inner overload's result
        ' unchanged.
        Return blnret

    End Function
#Region " 外部変数定義 "



#End Region

End Class

#End Region

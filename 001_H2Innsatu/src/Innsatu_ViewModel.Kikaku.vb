' Builds the text shown in the specification (規格) column of detail rows, and records per-unit and
' detail amounts for summary rows. For the column text, each non-empty flag in strPro is passed
' through a lookup table from dic定数 with PrmGet, and the results are joined. The first letter of
' A006 decides which flags count, and D and E rows also need shtI020 = 1 for the labour and winter
' flags. Get_KikakuFront covers labour, disposal, heavy-snow and winter, and Get_KikakuBack covers
' the machine-rental long-term discount; both stop early when the display setting is "無効にする".
' Get_Rec042_MeisaiUserSyuukeiKubun runs its _sub helper once for the base list and again, with
' suffix "_2", for the mapped target row.
Option Strict Off
Imports System.Windows
Imports System.Windows.Controls
Imports System.Data.SqlClient
Imports System.Linq
Imports Microsoft.Win32
Imports H2Classes.Model
Imports SkClasses.Common
Imports SkClasses.WPF.Common
Imports SkClasses.WPF.Design
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkCalendar
Imports H2Classes.WPF.Design

Partial Public Class Innsatu_ViewModel

    ''' <summary>
    ''' Appends in a fixed order: labour, disposal, heavy-snow, winter. strPro must hold at least
    ''' four entries, and any exception (a short array, or a lookup failure) is logged and the
    ''' method returns "", so none of the parts survive.
    ''' </summary>
    Private Function Get_KikakuFront(ByVal dic定数 As Dictionary(Of String, Object), strPro() As String, strA006 As String, shtI020 As Short) As String
        Try

            Dim clsStr As New SkClasses.Common.SkStringMath.SkStringData
            Dim rtnPro As String = ""

            If Not String.IsNullOrEmpty(strA006) Then
                If Not String.IsNullOrEmpty(strPro(0)) Then
                    ' Only the first character of A006 is tested, so "A12" and "A" are treated the
                    ' same.
                    Select Case strA006.Substring(0, 1)
                        Case "A", "C", "B", "J"
                            If dic定数.ContainsKey("規格_労務（夜間等）補正") Then
                                ' PrmGet takes the table object from dic定数 and the flag value; an
                                ' empty result adds nothing, so an unknown flag is dropped without
                                ' an error.
                                Dim textPro As String = clsStr.PrmGet(dic定数("規格_労務（夜間等）補正"), strPro(0))
                                If Not String.IsNullOrEmpty(textPro) Then
                                    rtnPro &= textPro                               '工種コード、労務割増区分
                                End If
                            End If
                        Case "D", "E"
                            Select Case shtI020
                                Case 1
                                    If dic定数.ContainsKey("規格_労務（夜間等）補正") Then
                                        Dim textPro As String = clsStr.PrmGet(dic定数("規格_労務（夜間等）補正"), strPro(0))
                                        If Not String.IsNullOrEmpty(textPro) Then
                                            rtnPro &= textPro                       '工種コード、労務割増区分
                                        End If
                                    End If
                            End Select
                    End Select
                End If

                ' The display-off setting is checked only after the labour part has been added, so
                ' labour text still comes back when the other parts are switched off. The
                ' comparison of an Object to a String relies on Option Strict Off.
                If dic定数.ContainsKey("明細プロパティ設定の規格表示") AndAlso dic定数("明細プロパティ設定の規格表示") = "無効にする" Then
                    Return rtnPro
                End If

                '規格_処分費(設計書L000等)
                If Not String.IsNullOrEmpty(strPro(1)) Then
                    Select Case strA006.Substring(0, 1)
                        ' Disposal has the widest set of categories, including H, I, D and E, and
                        ' unlike labour and winter it needs no shtI020 check.
                        Case "A", "C", "H", "I", "B", "J", "D", "E"
                            Dim str規格 As String = strPro(1)
                            Select Case str規格
                                Case "処分費"
                                    '何もしない
                                Case Else
                                    ' A specification is treated as plain "処分費" when it starts
                                    ' with "処分費;", or when ";処分費;" appears anywhere in it.
                                    ' For example, "処分費;場外" and ";処分費;場外" become "処分費".
                                    If str規格.IndexOf("処分費;") = 0 Then
                                        str規格 = "処分費"                           '名称;処分費;場外搬出;場内積込
                                    ElseIf str規格.IndexOf(";処分費;") >= 0 Then
                                        str規格 = "処分費"
                                    End If
                            End Select
                            ' The normalised str規格 is the lookup key, so every "処分費" variant maps
                            ' to a single table entry, while other values are passed through
                            ' unchanged.
                            If dic定数.ContainsKey("規格_処分費") Then
                                Dim textPro As String = clsStr.PrmGet(dic定数("規格_処分費"), str規格)
                                If Not String.IsNullOrEmpty(textPro) Then
                                    rtnPro &= textPro                               '本体：設計書L009、一覧：引用F007
                                End If
                            End If
                    End Select
                End If


                '規格_豪雪補正()
                If Not String.IsNullOrEmpty(strPro(2)) Then
                    Select Case strA006.Substring(0, 1)
                        Case "A", "C", "B", "J", "H", "I"
                            If dic定数.ContainsKey("規格_豪雪補正") Then
                                Dim textPro As String = clsStr.PrmGet(dic定数("規格_豪雪補正"), strPro(2))
                                If Not String.IsNullOrEmpty(textPro) Then
                                    rtnPro &= textPro                               '本体：設計書L009、一覧：引用F006
                                End If
                            End If
                    End Select
                End If


                '規格_冬期補正
                If Not String.IsNullOrEmpty(strPro(3)) Then
                    Select Case strA006.Substring(0, 1)
                        Case "A", "C", "B", "J"
                            If dic定数.ContainsKey("規格_冬期補正") Then
                                Dim textPro As String = clsStr.PrmGet(dic定数("規格_冬期補正"), strPro(3))
                                If Not String.IsNullOrEmpty(textPro) Then
                                    rtnPro &= textPro                               '本体：設計書L009、一覧：引用F005
                                End If
                            End If
                        ' For D and E, winter text is added only when shtI020 is 1, the same gate
                        ' used for labour.
                        Case "D", "E"
                            Select Case shtI020
                                Case 1
                                    If dic定数.ContainsKey("規格_冬期補正") Then
                                        Dim textPro As String = clsStr.PrmGet(dic定数("規格_冬期補正"), strPro(3))
                                        If Not String.IsNullOrEmpty(textPro) Then
                                            rtnPro &= textPro                   '本体：設計書L009、一覧：引用F005
                                        End If
                                    End If
                            End Select
                    End Select

                End If

            End If
            Return rtnPro

        Catch ex As Exception
            ' Failures are written to both the event log and the file log as warnings before the
            ' empty result is returned.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Handles only the machine-rental long-term discount and checks the display-off setting first,
    ''' so it returns "" whenever that setting is on. strPro needs index 4. strA001 needs at least
    ''' four characters, or Substring throws and the catch returns "".
    ''' </summary>
    Private Function Get_KikakuBack(ByVal dic定数 As Dictionary(Of String, Object),
                               strPro() As String, strA006 As String, datD000 As DateTime, strA001 As String, shtI023 As Short) As String
        Try

            Dim clsStr As New SkClasses.Common.SkStringMath.SkStringData
            Dim rtnPro As String = ""

            If dic定数.ContainsKey("明細プロパティ設定の規格表示") AndAlso dic定数("明細プロパティ設定の規格表示") = "無効にする" Then
                Return rtnPro
            End If

            If Not String.IsNullOrEmpty(strA006) Then
                '規格_機械賃貸長期割引
                If Not String.IsNullOrEmpty(strPro(4)) Then
                    If strA006.Substring(0, 1) = "D" Then
                        ' The discount appears only for D rows dated on or after the cutoff in the
                        ' code and whose A001 starts with "D0MZ".
                        If datD000 >= #2009/3/13# AndAlso strA001.Substring(0, 4) = "D0MZ" Then
                            Select Case shtI023
                                ' Only the I023 codes listed here get discount text. Any other
                                ' code, including 0, gives an empty result.
                                Case 1201, 1202, 1207, 1209, 1210, 1211, 1214, 1215, 1216, 1217, 1223, 1225, 1227, 1228, 1233, 1234, 1259, 1261, 1262, 1263
                                    If dic定数.ContainsKey("規格_機械賃貸長期割引") Then
                                        Dim textPro As String = clsStr.PrmGet(dic定数("規格_機械賃貸長期割引"), strPro(4))
                                        If Not String.IsNullOrEmpty(textPro) Then
                                            rtnPro &= textPro                           '本体：設計書L129、一覧：引用F004
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                End If

            End If

            Return rtnPro

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Repeats the labour step of Get_KikakuFront on its own, without the display-off check. An
    ''' empty A006 or an empty strPro(0) returns "" before any lookup.
    ''' </summary>
    Private Function Get_KikakuRoumuHosei(ByVal dic定数 As Dictionary(Of String, Object), strPro() As String, strA006 As String, shtI020 As Short) As String

        Try
            Dim clsStr As New SkClasses.Common.SkStringMath.SkStringData
            Dim rtnPro As String = ""

            If String.IsNullOrEmpty(strA006) OrElse String.IsNullOrEmpty(strPro(0)) Then
                Return rtnPro
            End If


            ' For example, category "D" with shtI020 = 2 matches no inner Case and returns "".
            Select Case strA006.Substring(0, 1)
                Case "A", "C", "B", "J"
                    If dic定数.ContainsKey("規格_労務（夜間等）補正") Then
                        Dim textPro As String = clsStr.PrmGet(dic定数("規格_労務（夜間等）補正"), strPro(0))
                        If Not String.IsNullOrEmpty(textPro) Then
                            rtnPro &= textPro                               '工種コード、労務割増区分
                        End If
                    End If
                Case "D", "E"
                    Select Case shtI020
                        Case 1
                            If dic定数.ContainsKey("規格_労務（夜間等）補正") Then
                                Dim textPro As String = clsStr.PrmGet(dic定数("規格_労務（夜間等）補正"), strPro(0))
                                If Not String.IsNullOrEmpty(textPro) Then
                                    rtnPro &= textPro                               '工種コード、労務割増区分
                                End If
                            End If
                    End Select
            End Select

            Return rtnPro

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Uses the same selection rules as Get_KikakuRoumuHosei but returns the raw strPro(0) flag
    ''' instead of the looked-up display text.
    ''' </summary>
    Private Function Get_RoumuHosei(strPro() As String, strA006 As String, shtI020 As Short) As String

        Try
            Dim strKakusyouroumu As String = ""

            If String.IsNullOrEmpty(strA006) OrElse String.IsNullOrEmpty(strPro(0)) Then
                Return strKakusyouroumu
            End If

            Select Case strA006.Substring(0, 1)
                Case "A", "C", "B", "J"
                    strKakusyouroumu = strPro(0)
                Case "D", "E"
                    Select Case shtI020
                        Case 1
                            strKakusyouroumu = strPro(0)
                    End Select
            End Select

            Return strKakusyouroumu

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' 経費明細ビューレイアウト
    ''' </summary>
    Public Function Get_Rec042_MeisaiUserSyuukeiKubun(ByVal dic定数 As Dictionary(Of String, Object), ByVal strSyuukei As String, strJishin As String, ByVal recItiran_Key As Integer, ByVal intOyarecID As Integer, ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040), lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                                    ByRef dic内数 As Dictionary(Of String, Decimal),
                                                  dicL002_L003 As Dictionary(Of Integer, Integer), ByRef DsSekkeisyo As DataSet_Sekkeisyo, ByRef DsSagyo As DataSet_Sagyo) As Boolean
        ' recItiran_Key and intOyarecID must be valid indexes into the base list. Unlike the
        ' Kikaku helpers, this method rethrows exceptions, so the caller sees any failure.
        Try
            Dim recU000_U040_Kijyun As Row_U000_U040 = New Row_U000_U040
            Dim recU000_U040_KijyunOya As Row_U000_U040 = New Row_U000_U040

            recU000_U040_Kijyun = lstU000_U040_Kijyun(recItiran_Key)
            recU000_U040_KijyunOya = lstU000_U040_Kijyun(intOyarecID)
            ' The base pass uses an empty suffix, so its results land under the plain keys in
            ' dic内数.
            Get_Rec042_MeisaiUserSyuukeiKubun_sub("", dic定数, strSyuukei, strJishin, recU000_U040_Kijyun, recU000_U040_KijyunOya, dic内数, DsSekkeisyo, DsSagyo)

            If lstU000_U040_Taisyo.Count > 0 Then
                ' dicL002_L003 maps a base index to the target list, and -1 means there is no
                ' matching target row. A missing key throws and is rethrown.
                If dicL002_L003(recItiran_Key) > -1 Then
                    recU000_U040_Kijyun = lstU000_U040_Taisyo(dicL002_L003(recItiran_Key))
                    recU000_U040_KijyunOya = lstU000_U040_Taisyo(dicL002_L003(intOyarecID))

                    ' The "_2" suffix keeps the target results apart from the base results under
                    ' the same summary name.
                    Get_Rec042_MeisaiUserSyuukeiKubun_sub("_2", dic定数, strSyuukei, strJishin, recU000_U040_Kijyun, recU000_U040_KijyunOya, dic内数, DsSekkeisyo, DsSagyo)
                End If
            End If

            Return True
        Catch ex As Exception
            ' A bare Throw keeps the original stack trace.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' 経費明細ビューレイアウト★
    ''' </summary>
    Public Function Get_Rec042_MeisaiUserSyuukeiKubun_sub(ByVal strKubun As String, ByVal dic定数 As Dictionary(Of String, Object), ByVal strSyuukei As String, strJishin As String, ByVal recU000_U040 As Row_U000_U040, ByVal recU000_U040_Oya As Row_U000_U040, ByRef dic内数 As Dictionary(Of String, Decimal),
                                                           ByRef dsSekkeisyo As DataSet_Sekkeisyo, ByRef dsSagyo As DataSet_Sagyo) As Boolean
        Try
            '親から取得する場合に、親のL001を検索するが、規格での検索なのでＬ002は設定しない。自身の行は特定できないため
            'シフトエンターやソートは別途考慮する必要がある
            '共通仮設費計・・・・・233
            '共通仮設費率積上げ分・・・・・234
            '小計/・・・・・581
            '純工事費・・・・・585
            '現場管理費率積上げ分・・・・・693
            '一般管理費等・・・・・698
            '工事価格・・・・・640

            Dim intSyuukeiKoumoku As Short = 110
            ' The summary name becomes the key prefix. For example, "工事価格" with suffix "_2" gives
            ' "工事価格_単位当金額_2" and "工事価格_明細金額_2".
            Dim strSyuukeiKoumoku As String = strSyuukei
            Dim intL000, intL001, intL002 As Integer
            ' Value on these fields throws if a field is empty, and the Catch below rethrows that.
            intL000 = recU000_U040.U000_L000_設計書No.Value
            intL001 = recU000_U040.U000_L001_設計書階層積算No.Value
            intL002 = recU000_U040.U000_L002_設計書階層カウントNo.Value

            Dim decAverage As Decimal = 0
            ' decAverage starts at 0, so unless this call leaves a non-zero value, the block below
            ' is skipped and dic内数 is left untouched for this summary.
            Call Get_Rec042(intL000, intL001, intL002, intSyuukeiKoumoku, strSyuukeiKoumoku,
                                       "", "", "", "", decAverage, 0,
                                       "", "", dsSekkeisyo, dsSagyo)
            If decAverage <> 0 Then
                '単位当金額を使って金額計算に設定
                If recU000_U040.U040_C013_表題数量_経費明細_最低制限価格_調整率 = 0 Then
                    ' When the row's adjustment-rate field is 0, the per-unit amount is stored as
                    ' 0, but the detail amount below is still calculated.
                    dic内数(strSyuukeiKoumoku & "_単位当金額" & strKubun) = 0
                Else
                    dic内数(strSyuukeiKoumoku & "_単位当金額" & strKubun) = decAverage
                End If
                ' Receives the per-unit amount with the row, its parent and the L000–L002 keys.
                Call Get_Rec042_SuuRyou_Keisan(dic定数, strJishin, recU000_U040, recU000_U040_Oya, decAverage, intL000, intL001, intL002, strSyuukeiKoumoku)
                ' Stores whatever decAverage holds after the call above, while the 単位当金額 key keeps
                ' the value from before that call.
                dic内数(strSyuukeiKoumoku & "_明細金額" & strKubun) = decAverage

            End If

            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class

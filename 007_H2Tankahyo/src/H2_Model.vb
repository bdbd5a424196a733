' Defines the data rows behind a unit-price table screen: variable rows (Tankahyou_Hensu), choice
' entries (ListClass), condition-detail rows (Jyoken_Meisai) and base unit-price rows (KisoTanka).
' ListClass can read upper and lower bounds out of its own encoded Name string. Jyoken_Meisai
' raises PropertyChanged for binding, and two of its getters hand the stored strings to
' H2_ViewModelClass.条件明細表示_Model together with the global collections gdic設定, glstKisotanka and
' glstJyokenMeisai. Those getters are gated by global flags: gbln選択条件F, gbln詳細な指定_データF,
' gblnbtnOK_Enabled and gblnEH公土研. Each getter clears the first two flags when it computes, so a
' flag set elsewhere arms only one computed read. KisoTanka derives C014 once, in its full
' constructor, and turns its text fields into color names and image-key strings.
Imports System.ComponentModel
Imports H2.Kihon.H2Fun
Imports SkClasses.Common.SkStringMath


''' <summary>
''' Plain holder for one variable row. The five-argument constructor fills row, variable, value,
''' remarks and rounding text but not 変数式, which stays Nothing until its property is assigned.
''' </summary>
Public Class Tankahyou_Hensu

    Private _行 As String
    Private _変数 As String
    Private _値 As Decimal
    Private _備考 As String
    Private _端数処理 As String
    Private _変数式 As String
    Sub New(行 As String, 変数 As String, 値 As Decimal, 備考 As String, 端数処理 As String)
        _行 = 行
        _変数 = 変数
        _値 = 値
        _備考 = 備考
        _端数処理 = 端数処理
    End Sub
    Sub New()

    End Sub
    Property 行 As String
        Get
            Return _行
        End Get
        Set(value As String)
            _行 = value
        End Set
    End Property

    Property 変数 As String
        Get
            Return _変数
        End Get
        Set(value As String)
            _変数 = value
        End Set
    End Property
    Property 値 As Decimal
        Get
            Return _値
        End Get
        Set(value As Decimal)
            _値 = value
        End Set
    End Property
    Property 備考 As String
        Get
            Return _備考
        End Get
        Set(value As String)
            _備考 = value
        End Set
    End Property
    Property 端数処理 As String
        Get
            Return _端数処理
        End Get
        Set(value As String)
            _端数処理 = value
        End Set
    End Property


    Property 変数式 As String
        Get
            Return _変数式
        End Get
        Set(value As String)
            _変数式 = value
        End Set
    End Property

End Class

''' <summary>
''' One selectable entry; ID is the sort key grouped by ListOrder, and Name carries the delimited
''' condition text that GetJogenKagen reads.
''' </summary>
Public Class ListClass
    ''' <summary>
    ''' Sort group of a choice in the unit-price list (the list is ordered by ID): plain rows keep 0, registered
    ''' prices (●) follow, then the 各種 rows (★); the fixed entries 99 to 102 come last.
    ''' </summary>
    Public Enum ListOrder
        登録単価 = 1
        各種 = 2
    End Enum

    Private _ID As Integer
    Private _Name As String
    Private _Disp As String
    Private _Biko As String

    Sub New(ID As Integer, Name As String, Disp As String)
        _ID = ID
        _Name = Name
        _Disp = Disp
        _Biko = Biko
    End Sub

    Sub New()

    End Sub
    Property ID As Integer
        Get
            Return _ID
        End Get
        Set(value As Integer)
            _ID = value
        End Set
    End Property

    Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Property Disp As String
        Get
            Return _Disp
        End Get
        Set(value As String)
            _Disp = value
        End Set
    End Property
    Property Biko As String
        Get
            Return _Biko
        End Get
        Set(value As String)
            _Biko = value
        End Set
    End Property


    ''' <summary>
    ''' Reads an upper and a lower bound from Name into the ByRef arguments, with the comparison
    ''' symbol converted to ≦, &lt;, ≧ or &gt;. For example, Name "幅[_][上限&lt;=500][下限&gt;100][,]x"
    ''' gives decJogen 500 with ≦ and decKagen 100 with &gt;, and returns True.
    ''' </summary>
    Function GetJogenKagen(ByRef decJogen As Decimal, ByRef strJogenKigo As String, ByRef decKagen As Decimal, ByRef strKagenKigo As String) As Boolean
        Dim strbuf As String
        Dim buf() As String
        Dim blnRtn As Boolean = False
        Try
            ' A blank Name returns False before any ByRef argument is touched.
            If String.IsNullOrWhiteSpace(Name) Then Return False
            ' Only text before the first "[,]" is used, and only its second "[_]" segment (buf(1))
            ' is searched, so both bound markers must sit in that same segment.
            buf = Split(Split(Name, "[,]")(0), "[_]")
            If buf.Length > 1 AndAlso buf(1).Contains("[上限") Then
                strbuf = buf(1)
                ' The offset of 3 skips the three characters of "[上限" itself, leaving e.g.
                ' "<=500][下限>100]".
                strbuf = strbuf.Substring(strbuf.IndexOf("[上限") + 3)
                If strbuf.IndexOf("]") > -1 Then
                    strbuf = strbuf.Substring(0, strbuf.IndexOf("]"))
                    ' Anything without "<=" is read as a strict bound; if no "<" is present
                    ' either, IndexOf gives -1 and the whole text is kept.
                    If strbuf.Contains("<=") Then
                        strJogenKigo = "≦"
                        strbuf = strbuf.Substring(strbuf.IndexOf("=") + 1)
                    Else
                        strJogenKigo = "<"
                        strbuf = strbuf.Substring(strbuf.IndexOf("<") + 1)
                    End If
                    ' A non-numeric bound becomes the 9999999999 sentinel (unbounded), but the
                    ' marker still counts as found and the result is True.
                    If IsNumeric(strbuf) = False Then
                        decJogen = 9999999999D
                    Else
                        ' The implicit string-to-Decimal conversion is guarded by the IsNumeric
                        ' check above.
                        decJogen = strbuf
                    End If
                    blnRtn = True
                End If
            Else
                ' With no upper marker the bound is set to the sentinel, while strJogenKigo keeps
                ' whatever the caller passed in.
                decJogen = 9999999999D
            End If
            ' The lower bound mirrors the upper one, using ">=" for ≧ and the -9999999999
            ' sentinel.
            If buf.Length > 1 AndAlso buf(1).Contains("[下限") Then
                strbuf = buf(1)
                strbuf = strbuf.Substring(strbuf.IndexOf("[下限") + 3)
                If strbuf.IndexOf("]") > -1 Then
                    strbuf = strbuf.Substring(0, strbuf.IndexOf("]"))
                    If strbuf.Contains(">=") Then
                        strKagenKigo = "≧"
                        strbuf = strbuf.Substring(strbuf.IndexOf("=") + 1)
                    Else
                        strKagenKigo = ">"
                        strbuf = strbuf.Substring(strbuf.IndexOf(">") + 1)
                    End If
                    If IsNumeric(strbuf) = False Then
                        decKagen = -9999999999D
                    Else
                        decKagen = strbuf
                    End If
                    blnRtn = True
                Else
                    ' Unlike the upper branch, a "[下限" without a closing "]" forces the result to
                    ' False, even when an upper bound was parsed.
                    blnRtn = False
                End If
            Else
                decKagen = -9999999999D
            End If
            Return blnRtn
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class


''' <summary>
''' One condition-detail row bound to the UI; its computed getters depend on the global flags and
''' collections and call into H2_ViewModelClass.
''' </summary>
Public Class Jyoken_Meisai
    Implements INotifyPropertyChanged

    Private _タイトル As String
    Private _選択条件 As String
    Private _選択条件_データ As String
    Private _詳細な指定 As String
    Private _詳細な指定_データ As String
    Private _CbxDisp As String
    Private _備考 As String
    Private _選択番号 As String

    Dim skData As New SkStringData
    Private H2_ViewModelClass1 As New H2_ViewModelClass
    Private _行 As String

    Sub New(行 As String, タイトル As String, 選択条件 As String, 選択条件_データ As String, 詳細な指定 As String, 詳細な指定_データ As String, CbxDisp As String, 備考 As String, 選択番号 As String)

        _行 = 行
        _タイトル = タイトル
        _選択条件 = 選択条件
        _選択条件_データ = 選択条件_データ
        _詳細な指定 = 詳細な指定
        _詳細な指定_データ = 詳細な指定_データ
        _CbxDisp = CbxDisp
        _備考 = 備考
        _選択番号 = 選択番号

    End Sub


    Sub New()

    End Sub

    Public Property 行 As String
        Get
            Return _行
        End Get
        Set(value As String)
            _行 = value
        End Set
    End Property

    Public Property タイトル As String
        Get
            Return _タイトル
        End Get
        Set(value As String)
            _タイトル = value
            Me.OnPropertyChanged("タイトル")
        End Set
    End Property

    ''' <summary>
    ''' Returns the raw stored text unless the one-shot gbln選択条件F flag is armed and the row
    ''' qualifies for model-computed display.
    ''' </summary>
    Public Property 選択条件 As String
        Get
            If gbln選択条件F = True Then
                ' A row qualifies when the title's first "_" segment is two characters long and
                ' the title contains "の一覧" (e.g. "寸法_の一覧"), or when the value contains "[変数".
                If (Split(_タイトル, "_")(0).Length = 2 And _タイトル.Contains("の一覧")) OrElse _選択条件.Contains("[変数") Then
                    Try

                        Dim Data As New H2_ViewModelClass
                        ' Both flags are cleared before the model call, so later reads return the
                        ' raw _選択条件 until other code sets gbln選択条件F again.
                        gbln選択条件F = False
                        gbln詳細な指定_データF = False
                        ' With only Case Else present, every value takes the model-call path.
                        Select Case _選択条件
                            Case Else
                                Return Data.条件明細表示_Model("選択条件", _選択条件, _詳細な指定_データ, _タイトル, gdic設定, glstKisotanka, glstJyokenMeisai)
                        End Select
                    Catch e As Exception
                        Throw e
                    End Try

                End If
            End If

            Return _選択条件
        End Get

        Set(ByVal value As String)
            ' The global flag stays True while the three notifications fire, so PropertyChanged
            ' handlers can tell this setter started the change; it is reset afterwards.
            gblnJyokenMeisaiChangeF = True
            _選択条件 = value

            OnPropertyChanged("選択条件_データ")
            OnPropertyChanged("選択条件")
            OnPropertyChanged("行")
            gblnJyokenMeisaiChangeF = False
        End Set
    End Property

    ''' <summary>
    ''' Maps any value containing "実数入力" to exactly that word. InStr returns 0 on no match or on
    ''' Nothing, and VB treats 0 as False.
    ''' </summary>
    Public ReadOnly Property 選択条件_データ As String
        Get
            Dim Data As New H2_ViewModelClass

            If InStr(_選択条件, "実数入力") Then
                Return "実数入力"
            End If
            Return _選択条件

        End Get
    End Property


    Public Property 詳細な指定 As String
        Get
            Return _詳細な指定
        End Get
        Set(ByVal value As String)
            ' This setter notifies only 詳細な指定_データ, so bindings to 詳細な指定 itself are not refreshed
            ' here.
            _詳細な指定 = value
            OnPropertyChanged("詳細な指定_データ")
        End Set
    End Property
    ''' <summary>
    ''' Computes the display through the model only while gblnbtnOK_Enabled is set and _選択条件 has
    ''' more than four "[,]" fields, e.g. "A[_]B[,]T[,]c[,]d[,]e"; otherwise it returns the stored
    ''' 詳細な指定.
    ''' </summary>
    Public ReadOnly Property 詳細な指定_データ As String

        Get


            Dim Data As New H2_ViewModelClass
            If gblnbtnOK_Enabled AndAlso Split(_選択条件, "[,]").Count > 4 Then
                ' Clearing gbln選択条件F here also disarms the computed path of the 選択条件 getter for
                ' the following read.
                gbln選択条件F = False
                gbln詳細な指定_データF = False

                Dim strSenntakuJyoken As String = _選択条件
                Dim strSSYousiki As String = _詳細な指定_データ
                Dim strDataTableMei As String = ""
                If Split(strSenntakuJyoken, "[,]").Count > 0 Then
                    strDataTableMei = Split(strSenntakuJyoken, "[,]")(1)
                End If

                Dim strColumnName As String = ""
                If Split(Split(strSenntakuJyoken, "[,]")(0), "[_]").Count > 1 Then
                    strColumnName = Split(Split(strSenntakuJyoken, "[,]")(0), "[_]")(1)
                End If
                Dim strHantei As String = ""
                ' The judgement value is the tenth "[,]" field and is read only when more than
                ' nine fields exist.
                If Split(strSenntakuJyoken, "[,]").Count > 9 Then
                    strHantei = Split(strSenntakuJyoken, "[,]")(9)
                End If
                ' Under gblnEH公土研, a non-blank judgement value skips the model call and falls
                ' through to the stored text.
                If Not gblnEH公土研 OrElse String.IsNullOrWhiteSpace(strHantei) Then
                    ' The stored _詳細な指定_データ field, not the 詳細な指定 value, is passed as the format
                    ' argument.
                    Return Data.条件明細表示_Model("詳細な指定_データ", strSenntakuJyoken, strSSYousiki, _タイトル, gdic設定, glstKisotanka, glstJyokenMeisai)
                End If
            End If
            Return _詳細な指定
        End Get

    End Property

    Public Property CbxDisp As String
        Get
            Return _CbxDisp
        End Get
        Set(value As String)
            _CbxDisp = value
            OnPropertyChanged("CbxDisp")
        End Set
    End Property
    Public Property 備考 As String
        Get
            Return _備考
        End Get
        Set(value As String)
            _備考 = value
            OnPropertyChanged("備考")
        End Set
    End Property
    Public Property 選択番号 As String
        Get
            Return _選択番号
        End Get
        Set(value As String)
            _選択番号 = value
            OnPropertyChanged("選択番号")
        End Set
    End Property


    ' OnPropertyChanged用
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged for the given name; the 選択条件 and 詳細な指定 setters use it to refresh
    ''' dependent bindings.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Returns the part of _選択条件 before the first "[_]", with any "[絞込" suffix cut off and trimmed.
    ''' For example, "幅 [絞込x][_]…" yields "幅". If the cut leaves an empty string, or no "[_]" is
    ''' present, the whole value (possibly Nothing) is returned.
    ''' </summary>
    Public Function Get選択条件_基準項目名() As String
        Dim strRtn As String = _選択条件
        If Not String.IsNullOrWhiteSpace(_選択条件) AndAlso _選択条件.Contains("[_]") Then
            strRtn = Split(_選択条件, "[_]")(0)
            If String.IsNullOrEmpty(strRtn) Then
                strRtn = _選択条件
            Else
                If strRtn.Contains("[絞込") Then
                    strRtn = Split(strRtn, "[絞込")(0).Trim
                    If String.IsNullOrEmpty(strRtn) Then
                        strRtn = _選択条件
                    End If
                End If
            End If
        End If
        Return strRtn
    End Function

End Class


Partial Public Class KisoTanka
    Private _CellBackColor As String
    Private _CellForColor As String
    Private _A001 As String                 '表示北区分
    Private _コード As String               '{154E}：単価コード（単価コードがなければRenban0000)
    Private _都市コード As String
    Private _対象年月日 As String 　　　　'単価に付帯するプロパティ
    Private _名称_規格 As String
    Private _名称 As String
    Private _規格 As String
    Private _単位 As String
    Private _基準単価 As Decimal
    Private _比較単価 As Decimal
    Private _dicNo As String                '個別内訳書No
    Private _行 As Integer                  'KisoTanka.DBの通し番号振りなおし
    Private _区分 As String                 'RCF土：変更可
    Private _ユーザー As String             'RCF土：変更可
    Private _タイプ As String               'RCF土：変更可
    Private _備考 As String                 'RCF土：変更可
    Private _単価コード As String　　　　　　　'{0C26}：建築換算単価
    Private _採用単価名 As String           '{04DB}：　採用単価名↗
    Private _資料名 As String               '{0CEE}：出力1--変更
    Private _M900 As String ' 旧DB内訳項目  '{45B8}：旧DB内訳項目 --SkSekisan,ShowShousai
    Private _C014 As Decimal                '{01BD}：率掛率単価
    Private _並替項目 As String             '{FE56}：並替項目
    Private _I020 As Integer                '{9DE4}：土区分番号D位置（暫定）
    Private _M010 As String
    Private _M011 As String
    Private _M013 As String
    Private _M014 As String
    ''' <summary>
    ''' Copies every argument into its field and may recompute C014 from 比較単価; the 付替コード argument is
    ''' stored as 単価コード.
    ''' </summary>
    Public Sub New(A001 As String, コード As String, 都市コード As String, 対象年月日 As String, 名称_規格 As String, 名称 As String, 規格 As String, 単位 As String, 基準単価 As Decimal, 比較単価 As Decimal, dicNo As String, 行 As Integer, 区分 As String, ユーザー As String, タイプ As String, 備考 As String, 付替コード As String, 採用単価名 As String, 資料名 As String, M900 As String, C014 As Decimal, 並替項目 As String, I020 As Integer, M010 As String, M011 As String, M013 As String, M014 As String)
        _A001 = A001
        _コード = コード
        _都市コード = 都市コード
        _対象年月日 = 対象年月日
        _名称_規格 = 名称_規格
        _名称 = 名称
        _規格 = 規格
        _単位 = 単位
        _基準単価 = 基準単価
        _比較単価 = 比較単価
        _dicNo = dicNo
        _行 = 行
        _区分 = 区分
        _ユーザー = ユーザー
        _タイプ = タイプ
        _備考 = 備考
        _単価コード = 付替コード
        _採用単価名 = 採用単価名
        _資料名 = 資料名
        _M900 = M900
        _C014 = C014
        ' C014 is adjusted only when neither it nor 比較単価 is -1 and the two differ; a -1 in either
        ' skips the adjustment.
        If C014 <> -1 AndAlso _比較単価 <> -1 AndAlso _比較単価 <> C014 Then
            Dim skData As New SkStringData
            ' PrmGet is called on _M900 here, before the blank check below.
            If skData.PrmGet(_M900, "SPKubun").StartsWith("S") = False Then  'Sの時は変更しない
                Dim kakeritu As Decimal
                ' A blank M900, or a non-numeric 率掛額率 parameter, gives a rate of 100, which copies
                ' 比較単価 unchanged.
                If String.IsNullOrWhiteSpace(_M900) Then
                    kakeritu = 100
                Else
                    Dim strdata As String
                    strdata = skData.PrmGet(_M900, "率掛額率")
                    If IsNumeric(strdata) Then
                        kakeritu = strdata
                    Else
                        kakeritu = 100
                    End If

                End If
                ' A rate of 0 leaves C014 at the passed value, so no division by zero occurs.
                If kakeritu <> 0 Then
                    If kakeritu = 100 Then
                        _C014 = _比較単価
                    Else
                        ' Scales the comparison price back by the rate: 比較単価 1200 at rate 80 gives
                        ' 1200 / 80 × 100 = 1500.
                        _C014 = (_比較単価 / kakeritu) * 100
                    End If
                End If
            End If
        End If

        _並替項目 = 並替項目
        _I020 = I020
        _M010 = M010
        _M011 = M011
        _M013 = M013
        _M014 = M014


    End Sub
    Sub New()

    End Sub

    Public Property A001 As String
        Get
            Return _A001
        End Get
        Set(value As String)
            _A001 = value
        End Set
    End Property
    Public Property コード As String
        Get
            Return _コード
        End Get
        Set(value As String)
            _コード = value
        End Set
    End Property
    Public Property 都市コード As String
        Get
            Return _都市コード
        End Get
        Set(value As String)
            _都市コード = value
        End Set
    End Property
    Public Property 対象年月日 As String
        Get
            Return _対象年月日
        End Get
        Set(value As String)
            _対象年月日 = value
        End Set
    End Property
    Public Property 名称_規格 As String
        Get
            Return _名称_規格
        End Get
        Set(value As String)
            _名称_規格 = value
        End Set
    End Property
    Public Property 名称 As String
        Get
            Return _名称
        End Get
        Set(value As String)
            _名称 = value
        End Set
    End Property
    Public Property 規格 As String
        Get
            Return _規格
        End Get
        Set(value As String)
            _規格 = value
        End Set
    End Property
    Public Property 単位 As String
        Get
            Return _単位
        End Get
        Set(value As String)
            _単位 = value
        End Set
    End Property
    Public Property 基準単価 As Decimal
        Get
            Return _基準単価
        End Get
        Set(value As Decimal)
            _基準単価 = value
        End Set
    End Property
    Public Property 比較単価 As Decimal
        Get
            Return _比較単価
        End Get
        Set(value As Decimal)
            _比較単価 = value
        End Set
    End Property
    Public Property dicNo As String
        Get
            Return _dicNo
        End Get
        Set(value As String)
            _dicNo = value
        End Set
    End Property
    Public Property 行 As Integer
        Get
            Return _行
        End Get
        Set(value As Integer)
            _行 = value
        End Set
    End Property
    Public Property 区分 As String
        Get
            Return _区分
        End Get
        Set(value As String)
            _区分 = value
        End Set
    End Property
    Public Property ユーザー As String
        Get
            Return _ユーザー
        End Get
        Set(value As String)
            _ユーザー = value
        End Set
    End Property
    Public Property タイプ As String
        Get
            Return _タイプ
        End Get
        Set(value As String)
            _タイプ = value
        End Set
    End Property
    Public Property 備考 As String
        Get
            Return _備考
        End Get
        Set(value As String)
            _備考 = value
        End Set
    End Property
    Public Property 単価コード As String
        Get
            Return _単価コード
        End Get
        Set(value As String)
            _単価コード = value
        End Set
    End Property
    Public Property 採用単価名 As String
        Get
            Return _採用単価名
        End Get
        Set(value As String)
            _採用単価名 = value
        End Set
    End Property
    Public Property 資料名 As String
        Get
            Return _資料名
        End Get
        Set(value As String)
            _資料名 = value
        End Set
    End Property
    Public Property M900 As String
        Get
            Return _M900
        End Get
        Set(value As String)
            _M900 = value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the value as given; the rate-based derivation runs only in the full
    ''' constructor.
    ''' </summary>
    Public Property C014 As Decimal
        Get
            Return _C014
        End Get
        Set(value As Decimal)
            _C014 = value
        End Set
    End Property
    Public Property 並替項目 As String
        Get
            Return _並替項目
        End Get
        Set(value As String)
            _並替項目 = value
        End Set
    End Property
    Public Property I020 As Integer
        Get
            Return _I020
        End Get
        Set(value As Integer)
            _I020 = value
        End Set
    End Property
    Public Property M010 As String
        Get
            Return _M010
        End Get
        Set(value As String)
            _M010 = value
        End Set
    End Property
    Public Property M011 As String
        Get
            Return _M011
        End Get
        Set(value As String)
            _M011 = value
        End Set
    End Property
    Public Property M013 As String
        Get
            Return _M013
        End Get
        Set(value As String)
            _M013 = value
        End Set
    End Property
    Public Property M014 As String
        Get
            Return _M014
        End Get
        Set(value As String)
            _M014 = value
        End Set
    End Property

    ''' <summary>
    ''' The color is chosen in order of precedence: "[基準]" in 名称 gives LightBlue, then "[登録]" gives
    ''' Lightgreen, then the 並替項目 and gblnEH公土研 checks decide.
    ''' </summary>
    Public ReadOnly Property CellBackColor As String
        Get
            If _名称.Contains("[基準]") Then
                Return "LightBlue"
            ElseIf _名称.Contains("[登録]") Then
                Return "Lightgreen"
            Else
                ' VB string "=" treats Nothing as "", so a Nothing 並替項目 also yields White.
                If _並替項目 = "" Then
                    Return "White"
                Else
                    If gblnEH公土研 Then
                        Return "Yellow"
                    Else
                        Return "LightYellow"
                    End If

                End If
            End If
        End Get
    End Property
    Public ReadOnly Property CellForColor As String
        Get

            Return "Black"
        End Get
    End Property

    ''' <summary>
    ''' Builds an image key from the trimmed 区分: blank gives "__32px", D or E append I020 (D with
    ''' I020 3 gives "D3_32px"), and other values give e.g. "A_32px".
    ''' </summary>
    Public ReadOnly Property 区分Image As String
        Get
            If IsNothing(_区分) OrElse String.IsNullOrEmpty(_区分.Trim) Then
                Return "__32px"
            Else
                If _区分.Trim = "D" Or _区分.Trim = "E" Then
                    Return _区分.Trim & _I020.ToString & "_32px"
                Else
                    Return _区分.Trim & "_32px"
                End If
            End If
        End Get

    End Property

    Public ReadOnly Property ユーザーImage As String
        Get
            If IsNothing(_ユーザー) OrElse String.IsNullOrEmpty(_ユーザー.Trim) Then
                Return "__32px"
            Else
                ' A user value of "0" is shown with the same blank image as an empty one.
                If _ユーザー.Trim = "0" Then
                    Return "__32px"
                Else
                    Return "User_" & _ユーザー.Trim & "_32px"
                End If

            End If
        End Get
    End Property
    ''' <summary>
    ''' Builds "Type_" plus the trimmed タイプ plus "_32px", falling back to "__32px" when タイプ is
    ''' blank.
    ''' </summary>
    Public ReadOnly Property タイプImage As String
        Get
            If IsNothing(_タイプ) OrElse String.IsNullOrEmpty(_タイプ.Trim) Then
                Return "__32px"
            Else
                Return "Type_" & _タイプ.Trim & "_32px"
            End If
        End Get
    End Property

End Class

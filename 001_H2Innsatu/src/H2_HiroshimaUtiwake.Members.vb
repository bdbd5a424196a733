''' <summary>
''' Members of H2_HiroshimaUtiwake that the code reads and sets and no file held. Their backing
''' fields are declared in H2_HiroshimaUtiwake.vb (_帳票種類, _工事費計出力項目Mode,
''' _Default帳票出力レベル, _dic工事費別出力設定).
''' </summary>
Partial Public Class H2_HiroshimaUtiwake

    ''' <summary>The kind of the breakdown. A change is remembered (_帳票種類Before, _bln帳票種類Changed) so the template is set again.</summary>
    Public Property 帳票種類 As 広島県内訳書種類
        Get
            Return _帳票種類
        End Get
        Set(value As 広島県内訳書種類)
            If value <> _帳票種類 Then
                _帳票種類Before = _帳票種類
                _bln帳票種類Changed = True
                _bln帳票TemplateSet = False
            End If
            _帳票種類 = value
        End Set
    End Property

    ''' <summary>-1 未設定, 0 工事費にする, 1 工事費計にする, 2 工事費単位個別設定 (as Get/Set広島内訳書Dic store it).</summary>
    Public Property 工事費計出力項目Mode As Integer
        Get
            Return _工事費計出力項目Mode
        End Get
        Set(value As Integer)
            _工事費計出力項目Mode = value
        End Set
    End Property

    ''' <summary>Per construction cost settings ("工事費計出力_n", "工事費合計出力_n" = "出力する"/...).</summary>
    Public Property Dic工事費別出力設定 As Dictionary(Of String, Object)
        Get
            Return _dic工事費別出力設定
        End Get
        Set(value As Dictionary(Of String, Object))
            _dic工事費別出力設定 = value
        End Set
    End Property

    ''' <summary>
    ''' Output level of the form kind, set by d (Check_Hiroshimaken帳票パターン). A value of 100 or
    ''' more holds two levels: the hundreds the direct-cost (直工) level, the rest the expense (経費)
    ''' level, e.g. 104 = 直工 1 / 経費 4; below 100 both sides use the same level.
    ''' </summary>
    Public Property Default帳票出力レベル As Integer
        Get
            Return _Default帳票出力レベル
        End Get
        Set(value As Integer)
            _Default帳票出力レベルBefore = _Default帳票出力レベル
            _Default帳票出力レベル = value
        End Set
    End Property

    ''' <summary>The level written into the template definition (直工積上レベル / 経費積上レベル) when the user set none.</summary>
    Public Function Get帳票出力レベル表示(bln経費 As Boolean) As String
        Dim intLevel As Integer = _Default帳票出力レベル
        If intLevel >= 100 Then
            intLevel = If(bln経費, intLevel Mod 100, intLevel \ 100)
        End If
        Return CStr(intLevel)
    End Function

    ''' <summary>
    ''' The special template of the breakdown (H2_Insatu.HiroshimaTemplate GetTemplateHiroshimaUtiwake, when the breakdown data
    ''' exists): the fixed identity of the new-form template as H2_Insatu.HiroshimaTemplate builds it, with the expense-line
    ''' list (経費明細情報) of the kind from the Get帳票Template経費情報_* builders.
    ''' </summary>
    Public Function Get帳票Template(kind As 広島県内訳書種類) As TemplateProperty
        _bln帳票TemplateSet = True
        Dim str経費 As String
        If Is広島市経費区分出力 Then
            str経費 = Get帳票Template経費情報_広島市()
        Else
            Select Case kind
                Case 広島県内訳書種類.農林
                    str経費 = Get帳票Template経費情報_農林()
                Case 広島県内訳書種類.治山林道
                    str経費 = Get帳票Template経費情報_治山林道()
                Case 広島県内訳書種類.電気通信
                    str経費 = Get帳票Template経費情報_土木電気通信()
                Case 広島県内訳書種類.土木災害簡略版, 広島県内訳書種類.土木災害簡略版越戸ダムあり, 広島県内訳書種類.土木災害簡略版越戸ダムなし
                    str経費 = Get帳票Template経費情報_土木災害簡略版()
                Case 広島県内訳書種類.業務委託土木
                    str経費 = Get帳票Template経費情報_業務委託土木()
                Case 広島県内訳書種類.業務委託建築営繕
                    str経費 = Get帳票Template経費情報_業務委託建築()
                Case 広島県内訳書種類.福山市土木
                    str経費 = Get帳票Template経費情報_福山市_土木()
                Case 広島県内訳書種類.福山市水道
                    str経費 = Get帳票Template経費情報_福山市_水道2020()
                Case Else
                    str経費 = Get帳票Template経費情報_土木()
            End Select
        End If
        Dim myTemplate As New TemplateProperty
        With myTemplate
            .テンプレートID = "標準0234広島新様式内訳書"
            .テンプレート名 = "広島新様式内訳書"
            .管理区分 = "標準"
            .帳票種類 = CStr(1)
            .対象表 = ""
            .出力 = "True"
            .備考 = ""
            .社内備考 = ""
            .経費明細情報 = str経費
        End With
        Return myTemplate
    End Function

End Class

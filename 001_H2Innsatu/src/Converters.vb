' WPF value converters that turn grid row data into icons, labels, tooltips and brushes.
' ImagePathConverter00/01 and 比較TextConverter00/01 take a numeric row index into the global lists
' glstU000_U040_Kijyun_00 or _01 and read that row's fields. The other converters parse the bound
' value as a parameter string through SkStringData.PrmGet. The globals gstr明細種類機能, gdicPrm and the
' two row lists are shared state and must be filled before a binding calls Convert. Each
' ConvertBack returns Nothing, so these converters serve one-way bindings only.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports H2.Innsatu.H2_insatu_Hikaku
Imports H2.Innsatu.H2_Insatu
#Region "画像変換"
''' <summary>
''' パラメータのPathをBitmapSourceに変換する
''' </summary>
Public Class ImagePathConverter00
    Implements IValueConverter
    ''' <summary>
    ''' Treats value as an index into glstU000_U040_Kijyun_00 and builds an image resource name from
    ''' that row. When the feature flag is on and the row's 明細種類 parameter is set, the name is that
    ''' value plus "32", so "X" gives "X32". Otherwise it comes from 区分: blank gives "__32px", "B"
    ''' with a カウントID starting "B3K" gives "BS_32px", and "C" gives "C_32px".
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' A non-numeric value gets the blank icon "__32px" at once, before the code indexes the
        ' global list.
        If Not IsNumeric(value) Then
            Dim localImagePath As String = "__32px"
            Dim localConverter As New ResourceManager
            Dim localImageImage As BitmapSource = localConverter.CreateBitmapSource(localImagePath)
            Return localImageImage
        End If

        Const cFILE As String = NameOf(ImagePathConverter00)
        Const cMETHOD As String = "Convert"

        Dim q明細種類 As String = ""
        Dim localProperty As New SkClasses.Common.SkStringMath.SkStringData
        ' CInt(value) must fall inside the list. Convert has no Try block, so an out-of-range
        ' index throws from here.
        Dim localPrm明細種類 As String = localProperty.PrmGet(glstU000_U040_Kijyun_00(CInt(value)).U040_M900_M_予備2, "明細種類")

        Dim localImagePrefix As String = ""

        ' IsNot Nothing comes first so that AndAlso skips Contains when the flag string has not
        ' been loaded.
        If gstr明細種類機能 IsNot Nothing AndAlso
           gstr明細種類機能.Contains("有効にする") AndAlso
           Not String.IsNullOrWhiteSpace(localPrm明細種類) Then
            ' The suffix here is only "32", not "_32px", so the resource names for 明細種類 must
            ' already carry their own separator.
            localImagePrefix = $"{localPrm明細種類}32"
        Else
            '種別が反映される。
            '何もなかった場合、空白に」置き換える。u040table OR u049table
            q明細種類 = glstU000_U040_Kijyun_00(CInt(value)).U040_A006_区分
            ' Only the comparison is trimmed. A 区分 such as " C" keeps its spaces in the name and
            ' becomes " C_32px".
            Select Case q明細種類.Trim
                Case ""
                    '内訳(B以外)の場合、空白とする
                    q明細種類 = "_"
                ' A plain "B" row without the B3K prefix keeps "B" and maps to "B_32px".
                Case "B"
                    '[B3K]でBかつB3Kの場合、施工パッケージとする
                    'A6RAK025  見積確定後に行を挿入しても行色アイコンは変更されません __BS_32px に変更
                    If glstU000_U040_Kijyun_00(CInt(value)).U040_A000_カウントID.StartsWith("B3K") Then
                        q明細種類 = "BS"
                    End If
            End Select
            localImagePrefix = $"{q明細種類}_32px"
        End If

        Dim localImagePath2 As String = localImagePrefix

        ' A new ResourceManager is created on every call, and the name built above is used as the
        ' key for the bitmap.
        Dim localConverter2 As New ResourceManager

        Dim localImageImage2 As BitmapSource = localConverter2.CreateBitmapSource(localImagePath2)

        Return localImageImage2

    End Function

    ''' <summary>
    ''' Returning Nothing means edits in the target never write back to the source.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class

Public Class ImagePathConverter01
    Implements IValueConverter
    ''' <summary>
    ''' Same logic as ImagePathConverter00 but reads glstU000_U040_Kijyun_01, so any change must be
    ''' made in both classes.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

        If Not IsNumeric(value) Then
            Dim localImagePath As String = "__32px"
            Dim localConverter As New ResourceManager
            Dim localImageImage As BitmapSource = localConverter.CreateBitmapSource(localImagePath)
            Return localImageImage
        End If
        Const cFILE As String = NameOf(ImagePathConverter01)
        Const cMETHOD As String = "Convert"

        Dim q明細種類 As String = ""
        Dim localProperty As New SkClasses.Common.SkStringMath.SkStringData
        Dim localPrm明細種類 As String = localProperty.PrmGet(glstU000_U040_Kijyun_01(CInt(value)).U040_M900_M_予備2, "明細種類")

        Dim localImagePrefix As String = ""

        If gstr明細種類機能 IsNot Nothing AndAlso
           gstr明細種類機能.Contains("有効にする") AndAlso
           Not String.IsNullOrWhiteSpace(localPrm明細種類) Then
            localImagePrefix = $"{localPrm明細種類}32"
        Else
            '種別が反映される。
            '何もなかった場合、空白に」置き換える。u040table OR u049table
            q明細種類 = glstU000_U040_Kijyun_01(CInt(value)).U040_A006_区分
            Select Case q明細種類.Trim
                Case ""
                    '内訳(B以外)の場合、空白とする
                    q明細種類 = "_"
                Case "B"
                    '[B3K]でBかつB3Kの場合、施工パッケージとする
                    'A6RAK025  見積確定後に行を挿入しても行色アイコンは変更されません __BS_32px に変更
                    If glstU000_U040_Kijyun_01(CInt(value)).U040_A000_カウントID.StartsWith("B3K") Then
                        q明細種類 = "BS"
                    End If
            End Select
            localImagePrefix = $"{q明細種類}_32px"
        End If

        Dim localImagePath2 As String = localImagePrefix

        Dim localConverter2 As New ResourceManager

        Dim localImageImage2 As BitmapSource = localConverter2.CreateBitmapSource(localImagePath2)

        Return localImageImage2

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
#End Region
#Region "選択行TEXT変換"
Public Class 選択状態Converter
    Implements IValueConverter

    ''' <summary>
    ''' Compares the Object value with True through late binding. True shows the arrow marker, and
    ''' any value that does not compare equal to True shows an empty string.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value = True Then
            Return "⇒"  '"Checked"
        Else
            Return ""  '"Unchecked"
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
#End Region
#Region "比較TEXT変換"
Public Class 比較TextConverter00
    Implements IValueConverter

    ''' <summary>
    ''' Builds a label of the form "orgCode:A011/A012" for row value of glstU000_U040_Kijyun_00. For
    ''' example, orgCode "X1" with keys "K1" and "K2" returns "X1:K1/K2". There is no numeric check
    ''' here, so a non-numeric value fails in CInt.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

        Dim localProperty As New SkClasses.Common.SkStringMath.SkStringData
        Dim localDetail As String = ""
        'ADD START 旧資材対応 2024/09/03
        Dim q比較1 As String = ""
        Dim q比較2 As String = ""
        'ADD E N D 旧資材対応 2024/09/03

        'ADD START 2023/01/10
        Dim localPrm As String

        'ADD START 旧資材対応 2024/09/03
        q比較1 = localProperty.KeywordHenkanToKey(localProperty.PrmGet(glstU000_U040_Kijyun_00(CInt(value)).U040_M032_M_予備1, "A011"))
        q比較2 = localProperty.KeywordHenkanToKey(localProperty.PrmGet(glstU000_U040_Kijyun_00(CInt(value)).U040_M032_M_予備1, "A012"))
        'ADD E N D 旧資材対応 2024/09/03

        localDetail = glstU000_U040_Kijyun_00(CInt(value)).U040_M900_M_予備2
        localPrm = localProperty.PrmGet(localDetail, "orgCode")

        Return localPrm & ":" & q比較1 & "/" & q比較2
        'ADD E N D 2023/01/10
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class

Public Class 比較TextConverter01
    Implements IValueConverter

    ''' <summary>
    ''' Mirrors 比較TextConverter00 against glstU000_U040_Kijyun_01, so keep both classes in step.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

        Dim localProperty As New SkClasses.Common.SkStringMath.SkStringData
        Dim localDetail As String = ""

        'ADD START 2023/01/10
        Dim localPrm As String

        'ADD START 旧資材対応 2024/09/03
        Dim q比較1 As String = ""
        Dim q比較2 As String = ""
        'ADD E N D 旧資材対応 2024/09/03

        'ADD START 旧資材対応 2024/09/03
        q比較1 = localProperty.KeywordHenkanToKey(localProperty.PrmGet(glstU000_U040_Kijyun_01(CInt(value)).U040_M032_M_予備1, "A011"))
        q比較2 = localProperty.KeywordHenkanToKey(localProperty.PrmGet(glstU000_U040_Kijyun_01(CInt(value)).U040_M032_M_予備1, "A012"))
        'ADD E N D 旧資材対応 2024/09/03

        localDetail = glstU000_U040_Kijyun_01(CInt(value)).U040_M900_M_予備2
        localPrm = localProperty.PrmGet(localDetail, "orgCode")

        Return localPrm & ":" & q比較1 & "/" & q比較2
        'ADD E N D 2023/01/10
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class

Public Class 比較Converter
    Implements IValueConverter

    ''' <summary>
    ''' DataGridの文字表示用　
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim localProperty As New SkClasses.Common.SkStringMath.SkStringData

        '-------------------------------------------------------
        '比較文字を取得
        '比較項目は均一にマスタ優先で管理するT500_汎用マスタ参照
        '-------------------------------------------------------
        Dim localText As String = ""
        Dim localItem As String()
        If gdicPrm.ContainsKey("チェック_比較項目") Then
            localItem = Split(gdicPrm("チェック_比較項目"), ",")
        Else
            Return localText
        End If

        For Each itm In localItem
            ' Exit For stops after the first hit, so several flagged 比較_ fields still add only one
            ' "X".
            If localProperty.PrmGet(value.ToString, "比較_" & itm).Contains("×") Then
                localText &= "X"
                Exit For
            End If
        Next

        For Each itm In localItem
            ' Only the part before the first ":" must equal "×" exactly. A field such as "×1:..."
            ' does not match here, even though it would pass the Contains test above.
            If Split(localProperty.PrmGet(value.ToString, itm), ":")(0) = "×" Then
                ' The item named "比較" adds another bare "X" instead of "_比較". With both loops
                ' hitting, the text can start with "XX".
                If itm = "比較" Then
                    localText &= "X"
                Else
                    localText &= "_" & itm
                End If

            End If
        Next

        Return localText

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class

Public Class 比較ツールチップConverter
    Implements IValueConverter

    ''' <summary>
    ''' Same two passes as 比較Converter, but each flagged item also carries its full field value for
    ''' the tooltip. Any exception, such as a Nothing value, returns Nothing instead of text.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Try
            Dim localProperty As New SkClasses.Common.SkStringMath.SkStringData

            '-------------------------------------------------------
            '比較文字を取得
            '比較項目は均一にマスタ優先で管理するT500_汎用マスタ参照
            '-------------------------------------------------------
            Dim localText As String = ""
            Dim localItem As String()
            If gdicPrm.ContainsKey("チェック_比較項目") Then
                localItem = Split(gdicPrm("チェック_比較項目"), ",")
            Else
                Return localText
            End If

            For Each itm In localItem
                If localProperty.PrmGet(value.ToString, "比較_" & itm).Contains("×") Then
                    localText &= "X"
                    Exit For
                End If
            Next

            For Each itm In localItem
                If Split(localProperty.PrmGet(value.ToString, itm), ":")(0) = "×" Then
                    If itm = "比較" Then
                        localText &= "X"
                    Else
                        ' For example, item 単価 with the value "×:100" appends "_単価=×:100".
                        localText &= "_" & itm & "=" & localProperty.PrmGet(value.ToString, itm)
                    End If

                End If
            Next

            Return localText

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
#End Region

Public Class MyConverter_KubunImage
    Implements IValueConverter
    ''' <summary>
    ''' Maps the bound parameter string to a category label. A nonblank 明細種類 overrides アイコン. The
    ''' checks use Contains in a fixed order and the first match wins, so reordering them changes
    ''' the results.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim localProperty = New SkClasses.Common.SkStringMath.SkStringData

        Dim localKbn = localProperty.PrmGet(value, "アイコン")
        Dim localType = localProperty.PrmGet(value, "明細種類")
        '明細種類に値がある場合は優先利用
        If Not String.IsNullOrWhiteSpace(localType) Then
            localKbn = localType
        End If

        ' A Nothing key returns the literal "Blanks". This is a different result from the "空白"
        ' returned further down.
        If localKbn IsNot Nothing Then
            If localKbn.ToString.Contains("A_") Then
                Return "内訳表"
            ElseIf localKbn.ToString.Contains("B_") Then
                Return "標準単価表"
            ElseIf localKbn.ToString.Contains("BS_") Then
                Return "施工P"
            ElseIf localKbn.ToString.Contains("C_") Then
                Return "特別単価表"
            ElseIf localKbn.ToString.Contains("D_") Then
                Return "標準基礎単価"
            ElseIf localKbn.ToString.Contains("E_") Then
                Return "特殊基礎単価"
            ElseIf localKbn.ToString.Contains("H_") Then
                Return "標準損料単価"
            ElseIf localKbn.ToString.Contains("I_") Then
                Return "特殊損料単価"
            ElseIf localKbn.ToString.Contains("J_") Then
                Return "機械運転単価表"
            ElseIf localKbn.ToString.Contains("W_") Then
                Return "メモ"
            Else
                ' This test looks at the whole value, not the key. An unmatched key in a value
                ' containing "__" shows "空白", and otherwise the raw key is returned.
                If value.ToString.Contains("__") Then
                    Return "空白"
                Else
                    Return localKbn
                End If

            End If
        Else
            Return "Blanks"
        End If
    End Function
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
#Region "基本情報"
'基本情報 経費行の文字色変更
Public Class Cnv基本情報_経費行文字色
    Implements IValueConverter
    ''' <summary>
    ''' Expects "a,b" and compares the first two comma fields after trimming. "100, 100" gives a
    ''' black brush and "100,120" gives a red one. Fields after the second are ignored.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Try
            Dim localData As String = value.ToString
            If Split(localData, ",").Count > 1 Then
                If Not Split(localData, ",")(0).Trim = Split(localData, ",")(1).Trim Then
                    Dim q文字色 As New SolidColorBrush(Colors.Red)
                    Return q文字色
                Else
                    Dim q文字色 As New SolidColorBrush(Colors.Black)
                    Return q文字色
                End If

            Else
                ' A value with no comma returns Nothing, and so does a Nothing value, which fails
                ' in ToString and is caught below.
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
#End Region

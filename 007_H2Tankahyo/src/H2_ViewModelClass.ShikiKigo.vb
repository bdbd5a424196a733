' Turns a semicolon-separated formula string into WPF text that is added to a caller's StackPanel,
' and at the same time builds a plain-text copy of the formula under the "式" key of a shared
' dictionary. MakeShikiKigo walks the segments: fraction segments go to MakeShikiBunsu, which
' stacks numerator, bar and denominator, and every other segment becomes a single vertical stack.
' Both routes style their parts through MakeShikiTxbStyle and MakeShikistpStyle. Chikan_Jiko is
' separate: it checks the selected estimate row before handing replacement work to
' Chikan_Jiko_Sub.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports H2.Kihon.H2_KihonClass
Imports H2.Kiniri.H2KiniriClass
Imports H2.Sekisan.H2SekisanClass
Imports H2.Select.H2SelectClass
Imports H2.Tankahyo.H2TankahyoClass
Imports H2Classes.Common.SQL
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Protection
Imports SkClasses.WPF.Gakusyu
Imports H2Classes.Common.SkFunc

''' <summary>
''' H2.Tankahyo の ViewModel構造体
''' Modelの型とViewの型をプロパティにもつ
''' </summary>
Partial Public Class H2_ViewModelClass

#Region "H2.Tankahyo  Logic最小単位のとき。"

    ''' <summary>
    ''' 式記号に対する変換処理
    ''' </summary>
    Private Sub MakeShikiKigo(ByVal stp As StackPanel, ByVal strKigo As String, ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String))
        Try

            ' Each ";"-delimited segment becomes one child of stp, in input order, so the drawn
            ' formula reads left to right as written.
            Dim arrString() = Split(strKigo, ";")

            For Each strArray As String In arrString
                ' Only segments longer than two characters are tested for the 分数 prefix, so
                ' Substring(0, 2) cannot run past the end. A bare "分数" is drawn as an ordinary
                ' symbol.
                If Len(strArray) > 2 Then
                    If strArray.Substring(0, 2) = "分数" Then
                        Dim strBunsu As String = skData.skReplace(strArray, "分数", "")
                        ' The text after the prefix must contain "÷". Without it, index 1 throws,
                        ' the Catch below ends the whole loop, and no later segment is drawn.
                        MakeShikiBunsu(stp, Split(strBunsu, "÷")(0), Split(strBunsu, "÷")(1), dicShiki_Hosei_Moji)
                        Continue For
                    End If
                End If


                Dim strWk As String = skData.skReplace(strArray, "記号", "")
                ' The dictionary must already hold a "式" key or += throws. The text is appended
                ' before the カンマ replacement, so the record keeps the word while the display shows
                ' ",".
                dicShiki_Hosei_Moji("式") += strWk
                strWk = skData.skReplace(strWk, "カンマ", ",")

                Dim stpWk As New StackPanel
                Dim txbT As New TextBlock
                Dim txb As New TextBlock
                MakeShikiTxbStyle(txb, strWk)
                MakeShikistpStyle(stpWk, "V")
                ' An empty 10-unit-high TextBlock sits above the symbol and pushes it down inside
                ' its vertical stack.
                txbT.Height = 10
                stpWk.Children.Add(txbT)
                stpWk.Children.Add(txb)
                stp.Children.Add(stpWk)
            Next

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    Private Sub MakeShikiBunsu(ByRef stp As StackPanel, ByVal strBunshi As String, ByVal strBunbo As String, ByVal dicShiki_Hosei_Moji As Dictionary(Of String, String))
        Try
            Dim stpWk As New StackPanel
            Dim txbUe As New TextBlock
            Dim bd1 As New Border
            Dim txbSita As New TextBlock
            MakeShikiTxbStyle(txbUe, strBunshi)
            bd1.BorderThickness = New Thickness(1)
            bd1.Background = New SolidColorBrush(Colors.Black)
            ' The bar is 7 units per character of the longer part. For example, "12" over "345"
            ' gives 3 * 7 = 21.
            If Len(strBunbo) > Len(strBunshi) Then
                bd1.Width = Len(strBunbo) * 7
            Else
                bd1.Width = Len(strBunshi) * 7
            End If
            bd1.Height = 3
            MakeShikiTxbStyle(txbSita, strBunbo)
            MakeShikistpStyle(stpWk, "V")
            stpWk.Children.Add(txbUe)
            stpWk.Children.Add(bd1)
            stpWk.Children.Add(txbSita)
            stp.Children.Add(stpWk)
            ' The dictionary is passed ByVal, but it is a reference type, so this append reaches
            ' the caller's "式" entry. The fraction is recorded as "(numerator÷denominator)".
            dicShiki_Hosei_Moji("式") += "(" + txbUe.Text + "÷" + txbSita.Text + ")"
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    Private Sub MakeShikiTxbStyle(ByRef txb As TextBlock, ByVal strMoji As String)
        Try
            txb.TextAlignment = TextAlignment.Center
            txb.TextAlignment = TextAlignment.Center
            txb.VerticalAlignment = VerticalAlignment.Stretch
            txb.FontSize = 11
            txb.Text = strMoji
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    ''' <summary>
    ''' obj is typed Object, so Orientation is set through late binding. Any object without that
    ''' property fails and is logged.
    ''' </summary>
    Private Sub MakeShikistpStyle(ByRef obj As Object, ByVal strOri As String)
        Try
            Select Case LCase(strOri)
                Case LCase("H")
                    obj.Orientation = Orientation.Horizontal
                Case LCase("V")
                    obj.Orientation = Orientation.Vertical
                Case Else
                    ' "H" and "V" match regardless of case. Any other value reaches Stop, which
                    ' breaks into an attached debugger.
                    Stop
            End Select
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' 見積書 項目単価 置換 
    ''' 答え合わせで使用する項目を解析する
    ''' </summary>
    Public Function Chikan_Jiko(lstTankahyoMeisai As List(Of Tankahyou_Meisai), lstJyoken As List(Of JyokenClass), intMeisaiGyo As Integer, TabControl1_selectedIndex As Integer,
                                lstKisoTanka As List(Of KisoTanka), ByRef resultMode As String, dic設定 As Dictionary(Of String, Object), lstJyokenMeisai As List(Of Jyoken_Meisai),
                                Optional strShiteiCode As String = "", Optional strShiteiA004 As String = "", Optional strMode As String = "",
                                Optional strタイトル As String = ""
                                ) As Boolean
        Try
            Dim skData As New SkStringData

            ' -1 means no detail row is selected. The user is told, and False is returned before
            ' the list is indexed.
            If intMeisaiGyo = -1 Then
                MessageBox.Show("置換する明細が選択されていません。行を選択して再度実行してください。")
                Return False
            End If

            ' A row whose M900 "SPkubun" value is longer than two characters is rejected as a
            ' sundry-cost line whose unit price cannot be changed.
            If Len(skData.PrmGet(lstTankahyoMeisai(intMeisaiGyo).M900, "SPkubun")) > 2 Then
                MessageBox.Show("諸雑費などの単価は変更できません")
                Return False
            End If

            Chikan_Jiko_Sub(intMeisaiGyo, lstTankahyoMeisai, lstJyoken, lstKisoTanka, resultMode, dic設定, lstJyokenMeisai, strShiteiCode, strShiteiA004, strMode, strタイトル)

            Return True
        Catch ex As Exception
            ' On any failure resultMode is cleared, so the caller cannot act on a partly set mode,
            ' and False is returned after the message.
            resultMode = ""
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("Chikan_Jiko に失敗しました " & vbCrLf & ex.Message)
            Return False
        End Try
    End Function

#End Region


End Class

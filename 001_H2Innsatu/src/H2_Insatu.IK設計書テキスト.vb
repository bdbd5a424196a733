' Writes the current design document's full-sheet item list to a tab-separated check file,
' IK_比較チェック.txt, in the Work folder, then closes the print window. It loads the design and work
' data sets, reads the print parameter dictionaries, resolves the pattern ID, and fills the shared
' lists through SekeisyoYomikomi and ZenhyoJyunbi. It then looks up auxiliary method names and
' writes one line per item. Any exception is logged and yields False.
Imports H2Classes.Model
Imports H2Classes.ViewModel

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

    Public Function kaishi_IK_設計書テキスト() As Boolean
        Dim event_str As String = ""

        Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)

        Dim skfileclass As New SkClasses.Common.SkFile.SkFile

        ' Returns False at once when _dic定数 has no entries; nothing is loaded or written.
        If _dic定数.Count = 0 Then Return False

        Try
            Dim dic As New SkClasses.Common.Dictionary
            Dim skStringData As New SkClasses.Common.SkStringMath.SkStringData

            ' 公土研 is set to "false" before DicPrmRead receives _dic定数.
            dic.ValueSet(_dic定数, "公土研", "false")

            Dim intSekeisyoNo As Integer = Me._intSekeisyoNo '再読込の場合からでもここは最新が入っている


            Dim fp_Sekkeisyo = Global_Variable.CS_Sekkeisyo
            Dim fp_Hyoujyun = Global_Variable.CS_Hyoujyun
            Dim fp_User = Global_Variable.CS_User
            Dim fp_Sagyo = Global_Variable.CS_Sagyo


            Dim dman_Sekkeisyo As New DataManager_Sekkeisyo(fp_Sekkeisyo)
            Dim dman_Sagyo As New DataManager_Sagyo(fp_Sagyo)
            Dim dman_Hyoujyun As New DataManager_Hyoujyun(fp_Hyoujyun)
            Dim dman_User As New DataManager_User(fp_User)
            Dim dic設定 = New Dictionary(Of String, Object)

            ' event_str is still empty here, so the parameter key passed below is plain 印刷.
            If event_str <> "" Then event_str = "_" & event_str

            ' A failed read only shows a message, and processing continues with whatever the data
            ' sets hold.
            If _H2_Insatu_ViewModel1.Read_Sekeisyo("印刷_起動", intSekeisyoNo, dman_Sekkeisyo, dman_Sagyo, Global_Variable.Sekkeisyo_Data, _dsSekkeisyo, _dsSagyo) = False Then
                System.Windows.MessageBox.Show("設計書データの読み込み(Fill)に失敗しました。")
            End If

            If _ViewModel_Innsatu1.DicPrmRead("印刷" & event_str, _dic帳票, _dicコード付替, _dicコード付替org, _dic設定値, _dic定数, dic設定, _intSekeisyoNo, _dsSekkeisyo, _dsSagyo, _dsHyoujyun, _dsUser, Global_Variable.Sekkeisyo_Data, _strM015) = False Then
                System.Windows.MessageBox.Show("dic帳票 dicコード付替 dic設定値の読込に失敗しました")
            End If

            If _dic定数.ContainsKey("パターンID") Then _パターンID = _dic定数("パターンID")
            If _dic定数.ContainsKey("パターン名") Then _パターン名 = _dic定数("パターン名")

            ' Falls back to the first key of _dic帳票 and records it in _dic定数; an empty _dic帳票
            ' makes Keys(0) throw, so the Catch returns False.
            If _パターンID Is Nothing Then
                _パターンID = _dic帳票.Keys(0)
                _dic定数.Add("パターンID", _パターンID)
            End If

            '↓帳票に渡すデータの読み込み
            SekeisyoYomikomi(_intSekeisyoNo, _intSekisanNo, _recU030_Kijyun, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, _dsSekkeisyo, _dsSagyo, _dic定数, _dic帳票, _パターンID, _dicL002_L003)

            ' ZenhyoJyunbi fills _lstZenhyoList, which the output loop below walks.
            ZenhyoJyunbi(False, _lstZenhyoList, _lstU000_U040_Kijyun, "", _dicItiranAll)

            '補助工法
            Dim viewmodel_innsatu As New Innsatu_ViewModel
            Dim dic補助工法名 As New Dictionary(Of String, String)
            ' dic補助工法名 is filled from the first base record's keys and later looked up by each
            ' item's ID. With no base records it stays empty, and every 補助工法 column is blank.
            If IsNothing(_lstU000_U040_Kijyun) = False AndAlso _lstU000_U040_Kijyun.Count > 0 Then
                Dim L000 As Integer = _lstU000_U040_Kijyun(0).U000_L000_設計書No
                Dim L001 As Integer = _lstU000_U040_Kijyun(0).U000_L001_設計書階層積算No
                Dim L002 As Integer = _lstU000_U040_Kijyun(0).U000_L002_設計書階層カウントNo

                Dim 枝番_MODEL As Decimal = 0
                Dim modelNo_totalHyouji As Integer = 30000

                viewmodel_innsatu.Get_Rec042(L000, L001, modelNo_totalHyouji, "", "", "", "", 枝番_MODEL, 0, "", "", _dsSekkeisyo, _dsSagyo, dic補助工法名)
            End If

            Dim skfile As New SkClasses.Common.SkFile.SkFile
            Dim fol_Work As String = IO.Path.Combine(New ViewModel_Path().getOEM_Registry_Name_Folder(Global_Variable.Program_Kubu), "Work")
            Dim file As String = IO.Path.Combine(fol_Work & "\IK_比較チェック.txt")
            ' Deleting the old file first matters because the loop only appends.
            If IO.File.Exists(file) Then IO.File.Delete(file)
            For Each z In _lstZenhyoList
                Dim 名称 As String = z.名称
                Dim 規格 As String = z.規格
                Dim 単位 As String = z.単位
                Dim 行番号 As Integer = z.行番号
                Dim strA001 As String = z.strA001
                Dim 明細種別 As String = z.明細種別
                Dim 階層番号 As Integer = 0
                ' A non-numeric level shows a message but still writes the line, with 階層番号 left at
                ' 0.
                If IsNumeric(z.レベル) = False Then
                    System.Windows.MessageBox.Show("レベルが不正です->" & z.レベル)
                Else
                    階層番号 = z.レベル
                End If

                Dim 補助工法 As String = ""
                If dic補助工法名.ContainsKey(z.ID) Then 補助工法 = dic補助工法名(z.ID)

                ' For example, an item with code A1, level 2 and no auxiliary method gives
                ' "コード=A1", tab, …, "階層番号=2", …, "補助工法=" followed by CRLF.
                Dim text As String = "コード=" & strA001 & vbTab & "明細区分=" & 明細種別 & vbTab & "行番号=" & 行番号 & vbTab & "階層番号=" & 階層番号 & vbTab & "名称=" & 名称 & vbTab & "規格=" & 規格 & vbTab & "単位=" & 単位 & vbTab & "補助工法=" & 補助工法 & vbCrLf
                skfile.Textfile_Append(file, text)
            Next

            Me.Ribbon.IsMinimized = False
            Me.Close()
            Return True
        Catch ex As Exception

            ' The same message goes to both the event log and the file log before returning False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)

            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' The parameterless overload delegates to kaishi with an empty string.
    ''' </summary>
    Public Function kaishi() As Boolean
        Return kaishi("")
    End Function
End Class

' Moves pattern definitions between text files and a caller-owned dictionary, and writes single
' values into record fields. PaternHozon serializes one pattern entry to a file picked in a save
' dialog, then passes each template sub-entry to TemplateRead_fromField_toFile. PaternYomikomi
' deserializes picked files back into the dictionary and passes each template sub-entry to
' TemplateSave_toField_FromFile. Both dialogs open in the folder of the Data Source in
' Global_Variable.CS_User and return the chosen folder through strInitialDirectory. Errors are
' logged to myEventlog and myFilelog and turn into a False result.
Imports System.ComponentModel
Imports System.IO
Imports H2.Kihon
Imports H2Classes.Model
Imports SkClasses.Common
Imports skClasses.WPF.Gakusyu

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged, IDisposable

#Region "定義"
#End Region

#Region "Function"
    ''' <summary>
    ''' Stores strAtai into field strFiledMei of record intRecNo, choosing the handling by the
    ''' column's data type. dsObj is late-bound: it needs a Columns collection and an indexer by
    ''' record number. Each branch writes only when the new value differs, so an unchanged value
    ''' leaves the field untouched.
    ''' </summary>
    Public Function Field_Update(ByRef strAtai As String, ByVal strFiledMei As String, ByRef dsObj As Object, ByVal intRecNo As Integer) As Boolean

        Dim objStringData As SkStringMath.SkStringData
        Dim objStringMath As SkStringMath.SkStringMath
        Dim csGenericType As String

        Try
            csGenericType = ""

            objStringData = New SkStringMath.SkStringData
            objStringMath = New SkStringMath.SkStringMath

            ' The type name is lowered and its "system." prefix removed, so System.Int32 reaches
            ' the Select Case as "int32".
            csGenericType = Replace(LCase(dsObj.Columns(strFiledMei).DataType.ToString), LCase("system."), "")


            Select Case LCase(csGenericType)
                Case LCase("datetime")
                    ' Only D010_事業年度 gets this rewrite, and only when the text is not already a
                    ' date. With 年度 replaced by /04/01, an input of 2020年度 reads 2020/04/01, the
                    ' first day of that fiscal year.
                    If strFiledMei = "D010_事業年度" Then
                        If Not IsDate(strAtai) Then
                            If IsDate(objStringData.skReplace(strAtai, "年度", "年04月01日")) = True OrElse IsDate(objStringData.skReplace(strAtai, "令和元年度", "2019年04月01日")) = True Then
                                ' StrConv with vbNarrow turns full-width characters half-width
                                ' before each replacement, so full-width digits also match.
                                strAtai = objStringData.skReplace(StrConv(strAtai, vbNarrow), "令和元年度", "2019/04/01")
                                strAtai = objStringData.skReplace(StrConv(strAtai, vbNarrow), "令和1年度", "2019/04/02")
                                strAtai = objStringData.skReplace(StrConv(strAtai, vbNarrow), "平成31年度", "2019/04/10")
                                strAtai = objStringData.skReplace(StrConv(strAtai, vbNarrow), "年度", "/04/01")

                                ' The same mappings are repeated for era text without the 年度
                                ' suffix.
                                strAtai = objStringData.skReplace(StrConv(strAtai, vbNarrow), "令和元年", "2019/04/01")
                                strAtai = objStringData.skReplace(StrConv(strAtai, vbNarrow), "令和1年", "2019/04/02")
                                strAtai = objStringData.skReplace(StrConv(strAtai, vbNarrow), "平成31年", "2019/04/10")
                                strAtai = objStringData.skReplace(StrConv(strAtai, vbNarrow), "年", "/04/01")
                            End If
                        End If
                    End If
                    ' Every datetime column, not only D010_事業年度, passes through Windows和暦_西暦対応
                    ' before the IsDate test.
                    strAtai = objStringMath.Windows和暦_西暦対応("", strAtai)

                    ' Text that is still not a date, including an empty string, clears the field
                    ' to DBNull.
                    If Not IsDate(strAtai) Then
                        If Not IsDBNull(dsObj(intRecNo)(strFiledMei)) Then
                            dsObj(intRecNo)(strFiledMei) = System.DBNull.Value
                        End If
                    Else
                        If IsDBNull(dsObj(intRecNo)(strFiledMei)) OrElse dsObj(intRecNo)(strFiledMei) <> CDate(strAtai) Then
                            dsObj(intRecNo)(strFiledMei) = CDate(strAtai)
                        End If
                    End If
                Case LCase("integer"), LCase("int32"), LCase("decimal"), LCase("double"), LCase("single")
                    If Not IsNumeric(strAtai) Then
                        If Not IsDBNull(dsObj(intRecNo)(strFiledMei)) Then
                            dsObj(intRecNo)(strFiledMei) = System.DBNull.Value
                        End If

                    Else
                        ' Numbers are compared as text, so an input of "1.0" against a stored 1
                        ' counts as a change and is written again.
                        If IsDBNull(dsObj(intRecNo)(strFiledMei)) OrElse dsObj(intRecNo)(strFiledMei).ToString <> strAtai Then
                            dsObj(intRecNo)(strFiledMei) = strAtai
                        End If
                    End If

                Case LCase("string")
                    ' Only Nothing clears a string field; an empty string is stored as an empty
                    ' string.
                    If strAtai Is Nothing Then
                        If Not IsDBNull(dsObj(intRecNo)(strFiledMei)) Then
                            dsObj(intRecNo)(strFiledMei) = System.DBNull.Value
                        End If

                    Else
                        If IsDBNull(dsObj(intRecNo)(strFiledMei)) OrElse dsObj(intRecNo)(strFiledMei) <> strAtai Then
                            dsObj(intRecNo)(strFiledMei) = strAtai
                        End If
                    End If
                ' An unhandled column type shows a message, yet the function still returns True.
                Case Else
                    MessageBox.Show("予期しない型です⇒ " & csGenericType)
            End Select

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' dic帳票_コード付替 is updated in place. blnCancel is reset to False and set to True only on the
    ''' path that returns True.
    ''' </summary>
    Public Function PaternYomikomi(ByRef strInitialDirectory As String, ByVal strパターン名 As String, ByVal strKakucyoshi As String, ByRef dic帳票_コード付替 As Dictionary(Of String, Object), ByRef blnCancel As Boolean) As Boolean
        Dim dcou As SkClasses.Common.Dictionary
        Dim dic As Dictionary(Of String, Object)

        Dim csShiori As String
        Dim csFolder As String
        Dim obVM As Innsatu_ViewModel
        Dim odlg As Microsoft.Win32.OpenFileDialog

        Try
            obVM = New Innsatu_ViewModel
            blnCancel = False
            dcou = New SkClasses.Common.Dictionary
            dic = New Dictionary(Of String, Object)

            csShiori = ""
            ' The Data Source parameter is taken from the connection string after its double
            ' quotes are removed, and its directory becomes the starting folder.
            csFolder = System.IO.Path.GetDirectoryName(New SkClasses.Common.SkStringMath.SkStringData().PrmGet(Replace(Global_Variable.CS_User, Chr(34), ""), "Data Source", ";"))

            odlg = New Microsoft.Win32.OpenFileDialog
            odlg.Filter = strパターン名 & "ファイル(*." & strKakucyoshi & ")|*." & strKakucyoshi & "|すべてのファイル(*.*)|*.*"
            odlg.InitialDirectory = csFolder
            odlg.Title = strパターン名 & "ファイルを選択指定してください。複数ファイルの選択が可能です。"
            odlg.Multiselect = True

            odlg.RestoreDirectory = True

            If odlg.ShowDialog.Value Then
                ' Removing the bare file name from the full path of the first selected file leaves
                ' its folder, returned through strInitialDirectory.
                strInitialDirectory = Replace(odlg.FileName, odlg.SafeFileName, "")

                For Each funcName As String In odlg.FileNames
                    '．テキストファイルを開く
                    Dim ins As New System.IO.StreamReader(funcName)

                    '．１行読み込み
                    csShiori = ins.ReadLine '.1行読み込み
                    '．ファイルを閉じる
                    ins.Close()
                    ' Only the first line of each file is restored. A failed restore stops the
                    ' loop, but files handled before it keep their effect on dic帳票_コード付替.
                    If dcou.dicserializeReverce(0, dic, csShiori) = False Then
                        MessageBox.Show("ファイルから読み込んだ文字列の復元に失敗しました")
                        Return False
                    Else
                        For Each key As String In dic.Keys
                            ' Each restored key is copied into the caller's dictionary through
                            ' ValueSet before its template sub-entries are applied.
                            dcou.ValueSet(dic帳票_コード付替, key, dic.Item(key))
                            For Each siori As Object In dic.Item(key)
                                ' Only entries whose Value is itself a Dictionary(Of String,
                                ' Object) are treated as templates; each is passed with its own
                                ' 分類1 and テンプレートID and wrapped under the key 定義.
                                If (TypeOf siori.Value Is Dictionary(Of String, Object)) Then
                                    '保存データをスキャンクラスに反映する。
                                    TemplateSave_toField_FromFile(strInitialDirectory, CStr(siori.Value("分類1")), key, CStr(siori.Value("テンプレートID")), New Dictionary(Of String, Object) From {{"定義", siori.Value}})
                                End If
                            Next
                        Next
                    End If
                Next
            End If
            ' Reached both after loading and when the dialog is dismissed.
            blnCancel = True

            Return True
        Catch ex As Exception
            'イベントログに記録
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            'ファイルに記録
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        Finally

        End Try
    End Function
#End Region
#Region "Funciton"
    ''' <summary>
    ''' Writes the entry for strパターンID from dic帳票定義_コード付替. A missing ID makes the Item lookup throw,
    ''' which the Catch turns into False.
    ''' </summary>
    Public Function PaternHozon(ByRef strInitialDirectory As String, ByVal strTeigimei As String, ByVal strパターンID As String, ByVal strパターン名 As String, ByVal strKakucyoshi As String, ByRef dic帳票定義_コード付替 As Dictionary(Of String, Object)) As Boolean

        Dim dcou As SkClasses.Common.Dictionary
        Dim dcopit As Dictionary(Of String, Object)
        Dim csShiori As String
        Dim csFolder As String
        Dim obVM As Innsatu_ViewModel
        Dim sdlg As Microsoft.Win32.SaveFileDialog

        Try
            obVM = New Innsatu_ViewModel

            dcou = New SkClasses.Common.Dictionary()
            dcopit = New Dictionary(Of String, Object)

            csShiori = ""
            ' The entry is copied into a new one-key dictionary so that only this pattern is
            ' serialized.
            dcou.ValueSet(dcopit, strパターンID, dic帳票定義_コード付替.Item(strパターンID))
            ' A failed serialization is reported, and the save stops there.
            If dcou.dicserialize(0, dcopit, csShiori) = False Then
                MessageBox.Show(strTeigimei & "データのシリアライズに失敗しました")
                Return False
            End If
            csFolder = System.IO.Path.GetDirectoryName(New SkClasses.Common.SkStringMath.SkStringData().PrmGet(Replace(Global_Variable.CS_User, Chr(34), ""), "Data Source", ";"))

            'ファイルへ書き込み
            '[ファイル保存]ダイアログを表示するインスタンスを生成
            sdlg = New Microsoft.Win32.SaveFileDialog

            sdlg.Filter = strTeigimei & "ファイル(*." & strKakucyoshi & ")|*." & strKakucyoshi & "|すべてのファイル(*.*)|*.*"
            sdlg.InitialDirectory = csFolder                'フォルダダイアログの初期フォルダを指定
            sdlg.RestoreDirectory = True

            'ダイアログタイトル変更
            sdlg.Title = "保存先を指定して保存してください。"
            ' The proposed file name joins the pattern ID and pattern name with an underscore, for
            ' example 001_Sample.
            sdlg.FileName = strパターンID & "_" & strパターン名


            If sdlg.ShowDialog.Value Then
                strInitialDirectory = Replace(sdlg.FileName, sdlg.SafeFileName, "")
                ' The whole serialized text is written, but PaternYomikomi reads back only the
                ' first line, so the round trip holds only while csShiori has no line breaks.
                Dim sw As New System.IO.StreamWriter(sdlg.FileName)

                sw.Write(csShiori)
                sw.Close()

                ' Here the pattern's own 分類1 is used for every template, while loading passes each
                ' template's own 分類1.
                Dim bunrui1 As String = dic帳票定義_コード付替(strパターンID)("分類1")

                Dim csINIFolder As String = strInitialDirectory
                Dim csreturn As String = ""
                ' Template sub-entries are recognised the same way as in PaternYomikomi: by a
                ' value of type Dictionary(Of String, Object).
                For Each siori As Object In dic帳票定義_コード付替(strパターンID)
                    If (TypeOf siori.value Is Dictionary(Of String, Object)) Then
                        'テンプレートから、ファイルに書き込む。
                        TemplateRead_fromField_toFile(csINIFolder, csreturn, bunrui1, strパターンID, siori.value("テンプレートID"), "最小ページ")
                    End If
                Next
            End If

            ' Also returned when the save dialog is dismissed and nothing was written.
            Return True
        Catch ex As Exception
            'イベントログに記録
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            'ファイルに記録
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        Finally

        End Try
    End Function
#End Region

End Class

''' <summary>
''' Holds the list of pdfFile entries offered for selection and converts between that list and
''' comma-separated path strings. Incoming strings pass through GetFilePathSplit, which puts back
''' commas that belong inside file names. The string constructor or AddFilePaths then turns each
''' piece into a pdfFile and appends it to the observable collection. A separate list tracks the
''' entries of the "ｺﾌﾞﾘｽ" group, and GetFilePaths reads it back when the group's Bunrui filter
''' disagrees with it. Replacing ListFilePaths drops that tracked list, and ListFilesRefresh
''' re-raises the change notification.
''' </summary>
Public Class Select_ViewModel_Files : Implements System.ComponentModel.INotifyPropertyChanged

    Private _FilePaths As System.Collections.ObjectModel.ObservableCollection(Of pdfFile)
    ''' <summary>
    ''' Entries added under the "ｺﾌﾞﾘｽ" group. AddFilePaths builds it lazily, and the setter and
    ''' constructors reset it to Nothing; GetFilePaths ignores it when it is Nothing or empty.
    ''' </summary>
    Private _lstCobrisFile As List(Of pdfFile) = Nothing

    'PropertyChanged
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged


    'プロパティ
    ''' <summary>ListFilePaths</summary>
    Public Property ListFilePaths As System.Collections.ObjectModel.ObservableCollection(Of pdfFile)
        Get
            Return _FilePaths
        End Get
        Set(ByVal value As System.Collections.ObjectModel.ObservableCollection(Of pdfFile))
            ' Replacing the collection also resets the tracked "ｺﾌﾞﾘｽ" files.
            _FilePaths = value
            _lstCobrisFile = Nothing
            'RaiseEvent実行
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ListFilePaths"))
        End Set
    End Property


    Public Sub New()
        _lstCobrisFile = Nothing
        Me._lstCobrisFile = Nothing

    End Sub

    ''' <summary>
    ''' Entries created here keep Bunrui as Nothing, so the parameterless GetFilePaths returns all
    ''' of them; a Nothing or empty argument leaves the collection Nothing.
    ''' </summary>
    Public Sub New(strFilePaths As String)
        'Arg1を、Listへ分割格納する。
        Me._lstCobrisFile = Nothing
        If (String.IsNullOrEmpty(strFilePaths) = False) Then
            If (Me._FilePaths Is Nothing) Then
                Me._FilePaths = New ObjectModel.ObservableCollection(Of pdfFile)
            End If
            For Each objCurrent As String In Me.GetFilePathSplit(strFilePaths)
                Me._FilePaths.Add(New pdfFile(objCurrent))
            Next
        End If

        _lstCobrisFile = Nothing
    End Sub


    ''' <summary>
    ''' Splits on every comma, then rejoins pieces that do not end a path. Example:
    ''' "C:\a,b.pdf,D:\c.xlsx" builds "C:\a,b.pdf|D:\c.xlsx" and returns the two paths "C:\a,b.pdf"
    ''' and "D:\c.xlsx".
    ''' </summary>
    Public Function GetFilePathSplit(strFilePaths As String) As String()
        Try
            'Arg1を、Listへ分割格納する。
            Dim lngIDX As Integer

            '2022.10.15 1段目のファイル名に「,」が含まれるときの対応
            Dim lngCnt As String = ""
            Dim blnCnt As Boolean
            Dim arrFilePath As String()
            arrFilePath = strFilePaths.Split(CChar(","))

            For lngIDX = 0 To arrFilePath.Length - 1
                blnCnt = False
                ' Empty pieces from doubled, leading or trailing commas are dropped with no
                ' separator, so they vanish from the result.
                If String.IsNullOrEmpty(arrFilePath(lngIDX)) Then
                    Continue For
                End If
                Dim strExt As String = System.IO.Path.GetExtension(arrFilePath(lngIDX))
                If (strExt IsNot Nothing) Then
                    If Not String.IsNullOrWhiteSpace(strExt) Then
                        Select Case strExt.ToLower
                            ' A listed extension marks the end of one path, so "|" is appended as
                            ' a split point.
                            Case ".pdf", ".xls", ".xlsx", ".xlsm", ".csv"

                                blnCnt = True

                            Case Else

                                ' Any other extension ends a path only if the next piece starts a
                                ' new one, either with a drive letter and colon or with a UNC
                                ' prefix.
                                If lngIDX < arrFilePath.Length - 1 Then
                                    Dim strPrePath As String = arrFilePath(lngIDX + 1)
                                    If strPrePath Like "[A-Z]:*" Then
                                        blnCnt = True
                                    ElseIf strPrePath.StartsWith("\\") Then
                                        blnCnt = True
                                    End If

                                End If

                        End Select
                    End If

                End If

                ' The last piece is appended without any separator, whatever its extension.
                If lngIDX = arrFilePath.Length - 1 Then
                    lngCnt += arrFilePath(lngIDX)

                ElseIf blnCnt Then
                    lngCnt = lngCnt & arrFilePath(lngIDX) & "|"

                Else
                    ' A piece that does not end a path gets its comma back and is joined to the
                    ' next piece.
                    lngCnt = lngCnt & arrFilePath(lngIDX) & ","

                End If


            Next
            ' This happens only when every appended piece was blank; the raw split array is
            ' returned instead, so callers can get empty strings back.
            If String.IsNullOrWhiteSpace(lngCnt) Then
                Return arrFilePath

            Else
                Return lngCnt.Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries)

            End If

        Catch ex As Exception

            Throw

        End Try

    End Function

    'Listの集計
    Public Function GetFilePaths() As String

        ' Entries with no Bunrui or the Bunrui "明細" form the default selection, joined with commas
        ' in the form GetFilePathSplit takes apart.
        If Me.ListFilePaths Is Nothing OrElse Me.ListFilePaths.Count = 0 Then
            Return ""
        End If

        Dim rtnPath As String()

        rtnPath = Me.ListFilePaths.Where(Function(a) String.IsNullOrWhiteSpace(a.Bunrui) OrElse a.Bunrui = "明細").Select(Function(a) a.FilePath).ToArray

        If rtnPath.Length = 0 Then
            Return ""
        End If

        Dim strPaths As String
        strPaths = String.Join(",", rtnPath)
        Return strPaths

    End Function

    Public Function GetFilePaths(strBunrui As String) As String


        If Me.ListFilePaths Is Nothing OrElse Me.ListFilePaths.Count = 0 Then
            Return ""
        End If

        Dim rtnPath As String() = Nothing

        If String.IsNullOrWhiteSpace(strBunrui) Then

            rtnPath = Me.ListFilePaths.Where(Function(a) String.IsNullOrWhiteSpace(a.Bunrui) OrElse a.Bunrui = "明細").Select(Function(a) a.FilePath).ToArray

        Else

            rtnPath = Me.ListFilePaths.Where(Function(a) String.IsNullOrWhiteSpace(a.Bunrui) = False AndAlso a.Bunrui = strBunrui).Select(Function(a) a.FilePath).ToArray
            ' For "ｺﾌﾞﾘｽ", the tracked list wins when the counts differ, because entries that
            ' AddFilePaths matched to existing items keep their earlier Bunrui. Example: adding
            ' "C:\a.pdf" when it is already listed as "明細" gives the filter 0 hits and the tracked
            ' list 1, so "C:\a.pdf" is returned.
            If strBunrui = "ｺﾌﾞﾘｽ" AndAlso Me._lstCobrisFile IsNot Nothing AndAlso Me._lstCobrisFile.Count > 0 Then
                If rtnPath.Length <> Me._lstCobrisFile.Count Then
                    rtnPath = Me._lstCobrisFile.Select(Function(a) a.FilePath).ToArray
                End If
            End If
        End If

        If rtnPath Is Nothing OrElse rtnPath.Length = 0 Then
            Return ""
        End If

        Return String.Join(",", rtnPath)

    End Function
    ''' <summary>
    ''' Under "ｺﾌﾞﾘｽ", a path that matches an existing entry case-insensitively is not appended;
    ''' that entry is tracked instead and keeps its Bunrui. Adds go straight to the field, so a
    ''' collection created here raises no ListFilePaths notification until ListFilesRefresh runs.
    ''' </summary>
    Public Sub AddFilePaths(strFilePaths As String, strBunrui As String)
        'Arg1を、Listへ分割格納する。

        Dim blnChk As Boolean
        Dim objNew As pdfFile

        If (String.IsNullOrEmpty(strFilePaths) = False) Then
            If (Me._FilePaths Is Nothing) Then
                Me._FilePaths = New ObjectModel.ObservableCollection(Of pdfFile)
            End If
            Dim arrFilePath As String()


            arrFilePath = Me.GetFilePathSplit(strFilePaths)

            For Each objCurrent As String In arrFilePath
                blnChk = False
                objNew = New pdfFile(objCurrent)
                objNew.Bunrui = strBunrui
                If _lstCobrisFile Is Nothing Then
                    _lstCobrisFile = New List(Of pdfFile)
                    _lstCobrisFile.Clear()
                End If
                If Not String.IsNullOrWhiteSpace(strBunrui) AndAlso strBunrui = "ｺﾌﾞﾘｽ" Then
                    ' pdfFile defines no equality of its own, so Contains compares references and
                    ' a freshly built entry is always added here.
                    If Not _lstCobrisFile.Contains(objNew) Then
                        _lstCobrisFile.Add(objNew)
                    End If

                    For Each objCurrent2 As pdfFile In Me._FilePaths
                        If objCurrent2.FilePath.ToLower = objCurrent.ToLower Then
                            ' The new entry is swapped for the matching existing one and never
                            ' appended, so no path is listed twice.
                            _lstCobrisFile.Remove(objNew)
                            If Not _lstCobrisFile.Contains(objCurrent2) Then
                                _lstCobrisFile.Add(objCurrent2)
                            End If
                            blnChk = True
                            Exit For
                        End If
                    Next
                End If
                If blnChk = False Then
                    Me._FilePaths.Add(objNew)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Lets callers refresh bindings after AddFilePaths or other in-place changes that leave the
    ''' collection object unchanged.
    ''' </summary>
    Public Sub ListFilesRefresh()
        'リストの表示を更新する
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ListFilePaths"))

    End Sub


End Class

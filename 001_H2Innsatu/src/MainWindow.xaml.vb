Imports SkClasses.Common
Imports SkClasses.Common.SkFile
Imports SkClasses.Common.SkSecurity
Imports H2Classes.Model.H2_insatuModels
Imports System.Security.Cryptography
Public Class MainWindow
    ''' <summary>
    ''' Reads c:\ct\sys\test.txt into a dictionary and decrypts four entries in place. It opens
    ''' H2_insatu_Hikaku only when the decrypted OneTimePassword time is within 10 seconds of now.
    ''' If the file is missing or the time is off, this window stays as it is.
    ''' </summary>
    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Dim file_Name As String
        Dim strPrm As String = ""
        Dim MyPrm As New SkClasses.Common.Dictionary
        Dim dicPrm As New Dictionary(Of String, Object)
        Dim myFile As New SkClasses.Common.SkFile.SkFile

        Dim path1 As String
        dicPrm.Clear()
        file_Name = "test.txt"

        path1 = "c:\ct\sys\"
        Dim strPath As String = path1 & file_Name
        If System.IO.File.Exists(path1 & file_Name) Then
            myFile.Textfile_Input(strPath, strPrm)
            'データの分離　code+:+DATA+¥+name+:+DATA 形式を分離する
            'プロパティクラスに取り込む()
            MyPrm.DicReverse("DicPrm", strPrm, dicPrm)
            ' Each key must be present, since Dictionary.Item throws KeyNotFoundException for a
            ' missing key.
            dicPrm.Item("Global_Const.CT_SEKKEISYO_TBL.PASSWORD") = Fukugo(dicPrm.Item("Global_Const.CT_SEKKEISYO_TBL.PASSWORD"))
            dicPrm.Item("Global_Const.CT_SAGYO_TBL.PASSWORD") = Fukugo(dicPrm.Item("Global_Const.CT_SAGYO_TBL.PASSWORD"))
            dicPrm.Item("Global_Const.CT_MDB_PASSWORD") = Fukugo(dicPrm.Item("Global_Const.CT_MDB_PASSWORD"))
            dicPrm.Item("OneTimePassword") = Fukugo(dicPrm.Item("OneTimePassword"))
            ' The conversion to Date throws InvalidCastException if the decrypted text isn't a
            ' date.
            Dim oneTime As Date = dicPrm.Item("OneTimePassword")
            '時間差の秒を求めます 
            Dim ts As System.TimeSpan = DateTime.Now.Subtract(oneTime)
            ' The difference is absolute, so a stamp 7 seconds behind or ahead passes, exactly 10
            ' passes, and 11 fails.
            If Not (Math.Abs(ts.TotalSeconds()) > 10) Then
                Me.Visibility = Visibility.Collapsed

                Dim frmHimomoku As New H2_insatu_Hikaku
                '鍵渡し２
                frmHimomoku._dicPrm = dicPrm
                frmHimomoku.Show()
                Close()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Decrypts with the library's SecurityKey0 and SecurityIV0 constants and returns whatever text
    ''' the call leaves in str.
    ''' </summary>
    Private Function Fukugo(ByVal strAngo As String) As String
        Dim mySecurity As New SkClasses.Common.SkSecurity.SkSecurity
        Dim str As String = ""
        mySecurity.Fukugo(str, strAngo, "", SkClasses.Common.SkSecurity.SkSecurity.SecurityKey0, SkClasses.Common.SkSecurity.SkSecurity.SecurityIV0)
        Return str
    End Function

End Class

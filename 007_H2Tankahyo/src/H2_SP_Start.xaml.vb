' Test window. On load it stores a fresh event log, file log, global variable and protection
' object in Application.Current.Properties, replacing any values already held under those keys.
' Its buttons repeatedly call H2_SP_Yobidashi.Renkei while showing memory use, or show
' SkStringMath rounding results for the values typed into the text boxes.
Imports System.Windows

''' <summary>
''' H2_SP_Start.xaml の相互作用ロジック
''' </summary>
Partial Public Class H2_SP_Start

    Private Sub btnOk_Click(sender As Object, e As RoutedEventArgs)
        Dim frmS As H2_SP_Yobidashi = New H2_SP_Yobidashi
        Dim frmName As String = ""
        Dim strCS As String = "開始" & DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff")
        Trace.WriteLine(strCS)

        Dim CSV As SkClasses.Common.SkFile.SkFile
        Dim group_dict As Scripting.Dictionary

        ' Runs 10001 passes (0 to 10000 inclusive). Each pass blocks on a modal message box, so
        ' the loop advances only as the user dismisses it.
        For i = 0 To 10000
            CSV = New SkClasses.Common.SkFile.SkFile
            group_dict = New Scripting.Dictionary

            frmS.Renkei(frmName, group_dict)
            frmS.Dispose()

            Dim p As Process
            p = Process.GetCurrentProcess()
            Dim pc As PerformanceCounter = New PerformanceCounter()
            pc.CategoryName = "Memory"
            pc.CounterName = "Available KBytes"
            ' The first NextValue result is discarded. The message shows the second read.
            pc.NextValue()
            ' The working set is shown in bytes and the available memory in kilobytes, with the
            ' pass number in the title.
            MessageBox.Show("使用：" & p.WorkingSet64 & "  空き：" & pc.NextValue(), "施行P:" & i)
            pc.Dispose()
            p.Dispose()
        Next

        Dim strCE As String = "終了" & DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff")
        Trace.WriteLine(strCE)
    End Sub

    Private Sub Button2_Click(sender As Object, e As RoutedEventArgs) Handles Button2.Click

        Dim SkStringMath As SkClasses.Common.SkStringMath.SkStringMath
        SkStringMath = New SkClasses.Common.SkStringMath.SkStringMath
        ' CInt fails on text in TextBox3 that is not a number, and nothing in this handler catches
        ' the error.
        TextBox4.Text = SkStringMath.HasuSyori("mode", TextBox2.Text, CInt(TextBox3.Text), TextBox1.Text)

    End Sub

    Private Sub Button3_Click(sender As Object, e As RoutedEventArgs) Handles Button3.Click

        ' First shows Santeitani_Keisan's result for fixed arguments, then rounds with the
        ' HasuSyori overload that takes no leading "mode" argument.
        MessageBox.Show(New SkClasses.Common.SkStringMath.SkStringMath().Santeitani_Keisan(1D, 1753.06759895178D, 40.9D, 4D, 0D, 1, 1, 1))

        Dim SkStringMath As SkClasses.Common.SkStringMath.SkStringMath
        SkStringMath = New SkClasses.Common.SkStringMath.SkStringMath
        TextBox4.Text = SkStringMath.HasuSyori(TextBox2.Text, CInt(TextBox3.Text), TextBox1.Text)

    End Sub

    Private Sub H2_SP_Start_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        'グローバルプロパティにイベントログを設定
        Dim myEventlog As SkClasses.Common.SkLog.SKEventLog
        myEventlog = New SkClasses.Common.SkLog.SKEventLog
        ' This replaces any logger already stored under "eventlog" or "filelog", for example one
        ' from GI_App.Application_Startup. The new SKFileLog gets no strLogFile here.
        Application.Current.Properties("eventlog") = myEventlog

        Dim myFileLog As SkClasses.Common.SkLog.SKFileLog
        myFileLog = New SkClasses.Common.SkLog.SKFileLog
        Application.Current.Properties("filelog") = myFileLog

        'グローバルプロパティにグローバル変数を設定
        Dim Variable As H2Classes.Model.Global_Variable
        Variable = New H2Classes.Model.Global_Variable
        Variable.Program_Kubu = 0
        Application.Current.Properties("variable") = Variable

        'グローバルプロパティに保護情報を設定
        Dim skpro As SkProtection.SkProtection.SkProtection_GI
        ' ProKubu is set on the object returned by Instance before it is stored under "protect".
        skpro = SkProtection.SkProtection.SkProtection_GI.Instance
        skpro.ProKubu = 0
        Application.Current.Properties("protect") = skpro
    End Sub

End Class

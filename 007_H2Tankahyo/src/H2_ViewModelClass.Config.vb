Option Strict Off
Option Explicit On

''' <summary>
''' The print tab's saved layout (表示幅保存 / 表示幅読込 of the condition window): the output grid's column widths and the
''' three output check boxes, kept with skClasses.WPF.Gakusyu.ControlConfigManager in the same settings folder the
''' window uses for its own layout (OEM folder\ConfigData\H2Tankahyo, see H2_JyokeSentaku.ControlConfigLoad).
''' </summary>
Partial Public Class H2_ViewModelClass

    Private Const 印刷タブ設定名 As String = "H2_JyokeSentaku_印刷タブ"

    Private Function 印刷タブ設定フォルダ() As String
        Dim viewmodel_path As New H2Classes.ViewModel.ViewModel_Path
        Return System.IO.Path.Combine(viewmodel_path.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "ConfigData", "H2Tankahyo")
    End Function

    ''' <summary>Stores the output grid's columns and the states of the three check boxes.</summary>
    Public Sub ControlConfigSave(ByVal GcSpreadGrid_出力 As Object, ByVal CheckBox_印刷タブ表示幅 As System.Windows.Controls.CheckBox,
                                 ByVal CheckBox_条件出力 As System.Windows.Controls.CheckBox, ByVal CheckBox_計算式出力 As System.Windows.Controls.CheckBox)
        Try
            Dim strPath As String = 印刷タブ設定フォルダ()
            Dim ccm As New skClasses.WPF.Gakusyu.ControlConfigManager
            ccm.Initialize(印刷タブ設定名, "", strPath)
            ccm.ConfigAdd(印刷タブ設定名, "", GcSpreadGrid_出力)
            ccm.ConfigAdd(印刷タブ設定名, "", CheckBox_印刷タブ表示幅)
            ccm.ConfigAdd(印刷タブ設定名, "", CheckBox_条件出力)
            ccm.ConfigAdd(印刷タブ設定名, "", CheckBox_計算式出力)
            ccm.Save(印刷タブ設定名, "", strPath)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>Puts the stored columns and check-box states back; nothing changes when none were stored.</summary>
    Public Sub ControlConfigLoad(ByVal GcSpreadGrid_出力 As Object, ByVal CheckBox_印刷タブ表示幅 As System.Windows.Controls.CheckBox,
                                 ByVal CheckBox_条件出力 As System.Windows.Controls.CheckBox, ByVal CheckBox_計算式出力 As System.Windows.Controls.CheckBox)
        Try
            Dim ccm As New skClasses.WPF.Gakusyu.ControlConfigManager
            If Not ccm.Load(印刷タブ設定名, "", 印刷タブ設定フォルダ(), "") Then Exit Sub
            ccm.ControlPropertySet(印刷タブ設定名, "", GcSpreadGrid_出力)
            ccm.ControlPropertySet(印刷タブ設定名, "", CheckBox_印刷タブ表示幅)
            ccm.ControlPropertySet(印刷タブ設定名, "", CheckBox_条件出力)
            ccm.ControlPropertySet(印刷タブ設定名, "", CheckBox_計算式出力)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

End Class

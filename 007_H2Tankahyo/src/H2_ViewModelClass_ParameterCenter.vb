Imports H2.Tankahyo.H2_SP_Yobidashi
Imports System.Windows.Controls
Imports H2Classes.ViewModel.パラメータセンタ
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports H2Classes.Model
Imports SkClasses.Common.SkFile
Imports System.IO

''' <summary>
''' H2_ViewModelClass.vb's parameter-center dialog, kept in its own piece: it opens 002's Kihon_View_SekoPackageSettei on
''' H2Classes' ViewModel_パラメータセンタ設定一覧.
''' </summary>
Partial Public Class H2_ViewModelClass

    ''' <summary>Separator of a combo's item list in the parameter-center settings (the "[item]" list Kihon_View_SekoPackageSettei_UC.SetComboboxCellItem splits).</summary>
    Private Const 項目切り分け As String = "[item]"

    '''<summary>パラメータセンターの設定
    ''' </summary>
    Public Function パラメータセンター明細(ByRef dicPrm As Dictionary(Of String, Object), dic設定 As Dictionary(Of String, Object)) As Boolean

        Try
            Dim cls_dic As New SkClasses.Common.Dictionary
            Dim strPrm As String = ""
            cls_dic.dicserialize(0, dicPrm, strPrm)

            Dim ViewModel_パラメータセンタ設定一覧 As New H2Classes.ViewModel.ViewModel_パラメータセンタ設定一覧
            ViewModel_パラメータセンタ設定一覧.Loadパラメータセンタ設定_設定レベル別(strPrm, "")

            Dim cViewModel = ViewModel_パラメータセンタ設定一覧.ViewModel_明細プロパティ
            cViewModel.設定レベル = ViewModel_施工パッケージ設定.設定レベル_明細種類
            If dic設定.ContainsKey("明細ユーザー集計区分") = True Then
                Dim dicItemリスト As New Dictionary(Of String, Object)
                With dicItemリスト
                    .Clear()
                    If gblnEH公土研 = True Then
                        .Add("明細ユーザー集計区分", "設定しない" & 項目切り分け & "支給品費")
                    Else
                        .Add("明細ユーザー集計区分", "設定しない" & 項目切り分け & skData.skReplace(dic設定("明細ユーザー集計区分"), vbTab, 項目切り分け))
                    End If
                End With
                cViewModel.設定項目ComboItemリスト = dicItemリスト
            End If

            If gblnEH公土研 = False Then
                If dic設定("明細ユーザー集計区分機能使用フラグ") <> "表示する" Then cViewModel.Add非表示設定項目キーID("明細ユーザー集計区分")
            End If

            If dic設定("経費率対象設定機能使用フラグ") <> "表示する" Then
                cViewModel.Add非表示設定項目キーID("共通仮設費率対象")
                cViewModel.Add非表示設定項目キーID("現場管理費率対象")
                cViewModel.Add非表示設定項目キーID("一般管理費率対象")
            End If
            If dic設定("管理費区分設定機能使用フラグ") <> "表示する" Then
                cViewModel.Add非表示設定項目キーID("管理費区分")
            End If

            Dim dlg設定 As New H2.Kihon.Kihon_View_SekoPackageSettei(cViewModel) With {.Title = "明細プロパティ"}
            Dim R As Boolean? = dlg設定.ShowDialog
            If R = True Then
                strPrm = ViewModel_パラメータセンタ設定一覧.Get施工パッケージ設定値SaveValue
                dicPrm.Clear()
                cls_dic.dicserializeReverce(0, dicPrm, strPrm)
                Return True
            End If
            Return False

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, CType(Nothing, Short?), CType(Nothing, String), CType(Nothing, String))
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show(ex.Message, "パラメータセンター明細")
            Return False
        End Try

    End Function

End Class

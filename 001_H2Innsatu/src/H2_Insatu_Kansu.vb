' Decides per template item whether a cover-style print field is output, using logs, global
' settings and datasets taken from the WPF application's Properties at construction. The
' three-argument constructor supplies a shared constants dictionary, a hierarchy depth and a
' detail kind. SyuryokuJyokenBefore_表紙形式用 writes the "枠" entry of that dictionary before each call
' to 経費_値の取得, so the two calls run for frames 0 and 1.
Imports skclasses.Common.SkStringMath
Imports skClasses.Win

Partial Public Class H2_Insatu_Kansu
    Implements IDisposable


#Region "プロパティ"
    ''' <summary>
    ''' TryCast yields Nothing when the property key is missing or holds another type, so these
    ''' fields can be Nothing.
    ''' </summary>
    Private ReadOnly myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Private ReadOnly myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)

    Private ReadOnly Global_Variable As H2Classes.Model.Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)

    '共通
    Public ReadOnly _dsSagyo As H2Classes.Model.DataSet_Sagyo = TryCast(System.Windows.Application.Current.Properties("dataset_sagyo"), H2Classes.Model.DataSet_Sagyo)
    Public ReadOnly _dsSekkeisyo As H2Classes.Model.DataSet_Sekkeisyo = TryCast(System.Windows.Application.Current.Properties("dataset_sekkeisyo"), H2Classes.Model.DataSet_Sekkeisyo)
    Private ReadOnly _dsHyoujyun As H2Classes.Model.DataSet_Hyoujyun = TryCast(System.Windows.Application.Current.Properties("dataset_hyoujyun"), H2Classes.Model.DataSet_Hyoujyun)
    Private ReadOnly _dsUser As H2Classes.Model.DataSet_User = TryCast(System.Windows.Application.Current.Properties("dataset_user"), H2Classes.Model.DataSet_User)

    Private ReadOnly skdata As New SkClasses.Common.SkStringMath.SkStringData

    '印刷時に使用する定数
    Private _dic定数 As Dictionary(Of String, Object)
    Private _階層の深さ As Integer
    Private _明細種別 As String '表紙対応

    Private disposedValue As Boolean

#End Region

#Region "コンストラクタ&デストラクタ"

    ''' <summary>
    ''' The dictionary is kept by reference, so the "枠" values written later are also seen by the
    ''' caller.
    ''' </summary>
    Public Sub New(dic定数 As Dictionary(Of String, Object), 階層の深さ As Integer, 明細種別 As String)
        _dic定数 = dic定数
        _階層の深さ = 階層の深さ
        _明細種別 = 明細種別
    End Sub
    ''' <summary>
    ''' This constructor leaves _dic定数 as Nothing, so the cover-style check would fail inside its
    ''' Try block and return False.
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region "表題表を印刷する_表紙Template対応"


#End Region

    ''' <summary>
    ''' 入力前出力条件(項目単位)
    ''' </summary>
    ''' <param name="bolSyuturyokuF">出力フラグ {出力する</param>
    ''' <param name="strSyuturyoku">補足 入力値によって出力有無を判定するときは, 出力条件として利用するテーブル項目名ｊ</param>
    ''' <param name="RecTemplateKomokuProperty">テンプレート項目特性レコード</param>
    ''' <returns></returns>
    Public Function SyuryokuJyokenBefore_表紙形式用(ByRef bolSyuturyokuF As Boolean, strSyuturyoku As String, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        '24/11/26 赤黒対応 黒の枠に同じ内容を追加し, 赤の枠は空白としている帳票 (一部未実装) (対象: 発注仮伝票, 出荷指示書, 請書, 転注指図書)
        Try

            ' Only this one case is handled; any other strSyuturyoku leaves bolSyuturyokuF
            ' untouched and still returns True.
            Select Case strSyuturyoku

                Case "標準_表紙_表題_経費項目_同値出力しない"
                    Dim 値1 As String = ""
                    ' "枠" is 0 before the first call and 1 before the second, and it stays 1 after
                    ' this block.
                    _dic定数("枠") = 0
                    経費_値の取得(値1, RecTemplateKomokuProperty.経費項目名, RecTemplateKomokuProperty.型)

                    Dim 値2 As String = ""
                    _dic定数("枠") = 1
                    経費_値の取得(値2, RecTemplateKomokuProperty.経費項目名, RecTemplateKomokuProperty.型)

                    ' For example, if both frames give the same string, the item is suppressed; a
                    ' difference such as "" against "100" prints it.
                    If 値1 = 値2 Then
                        bolSyuturyokuF = False

                    Else
                        bolSyuturyokuF = True

                    End If



            End Select
            Return True

        Catch ex As Exception
            ' Any exception is logged as a warning to both logs and reported as False, with
            ' bolSyuturyokuF possibly already changed.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function


End Class

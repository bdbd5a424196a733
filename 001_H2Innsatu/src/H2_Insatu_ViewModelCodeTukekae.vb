' Prepares the list and tree data used to reassign codes on design-document rows before printing,
' and reports progress to bound views. H2_CodeTukekae_Main reads its settings from the spread
' grid, builds hierarchy dictionaries, maps each target row's hierarchy count number to a code,
' builds the list and tree model, then runs the reassignment once or twice. Progress goes out
' through ProgressBaer_changed at 15% and 20%, and gintEsc equal to 2 ends the run early at either
' point. MakeTreeViewData separately turns hierarchy entries into list records with icon names and
' parent links. Logs, datasets and settings are taken from the application's property bag when an
' instance is created.
Imports System.ComponentModel
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkProtection.SkProtection
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.Model.DataSet_Hyoujyun
Imports H2Classes.Model.DataSet_Sys
Imports H2Classes.Model.DataSet_Sagyo
Imports H2Classes.Model.DataSet_Sonota
Imports H2Classes.Model.DataSet_User
Imports H2Classes.ViewModel
Imports H2Classes.Win
Imports H2Classes.Win.Gakusyu
Imports RibbonLib.Controls
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Designer.UIs.Commands
Imports H2.Innsatu.H2_Insatu

Partial Public Class H2_Insatu_ViewModelCodeTukekae
    Implements INotifyPropertyChanged, IDisposable

    'クラス内共通定数
    Private myEventlog As SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SKEventLog)
    ''' <summary>
    ''' Each shared object is looked up by key in Application.Current.Properties; TryCast leaves the
    ''' field Nothing when the key is missing or holds another type.
    ''' </summary>
    Private myFilelog As SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SKFileLog)
    Private Gloval_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(System.Windows.Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Private Global_Variable As H2Classes.Model.Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
    Private Global_CultureInfo As System.Globalization.CultureInfo = TryCast(System.Windows.Application.Current.Properties("ci"), System.Globalization.CultureInfo)
    Private _dsSys As DataSet_Sys = TryCast(System.Windows.Application.Current.Properties("dataset_sys"), DataSet_Sys)
    Public _dsSagyo As DataSet_Sagyo = TryCast(System.Windows.Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
    Private _dsHyoujyun As DataSet_Hyoujyun = TryCast(System.Windows.Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
    Private _dsUser As DataSet_User = TryCast(System.Windows.Application.Current.Properties("dataset_user"), DataSet_User)
    Private _dsSonota As DataSet_Sonota = TryCast(System.Windows.Application.Current.Properties("dataset_sonota"), DataSet_Sonota)

    ''' <summary>
    ''' Holds the progress value as text; Progressbar_Value converts it to and from Double.
    ''' </summary>
    Private _Progressbar_Value As String
    Private disposedValue As Boolean

    ''' <summary>
    ''' Raised with a percentage and its display text, for example 15 and "15%".
    ''' </summary>
    Public Event ProgressBaer_changed As ProgressBaer_changedEventHandler

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Property _Progressbar_Text As Object

    ''' <summary>
    ''' Each set stores the value and raises PropertyChanged with this property's name, so bindings
    ''' reread it.
    ''' </summary>
    Public Property Progressbar_Value As Double
        Get
            Return CDbl(_Progressbar_Value)
        End Get
        Set(value As Double)
            _Progressbar_Value = CStr(value)
            OnPropertyChanged("Progressbar_Value")
        End Set
    End Property

    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Returns False when the grid settings cannot be read, when either reassignment pass fails, or
    ''' when any exception is caught. It returns True on success and also when gintEsc is 2 at a
    ''' progress checkpoint. lstZenhyoListAll is replaced by a filtered list, so the caller's
    ''' reference changes.
    ''' </summary>
    Public Function H2_CodeTukekae_Main(ByRef dicTreeExpand As Dictionary(Of Integer, Boolean), ByRef dicTreeCheck As Dictionary(Of Integer, Boolean), TreeViewKaiso1 As System.Windows.Controls.TreeView, blnMode As Boolean, recTemplateProperty As TemplateProperty, ByRef lstZenhyoListAll As List(Of ZenhyoList), ByRef lstU000_U040_Kijyun As List(Of Row_U000_U040), ByRef lstU000_U040_Taisyo As List(Of Row_U000_U040), gcSS As GcSpreadGrid, ByRef gcss00w As GcSpreadGrid, dic定数 As Dictionary(Of String, Object), intModosuF As Integer, intSekeisyoNo As Integer, intSekisanNo As Integer, strHederKubun As String, dicItiranAll As Dictionary(Of String, Object), dicL005 As Dictionary(Of Integer, String), dicL002_L003 As Dictionary(Of Integer, Integer)) As Boolean
        Dim tvModel As IEnumerable(Of TreeView_Model)
        Try
            Dim clsInsatu As New H2_Insatu_ViewModel()
            Dim clsStringMath As New SkClasses.Common.SkStringMath.SkStringMath()
            Dim clsStringData As New SkClasses.Common.SkStringMath.SkStringData()
            Dim intArray1(20) As Integer
            Dim intArray2(20) As Integer
            Dim intArray3(20) As Integer
            Dim intArray4(20) As Integer
            Dim strArray1(20) As String
            Dim strArray2(20) As String
            Dim strArray3(20) As String
            Dim strArray4(20) As String
            Dim strArray5(20) As String
            Dim intValue1 As Integer = 0
            Dim intValue2 As Integer = 0
            Dim strHoukou As String = ""
            Dim strValue1 As String = ""
            Dim strValue2 As String = ""
            Dim strFlag As String = ""
            Dim strValue3 As String = ""
            ' Fills the direction, flag, value and array arguments from the grid and constants;
            ' later steps pass them to lstZenhyoListTukekaeJikou.
            If Not Set_Property_gcSS(gcSS, strFlag, intValue1, intValue2, strHoukou, strValue1, strValue2, strArray4, strArray5, strArray3, strArray1, strArray2, intArray1, intArray3, intArray2, intArray4, strValue3, dic定数) Then
                Return False
            End If

            Dim dicKaiso1 As New Dictionary(Of Decimal, String)
            Dim dicKaiso2 As New Dictionary(Of Decimal, String)
            Dim dicItiran As New Dictionary(Of Decimal, String)
            Dim clsSeKeisyo As New SeKeisyo()
            ' The setting text asks for expense detail rows of zero yen to be left out of
            ' dicItiran.
            clsSeKeisyo.MakeDicItiran(dicItiran, gcss00w, "経費明細金額0円行の出力=出力しない", dicL002_L003, lstU000_U040_Taisyo, dic定数)
            clsSeKeisyo.MakeKaiso(blnMode, dicKaiso1, dicKaiso2, dicItiran, lstU000_U040_Kijyun, 0, 2, dic定数)

            Dim intProgress As Integer = 15
            Dim dicCode As Dictionary(Of Integer, String)
            Dim dicRowIndex As Dictionary(Of Integer, Integer)
            RaiseEvent ProgressBaer_changed(intProgress, intProgress.ToString() & "%")
            ' A value of 2 is treated as a stop request and ends the run with True.
            If gintEsc = 2 Then
                Return True
            End If

            dicCode = New Dictionary(Of Integer, String)
            dicRowIndex = New Dictionary(Of Integer, Integer)
            Dim strCode As String
            ' Builds the code map only when the 設計モード constant is above zero; otherwise both
            ' dictionaries stay empty.
            If dic定数("設計モード") > 0 Then
                For i As Integer = 0 To lstU000_U040_Taisyo.Count - 1
                    If lstU000_U040_Taisyo(i).U040_A001_明細ID IsNot Nothing AndAlso Trim(lstU000_U040_Taisyo(i).U040_A001_明細ID) <> "" Then
                        ' Code priority is the edited code parameter, then the plain code
                        ' parameter, then the row's user ID.
                        strCode = clsStringData.PrmGet(lstU000_U040_Taisyo(i).U040_M900_M_予備2, "ｺｰﾄﾞ_編集")
                        If strCode = "" Then
                            strCode = clsStringData.PrmGet(lstU000_U040_Taisyo(i).U040_M900_M_予備2, "ｺｰﾄﾞ")
                            If strCode = "" Then
                                strCode = lstU000_U040_Taisyo(i).U040_A004_ユーザーID
                            End If
                        End If
                        ' Add throws on a repeated hierarchy count number, and the catch below
                        ' then returns False.
                        dicRowIndex.Add(lstU000_U040_Taisyo(i).U000_L002_設計書階層カウントNo.Value, i)
                        dicCode.Add(lstU000_U040_Taisyo(i).U000_L002_設計書階層カウントNo.Value, strCode)
                        ' The user ID is also stored under the count number plus 1000000 unless
                        ' some entry already holds it. For example, count 12 with user ID "X1"
                        ' adds key 1000012 with "X1".
                        If Not dicCode.ContainsValue(lstU000_U040_Taisyo(i).U040_A004_ユーザーID) Then
                            dicCode.Add((lstU000_U040_Taisyo(i).U000_L002_設計書階層カウントNo + 1000000).Value, lstU000_U040_Taisyo(i).U040_A004_ユーザーID)
                        End If
                    End If
                Next
            End If

            clsInsatu.G2_SS_MakeHyoList(blnMode, recTemplateProperty, lstZenhyoListAll, lstU000_U040_Kijyun, strHederKubun, dicItiranAll, dic定数)
            ' The first test checks whether 明細種別 is a substring of the text, so "直工積上", "経費積上" and
            ' any shorter piece of that text pass. Any kind containing "ルート" also passes.
            lstZenhyoListAll = lstZenhyoListAll.Where(Function(a) "直工積上 経費積上".Contains(a.明細種別) Or a.明細種別.Contains("ルート")).ToList()
            Dim clsCodeTukekae As New H2_Insatu_ViewModelCodeTukekae()
            ' A fresh instance builds the tree model from the filtered list and the expand and
            ' check states; tvModel is then passed to both reassignment passes.
            clsCodeTukekae.MakeTreeviwQery(dicTreeExpand, dicTreeCheck, TreeViewKaiso1, lstZenhyoListAll, tvModel)

            intProgress = 20
            RaiseEvent ProgressBaer_changed(intProgress, intProgress.ToString() & "%")
            If gintEsc = 2 Then
                Return True
            End If

            ' The first pass uses the direction read from the grid.
            If Not lstZenhyoListTukekaeJikou("", dicCode, dicRowIndex, lstZenhyoListAll, strHoukou, strFlag, intValue1, intValue2, strValue1, lstU000_U040_Kijyun, lstU000_U040_Taisyo, strArray1, strArray2, strArray4, strArray5, intArray1, intArray3, intArray2, intArray4, tvModel, dic定数, intModosuF, strValue2, dicL005, strValue3) Then
                System.Windows.MessageBox.Show("コード付替に失敗しました。")
                Return False
            End If

            ' Only when the direction is "A-B-C" and intModosuF is 0 does a second pass run, with
            ' direction "横" and flag "False". The And/AndAlso chain evaluates left to right, so
            ' the call is skipped when either test fails.
            If strHoukou = "A-B-C" And intModosuF = 0 AndAlso Not lstZenhyoListTukekaeJikou("", dicCode, dicRowIndex, lstZenhyoListAll, "横", "False", intValue1, intValue2, strValue1, lstU000_U040_Kijyun, lstU000_U040_Taisyo, strArray1, strArray2, strArray4, strArray5, intArray1, intArray3, intArray2, intArray4, tvModel, dic定数, intModosuF, strValue2, dicL005, strValue3) Then
                System.Windows.MessageBox.Show("コード付替に失敗しました。")
                Return False
            End If
        Catch ex As Exception
            ' Only the message is written, as a warning, to both the event log and the file log.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns ";明細種類=" plus the row's 明細種類 parameter, or an empty string when that parameter is
    ''' blank.
    ''' </summary>
    Private Function 明細種類アイコン(strM900 As String) As String
        Dim strIcon As String
        Dim clsStringData As New SkClasses.Common.SkStringMath.SkStringData()
        If Not String.IsNullOrWhiteSpace(clsStringData.PrmGet(strM900, "明細種類")) Then
            strIcon = ";明細種類=" & clsStringData.PrmGet(strM900, "明細種類")
        Else
            strIcon = ""
        End If
        Return strIcon
    End Function

    ''' <summary>
    ''' Appends one ZenhyoList record per hierarchy entry whose source row has a 区分. A MakeKaiso
    ''' failure shows a message but does not stop the loop.
    ''' </summary>
    Public Function MakeTreeViewData(blnMode As Boolean, ByRef lstZenhyoListAll As List(Of ZenhyoList), dicItiran As Dictionary(Of Decimal, String), ByRef lstU000_U040_Kijyun As List(Of Row_U000_U040), ByRef dic定数 As Dictionary(Of String, Object)) As Boolean
        Try
            Dim clsInsatu As New H2_Insatu_ViewModel()
            Dim clsStringMath As New SkClasses.Common.SkStringMath.SkStringMath()
            Dim clsStringData As New SkClasses.Common.SkStringMath.SkStringData()
            Dim dicKaiso1 As New Dictionary(Of Decimal, String)
            Dim dicKaiso2 As New Dictionary(Of Decimal, String)
            Dim clsSeKeisyo As New SeKeisyo()
            If Not clsSeKeisyo.MakeKaiso(blnMode, dicKaiso1, dicKaiso2, dicItiran, lstU000_U040_Kijyun, 0, 2, dic定数) Then
                System.Windows.MessageBox.Show("出力用キーの作成に失敗しました")
            End If

            ' Each key in dicKaiso1 is an index into lstU000_U040_Kijyun.
            For Each kvKaiso As KeyValuePair(Of Decimal, String) In dicKaiso1
                ' Rows whose 区分 is empty or Nothing are skipped.
                If lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U040_A006_区分 <> "" Then
                    Dim recZenhyo As New ZenhyoList()
                    ' 数量 reads .Value and throws when the quantity is null, while 単価 and 金額 fall
                    ' back to zero.
                    recZenhyo.数量 = lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U040_C010_数量.Value
                    recZenhyo.単価 = lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.GetValueOrDefault
                    recZenhyo.金額 = lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U040_C012_金額.GetValueOrDefault
                    recZenhyo.名称 = lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U040_A011_名称
                    recZenhyo.規格 = lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U040_A012_規格
                    recZenhyo.単位 = lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U040_A014_単位
                    Dim strKubun As String = ""
                    ' Only a whitespace-only 区分 reaches this branch, since empty values were
                    ' skipped above, and it gets the icon prefix "_".
                    If Trim(lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U040_A006_区分) = "" Then
                        strKubun = "_"
                    Else
                        strKubun = lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U040_A006_区分
                        Select Case strKubun
                            Case "B"
                                ' An ID shorter than two characters makes Substring throw, which
                                ' ends the method with False.
                                If lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U040_A001_明細ID.Substring(0, 2) = "B3" Then
                                    strKubun &= "S"
                                End If
                            Case "D", "E"
                                ' For "D" and "E" the aggregation category is appended, so 区分 "D"
                                ' with category 1 gives "D1_32px.png".
                                strKubun &= lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U040_I020_集計区分_材料費_労務費_経費_損料_市場単価.ToString()
                        End Select
                    End If
                    recZenhyo.区分 = strKubun & "_32px.png"
                    recZenhyo.ID = lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U000_L002_設計書階層カウントNo.Value
                    recZenhyo.ParentID = lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U000_L004_設計書階層親No.Value
                    recZenhyo.Text = lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U040_A011_名称
                    recZenhyo.Line = lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U000_L003_設計書階層行.Value
                    ' Rows with parent number 0 are marked as not output.
                    recZenhyo.出力 = lstU000_U040_Kijyun(CInt(kvKaiso.Key)).U000_L004_設計書階層親No.Value <> 0
                    ' Keeps the source row index as text so the record can be traced back to
                    ' lstU000_U040_Kijyun.
                    recZenhyo.レコードID = CStr(kvKaiso.Key)
                    lstZenhyoListAll.Add(recZenhyo)
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
End Class

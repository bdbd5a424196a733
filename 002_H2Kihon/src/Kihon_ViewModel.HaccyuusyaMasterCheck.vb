' Compares the settings shown on this screen against one orderer master row and builds the result
' as message text and Visibility flags. Each lookup uses the given orderer ID with kbn fixed at 0.
' A marker of "0" reads a T131Row from the standard data set, and "Z" reads a T231Row from the
' user data set. The Set_ functions copy reserved master columns into Rule fields; the Check_
' functions build messages in which each line starts with vbCrLf, and they only ever raise
' Visibility flags to Visible. The unit-price check drives a per-priority helper through a shared
' ByRef position counter. On an exception, every function logs the message and returns False
' instead of rethrowing.
Option Explicit On
Option Strict On

Imports System.Collections.ObjectModel
Imports System.Windows
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common.SkLog
Partial Public Class Kihon_ViewModel
    Implements IDisposable

#Region "計算設定マスター、歩掛年月日、発注者マスター設定チェック　関連"
    ''' <summary>
    ''' 発注者マスタの値がnullでないなら経費区分マスタに表示する
    ''' </summary>
    ''' <param name="rowKeiHiKubun"></param>
    ''' <param name="intHaccyuusyaID"></param>
    ''' <param name="strHaccyuusyaHyoujyunUser"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function Set_HaccyuusyaMaster_To_KeihiKubun(ByRef rowKeihiKubun As Row_KeihikubunMaster, ByVal intHaccyuusyaID As Integer,
                                                      ByVal strHaccyuusyaHyoujyunUser As String, ByRef strRule_KeihiKubun As String) As Boolean
        ' Looks up the orderer master row and, when its A029_A_予備1 column holds a value, copies it
        ' into rowKeihiKubun.Rule. If no row is found or the column is null, Rule keeps its
        ' previous value. The result is True whenever no exception occurs, so True does not mean
        ' that Rule was changed.
        Try
            Dim intID As Integer = intHaccyuusyaID
            Dim kbn As Integer = 0

            ' "0" selects the standard data (DataManager_Hyoujyun, T131) and "Z" selects the user
            ' data (DataManager_User, T231). Any other value matches no Case, so nothing is read
            ' and True is still returned.
            Select Case strHaccyuusyaHyoujyunUser
                Case "0"
                    ' The manager is built from the standard connection setting in Global_Variable
                    ' and searches Me._dsHyoujyun. The found row comes back through the ByRef row
                    ' argument when the call returns True.
                    Dim dataman As New DataManager_Hyoujyun(Me.Global_Variable.CS_Hyoujyun)
                    Dim row As DataSet_Hyoujyun.T131Row = Nothing
                    If dataman.GetRow_T131_L000_L001(Me._dsHyoujyun,
                                                     row,
                                                     intID, kbn) Then

                        ' The null test must come before the read, because reading a null column
                        ' of a typed DataRow throws StrongTypingException. That exception would
                        ' end in the Catch and turn the result into False.
                        If Not row.IsA029_A_予備1Null Then
                            rowKeihiKubun.Rule = row.A029_A_予備1
                        End If

                    End If
                Case "Z"
                    Dim dataman As New DataManager_User(Me.Global_Variable.CS_User)
                    Dim row As DataSet_User.T231Row = Nothing
                    If dataman.GetRow_T231_L000_L001(Me._dsUser,
                                                     row,
                                                     intID, kbn) Then

                        If Not row.IsA029_A_予備1Null Then
                            rowKeihiKubun.Rule = row.A029_A_予備1
                        End If

                    End If
            End Select

            Return True
        Catch ex As Exception
            ' Only the exception message is recorded, as a Warning with event id 1, in both the
            ' event log and the file log. The caller sees only False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 発注者マスタの値がnullでないならPDF読込定義に表示する
    ''' </summary>
    ''' <param name="rowPDFYomikomiTeigi"></param>
    ''' <param name="intHaccyuusyaID"></param>
    ''' <param name="strHaccyuusyaHyoujyunUser"></param>
    ''' <param name="strRule_PDFYomikomiTeigi"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function Set_HaccyuusyaMaster_To_PDFYomikomiTeigi(ByRef rowPDFYomikomiTeigi As Kihon_Model.row_PDFYomikomiTeigi, ByVal intHaccyuusyaID As Integer,
                                                              ByVal strHaccyuusyaHyoujyunUser As String, ByRef strRule_PDFYomikomiTeigi As String) As Boolean
        ' Works like the expense-class function and reads the same A029_A_predicate column,
        ' A029_A_予備1. It writes the value into rowPDFYomikomiTeigi.Rule instead, so both targets
        ' take their Rule from one master column.
        Try
            Dim intID As Integer = intHaccyuusyaID
            Dim kbn As Integer = 0

            Select Case strHaccyuusyaHyoujyunUser
                Case "0"
                    Dim dataman As New DataManager_Hyoujyun(Me.Global_Variable.CS_Hyoujyun)
                    Dim row As DataSet_Hyoujyun.T131Row = Nothing
                    If dataman.GetRow_T131_L000_L001(Me._dsHyoujyun,
                                                     row,
                                                     intID, kbn) Then

                        If Not row.IsA029_A_予備1Null Then
                            rowPDFYomikomiTeigi.Rule = row.A029_A_予備1
                        End If

                    End If
                Case "Z"
                    Dim dataman As New DataManager_User(Me.Global_Variable.CS_User)
                    Dim row As DataSet_User.T231Row = Nothing
                    If dataman.GetRow_T231_L000_L001(Me._dsUser,
                                                     row,
                                                     intID, kbn) Then

                        If Not row.IsA029_A_予備1Null Then
                            rowPDFYomikomiTeigi.Rule = row.A029_A_予備1
                        End If

                    End If
            End Select

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 発注者マスタの値がnullでないなら歩掛年月日（年月）に表示する
    ''' </summary>
    ''' <param name="intHaccyuusyaID"></param>
    ''' <param name="strHaccyuusyaHyoujyunUser"></param>
    ''' <param name="strRule_BugakariNengetu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function Set_HaccyuusyaMaster_To_BugakariNengetu(ByVal intHaccyuusyaID As Integer, ByVal strHaccyuusyaHyoujyunUser As String, ByRef strRule_BugakariNengetu As String) As Boolean
        ' Reads A037_A_予備4 instead of A029 and writes into Me.Selected_歩掛年月日.Rule rather than an
        ' argument. Selected_歩掛年月日 must therefore be set before a matching row with a non-null
        ' column is found; otherwise the assignment throws and the result is False.
        Try
            Dim intID As Integer = intHaccyuusyaID
            Dim kbn As Integer = 0

            Select Case strHaccyuusyaHyoujyunUser
                Case "0"
                    Dim dataman As New DataManager_Hyoujyun(Me.Global_Variable.CS_Hyoujyun)
                    Dim row As DataSet_Hyoujyun.T131Row = Nothing
                    If dataman.GetRow_T131_L000_L001(Me._dsHyoujyun,
                                                     row,
                                                     intID, kbn) Then

                        If Not row.IsA037_A_予備4Null Then
                            Me.Selected_歩掛年月日.Rule = row.A037_A_予備4
                        End If

                    End If
                Case "Z"
                    Dim dataman As New DataManager_User(Me.Global_Variable.CS_User)
                    Dim row As DataSet_User.T231Row = Nothing
                    If dataman.GetRow_T231_L000_L001(Me._dsUser,
                                                     row,
                                                     intID, kbn) Then

                        If Not row.IsA037_A_予備4Null Then
                            Me.Selected_歩掛年月日.Rule = row.A037_A_予備4
                        End If

                    End If
            End Select

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 発注者マスター設定と全体設定のチェック
    ''' </summary>
    ''' <param name="strMessage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function Check_発注者マスター_And_All(ByRef strMessage As String) As Boolean
        ' The combined message is built only when the orderer master selection has no overall
        ' Comments of its own.
        Try
            If String.IsNullOrEmpty(Me.Selected_発注者マスター.Comments) Then '全体設定マスターに対して未チェックでコメントもない場合
                ' The five partial comments are appended in a fixed order: calculation settings,
                ' unit-price details, year/month, expense class, report pattern. Empty ones are
                ' skipped. If all five are empty, strMessage stays "" and the result is still
                ' True.
                strMessage = ""
                If Not String.IsNullOrEmpty(Me.Selected_発注者マスター.Comments_KeisanSettei) Then
                    ' Each piece is prefixed with vbCrLf, so a non-empty result begins with a line
                    ' break.
                    strMessage &= vbCrLf & Me.Selected_発注者マスター.Comments_KeisanSettei
                End If
                If Not String.IsNullOrEmpty(Me.Selected_発注者マスター.Comments_TankaSyousaiSettei) Then
                    strMessage &= vbCrLf & Me.Selected_発注者マスター.Comments_TankaSyousaiSettei
                End If
                If Not String.IsNullOrEmpty(Me.Selected_発注者マスター.Comments_BugakariNengetu) Then
                    strMessage &= vbCrLf & Me.Selected_発注者マスター.Comments_BugakariNengetu
                End If
                If Not String.IsNullOrEmpty(Me.Selected_発注者マスター.Comments_KeihiKubun) Then
                    strMessage &= vbCrLf & Me.Selected_発注者マスター.Comments_KeihiKubun
                End If
                If Not String.IsNullOrEmpty(Me.Selected_発注者マスター.Comments_CyouhyouPattern) Then
                    strMessage &= vbCrLf & Me.Selected_発注者マスター.Comments_CyouhyouPattern
                End If
                Return True
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
        ' Reached when Selected_発注者マスター.Comments is non-empty. strMessage is left exactly as the
        ' caller passed it, and the result is False, the same value as the exception path.
        Return False
    End Function

    ''' <summary>
    ''' 発注者マスター設定と単価詳細設定のチェック
    ''' </summary>
    ''' <param name="cltKisoTankaSyousaiSettei">コレクション　基礎単価詳細設定</param>
    ''' <param name="cltSonryouTankaSyousaiSettei">コレクション　損料単価詳細設定</param>
    ''' <param name="intHaccyuusyaID">発注者ID</param>
    ''' <param name="strHaccyuusyaHyoujyunUser">発注者マスターの標準ユーザー</param>
    ''' <param name="strMessage_Kiso">メッセージ　基礎単価詳細設定</param>
    ''' <param name="strMessage_Sonryou">メッセージ　損料単価詳細設定</param>
    ''' <param name="Visibility_TankaTekiyoubi"></param>
    ''' <param name="Visibility_TankaChiku"></param>
    ''' <param name="Visibility_BugakariNengetu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function Check_発注者マスター_And_単価詳細設定(ByRef cltKisoTankaSyousaiSettei As ObservableCollection(Of row_単価詳細設定), ByRef cltSonryouTankaSyousaiSettei As ObservableCollection(Of row_単価詳細設定),
                                                  ByVal intHaccyuusyaID As Integer, ByVal strHaccyuusyaHyoujyunUser As String, ByRef strMessage_Kiso As String, ByRef strMessage_Sonryou As String,
                                                  ByRef Visibility_TankaTekiyoubi As Visibility, ByRef Visibility_TankaChiku As Visibility, ByRef Visibility_BugakariNengetu As Visibility) As Boolean
        Try
            ' Both messages are cleared so they hold only this call's findings. The three
            ' Visibility flags are not reset and are only ever set to Visible below, so the caller
            ' supplies their starting values.
            strMessage_Kiso = ""
            strMessage_Sonryou = ""
            Dim intID As Integer = intHaccyuusyaID
            Dim kbn As Integer = 0

            Select Case strHaccyuusyaHyoujyunUser
                Case "0"
                    Dim dataman As New DataManager_Hyoujyun(Me.Global_Variable.CS_Hyoujyun)
                    Dim row As DataSet_Hyoujyun.T131Row = Nothing
                    If dataman.GetRow_T131_L000_L001(Me._dsHyoujyun,
                                                     row,
                                                     intID, kbn) Then
                        ' For each priority i, the helper view model returns the master row's
                        ' setting string, which may be empty.
                        ' Check_HaccyuusyaMaster_And_TankaSyousaiSettei_Sub then parses it and
                        ' compares it with the collection.
                        Dim ViewModel As New ViewModel_単価詳細設定
                        ' intOrder is a cursor shared ByRef with the sub-check. It counts how many
                        ' collection positions have already been compared, so it must start at 0
                        ' for each collection.
                        Dim intOrder As Integer = 0
                        ' Basic unit prices are compared over priorities 0 to 19, and
                        ' machine-rental prices over 0 to 9.
                        For i As Integer = 0 To 19 '単価は０から１９の優先順位
                            Dim strSettei As String = ViewModel.TankaSyousaiSettei_Hyoujyun_KisoTanka_IsNull(i, row)
                            Me.Check_HaccyuusyaMaster_And_TankaSyousaiSettei_Sub("基礎", cltKisoTankaSyousaiSettei, i, intOrder,
                                                                                strSettei, strMessage_Kiso, Visibility_TankaTekiyoubi, Visibility_TankaChiku, Visibility_BugakariNengetu)
                        Next
                        ' Reset before the rental loop because that loop walks a different
                        ' collection. Leaving the basic-price count in place would skip rental
                        ' positions.
                        intOrder = 0
                        For i As Integer = 0 To 9 '単価０から９の優先順位
                            Dim strSettei As String = ViewModel.TankaSyousaiSettei_Hyoujyun_SonryouTanka_IsNull(i, row)
                            Me.Check_HaccyuusyaMaster_And_TankaSyousaiSettei_Sub("損料", cltSonryouTankaSyousaiSettei, i, intOrder,
                                                                                strSettei, strMessage_Sonryou, Visibility_TankaTekiyoubi, Visibility_TankaChiku, Visibility_BugakariNengetu)
                        Next
                    Else
                        ' Without a master row, the per-priority comparison is skipped and both
                        ' messages get the missing-master line. The required-entry checks after
                        ' the Select still run.
                        strMessage_Kiso &= vbCrLf & "発注者マスターがありません。"
                        strMessage_Sonryou &= vbCrLf & "発注者マスターがありません。"
                    End If
                Case "Z"
                    Dim dataman As New DataManager_User(Me.Global_Variable.CS_User)
                    Dim row As DataSet_User.T231Row = Nothing
                    If dataman.GetRow_T231_L000_L001(Me._dsUser,
                                                     row,
                                                     intID, kbn) Then
                        Dim ViewModel As New ViewModel_単価詳細設定
                        Dim intOrder As Integer = 0
                        For i As Integer = 0 To 19 '単価は０から１９の優先順位
                            Dim strSettei As String = ViewModel.TankaSyousaiSettei_User_KisoTanka_IsNull(i, row)
                            Me.Check_HaccyuusyaMaster_And_TankaSyousaiSettei_Sub("基礎", cltKisoTankaSyousaiSettei, i, intOrder,
                                                                                strSettei, strMessage_Kiso, Visibility_TankaTekiyoubi, Visibility_TankaChiku, Visibility_BugakariNengetu)
                        Next
                        intOrder = 0
                        For i As Integer = 0 To 9 '単価０から９の優先順位
                            Dim strSettei As String = ViewModel.TankaSyousaiSettei_User_SonryouTanka_IsNull(i, row)
                            Me.Check_HaccyuusyaMaster_And_TankaSyousaiSettei_Sub("損料", cltSonryouTankaSyousaiSettei, i, intOrder,
                                                                                strSettei, strMessage_Sonryou, Visibility_TankaTekiyoubi, Visibility_TankaChiku, Visibility_BugakariNengetu)
                        Next
                    Else
                        strMessage_Kiso &= vbCrLf & "発注者マスターがありません。"
                        strMessage_Sonryou &= vbCrLf & "発注者マスターがありません。"
                    End If
            End Select

            ' This check does not depend on the master row and runs even for an unmatched marker.
            ' At least one basic-price row with TankaSyuruiNo 17 and a non-empty TankaName must
            ' exist, or a missing-setting line is added.
            Dim blnData_Kiso As Boolean = False
            For Each rowTanka As row_単価詳細設定 In cltKisoTankaSyousaiSettei
                If rowTanka.TankaSyuruiNo = 17 Then 'ユーザー基礎
                    If Not String.IsNullOrEmpty(rowTanka.TankaName) Then
                        blnData_Kiso = True
                    End If
                End If
            Next
            If Not blnData_Kiso Then strMessage_Kiso &= vbCrLf & "ユーザー基礎単価の設定がありません。"

            ' Same rule for the rental collection, with TankaSyuruiNo 19 as the required kind.
            Dim blnData_Sonryou As Boolean = False
            For Each rowTanka As row_単価詳細設定 In cltSonryouTankaSyousaiSettei
                If rowTanka.TankaSyuruiNo = 19 Then '機械損料
                    If Not String.IsNullOrEmpty(rowTanka.TankaName) Then
                        blnData_Sonryou = True
                    End If
                End If
            Next
            ' The result is True whether or not any lines were added. The caller judges problems
            ' by whether the messages are non-empty.
            If Not blnData_Sonryou Then strMessage_Sonryou &= vbCrLf & "機械損料の設定がありません。"

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 発注者マスター設定と単価詳細設定のチェック　サブルーチン
    ''' </summary>
    ''' <param name="strTanka"></param>
    ''' <param name="cltTankaSyousaiSettei"></param>
    ''' <param name="i"></param>
    ''' <param name="intOrder"></param>
    ''' <param name="strSettei"></param>
    ''' <param name="strMessage"></param>
    ''' <param name="Visibility_TankaTekiyoubi"></param>
    ''' <param name="Visibility_TankaChiku"></param>
    ''' <param name="Visibility_BugakariNengetu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Check_HaccyuusyaMaster_And_TankaSyousaiSettei_Sub(ByVal strTanka As String, ByVal cltTankaSyousaiSettei As ObservableCollection(Of row_単価詳細設定), ByVal i As Integer, ByRef intOrder As Integer, ByVal strSettei As String, ByRef strMessage As String,
                                                                       ByRef Visibility_TankaTekiyoubi As Visibility, ByRef Visibility_TankaChiku As Visibility, ByRef Visibility_BugakariNengetu As Visibility) As Boolean
        ' Handles one master priority i. A valid setting advances intOrder and compares collection
        ' item i with the parsed master entry. An empty or invalid setting only reports an extra
        ' item at i and leaves intOrder alone, so that position is revisited by the next valid
        ' setting's catch-up loop.
        Try
            Dim intTanka As Integer = 0
            Dim strTanka_Settei As String = ""
            Dim strTanka_Saiyou As String = ""
            Dim strTanka_TekiyouNengetu As String = ""
            Dim strTanka_Chiku As String = ""
            Dim strComments As String = ""
            If Not String.IsNullOrEmpty(strSettei) Then
                ' IndexOf > 0 accepts a setting only if it has a colon after its first character.
                ' A string without a colon, or starting with one, is handled like an empty setting
                ' in the Else at the end.
                If strSettei.IndexOf(":") > 0 Then
                    ' Catch-up loop over positions that earlier calls did not consume because
                    ' their master priority had no valid setting. Example: priorities 0 and 1 are
                    ' empty and priority 2 is valid. Calls 0 and 1 leave intOrder at 0. Call 2
                    ' visits intOrder 1 and 2 (items 0 and 1) here, reporting a name as an
                    ' unexpected setting or a negative kind as missing.
                    While intOrder < i
                        intOrder += 1
                        ' Count >= intOrder keeps Item(intOrder - 1) in range. Positions past the
                        ' end of the collection are passed over silently in this loop.
                        If cltTankaSyousaiSettei.Count >= intOrder Then
                            If cltTankaSyousaiSettei.Item(intOrder - 1).TankaSyuruiNo >= 0 Then '該当の優先順位に単価種類がある場合
                                If Not String.IsNullOrEmpty(cltTankaSyousaiSettei.Item(intOrder - 1).TankaName) Then '該当優先順位に単価設定がある場合
                                    strMessage &= vbCrLf & strTanka & "単価優先順" & intOrder.ToString & "に設定があります。"
                                End If
                                ' Any one of Saiyou, TekiyouNengetu or Chiku being filled makes
                                ' all three date, area and year/month columns visible together.
                                If Not String.IsNullOrEmpty(cltTankaSyousaiSettei.Item(intOrder - 1).Saiyou) Or
                                   Not String.IsNullOrEmpty(cltTankaSyousaiSettei.Item(intOrder - 1).TekiyouNengetu) Or
                                   Not String.IsNullOrEmpty(cltTankaSyousaiSettei.Item(intOrder - 1).Chiku) Then
                                    Visibility_TankaTekiyoubi = Visibility.Visible
                                    Visibility_TankaChiku = Visibility.Visible
                                    Visibility_BugakariNengetu = Visibility.Visible
                                End If
                            Else
                                strMessage &= vbCrLf & strTanka & "単価優先順" & intOrder.ToString & "がありません。"
                            End If
                        End If
                    End While

                    ' Because the caller starts intOrder at 0 and passes ascending i, intOrder
                    ' becomes i + 1 here, so master priority i is paired with collection item i.
                    intOrder += 1
                    ' If the collection has fewer than i + 1 items, the master priority has no
                    ' counterpart, and the "がありません" line is added instead.
                    If cltTankaSyousaiSettei.Count >= intOrder Then
                        Dim ViewModel As New ViewModel_Tanka
                        ' Get_HaccyuusyaMaster_Tanka splits strSettei into the outputs passed
                        ' here. Only the kind intTanka and the name strTanka_Settei are compared.
                        ' If parsing fails, no kind or name line is produced, but the visibility
                        ' test below still runs.
                        If ViewModel.Get_HaccyuusyaMaster_Tanka(intTanka, strTanka_Settei, strComments,
                                                                strTanka_Saiyou, strTanka_TekiyouNengetu, strTanka_Chiku, strSettei) Then
                            ' The kind is checked first; a different kind gives "単価種類が違います". With
                            ' the same kind and a non-empty master name, a different TankaName
                            ' gives "設定が違います". Otherwise the item's own Comments, if any, are
                            ' appended.
                            If cltTankaSyousaiSettei.Item(intOrder - 1).TankaSyuruiNo = intTanka Then
                                If Not String.IsNullOrEmpty(strTanka_Settei) Then
                                    If cltTankaSyousaiSettei.Item(intOrder - 1).TankaName <> strTanka_Settei Then
                                        strMessage &= vbCrLf & strTanka & "単価優先順" & intOrder.ToString & "の設定が違います。"
                                    Else
                                        If Not String.IsNullOrEmpty(cltTankaSyousaiSettei.Item(intOrder - 1).Comments) Then '該当優先順位にｺﾒﾝﾄがある場合
                                            strMessage &= vbCrLf & strTanka & "単価優先順" & intOrder.ToString & "は、" & cltTankaSyousaiSettei.Item(intOrder - 1).Comments
                                        End If
                                    End If
                                Else
                                    If Not String.IsNullOrEmpty(cltTankaSyousaiSettei.Item(intOrder - 1).Comments) Then '該当優先順位にｺﾒﾝﾄがある場合
                                        strMessage &= vbCrLf & strTanka & "単価優先順" & intOrder.ToString & "は、" & cltTankaSyousaiSettei.Item(intOrder - 1).Comments
                                    End If
                                End If
                            Else
                                strMessage &= vbCrLf & strTanka & "単価優先順" & intOrder.ToString & "は、単価種類が違います。"
                            End If
                        End If
                        ' Runs for the compared item regardless of the parse result, with the same
                        ' all-three visibility rule as the catch-up loop.
                        If Not String.IsNullOrEmpty(cltTankaSyousaiSettei.Item(intOrder - 1).Saiyou) Or
                           Not String.IsNullOrEmpty(cltTankaSyousaiSettei.Item(intOrder - 1).TekiyouNengetu) Or
                           Not String.IsNullOrEmpty(cltTankaSyousaiSettei.Item(intOrder - 1).Chiku) Then
                            Visibility_TankaTekiyoubi = Visibility.Visible
                            Visibility_TankaChiku = Visibility.Visible
                            Visibility_BugakariNengetu = Visibility.Visible
                        End If
                    Else
                        strMessage &= vbCrLf & strTanka & "単価優先順" & intOrder.ToString & "がありません。"
                    End If
                Else
                    ' The master has no valid entry at priority i, so an item at zero-based index
                    ' i is reported as present (shown as i + 1). Example: Count 3 and i 2 gives
                    ' "単価優先順3があります".
                    If cltTankaSyousaiSettei.Count > i Then
                        strMessage &= vbCrLf & strTanka & "単価優先順" & (i + 1).ToString & "があります。"
                    End If
                End If
            Else
                If cltTankaSyousaiSettei.Count > i Then
                    strMessage &= vbCrLf & strTanka & "単価優先順" & (i + 1).ToString & "があります。"
                End If
            End If
            ' True even when lines were added; False only when an exception is caught.
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 発注者マスター設定と計算設定マスターのチェック
    ''' </summary>
    ''' <param name="rowKeisanSettei">発注者の計算設定マスター</param>
    ''' <param name="intHaccyuusyaID">発注者ID</param>
    ''' <param name="strHaccyuusyaHyoujyunUser">発注者マスター標準ユーザー　'0',Z</param>
    ''' <param name="strMessage">メッセージ</param>
    ''' <param name="Visibility_KeisanSettei">可視性　計算設定ボタンの表示を示す。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function Check_発注者マスター_And_計算設定(ByRef rowKeisanSettei As Row_KeisanSetteiMaster, ByVal intHaccyuusyaID As Integer, ByVal strHaccyuusyaHyoujyunUser As String,
                                              ByRef strMessage As String, ByRef Visibility_KeisanSettei As Visibility) As Boolean
        Try
            ' Only this call's findings remain in strMessage. Visibility_KeisanSettei is only
            ' raised to Visible here, never hidden.
            strMessage = ""
            Dim intID As Integer = intHaccyuusyaID
            Dim kbn As Integer = 0

            Select Case strHaccyuusyaHyoujyunUser
                Case "0"
                    Dim dataman As New DataManager_Hyoujyun(Me.Global_Variable.CS_Hyoujyun)
                    Dim row As DataSet_Hyoujyun.T131Row = Nothing
                    If dataman.GetRow_T131_L000_L001(Me._dsHyoujyun,
                                                     row,
                                                     intID, kbn) Then
                        ' The first decision uses the screen row. A non-empty Rule only shows the
                        ' button. An empty Rule with Comments adds those Comments. With both
                        ' empty, a line is added only when the master has no A042_A_予備9 value.
                        If Not String.IsNullOrEmpty(rowKeisanSettei.Rule) Then '計算設定マスターに呼び出し設定がある場合
                            Visibility_KeisanSettei = Visibility.Visible
                        Else
                            If Not String.IsNullOrEmpty(rowKeisanSettei.Comments) Then '計算設定マスターに呼び出し設定がない場合、ｺﾒﾝﾄ
                                strMessage &= vbCrLf & rowKeisanSettei.Comments
                                Visibility_KeisanSettei = Visibility.Visible
                            Else '計算設定マスターに呼び出し設定がない場合、ｺﾒﾝﾄがない場合
                                If row.IsA042_A_予備9Null Then
                                    strMessage &= vbCrLf & "発注者マスターに、計算設定マスターが登録されていません。"
                                    Visibility_KeisanSettei = Visibility.Visible
                                End If
                            End If
                        End If

                        ' A042_A_予備9 stores the referenced calculation setting. The character at
                        ' index 1 is compared with HyoujyunUser, and the text from index 2 on is
                        ' parsed as the ID. Example: "xZ12" checks "Z" against HyoujyunUser and 12
                        ' against the row ID.
                        If Not row.IsA042_A_予備9Null Then
                            Dim value As String = row.A042_A_予備9
                            ' Padding to three characters keeps both Substring calls in range for
                            ' short values. "A" becomes "A  ", so the marker read is a space and
                            ' the ID text is a single space.
                            If value.Length < 3 Then value = value.PadRight(3)
                            Dim intRow As Integer
                            ' The TryParse result is ignored. A tail that is not a whole number,
                            ' such as the padded space, leaves intRow at 0, which is then compared
                            ' with the ID.
                            Integer.TryParse(value.Substring(2), intRow)
                            If CDbl(rowKeisanSettei.ID) <> intRow Then
                                strMessage &= vbCrLf & "発注者マスターの計算設定マスターと違います。"
                                Visibility_KeisanSettei = Visibility.Visible
                            End If
                            If rowKeisanSettei.HyoujyunUser <> value.Substring(1, 1) Then
                                strMessage &= vbCrLf & "発注者マスターの計算設定マスター標準ユーザーと違います。"
                                Visibility_KeisanSettei = Visibility.Visible
                            End If
                        End If
                        ' With both Rule and Comments set, the Comments are appended here, after
                        ' any mismatch lines. Together with the earlier branch, a non-empty
                        ' Comments is added once whatever Rule holds.
                        If Not String.IsNullOrEmpty(rowKeisanSettei.Rule) AndAlso Not String.IsNullOrEmpty(rowKeisanSettei.Comments) Then
                            strMessage &= vbCrLf & rowKeisanSettei.Comments
                            Visibility_KeisanSettei = Visibility.Visible
                        End If
                    Else
                        ' A missing master row always shows the button, whatever the screen row
                        ' contains.
                        strMessage &= vbCrLf & "発注者マスターがありません。"
                        Visibility_KeisanSettei = Visibility.Visible
                    End If
                Case "Z"
                    ' The user branch repeats the standard branch step for step against T231Row,
                    ' so any change to one branch must be mirrored in the other.
                    Dim dataman As New DataManager_User(Me.Global_Variable.CS_User)
                    Dim row As DataSet_User.T231Row = Nothing
                    If dataman.GetRow_T231_L000_L001(Me._dsUser,
                                                     row,
                                                     intID, kbn) Then
                        If Not String.IsNullOrEmpty(rowKeisanSettei.Rule) Then '計算設定マスターに呼び出し設定がある場合
                            Visibility_KeisanSettei = Visibility.Visible
                        Else
                            If Not String.IsNullOrEmpty(rowKeisanSettei.Comments) Then '計算設定マスターに呼び出し設定がない場合、ｺﾒﾝﾄ
                                strMessage &= vbCrLf & rowKeisanSettei.Comments
                                Visibility_KeisanSettei = Visibility.Visible
                            Else '計算設定マスターに呼び出し設定がない場合、ｺﾒﾝﾄがない場合
                                If row.IsA042_A_予備9Null Then
                                    strMessage &= vbCrLf & "発注者マスターに、計算設定マスターが登録されていません。"
                                    Visibility_KeisanSettei = Visibility.Visible
                                End If
                            End If
                        End If
                        If Not row.IsA042_A_予備9Null Then
                            Dim value As String = row.A042_A_予備9
                            If value.Length < 3 Then value = value.PadRight(3)
                            Dim intRow As Integer
                            Integer.TryParse(value.Substring(2), intRow)
                            If CDbl(rowKeisanSettei.ID) <> intRow Then
                                strMessage &= vbCrLf & "発注者マスターの計算設定マスターと違います。"
                                Visibility_KeisanSettei = Visibility.Visible
                            End If
                            If rowKeisanSettei.HyoujyunUser <> value.Substring(1, 1) Then
                                strMessage &= vbCrLf & "発注者マスターの計算設定マスター標準ユーザーと違います。"
                                Visibility_KeisanSettei = Visibility.Visible
                            End If
                        End If
                        If Not String.IsNullOrEmpty(rowKeisanSettei.Rule) AndAlso Not String.IsNullOrEmpty(rowKeisanSettei.Comments) Then
                            strMessage &= vbCrLf & rowKeisanSettei.Comments
                            Visibility_KeisanSettei = Visibility.Visible
                        End If
                    Else
                        strMessage &= vbCrLf & "発注者マスターがありません。"
                        Visibility_KeisanSettei = Visibility.Visible
                    End If
            End Select

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 発注者マスター設定と歩掛年月日のチェック
    ''' </summary>
    ''' <param name="intHaccyuusyaID">発注者ID</param>
    ''' <param name="strHaccyuusyaHyoujyunUser">発注者マスター標準ユーザー　'0',Z</param>
    ''' <param name="strMessage">メッセージ</param>
    ''' <param name="Visibility_BugakariNengetu">可視性　年月日の表示を示す。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function Check_発注者マスター_And_歩掛年月日(ByVal intHaccyuusyaID As Integer, ByVal strHaccyuusyaHyoujyunUser As String,
                                              ByRef strMessage As String, ByRef Visibility_BugakariNengetu As Visibility) As Boolean
        Try
            ' Only this call's findings remain in strMessage. Visibility_BugakariNengetu is only
            ' raised, never hidden.
            strMessage = ""
            Dim intID As Integer = intHaccyuusyaID
            Dim kbn As Integer = 0

            Select Case strHaccyuusyaHyoujyunUser
                Case "0"
                    Dim dataman As New DataManager_Hyoujyun(Me.Global_Variable.CS_Hyoujyun)
                    Dim row As DataSet_Hyoujyun.T131Row = Nothing
                    If dataman.GetRow_T131_L000_L001(Me._dsHyoujyun,
                                                     row,
                                                     intID, kbn) Then
                        ' Same decision order as the calculation check, applied to
                        ' Me.Selected_歩掛年月日: Rule first, then Comments, then the master's date.
                        ' Unlike that check, the master value is compared only when both Rule and
                        ' Comments are empty.
                        If Not String.IsNullOrEmpty(Me.Selected_歩掛年月日.Rule) Then '年月日設定に呼び出し設定がある場合
                            Visibility_BugakariNengetu = Visibility.Visible
                        Else
                            If Not String.IsNullOrEmpty(Me.Selected_歩掛年月日.Comments) Then '年月日設定に呼び出し設定がない場合、ｺﾒﾝﾄ
                                strMessage &= vbCrLf & Me.Selected_歩掛年月日.Comments
                                Visibility_BugakariNengetu = Visibility.Visible
                            Else '年月日設定に呼び出し設定がない場合、ｺﾒﾝﾄがない場合
                                ' A null D000_対象年月日 gives the not-registered line. Otherwise the
                                ' master date must equal Selected_歩掛年月日.歩掛年月日, or a mismatch line
                                ' is added.
                                If row.IsD000_対象年月日Null Then
                                    strMessage &= vbCrLf & "発注者マスターに、歩掛年月が登録されていません。"
                                    Visibility_BugakariNengetu = Visibility.Visible
                                Else
                                    If row.D000_対象年月日 <> Me.Selected_歩掛年月日.歩掛年月日 Then
                                        strMessage &= vbCrLf & "発注者マスターの歩掛年月と違います。"
                                        Visibility_BugakariNengetu = Visibility.Visible
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Without a master row, the selection's Rule and Comments are not
                        ' examined, and the field is shown with the missing-master line.
                        strMessage &= vbCrLf & "発注者マスターがありません。"
                        Visibility_BugakariNengetu = Visibility.Visible
                    End If
                Case "Z"
                    Dim dataman As New DataManager_User(Me.Global_Variable.CS_User)
                    Dim row As DataSet_User.T231Row = Nothing
                    If dataman.GetRow_T231_L000_L001(Me._dsUser,
                                                     row,
                                                     intID, kbn) Then
                        If Not String.IsNullOrEmpty(Me.Selected_歩掛年月日.Rule) Then '年月日設定に呼び出し設定がある場合
                            Visibility_BugakariNengetu = Visibility.Visible
                        Else
                            If Not String.IsNullOrEmpty(Me.Selected_歩掛年月日.Comments) Then '年月日設定に呼び出し設定がない場合、ｺﾒﾝﾄ
                                strMessage &= vbCrLf & Me.Selected_歩掛年月日.Comments
                                Visibility_BugakariNengetu = Visibility.Visible
                            Else '年月日設定に呼び出し設定がない場合、ｺﾒﾝﾄがない場合
                                If row.IsD000_対象年月日Null Then
                                    strMessage &= vbCrLf & "発注者マスターに、歩掛年月が登録されていません。"
                                    Visibility_BugakariNengetu = Visibility.Visible
                                Else
                                    If row.D000_対象年月日 <> Me.Selected_歩掛年月日.歩掛年月日 Then
                                        strMessage &= vbCrLf & "発注者マスターの歩掛年月と違います。"
                                        Visibility_BugakariNengetu = Visibility.Visible
                                    End If
                                End If
                            End If
                        End If
                    Else
                        strMessage &= vbCrLf & "発注者マスターがありません。"
                        Visibility_BugakariNengetu = Visibility.Visible
                    End If
            End Select
            ' True for any marker. For one that is neither "0" nor "Z", strMessage stays "" and
            ' the flag keeps the caller's value.
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#End Region

End Class

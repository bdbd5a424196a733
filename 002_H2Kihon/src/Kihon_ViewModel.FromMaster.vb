' Fills the view model's master rows (keihi kubun, calculation setting, report pattern and unit
' price detail settings) from haccyuusya master records. Each lookup picks its source from a
' one-character code: "0" reads a T131 row through DataManager_Hyoujyun and the shared _dsHyoujyun
' dataset, "Z" reads a T231 row through DataManager_User and _dsUser, and any other code skips the
' lookup. Results are written into ByRef rows or strings, so the caller's objects carry the
' outcome. Every method catches exceptions, logs the message as a warning to both myEventlog and
' myFilelog, and returns False.
Imports System.Collections.ObjectModel
Imports SkClasses
Imports H2Classes.Model
Imports H2Classes.ViewModel

Partial Public Class Kihon_ViewModel
    Implements IDisposable

#Region "Externals"

#End Region

#Region "Field"

#End Region

    ''' <summary>
    ''' Maps the row's Rule to its Comments: a null or empty Rule leaves Comments as it was, the
    ''' value 画面指定 clears Comments, and any other value sets the invalid-rule message. Returns True
    ''' unless an exception is thrown.
    ''' </summary>
    Friend Function RuleUpdate_KeihiKubun(ByVal blnUpdate As Boolean, ByRef rowKeihiKubun As Row_KeihikubunMaster) As Boolean
        Try
            If Not String.IsNullOrEmpty(rowKeihiKubun.Rule) Then
                Select Case rowKeihiKubun.Rule
                    Case ""
                        rowKeihiKubun.Comments = "ルールがありません。"
                    Case "画面指定"
                        rowKeihiKubun.Comments = String.Empty
                    Case Else
                        rowKeihiKubun.Comments = "ルールが不正です。"
                End Select
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same Rule-to-Comments mapping as RuleUpdate_KeihiKubun, applied to a PDF reading definition
    ''' row.
    ''' </summary>
    Friend Function RuleUpdate_PDFYomikomiTeigi(ByVal blnUpdate As Boolean, ByRef rowPDFYomikomiTeigi As Kihon_Model.row_PDFYomikomiTeigi) As Boolean
        Try
            If Not String.IsNullOrEmpty(rowPDFYomikomiTeigi.Rule) Then
                Select Case rowPDFYomikomiTeigi.Rule
                    Case ""
                        rowPDFYomikomiTeigi.Comments = "ルールがありません。"
                    Case "画面指定"
                        rowPDFYomikomiTeigi.Comments = String.Empty
                    Case Else
                        rowPDFYomikomiTeigi.Comments = "ルールが不正です。"
                End Select
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Linear search for the first entry whose TankaName equals TekiyouNenGetu. On a match, only
    ''' TankaName is copied into rowTankaNameMode and True is returned. An empty list or no match
    ''' returns False and leaves the row untouched. rowTankaNameMode must be non-null whenever a
    ''' match is possible.
    ''' </summary>
    Private Function Compare_HaccyuusyaTekiyouNennGetu(ByVal lstTankaName As List(Of Row_TankaName), TekiyouNenGetu As String, ByRef rowTankaNameMode As Row_TankaName) As Boolean
        Try
            For Each m In lstTankaName
                If m.TankaName = TekiyouNenGetu Then
                    rowTankaNameMode.TankaName = m.TankaName
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Copies only the key pair (ID and HyoujyunUser) from the source row. Name, Rule and Comments
    ''' are reset to empty strings, so the target ends up keyed but with no display values.
    ''' </summary>
    Friend Function Set_KeisanSettei(ByRef rowKeisanSettei As Row_KeisanSetteiMaster, dr_KeisanSettei As Row_KeisanSetteiMaster) As Boolean
        Try
            rowKeisanSettei.ID = dr_KeisanSettei.ID
            rowKeisanSettei.HyoujyunUser = dr_KeisanSettei.HyoujyunUser
            rowKeisanSettei.Name = ""
            rowKeisanSettei.Rule = ""
            rowKeisanSettei.Comments = ""

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Copies both the Kaisou key pair and the row's own key pair, plus Kubun and Type. Unlike
    ''' Set_KeisanSettei and Set_CyouhyouPattern, only Comments is blanked here; Name and Rule keep
    ''' whatever the target already held.
    ''' </summary>
    Friend Function Set_KeihiKubun(ByRef rowKeihiKubun As Row_KeihikubunMaster, dr_KeihiKubun As Row_KeihikubunMaster) As Boolean

        Try
            rowKeihiKubun.Kaisou_ID = dr_KeihiKubun.Kaisou_ID
            rowKeihiKubun.Kaisou_HyoujyunUser = dr_KeihiKubun.Kaisou_HyoujyunUser
            rowKeihiKubun.ID = dr_KeihiKubun.ID
            rowKeihiKubun.Kubun = dr_KeihiKubun.Kubun
            rowKeihiKubun.HyoujyunUser = dr_KeihiKubun.HyoujyunUser
            rowKeihiKubun.Type = dr_KeihiKubun.Type
            rowKeihiKubun.Comments = ""

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Copies the Kaisou key pair and the row's own key pair, then blanks Name, Rule and Comments.
    ''' </summary>
    Friend Function Set_CyouhyouPattern(ByRef rowCyouhyouPattern As Row_CyouhyouPatternMaster, dr_CyouhyouPattern As Row_CyouhyouPatternMaster) As Boolean
        Try
            rowCyouhyouPattern.Kaisou_ID = dr_CyouhyouPattern.Kaisou_ID
            rowCyouhyouPattern.Kaisou_HyoujyunUser = dr_CyouhyouPattern.Kaisou_HyoujyunUser
            rowCyouhyouPattern.ID = dr_CyouhyouPattern.ID
            rowCyouhyouPattern.HyoujyunUser = dr_CyouhyouPattern.HyoujyunUser
            rowCyouhyouPattern.Name = ""
            rowCyouhyouPattern.Rule = ""
            rowCyouhyouPattern.Comments = ""

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Reorders the collection in place. The data manager reads the current rows and fills a
    ''' separate collection in order, and the sorted rows are then copied back into the caller's
    ''' instance.
    ''' </summary>
    Friend Function GetCollection_TankaSyousaiSettei_OrderBy_Order(ByRef cltTankaSyousaiSettei As ObservableCollection(Of row_単価詳細設定)) As Boolean


        Try

            Dim clsDM_Tanka As New Kihon_DataManager

            Dim cltTankaSyousaiSettei_Sub As New ObservableCollection(Of row_単価詳細設定)

            If clsDM_Tanka.GetCollection_TankaSyousaiSettei_OrderBy_Order(cltTankaSyousaiSettei, cltTankaSyousaiSettei_Sub) Then


                ' Clear followed by Add keeps the same ObservableCollection instance, which raises
                ' CollectionChanged for each change. If the data manager returns False, the
                ' collection is left as it was, but the method still returns True.
                cltTankaSyousaiSettei.Clear()

                For Each row As row_単価詳細設定 In cltTankaSyousaiSettei_Sub

                    cltTankaSyousaiSettei.Add(row)

                Next

            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Looks up the haccyuusya record by ID and puts its A008 keihi kubun Type value into Name.
    ''' </summary>
    Friend Function Get_KeisanSettei_From_KeisanSetteiMaster(ByRef rowKeisanSettei As Row_KeisanSetteiMaster, intKeisanSetteiID As Integer, strHaccyuusyaHyoujyunUser As String) As Boolean
        Try


            Dim intID As Integer = intKeisanSetteiID
            ' Every lookup in this file passes 0 as the HyoujyunUser ID.
            Dim intHyoujyunUserID As Integer = 0

            Dim strName As String = ""


            Select Case strHaccyuusyaHyoujyunUser

                Case "0"

                    Dim clsDM_Hyoujyun As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)

                    Dim dr_Hyoujyun As DataSet_Hyoujyun.T131Row = Nothing

                    ' If the row is not found or A008 is null, strName stays empty and Name ends
                    ' up "".
                    If clsDM_Hyoujyun.GetRow_T131_L000_L001(Me._dsHyoujyun, dr_Hyoujyun, intID, intHyoujyunUserID) Then

                        If Not dr_Hyoujyun.IsA008_経費区分TypeNull Then

                            strName = dr_Hyoujyun.A008_経費区分Type

                        End If

                    End If


                Case "Z"

                    ' The user table is looked up with the absolute value of the ID. For example,
                    ' -5 reads record 5, while rowKeisanSettei.ID below still receives -5.
                    intID = Math.Abs(intKeisanSetteiID)


                    Dim clsDM_User As New DataManager_User(Global_Variable.CS_User)

                    Dim dr_User As DataSet_User.T231Row = Nothing

                    If clsDM_User.GetRow_T231_L000_L001(Me._dsUser, dr_User, intID, intHyoujyunUserID) Then

                        If Not dr_User.IsA008_経費区分TypeNull Then

                            strName = dr_User.A008_経費区分Type

                        End If

                    End If

            End Select

            ' ID always takes the caller's value as given, and Name is "" for any code other than
            ' "0" or "Z".
            rowKeisanSettei.ID = intKeisanSetteiID

            rowKeisanSettei.Name = strName

            rowKeisanSettei.Comments = ""

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' ID is taken from strKeihiKubunID, and Name and Comments are set to empty strings whatever
    ''' the user code is. No field is read from either master here.
    ''' </summary>
    Friend Function Get_KeihiKubun_From_KeihiKubunMaster(ByRef rowKeihiKubun As Row_KeihikubunMaster, strKeihiKubunID As String, strKeihiKubunHyoujyunUser As String) As Boolean
        Try

            Dim strName As String = ""

            Select Case strKeihiKubunHyoujyunUser
                Case "0"
                    Dim clsDM_Hyoujyun As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
                Case "Z"
                    Dim clsDM_User As New DataManager_User(Global_Variable.CS_User)
            End Select

            rowKeihiKubun.ID = strKeihiKubunID
            rowKeihiKubun.Name = strName
            rowKeihiKubun.Comments = ""

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same shape as Get_KeihiKubun_From_KeihiKubunMaster: ID comes from the string argument, and
    ''' Name and Comments are always empty.
    ''' </summary>
    Friend Function Get_CyouhyouPattern_From_CyouhyouPatternMaster(ByRef rowCyouhyouPattern As Row_CyouhyouPatternMaster, strCyouhyouPatternID As String, strCyouhyouPatternHyoujyunUser As String) As Boolean
        Try

            Dim strName As String = ""

            Select Case strCyouhyouPatternHyoujyunUser
                Case "0"
                    Dim clsDM_Hyoujyun As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
                Case "Z"
                    Dim clsDM_User As New DataManager_User(Global_Variable.CS_User)
            End Select

            rowCyouhyouPattern.ID = strCyouhyouPatternID
            rowCyouhyouPattern.Name = strName
            rowCyouhyouPattern.Comments = ""

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds the haccyuusya record and hands it to ViewModel_Keihikubun, whose standard or user
    ''' mapping method fills rowKeihikubun. Returns True whether or not the record was found or
    ''' mapped.
    ''' </summary>
    Friend Function Get_Keihikubun_From_HaccyuusyaMaster(ByRef rowKeihikubun As Row_KeihikubunMaster, intHaccyuusyaID As Integer, strHaccyuusyaHyoujyunUser As String) As Boolean
        Try

            Dim intID As Integer = intHaccyuusyaID
            Dim intHyoujyunUserID As Integer = 0

            ' A new ViewModel_Keihikubun with a fixed date is built on every call.
            Dim keihikubun As New ViewModel_Keihikubun(#4/1/2012#)

            Select Case strHaccyuusyaHyoujyunUser

                Case "0"

                    Dim clsDM_Hyoujyun As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)

                    Dim dr_Hyoujyun As DataSet_Hyoujyun.T131Row = Nothing

                    If clsDM_Hyoujyun.GetRow_T131_L000_L001(Me._dsHyoujyun, dr_Hyoujyun, intID, intHyoujyunUserID) Then

                        ' The mapping's Boolean result is not acted on; rowKeihikubun holds
                        ' whatever the mapping wrote.
                        If keihikubun.getRow_KeihikubunMaster_From_HaccyusyaMaster_標準(rowKeihikubun, dr_Hyoujyun) Then

                        End If

                    End If

                Case "Z"


                    Dim clsDM_User As New DataManager_User(Global_Variable.CS_User)

                    Dim dr_User As DataSet_User.T231Row = Nothing

                    If clsDM_User.GetRow_T231_L000_L001(Me._dsUser, dr_User, intID, intHyoujyunUserID) Then

                        keihikubun.getRow_KeihikubunMaster_From_HaccyusyaMaster_ユーザー(rowKeihikubun, dr_User)

                    End If

            End Select

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Decodes the report pattern keys packed into the record's spare columns. A043 holds the
    ''' Kaisou keys, A042 holds the pattern keys, and A029 holds the rule.
    ''' </summary>
    Friend Function Get_CyouhyouPattern_From_HaccyuusyaMaster(ByRef rowCyouhyouPattern As Row_CyouhyouPatternMaster, intHaccyuusyaID As Integer, strHaccyuusyaHyoujyunUser As String) As Boolean
        Try
            Dim intID As Integer = intHaccyuusyaID
            Dim intHyoujyunUserID As Integer = 0

            ' These defaults reach the row when the record is missing, a column is null, or the
            ' code is neither "0" nor "Z". Kaisou_ID stays -1 only in those cases.
            Dim intKaisouID As Integer = -1
            Dim strKaisouHyoujyunUser As String = ""
            Dim strCyouhyouPatternID As String = ""
            Dim strCyouhyouPatternHyoujyunUser As String = ""
            Dim strRule As String = ""

            Select Case strHaccyuusyaHyoujyunUser

                Case "0"

                    Dim clsDM_Hyoujyun As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)

                    Dim dr_Hyoujyun As DataSet_Hyoujyun.T131Row = Nothing

                    If clsDM_Hyoujyun.GetRow_T131_L000_L001(Me._dsHyoujyun, dr_Hyoujyun, intID, intHyoujyunUserID) Then


                        If Not dr_Hyoujyun.IsA043_A_予備10Null Then

                            Dim tmp As String = dr_Hyoujyun.A043_A_予備10

                            ' Padding an empty value to one space lets Substring(0, 1) and
                            ' Substring(1) run without throwing.
                            If tmp.Length < 1 Then tmp = tmp.PadRight(1)


                            Dim tmpKaisouID As Integer

                            ' The first character is the Kaisou user code and the rest is the
                            ' numeric ID. For example, "Z12" gives Kaisou_HyoujyunUser "Z" and
                            ' Kaisou_ID 12. A failed parse, such as "Z" alone or "Zab", leaves
                            ' tmpKaisouID at 0, not -1.
                            Integer.TryParse(tmp.Substring(1), tmpKaisouID)

                            intKaisouID = tmpKaisouID

                            strKaisouHyoujyunUser = tmp.Substring(0, 1)

                        End If

                        If Not dr_Hyoujyun.IsA042_A_予備9Null Then


                            Dim tmp As String = dr_Hyoujyun.A042_A_予備9

                            ' Padding to three characters keeps Substring(2) and Substring(1, 1)
                            ' in range. An empty value becomes three spaces, giving ID "" and
                            ' HyoujyunUser " ".
                            If tmp.Length < 3 Then tmp = tmp.PadRight(3)

                            ' Characters from index 2 onward are the pattern ID, the character at
                            ' index 1 is its user code, and index 0 is ignored. For example, "xZ5"
                            ' gives ID "5" and HyoujyunUser "Z".
                            strCyouhyouPatternID = tmp.Substring(2)

                            strCyouhyouPatternHyoujyunUser = tmp.Substring(1, 1)

                        End If

                        If Not dr_Hyoujyun.IsA029_A_予備1Null Then

                            strRule = dr_Hyoujyun.A029_A_予備1

                        End If

                    End If

                Case "Z"

                    Dim clsDM_User As New DataManager_User(Global_Variable.CS_User)

                    Dim dr_User As DataSet_User.T231Row = Nothing

                    If clsDM_User.GetRow_T231_L000_L001(Me._dsUser, dr_User, intID, intHyoujyunUserID) Then

                        ' Same column layout and decoding as the standard branch, read from the
                        ' T231 user row.
                        If Not dr_User.IsA043_A_予備10Null Then

                            Dim tmp As String = dr_User.A043_A_予備10

                            If tmp.Length < 1 Then tmp = tmp.PadRight(1)


                            Dim tmpKaisouID As Integer

                            Integer.TryParse(tmp.Substring(1), tmpKaisouID)

                            intKaisouID = tmpKaisouID

                            strKaisouHyoujyunUser = tmp.Substring(0, 1)

                        End If

                        If Not dr_User.IsA042_A_予備9Null Then


                            Dim tmp As String = dr_User.A042_A_予備9

                            If tmp.Length < 3 Then tmp = tmp.PadRight(3)

                            strCyouhyouPatternID = tmp.Substring(2)

                            strCyouhyouPatternHyoujyunUser = tmp.Substring(1, 1)

                        End If

                        If Not dr_User.IsA029_A_予備1Null Then

                            strRule = dr_User.A029_A_予備1

                        End If

                    End If

            End Select


            ' All six fields are overwritten on every successful pass, including with the defaults
            ' when nothing was read.
            rowCyouhyouPattern.Kaisou_ID = intKaisouID
            rowCyouhyouPattern.Kaisou_HyoujyunUser = strKaisouHyoujyunUser
            rowCyouhyouPattern.ID = strCyouhyouPatternID
            rowCyouhyouPattern.HyoujyunUser = strCyouhyouPatternHyoujyunUser
            rowCyouhyouPattern.Rule = strRule
            rowCyouhyouPattern.Comments = ""


            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Applies one haccyuusya price setting string to the detail row at index i, and fixes the
    ''' shared Saiyou and Chiku rules from the first setting that carries either value.
    ''' </summary>
    Private Function SetCollection_HaccyuusyaMaster_To_TankaSyousaiSettei_Sub(ByRef cltTankaSyousaiSettei As ObservableCollection(Of row_単価詳細設定), i As Integer, strSettei As String, ByRef strRule_Saiyou As String, ByRef strRule_Chiku As String) As Boolean

        Try

            Dim intTanka As Integer = 0
            Dim strTanka As String = ""

            Dim strTekiyou As String = ""

            Dim strSaiyou As String = ""
            Dim strChiku As String = ""
            Dim strKoujyoNenGetu As String = ""

            ' A setting must contain ":" after at least one character. If the string is null,
            ' empty, has no colon, or starts with a colon, nothing changes and True is returned.
            If String.IsNullOrEmpty(strSettei) OrElse strSettei.IndexOf(":") <= 0 Then Return True

            ' An index past the end of the collection is skipped silently, not treated as an
            ' error.
            If cltTankaSyousaiSettei.Count <= i Then
                Return True
            End If

            Dim clsViewModel_Tanka As New ViewModel_Tanka

            ' ViewModel_Tanka splits the setting string into the price kind number, its price,
            ' tekiyou, saiyou, chiku and koujyo year-month parts.
            If clsViewModel_Tanka.Get_HaccyuusyaMaster_Tanka(intTanka, strTanka, strTekiyou, strSaiyou, strChiku, strKoujyoNenGetu, strSettei) Then

                ' The parsed values are written only when the setting's price kind matches this
                ' row's TankaSyuruiNo, so a setting for another price kind leaves the row
                ' unchanged.
                If cltTankaSyousaiSettei(i).TankaSyuruiNo = intTanka Then

                    cltTankaSyousaiSettei(i).Saiyou = strSaiyou

                    ' TekiyouNengetu is filled from the parsed koujyo year-month part, not from
                    ' strTekiyou.
                    cltTankaSyousaiSettei(i).TekiyouNengetu = strKoujyoNenGetu

                    cltTankaSyousaiSettei(i).Chiku = strChiku

                    If Not String.IsNullOrEmpty(strSaiyou) Or Not String.IsNullOrEmpty(strChiku) Then

                        ' Both rule strings are set only while both are still empty and this
                        ' setting has a saiyou or chiku value. The first such setting fixes both
                        ' rules, one of which may stay empty, and later calls leave them
                        ' unchanged. For example, if saiyou is "A" and chiku is "", the rules
                        ' become "A" and "", and subsequent settings cannot change them.
                        If String.IsNullOrEmpty(strRule_Saiyou) And String.IsNullOrEmpty(strRule_Chiku) Then

                            '採用
                            If String.IsNullOrEmpty(strRule_Saiyou) Then

                                strRule_Saiyou = strSaiyou

                            Else

                                strRule_Saiyou = ""

                            End If

                            '地区
                            If String.IsNullOrEmpty(strRule_Chiku) Then

                                strRule_Chiku = strChiku

                            Else

                                strRule_Chiku = ""

                            End If

                        End If

                    End If

                End If

            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Copies the haccyuusya record's A029 column into rowKeisanSettei.Rule. Rule keeps its
    ''' previous value if the record is not found, the column is null, or the code is neither "0"
    ''' nor "Z". strRule_KeisanSettei is not read or written.
    ''' </summary>
    Friend Function Set_HaccyuusyaMaster_To_KeisanSettei(ByRef rowKeisanSettei As Row_KeisanSetteiMaster, intHaccyuusyaID As Integer, strHaccyuusyaHyoujyunUser As String, ByRef strRule_KeisanSettei As String) As Boolean

        Try

            Dim intID As Integer = intHaccyuusyaID
            Dim intHyoujyunUserID As Integer = 0


            Select Case strHaccyuusyaHyoujyunUser

                Case "0"

                    Dim clsDM_Hyoujyun As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)

                    Dim dr_Hyoujyun As DataSet_Hyoujyun.T131Row = Nothing

                    If clsDM_Hyoujyun.GetRow_T131_L000_L001(Me._dsHyoujyun, dr_Hyoujyun, intID, intHyoujyunUserID) Then

                        If Not dr_Hyoujyun.IsA029_A_予備1Null Then

                            rowKeisanSettei.Rule = dr_Hyoujyun.A029_A_予備1

                        End If

                    End If

                Case "Z"

                    Dim clsDM_User As New DataManager_User(Global_Variable.CS_User)

                    Dim dr_User As DataSet_User.T231Row = Nothing

                    If clsDM_User.GetRow_T231_L000_L001(Me._dsUser, dr_User, intID, intHyoujyunUserID) Then

                        If Not dr_User.IsA029_A_予備1Null Then

                            rowKeisanSettei.Rule = dr_User.A029_A_予備1

                        End If

                    End If

            End Select

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try


    End Function


    ''' <summary>
    ''' Same A029-to-Rule copy as Set_HaccyuusyaMaster_To_KeisanSettei, applied to a report pattern
    ''' row. Rule keeps its old value when nothing is read.
    ''' </summary>
    Friend Function Set_HaccyuusyaMaster_To_CyouhyouPattern(ByRef rowCyouhyouPattern As Row_CyouhyouPatternMaster, intHaccyuusyaID As Integer, strHaccyuusyaHyoujyunUser As String, ByRef strRule_CyouhyouPattern As String) As Boolean

        Try

            Dim intID As Integer = intHaccyuusyaID
            Dim intHyoujyunUserID As Integer = 0


            Select Case strHaccyuusyaHyoujyunUser

                Case "0"

                    Dim clsDM_Hyoujyun As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)

                    Dim dr_Hyoujyun As DataSet_Hyoujyun.T131Row = Nothing

                    If clsDM_Hyoujyun.GetRow_T131_L000_L001(Me._dsHyoujyun, dr_Hyoujyun, intID, intHyoujyunUserID) Then

                        If Not dr_Hyoujyun.IsA029_A_予備1Null Then

                            rowCyouhyouPattern.Rule = dr_Hyoujyun.A029_A_予備1

                        End If

                    End If

                Case "Z"

                    Dim clsDM_User As New DataManager_User(Global_Variable.CS_User)

                    Dim dr_User As DataSet_User.T231Row = Nothing

                    If clsDM_User.GetRow_T231_L000_L001(Me._dsUser, dr_User, intID, intHyoujyunUserID) Then

                        If Not dr_User.IsA029_A_予備1Null Then

                            rowCyouhyouPattern.Rule = dr_User.A029_A_予備1

                        End If

                    End If

            End Select

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function

End Class

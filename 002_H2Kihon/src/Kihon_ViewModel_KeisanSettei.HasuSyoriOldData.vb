' Part of the calculation-settings view model that writes edited settings back into stored rows
' and translates rounding settings between display text and numeric codes.
' Update_ViewModel設計書_Row_T031_施工P設定 merges the package setting into the semicolon-delimited 予備8
' string of a T031 row. Save_KeisanSettei_Sagyo refreshes the detail rows, serializes the header
' through KeisanSettei_LoadAndSave, and stores the result on the matching U031 row. The converter
' pairs translate in both directions, either by looking up a T400 list (row number against list
' text) or through fixed tables. The two save methods catch exceptions, log them to myEventlog and
' return False instead of throwing.
Imports H2.Kihon
Imports System.ComponentModel
Imports GrapeCity.Windows.SpreadGrid
Imports DORVEVIA.Kihon
Imports H2Classes.Model
Imports SkClasses.Common
Imports SkClasses.WPF.Collections

    Partial Public Class Kihon_ViewModel_KeisanSettei
        Implements INotifyPropertyChanged, IDisposable

#Region "データModel(Row_T000_在来設定データ)"

        ''' <summary>
        ''' Backing field for GItoGYConvert; this part only stores and returns it and raises no
        ''' change notification.
        ''' </summary>
        Private _GItoGYConvert As Boolean
#End Region

#Region "VM_施工パッケージ"

        ''' <summary>
        ''' Returns False without touching the row when there is no Global_Variable or the program
        ''' runs in Ver2_積算Mode; otherwise True unless an exception is logged.
        ''' </summary>
        Protected Overridable Function Update_ViewModel設計書_Row_T031_施工P設定(RowT031 As Row_T031_設計書_積算) As Boolean
            Dim parameter As New SkClasses.Common.SkStringMath.SkStringData
            Dim NewStr As String
            Dim VM_Value As String = ViewModel_施工P設定.Get施工パッケージ設定値SaveValue()

            Try
                If Me.Global_Variable Is Nothing OrElse Global_Variable.Program_Mode = H27定数_Mode.Ver2_積算Mode Then Return False

                NewStr = RowT031.T031_M900_M_予備8

                ' Only a value that differs from 施工P設定 is written, both to its own column and as a
                ' "施工パッケージ設定=" entry merged into the existing 予備8 string via PrmSet.
                If (VM_Value <> 施工P設定) Then
                    RowT031.T031_M900_施工パッケージ設定 = VM_Value
                    NewStr = parameter.PrmSet(NewStr, "施工パッケージ設定=" & VM_Value)
                End If

                ' Normalizes the separators: a non-blank string gets a trailing ";" and doubled
                ' separators are collapsed, so "A=1;;" is stored as "A=1;". A blank string is left
                ' as it is.
                If Not String.IsNullOrWhiteSpace(NewStr) AndAlso Not NewStr.EndsWith(";") Then NewStr &= ";"
                If NewStr IsNot Nothing AndAlso NewStr.Contains(";;") Then
                    NewStr = NewStr.Replace(";;", ";")
                End If
                RowT031.T031_M900_M_予備8 = NewStr

            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Error)
                Return False
            End Try
            Return True
        End Function
        ''' <summary>
        ''' Removes every ";"-separated entry that starts with "ｴﾘｱｽ関数" and keeps the rest in order,
        ''' with a trailing ";". For example, "A=1;ｴﾘｱｽ関数X;B=2" becomes "A=1;B=2;". The input must
        ''' not be Nothing, because Split is called on it.
        ''' </summary>
        Private Sub エイリアス関数DataClear(ByRef strエイリアス関数Data As String)
            Dim strArray As String() = strエイリアス関数Data.Split(";"c)
            Dim converted_s = From x In strArray Where Not x.StartsWith("ｴﾘｱｽ関数")
            strエイリアス関数Data = String.Join(";", converted_s)
            If strエイリアス関数Data Is Nothing Then
                strエイリアス関数Data = ""
            Else
                If Not strエイリアス関数Data.EndsWith(";") Then strエイリアス関数Data &= ";"
            End If
        End Sub
        ''' <summary>
        ''' Complement of エイリアス関数DataClear: keeps only the "ｴﾘｱｽ関数" entries, joined without a
        ''' trailing ";". For example, "A;ｴﾘｱｽ関数1;ｴﾘｱｽ関数2;" gives "ｴﾘｱｽ関数1;ｴﾘｱｽ関数2", and an input
        ''' with no such entry gives "".
        ''' </summary>
        Private Function Getエイリアス関数Data(strエイリアス関数Data As String) As String
            Dim strArray As String() = strエイリアス関数Data.Split(";"c)
            Dim converted_s = (From x In strArray Where x.StartsWith("ｴﾘｱｽ関数")).ToArray
            Select Case converted_s.Length
                Case 0
                    Return ""
                Case Else
                    Return String.Join(";", converted_s)
            End Select
        End Function

        Public Overridable Function Save_KeisanSettei_Sagyo() As Boolean

            Try

                Dim Manager_Sagyo = New H2Classes.Model.DataManager_Sagyo(Me.Global_Variable.CS_Sagyo)
                Dim dataSet_Sagyo = New H2Classes.Model.DataSet_Sagyo

                ' Loads every U031 row for the design-document number, then picks the first one
                ' with the header's 積算No. If none matches, the assignment to Row_U031 throws and
                ' the catch returns False.
                Manager_Sagyo.U031_FillBy_L000(dataSet_Sagyo, _Row_KeisanSettei_Header.設計書No)
                Dim Row_U031 = dataSet_Sagyo.U031.Where(Function(a) a.L001_積算No = Me._Row_KeisanSettei_Header.積算No).FirstOrDefault


                Dim calKeisanSetei = New KeisanSettei_LoadAndSave
                Dim strRet As String = ""
                Dim strMei As New List(Of Row_KeisanSettei_Meisai)

                ' The hasusyori items update their details before the detail collection is copied
                ' into the header, so the copy reflects those updates.
                For Each item In Me._KeisanSettei_HasusyoriCollection
                    item.計算設定明細Update()
                Next

                Me._Row_KeisanSettei_Header.Row_KeisanSettei_Meisai1 = Me._KeisanSettei_MeisaiCollection.ToList
                ' On success, the string left in strRet becomes M035_M_予備7. On failure, the method
                ' returns before anything is written to the database.
                If calKeisanSetei.Keisansetei_Hozon_Main(strRet, Me._Row_KeisanSettei_Header) Then
                    Row_U031.M035_M_予備7 = strRet
                Else
                    Return False
                End If

                ' The method's result is the outcome of writing the dataset back.
                Return Manager_Sagyo.U031_Update(dataSet_Sagyo)

            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Error)
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Maps display text to the T400 row number (L003_行), taking the first match. For the two
        ''' rounding keys, a leading "小数第１位" is removed first, so "小数第１位切り上げ" is looked up as
        ''' "切り上げ". A Nothing value makes the ?. test evaluate as False, so no prefix is stripped.
        ''' Unknown text sets "" and returns False. Other Komoku return False and leave OldDataValue
        ''' unchanged.
        ''' </summary>
        Protected Function HasusyoriConvertToOldData(Komoku As String, NewDataValue As String, ByRef OldDataValue As String, lstT400 As List(Of Row_T400)) As Boolean
            Select Case Komoku
                Case "表題_単位当り金額_端数処理", "端数処理方法"
                    If NewDataValue?.StartsWith("小数第１位") Then NewDataValue = NewDataValue.Substring("小数第１位".Length)
                    Dim Row_T400 = lstT400.Where(Function(a) a.A010_リストデータ = NewDataValue).FirstOrDefault
                    If Row_T400 Is Nothing Then
                        OldDataValue = ""
                        Return False
                    Else
                        OldDataValue = Row_T400.L003_行
                        Return True
                    End If

                Case "明細種類別小数端数処理"
                    Dim Row_T400 = lstT400.Where(Function(a) a.A010_リストデータ = NewDataValue).FirstOrDefault
                    If Row_T400 Is Nothing Then
                        OldDataValue = ""
                        Return False
                    Else
                        OldDataValue = Row_T400.L003_行
                        Return True
                    End If
                Case Else
                    Return False
            End Select
        End Function
        ''' <summary>
        ''' Fixed-table variant. For 端数処理方法, the codes "4"/"5"/"6" fold into "0"/"1"/"2", and the ※
        ''' variants map to "1000" through "1002". An unlisted value there leaves OldDataValue
        ''' unchanged but still returns True. 表題_単位当り金額_端数処理 maps its 14 texts to "0" through "13"
        ''' and returns False for any other text.
        ''' </summary>
        Protected Function HasusyoriConvertToOldData(Komoku As String, NewDataValue As String, ByRef OldDataValue As String) As Boolean
            Select Case Komoku
                Case "端数処理方法"
                    Select Case NewDataValue
                        Case "四捨五入", "0", "4"
                            OldDataValue = "0"
                        Case "切り上げ", "1", "5"
                            OldDataValue = "1"
                        Case "切り捨て", "2", "6"
                            OldDataValue = "2"
                        Case "処理しない", "3"
                            OldDataValue = "3"
                        Case "※四捨五入"
                            OldDataValue = "1000"
                        Case "※切り上げ"
                            OldDataValue = "1001"
                        Case "※切り捨て"
                            OldDataValue = "1002"
                    End Select
                Case "表題_単位当り金額_端数処理"
                    Select Case NewDataValue
                        Case "小数第１位四捨五入"
                            OldDataValue = "0"
                        Case "小数第１位切り上げ"
                            OldDataValue = "1"
                        Case "小数第１位切り捨て"
                            OldDataValue = "2"
                        Case "処理しない"
                            OldDataValue = "3"
                        Case "有効４桁四捨五入"
                            OldDataValue = "4"
                        Case "有効４桁切り上げ"
                            OldDataValue = "5"
                        Case "有効４桁切り捨て"
                            OldDataValue = "6"
                        Case "有効４桁四捨五入※"
                            OldDataValue = "7"
                        Case "有効４桁切り上げ※"
                            OldDataValue = "8"
                        Case "有効４桁切り捨て※"
                            OldDataValue = "9"
                        Case "有効３桁四捨五入"
                            OldDataValue = "10"
                        Case "有効３桁切り上げ"
                            OldDataValue = "11"
                        Case "有効３桁切り捨て"
                            OldDataValue = "12"
                        Case "率あり・率なし"
                            OldDataValue = "13"
                        Case Else
                            Return False
                    End Select
                Case Else
                    Return False
            End Select
            Return True
        End Function
        ''' <summary>
        ''' Reverse of the T400 overload. A non-integer code or a code with no matching row gives ""
        ''' and False. For any Komoku except 明細種類別小数端数処理, codes 0 to 2 get the "小数第１位" prefix, which
        ''' the forward overload strips again. For example, code 1 with list text X yields "小数第１位X".
        ''' </summary>
        Protected Function HasusyoriConvertFromOldDataToString(Komoku As String, OldDataValue As String, ByRef NewDataValue As String, lstT400 As List(Of Row_T400)) As Boolean
            NewDataValue = ""
            Dim intData As Integer

            If Int32.TryParse(OldDataValue, intData) = False Then
                Return False
            End If


            Dim Row_T400 = lstT400.Where(Function(a) a.L003_行 = intData).FirstOrDefault

            If Row_T400 Is Nothing Then
                Return False
            End If
            NewDataValue = Row_T400.A010_リストデータ

            If Komoku = "明細種類別小数端数処理" Then Return True
            If intData >= 0 AndAlso intData <= 2 Then
                NewDataValue = "小数第１位" & NewDataValue
            End If
            Return True


        End Function
        ''' <summary>
        ''' Fixed-table reverse. 端数処理方法 maps "4" to "6" to the same text as "0" to "2", so a round
        ''' trip through the forward table returns the lower code. 丸め桁 sets "10004" for codes "4" to
        ''' "9", sets "0" for anything else, and always returns True. 端数処理 covers "0" to "12" only,
        ''' so "13" returns False.
        ''' </summary>
        Protected Function HasusyoriConvertFromOldDataToString(Komoku As String, OldDataValue As String, ByRef NewDataValue As String) As Boolean
            Select Case Komoku
                Case "端数処理方法"
                    Select Case OldDataValue
                        Case "0", "4"
                            NewDataValue = "四捨五入"
                        Case "1", "5"
                            NewDataValue = "切り上げ"
                        Case "2", "6"
                            NewDataValue = "切り捨て"
                        Case "3"
                            NewDataValue = "処理しない"
                        Case "1000"
                            NewDataValue = "※四捨五入"
                        Case "1001"
                            NewDataValue = "※切り上げ"
                        Case "1002"
                            NewDataValue = "※切り捨て"
                        Case Else
                            Return False
                    End Select
                Case "丸め桁"
                    Select Case OldDataValue
                        Case "4", "5", "6", "7", "8", "9"
                            NewDataValue = "10004"
                        Case Else
                            NewDataValue = "0"
                    End Select
                Case "端数処理"
                    Select Case OldDataValue
                        Case "0"
                            NewDataValue = "小数第１位四捨五入"
                        Case "1"
                            NewDataValue = "小数第１位切り上げ"
                        Case "2"
                            NewDataValue = "小数第１位切り捨て"
                        Case "3"
                            NewDataValue = "処理しない"
                        Case "4"
                            NewDataValue = "有効４桁四捨五入"
                        Case "5"
                            NewDataValue = "有効４桁切り上げ"
                        Case "6"
                            NewDataValue = "有効４桁切り捨て"
                        Case "7"
                            NewDataValue = "有効４桁四捨五入※"
                        Case "8"
                            NewDataValue = "有効４桁切り上げ※"
                        Case "9"
                            NewDataValue = "有効４桁切り捨て※"
                        Case "10"
                            NewDataValue = "有効３桁四捨五入"
                        Case "11"
                            NewDataValue = "有効３桁切り上げ"
                        Case "12"
                            NewDataValue = "有効３桁切り捨て"
                        Case Else
                            Return False
                    End Select
                Case Else
                    Return False
            End Select
            Return True

        End Function
        Public Property GItoGYConvert As Boolean
            Get
                Return _GItoGYConvert
            End Get
            Set(value As Boolean)
                _GItoGYConvert = value
            End Set
        End Property

#End Region

    End Class

' Parses and stores calculation settings, which are held as XML text of a Row_KeisanSettei_Header,
' and builds the twelve rounding choices that combine a significant-digit count with a rounding
' method. Keisansetei_Read_Main turns the text into a header and Keisansetei_Hozon_Main turns a
' header back into text. A lookup by 設定項目ID runs in three steps: the dictionary overload fills in
' missing keys, the string overload parses the data into its detail rows, and the private list
' overload returns the 設定値 of the first row whose 名称_ID matches.
Imports System.Xml
Imports System.Xml.Serialization


''' <summary>
''' 価格表の数量端数で『有効桁数』を追加
''' </summary>
Public Class 明細数量端数処理with有効桁ItemsList
	Inherits 明細数量端数処理ItemsList

	Public Sub New()
		' Builds four digit counts times three methods, giving twelve parameters; each 名称 is the
		' digit label followed by the method, for example "有効３桁切り捨て".
		Dim str端数処理方法() As String = New String() {"切り上げ", "切り捨て", "四捨五入"}
		Dim dic端数処理内容 As New Dictionary(Of String, Integer) From _
			{{"有効４桁", 10004}, {"有効３桁", 10003}, {"有効２桁", 10002}, {"有効１桁", 10001}}

		For Each kv As KeyValuePair(Of String, Integer) In dic端数処理内容
			For i As Integer = 0 To 2
				Dim par As New 端数処理Parameter()
				par.名称 = kv.Key & str端数処理方法(i)
				par.端数処理方法 = str端数処理方法(i)
				' Values above 10000 carry a significant-digit count as the value minus 10000, so
				' 10003 gives 端数処理有効桁 3, while 端数処理丸め桁 is set to 4.
				If kv.Value > 10000 Then
					par.端数処理有効桁 = kv.Value - 10000
					par.端数処理丸め桁 = 4
				Else
					par.端数処理丸め桁 = kv.Value
				End If
				par.自動位下げ = True
				Me.Add(par)
			Next
		Next

	End Sub

End Class

''' <summary>
''' 計算設定のDataの読込と記録
''' </summary>
Public Class KeisanSettei_LoadAndSave
	Private myEventlog As SkClasses.Common.SkLog.SKEventLog
	Private myFilelog As SkClasses.Common.SkLog.SKFileLog
	Private Global_Variable As H2Classes.Model.Global_Variable

	Sub New()
		' TryCast leaves a field Nothing when the application property is missing or holds another
		' type, so the constructor never throws for that reason.
		myEventlog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)              ' 日付ファイル（Event Log 書込用）
		myFilelog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)                 ' 日付ファイル（Debug 時のFileへの書込用）
		Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
	End Sub

    ''' <summary>
    ''' xml読込から実体を抽出
    ''' </summary>
    ''' <param name="strPrm"></param>
    ''' <param name="recRow_KeisanSettei_Header1"></param>
    ''' <returns></returns>
    Public Function Keisansetei_Read_Main(strPrm As String, ByRef recRow_KeisanSettei_Header1 As H2Classes.Model.Row_KeisanSettei_Header) As Boolean

		Try

			Dim xml As XmlSerializer = New XmlSerializer(GetType(H2Classes.Model.Row_KeisanSettei_Header))
			Dim reader As System.IO.StringReader = New System.IO.StringReader(strPrm)

			' If Deserialize throws, this assignment does not run, so the caller's argument keeps
			' whatever it held before and False is returned.
			recRow_KeisanSettei_Header1 = CType(xml.Deserialize(reader), H2Classes.Model.Row_KeisanSettei_Header)


		Catch ex As Exception
			Return False
		End Try


		Return True

	End Function

    ''' <summary>
    ''' 計算設定から値を取り出す
    ''' Public Function Get設定値(ByVal str設定項目ID As String, ByVal 計算設定データ As String, ByRef decResult As String, ByRef strErrorMessage As String) As Boolean
    ''' </summary>
    ''' <param name="gdicPrm"></param>
    ''' <returns></returns>
    Public Function Get設定値(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean

		Try
			' Missing keys are filled with "" first, so absent data produces the "data does not
			' exist" message from the next overload rather than a missing-key exception.
			If Not gdicPrm.ContainsKey("設定項目ID") Then
				gdicPrm.Add("設定項目ID", "")	' 設定項目ID 
			End If
			If Not gdicPrm.ContainsKey("Data") Then
				gdicPrm.Add("Data", "")	' 計算設定データ
			End If
			If Not gdicPrm.ContainsKey("結果") Then
				gdicPrm.Add("結果", "")	' 結果
			End If
			If Not gdicPrm.ContainsKey("ErrorMessage") Then
				gdicPrm.Add("ErrorMessage", "")	' ErrorMessage
			End If

			' The dictionary entries are passed to ByRef parameters, so the 結果 and ErrorMessage
			' values set by the string overload are copied back into the dictionary.
			Return Get設定値(gdicPrm("設定項目ID"), gdicPrm("Data"), gdicPrm("結果"), gdicPrm("ErrorMessage"))

		Catch ex As Exception
			gdicPrm("ErrorMessage") = ex.Message
			Return False
		End Try

	End Function
	''' <summary>
	''' 計算設定から値を取り出す
	''' </summary>
	''' <param name="str設定項目ID">設定項目ID 名称_ID</param>
	''' <param name="計算設定データ">計算設定データ</param>
	''' <param name="decResult">結果</param>
	''' <param name="strErrorMessage">エラーメッセージ</param>
	''' <returns></returns>
	Public Function Get設定値(ByVal str設定項目ID As String, ByVal 計算設定データ As String, ByRef decResult As String, ByRef strErrorMessage As String) As Boolean

		Try
			' Null or empty data is rejected before parsing, and the result is cleared to "".
			If String.IsNullOrEmpty(計算設定データ) Then
				strErrorMessage = $"計算設定データが存在しません。"
				decResult = ""
				Return False
			End If

			Dim lst計算設定 As List(Of H2Classes.Model.Row_KeisanSettei_Meisai) = Get計算設定List(計算設定データ)

			Return Get設定値(str設定項目ID, lst計算設定, decResult, strErrorMessage)

		Catch ex As Exception
			' On an unexpected exception the result is set to 0, which becomes the string "0", and
			' the message is returned to the caller.
			decResult = 0
			strErrorMessage = ex.Message
			Return False

		End Try

	End Function

	Private Function Get計算設定List(ByVal 計算設定データ As String) As List(Of H2Classes.Model.Row_KeisanSettei_Meisai)

		Try

            Dim keisanSetteiLoadAndSave As KeisanSettei_LoadAndSave = New KeisanSettei_LoadAndSave()
            Dim objPrm As New Dictionary(Of String, Object)
            Dim row_KeisanSettei_Header As H2Classes.Model.Row_KeisanSettei_Header = New H2Classes.Model.Row_KeisanSettei_Header

			' The Boolean result is not checked, so unparsable data returns the detail list of the
			' freshly constructed header; the list overload then reports Nothing or an empty list
			' as missing data.
			keisanSetteiLoadAndSave.Keisansetei_Read_Main(計算設定データ, row_KeisanSettei_Header)

			Return row_KeisanSettei_Header.Row_KeisanSettei_Meisai1

		Catch ex As Exception
			Throw
		End Try


	End Function

	Private Function Get設定値(ByVal str設定項目ID As String, ByVal lst計算設定明細 As List(Of H2Classes.Model.Row_KeisanSettei_Meisai), ByRef strResult As String, ByRef strErrorMessage As String) As Boolean

		If lst計算設定明細 Is Nothing OrElse lst計算設定明細.Count = 0 Then
			strErrorMessage = $"計算設定データが存在しません。"
			Return False
		End If

		' Matching is exact on 名称_ID, and when several rows share an ID only the first one is
		' used; on failure strResult keeps its incoming value.
		Dim lst = lst計算設定明細.Where(Function(dr) dr.名称_ID = str設定項目ID).ToArray
		If lst.FirstOrDefault Is Nothing Then
			strErrorMessage = $"設定項目ID：『{str設定項目ID}』は計算設定データに存在しません。"
			Return False
		End If

		strResult = lst.FirstOrDefault.設定値            ' 設定値を返す
		Return True

	End Function

    ''' <summary>
    ''' xm保存
    ''' </summary>
    ''' <param name="strPrm"></param>
    ''' <param name="recRow_KeisanSettei_Header1"></param>
    ''' <returns></returns>
    Public Function Keisansetei_Hozon_Main(ByRef strPrm As String, ByVal recRow_KeisanSettei_Header1 As H2Classes.Model.Row_KeisanSettei_Header) As Boolean

		' No Try block is used here, so serialization exceptions reach the caller; on success the
		' method always returns True.
		Dim xml As XmlSerializer = New XmlSerializer(GetType(H2Classes.Model.Row_KeisanSettei_Header))
		Dim writer As System.IO.StringWriter = New System.IO.StringWriter()
		xml.Serialize(writer, recRow_KeisanSettei_Header1)
		strPrm = writer.ToString


		Return True

	End Function


End Class

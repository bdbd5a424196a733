' Moves lookup values between the active row of a GrapeCity SpreadGrid and selection row objects,
' and defines an event-args type holding a current value, a new value and a Cancel flag. Each
' subclass of the abstract base pairs two steps: setActiveRowInstance copies the active row's key
' columns into a Row_Select_Base instance, and setSpreadGridCells writes chosen items back into
' that same row. The shared _GcSpreadGrid field must be assigned first, because the overrides that
' touch cells read ActiveRowIndex from it. The expense-category classes clear each other's
' columns, so choosing a category blanks its rule and choosing a rule blanks the category fields.
Imports H2Classes

Public Class ParameterCenterSetteiEventArgs
	Inherits EventArgs

#Region "プロパティー"
	Protected _CurrentValue As String
	Property CurrentValue() As String
		Get
			Return _CurrentValue
		End Get
		Set(value As String)
			_CurrentValue = value
		End Set
	End Property

	Protected _NewValue As String
	Property NewValue() As String
		Get
			Return _NewValue
		End Get
		Set(value As String)
			_NewValue = value
		End Set
	End Property

	Protected _Cancel As Boolean
	Property Cancel() As Boolean
		Get
			Return _Cancel
		End Get
		Set(value As Boolean)
			_Cancel = value
		End Set
	End Property
#End Region

	''' <summary>
	''' Starts with Cancel False and NewValue Nothing; the one-argument constructor chains here
	''' first and then fills CurrentValue.
	''' </summary>
	Sub New()
		'--初期化子--
		Cancel = False
		NewValue = Nothing
	End Sub

	Sub New(strCurrentValue As String)
		Me.New()
		Me.CurrentValue = strCurrentValue
	End Sub
End Class

''' <summary>
''' Subclasses differ only in which grid columns they read and write; every cell access targets the
''' row at ActiveRowIndex.
''' </summary>
Friend MustInherit Class Master_View_Haccyuusya_Sub

#Region "プロパティー"
	''' <summary>
	''' Filled by the caller, not by this class; if it is Nothing, any override that reads or writes
	''' cells fails.
	''' </summary>
	Friend _GcSpreadGrid As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
#End Region

#Region "メソッド"
	''' <summary>
	''' The parameter is ByRef, but the overrides only set properties on the object passed in; none
	''' of them replaces the instance.
	''' </summary>
	Friend MustOverride Sub setActiveRowInstance(ByRef ActiveRowInstance As Model.Row_Select_Base)
	''' <summary>
	''' Overrides that call First() write only the first item and throw on an empty sequence; only
	''' the 地区設定 override checks for Nothing or empty input.
	''' </summary>
	Friend MustOverride Sub setSpreadGridCells(SelectedItems As IEnumerable(Of Model.Row_Select_Base))

	''' <summary>
	''' Unlike the 地区設定 override, the trailing ";" is kept here.
	''' </summary>
	Protected Function ルール文字の連結(SelectedItems As IEnumerable(Of Model.Row_Select_Base)) As String
		Dim strAns As String = ""
		For Each row As Model.Row_Select_Base In SelectedItems
			' Only non-empty keywords are kept, and each one gets a trailing ";" (the picker of 006
			' splits the rule on ";"). For example, "A", "" and "B" give "A;B;". No items give "".
			If IsNothing(row.KeyWord) = False AndAlso row.KeyWord = "" = False Then
				strAns += row.KeyWord + ";"
			End If
		Next
		Return strAns
	End Function
#End Region

End Class

Friend Class Master_View_Haccyuusya_KeisanSettei
	Inherits Master_View_Haccyuusya_Sub

#Region "メソッド"
	Friend Overrides Sub setActiveRowInstance(ByRef ActiveRowInstance As Model.Row_Select_Base)
		' Cell values are Object and are assigned to the properties by implicit conversion.
		ActiveRowInstance.HyoujyunUser = _GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeisanSetteiHyoujyunUser").Value
		ActiveRowInstance.ID = _GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeisanSetteiID").Value
	End Sub

	Friend Overrides Sub setSpreadGridCells(SelectedItems As IEnumerable(Of Model.Row_Select_Base))
		' Three columns are written from the first selected item; the rule column is left as it
		' was.
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeisanSetteiHyoujyunUser").Value = SelectedItems.First().HyoujyunUser
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeisanSetteiID").Value = SelectedItems.First().ID
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeisanSetteiName").Value = SelectedItems.First().Name
	End Sub
#End Region
End Class

Friend Class Master_View_Haccyuusya_KeisanSettei_Rule
	Inherits Master_View_Haccyuusya_Sub

#Region "メソッド"
	''' <summary>
	''' Intentionally empty, so the instance keeps whatever the caller put in it.
	''' </summary>
	Friend Overrides Sub setActiveRowInstance(ByRef ActiveRowInstance As Model.Row_Select_Base)
	End Sub

	Friend Overrides Sub setSpreadGridCells(SelectedItems As IEnumerable(Of Model.Row_Select_Base))
		' The joined keywords replace the whole cell; earlier rule text is not kept or appended
		' to.
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeisanSetteiRule").Value = ルール文字の連結(SelectedItems)
	End Sub
#End Region
End Class

Friend Class Master_View_Haccyuusya_KeihiKubun
	Inherits Master_View_Haccyuusya_Sub

#Region "メソッド"
	Friend Overrides Sub setActiveRowInstance(ByRef ActiveRowInstance As Model.Row_Select_Base)
		' Reads both key pairs, the hierarchy (Kaisou) pair and the item pair, from their own
		' columns.
		ActiveRowInstance.Kaisou_HyoujyunUser = _GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunKaisouHyoujyunUser").Value
		ActiveRowInstance.Kaisou_ID = _GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunKaisouID").Value
		ActiveRowInstance.HyoujyunUser = _GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunHyoujyunUser").Value
		ActiveRowInstance.ID = _GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunID").Value
	End Sub

	Friend Overrides Sub setSpreadGridCells(SelectedItems As IEnumerable(Of Model.Row_Select_Base))
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunKaisouHyoujyunUser").Value = SelectedItems.First().Kaisou_HyoujyunUser
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunKaisouID").Value = SelectedItems.First().Kaisou_ID

		' Kubun, Type and Name are written back to the grid but are never read by
		' setActiveRowInstance.
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunKubun").Value = SelectedItems.First().Kubun
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunHyoujyunUser").Value = SelectedItems.First().HyoujyunUser
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunType").Value = SelectedItems.First().Type
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunName").Value = SelectedItems.First().Name
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunID").Value = SelectedItems.First().ID
		' Clearing the rule keeps the row from holding both a category and a rule; the _Rule class
		' below does the reverse.
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunRule").Value = ""
	End Sub


#End Region
End Class

Friend Class Master_View_Haccyuusya_KeihiKubun_Rule
	Inherits Master_View_Haccyuusya_Sub

#Region "メソッド"
	Friend Overrides Sub setActiveRowInstance(ByRef ActiveRowInstance As Model.Row_Select_Base)
	End Sub

	Friend Overrides Sub setSpreadGridCells(SelectedItems As IEnumerable(Of Model.Row_Select_Base))
		' Blanks all seven category columns before the rule is written, mirroring how choosing a
		' category clears the rule.
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunKaisouHyoujyunUser").Value = ""
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunKaisouID").Value = ""

		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunKubun").Value = ""
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunHyoujyunUser").Value = ""
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunType").Value = ""
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunName").Value = ""
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunID").Value = ""

		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "KeihiKubunRule").Value = ルール文字の連結(SelectedItems)
	End Sub
#End Region
End Class

Friend Class Master_View_Haccyuusya_帳票パターン
	Inherits Master_View_Haccyuusya_Sub

#Region "メソッド"
	Friend Overrides Sub setActiveRowInstance(ByRef ActiveRowInstance As Model.Row_Select_Base)
		' Only the 標準ユーザー and ID columns are read.
		ActiveRowInstance.HyoujyunUser = _GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "帳票パターン_標準ユーザー").Value
		ActiveRowInstance.ID = _GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "帳票パターン_ID").Value
		' The Kaisou pair copies the item key, so both pairs hold the same values on the instance.
		ActiveRowInstance.Kaisou_ID = ActiveRowInstance.ID
		ActiveRowInstance.Kaisou_HyoujyunUser = ActiveRowInstance.HyoujyunUser
	End Sub

	Friend Overrides Sub setSpreadGridCells(SelectedItems As IEnumerable(Of Model.Row_Select_Base))
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "帳票パターン_標準ユーザー").Value = SelectedItems.First().HyoujyunUser
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "帳票パターン_ID").Value = SelectedItems.First().ID
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "帳票パターン_名称").Value = SelectedItems.First().Name

		' Picking a pattern clears the 帳票パターン_ルール column.
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "帳票パターン_ルール").Value = ""
	End Sub

#End Region
End Class

Friend Class Master_View_Haccyuusya_PDF読込定義
	Inherits Master_View_Haccyuusya_Sub

#Region "メソッド"
	Friend Overrides Sub setActiveRowInstance(ByRef ActiveRowInstance As Model.Row_Select_Base)
		' Like 帳票パターン, the Kaisou pair is copied from the item key after it is read.
		ActiveRowInstance.HyoujyunUser = _GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "PDF読込定義_標準ユーザー").Value
		ActiveRowInstance.ID = _GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "PDF読込定義_ID").Value
		ActiveRowInstance.Kaisou_ID = ActiveRowInstance.ID
		ActiveRowInstance.Kaisou_HyoujyunUser = ActiveRowInstance.HyoujyunUser
	End Sub

	Friend Overrides Sub setSpreadGridCells(SelectedItems As IEnumerable(Of Model.Row_Select_Base))
		' Three columns are written; no rule column is touched, unlike 帳票パターン.
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "PDF読込定義_標準ユーザー").Value = SelectedItems.First().HyoujyunUser
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "PDF読込定義_名称").Value = SelectedItems.First().Name
		_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "PDF読込定義_ID").Value = SelectedItems.First().ID
	End Sub

#End Region
End Class

Friend Class Master_View_Haccyuusya_地区設定
	Inherits Master_View_Haccyuusya_Sub

#Region "メソッド"
	Friend Overrides Sub setActiveRowInstance(ByRef ActiveRowInstance As Model.Row_Select_Base)
	End Sub

	Friend Overrides Sub setSpreadGridCells(SelectedItems As IEnumerable(Of Model.Row_Select_Base))
		' A Nothing or empty selection leaves both cells unchanged.
		If IsNothing(SelectedItems) = False AndAlso SelectedItems.Count > 0 Then
			Dim strValueCode As String = ""
			Dim cmClassID As New List(Of String)
			For Each row As Model.Row_Select_Base In SelectedItems
				' Items with a missing or empty ID are skipped in both the code string and the
				' lookup list.
				If IsNothing(row.ID) = False AndAlso row.ID = "" = False Then
					strValueCode &= row.ID & ";"
					cmClassID.Add(row.ID)
				End If
			Next
			' Removes the trailing separator: IDs "01", "" and "02" become "01;02".
			strValueCode = strValueCode.TrimEnd(";")
			_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "地区コード").Value = strValueCode

			Dim strDisp As String = ""
			' Keeps the list entries whose 地区コード appears among the selected IDs; names come out in
			' list order rather than selection order, and an ID with no matching entry adds no
			' name.
			Dim cm = From c In (New ViewModel.ViewModel_Tanka).GetList_TankaName_最新地区のみ
						  Where cmClassID.Contains(c.TableName_単価区分_県_地区コード) = True

			For Each c In cm.ToList
				strDisp &= c.ChikuName & ";"
			Next
			' The display text keeps its trailing ";" (for example "A;B;"), unlike the 地区コード cell.
			_GcSpreadGrid.Cells(_GcSpreadGrid.ActiveRowIndex, "地区_マスター表示用文字").Value = strDisp
		End If
	End Sub

#End Region
End Class

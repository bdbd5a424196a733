Imports System.IO
Imports System.Text
Imports System.Windows.Controls.Primitives

Namespace SkClasses.WPF.Gakusyu

    ''' <summary>One remembered property value of a control of a screen (学習 settings).</summary>
    Public Class ControlPropertyConfig
        ''' <summary>The screen (form) name.</summary>
        Public Property FormName As String = ""
        ''' <summary>The settings name within the screen (mode, template, …); "" for the screen's only one.</summary>
        Public Property ConfigName As String = ""
        ''' <summary>
        ''' The element's Name, or its type name when it has none. Inside a named user control it is
        ''' "usercontrol.control" (see Qualified).
        ''' </summary>
        Public Property ControlName As String = ""
        ''' <summary>
        ''' Plain names such as "Left", "IsChecked" or "SelectedIndex", or per-column names such as
        ''' "Columns[2].Width".
        ''' </summary>
        Public Property PropertyName As String = ""
        ''' <summary>
        ''' Numbers are written with the invariant culture; a check box left undetermined is "".
        ''' </summary>
        Public Property Value As String = ""

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Nothing becomes "", so SameKey, the filters and Csv never meet Nothing.
        ''' </summary>
        Public Sub New(ByVal formName As String, ByVal configName As String, ByVal controlName As String, ByVal propertyName As String, ByVal value As String)
            Me.FormName = If(formName, "")
            Me.ConfigName = If(configName, "")
            Me.ControlName = If(controlName, "")
            Me.PropertyName = If(propertyName, "")
            Me.Value = If(value, "")
        End Sub

        ''' <summary>
        ''' The key is everything but Value. Entries with the same key are one setting, and Put uses
        ''' this to replace an entry rather than add a second.
        ''' </summary>
        Friend Function SameKey(ByVal other As ControlPropertyConfig) As Boolean
            Return FormName = other.FormName AndAlso ConfigName = other.ConfigName AndAlso ControlName = other.ControlName AndAlso PropertyName = other.PropertyName
        End Function
    End Class

    ''' <summary>
    ''' Remembers the state of a screen's controls between runs: window position and size, check boxes,
    ''' combo boxes, expanders and the columns (width, visibility, order) of grids. The values are kept in
    ''' configsorce and stored as CSV lines "form,config,control,property,value" in
    ''' &lt;folder&gt;\&lt;form&gt;[_&lt;config&gt;].csv (UTF-8); the defaults a screen may ship are in …_default.csv.
    ''' </summary>
    Public Class ControlConfigManager

        ''' <summary>
        ''' Starts as an empty list so that Items and the lookups work before Initialize is called.
        ''' </summary>
        Private _configsorce As IEnumerable(Of ControlPropertyConfig) = New List(Of ControlPropertyConfig)

        ''' <summary>The values held; whatever collection was set is handed back as it is.</summary>
        Public Property configsorce As IEnumerable(Of ControlPropertyConfig)
            Get
                ' Items may already have swapped the set collection for its own List copy, in
                ' which case that copy is returned.
                Return _configsorce
            End Get
            Set(value As IEnumerable(Of ControlPropertyConfig))
                _configsorce = value
            End Set
        End Property

        ''' <summary>
        ''' Every read and write goes through here. A collection that is not a List is copied once
        ''' into a new List and stored, so later calls edit that list; Nothing becomes an empty
        ''' list. From then on, edits do not reach the collection the caller set.
        ''' </summary>
        Private Function Items() As List(Of ControlPropertyConfig)
            Dim lst = TryCast(_configsorce, List(Of ControlPropertyConfig))
            If lst Is Nothing Then
                lst = If(_configsorce Is Nothing, New List(Of ControlPropertyConfig), New List(Of ControlPropertyConfig)(_configsorce))
                _configsorce = lst
            End If
            Return lst
        End Function

#Region "ファイル"

        ''' <summary>
        ''' Form "F1", config "A", suffix "default", folder "cfg" give "cfg\F1_A_default.csv". An
        ''' empty config or suffix adds no part, and characters not allowed in file names become
        ''' "_".
        ''' </summary>
        Public Shared Function ConfigFilePath(ByVal strFormName As String, ByVal strConfigName As String, ByVal strPath As String, Optional ByVal strSuffix As String = "") As String
            Dim name As String = strFormName
            If Not String.IsNullOrEmpty(strConfigName) Then name &= "_" & strConfigName
            If Not String.IsNullOrEmpty(strSuffix) Then name &= "_" & strSuffix
            For Each c In Path.GetInvalidFileNameChars
                name = name.Replace(c, "_"c)
            Next
            ' A Nothing folder gives a file name relative to the current directory.
            Return Path.Combine(If(strPath, ""), name & ".csv")
        End Function

        Private Shared Function ReadFile(ByVal strFile As String) As List(Of ControlPropertyConfig)
            Dim lst As New List(Of ControlPropertyConfig)
            ' A missing file gives an empty list, not an error.
            If Not File.Exists(strFile) Then Return lst
            Using p As New FileIO.TextFieldParser(strFile, Encoding.UTF8)
                p.TextFieldType = FileIO.FieldType.Delimited
                p.SetDelimiters(",")
                ' Quoted fields let a value hold commas, quotes and line breaks, matching what Csv
                ' writes.
                p.HasFieldsEnclosedInQuotes = True
                ' Spaces at the ends of a value are part of it and are kept.
                p.TrimWhiteSpace = False
                While Not p.EndOfData
                    Dim f() As String = p.ReadFields
                    ' Lines with fewer than five fields are skipped; fields after the fifth are
                    ' ignored.
                    If f Is Nothing OrElse f.Length < 5 Then Continue While
                    lst.Add(New ControlPropertyConfig(f(0), f(1), f(2), f(3), f(4)))
                End While
            End Using
            Return lst
        End Function

        Private Shared Function Csv(ByVal s As String) As String
            s = If(s, "")
            ' A value with a comma, quote, CR or LF is quoted with its quotes doubled: a"b,c is
            ' written as "a""b,c".
            If s.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then Return """" & s.Replace("""", """""") & """"
            Return s
        End Function

        Private Shared Sub WriteFile(ByVal strFile As String, ByVal lst As IEnumerable(Of ControlPropertyConfig))
            Dim dir As String = Path.GetDirectoryName(strFile)
            ' The folder is created when missing, so saving to a new location works without
            ' Initialize.
            If Not String.IsNullOrEmpty(dir) AndAlso Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
            Dim sb As New StringBuilder
            For Each c In lst
                sb.Append(Csv(c.FormName)).Append(","c).Append(Csv(c.ConfigName)).Append(","c).Append(Csv(c.ControlName)).Append(","c) _
                  .Append(Csv(c.PropertyName)).Append(","c).Append(Csv(c.Value)).Append(vbCrLf)
            Next
            ' The whole file is replaced on each write; no lines are appended.
            File.WriteAllText(strFile, sb.ToString, Encoding.UTF8)
        End Sub

        ''' <summary>Starts empty for the screen and makes the settings folder.</summary>
        Public Sub Initialize(ByVal strFormName As String, ByVal strConfigName As String, ByVal strPath As String)
            ' The values held are discarded; the form and config names are not used here.
            _configsorce = New List(Of ControlPropertyConfig)
            If Not String.IsNullOrEmpty(strPath) AndAlso Not Directory.Exists(strPath) Then Directory.CreateDirectory(strPath)
        End Sub

        ''' <summary>The defaults stored for the screen (…_default.csv); empty when there are none. configsorce is left as it is.</summary>
        Public Function GetDefaultConfig(ByVal strFormName As String, ByVal strConfigName As String, ByVal strPath As String, ByVal strSuffix As String) As IEnumerable(Of ControlPropertyConfig)
            ' No suffix gives "…_default.csv"; suffix "S" gives "…_S_default.csv". So F1, A, "S"
            ' read "F1_A_S_default.csv".
            Dim file As String = ConfigFilePath(strFormName, strConfigName, strPath, If(String.IsNullOrEmpty(strSuffix), "default", strSuffix & "_default"))
            ' Only lines of this form and config are returned, even when the file holds lines of
            ' others.
            Return ReadFile(file).Where(Function(c) c.FormName = strFormName AndAlso c.ConfigName = If(strConfigName, "")).ToList
        End Function

        ''' <summary>Reads the stored values of the screen into configsorce, over the values held (stored ones win).</summary>
        Public Function Load(ByVal strFormName As String, ByVal strConfigName As String, ByVal strPath As String, ByVal strSuffix As String) As Boolean
            ' Unlike GetDefaultConfig, every usable line of the file is merged, whatever form or
            ' config it names. A stored entry replaces a held one with the same key.
            Dim stored = ReadFile(ConfigFilePath(strFormName, strConfigName, strPath, strSuffix))
            Dim lst = Items()
            For Each c In stored
                Put(lst, c)
            Next
            ' False for a missing file or one without usable lines; the values held then stay as
            ' they were.
            Return stored.Count > 0
        End Function

        ''' <summary>Writes the values held for the screen to its file.</summary>
        Public Function Save(ByVal strFormName As String, ByVal strConfigName As String, ByVal strPath As String) As Boolean
            Try
                ' Only the entries held for this form and config are written, and the file is
                ' replaced, so stored lines that are not held are dropped. SaveAfterLoad keeps
                ' them. Only an IOException turns into False.
                WriteFile(ConfigFilePath(strFormName, strConfigName, strPath), Items.Where(Function(c) c.FormName = strFormName AndAlso c.ConfigName = If(strConfigName, "")))
                Return True
            Catch ex As IOException
                Return False
            End Try
        End Function

        ''' <summary>Writes the values held over the stored file: stored values of other controls are kept.</summary>
        Public Function SaveAfterLoad(ByVal strFormName As String, ByVal strConfigName As String, ByVal strPath As String) As Boolean
            Dim file As String = ConfigFilePath(strFormName, strConfigName, strPath)
            ' Starts from the stored lines and lays the held entries of this form and config over
            ' them by key, so stored values of controls not held now survive.
            Dim merged = ReadFile(file)
            For Each c In Items.Where(Function(x) x.FormName = strFormName AndAlso x.ConfigName = If(strConfigName, ""))
                Put(merged, c)
            Next
            Try
                WriteFile(file, merged)
                Return True
            Catch ex As IOException
                Return False
            End Try
        End Function

        Private Shared Sub Put(ByVal lst As List(Of ControlPropertyConfig), ByVal c As ControlPropertyConfig)
            ' Only the first entry with the same key is replaced, in place, so order is kept; an
            ' entry without a match is appended.
            Dim i As Integer = lst.FindIndex(Function(x) x.SameKey(c))
            If i >= 0 Then
                lst(i) = c
            Else
                lst.Add(c)
            End If
        End Sub

#End Region

#Region "値"

        ''' <summary>
        ''' The stored text is returned as is, e.g. "3" for a SelectedIndex; objDefault comes back
        ''' only when no entry exists. The caller converts the result.
        ''' </summary>
        Public Function GetConfigDataValue(ByVal strFormName As String, ByVal strConfigName As String, ByVal strControlName As String, ByVal strPropertyName As String, ByVal objDefault As Object) As Object
            Dim c = Items.FirstOrDefault(Function(x) x.FormName = strFormName AndAlso x.ConfigName = If(strConfigName, "") AndAlso x.ControlName = strControlName AndAlso x.PropertyName = strPropertyName)
            If c Is Nothing Then Return objDefault
            Return c.Value
        End Function

        Public Sub SetConfigDataValue(ByVal strFormName As String, ByVal strConfigName As String, ByVal strControlName As String, ByVal strPropertyName As String, ByVal objValue As Object)
            ' Goes through Put, so setting a value again replaces the earlier one; Nothing is
            ' stored as "".
            Put(Items, New ControlPropertyConfig(strFormName, strConfigName, strControlName, strPropertyName, If(objValue Is Nothing, "", objValue.ToString)))
        End Sub

#End Region

#Region "コントロール → 値"

        Private Shared Function NameOf_(ByVal ctrl As Object) As String
            Dim fe = TryCast(ctrl, FrameworkElement)
            If fe IsNot Nothing AndAlso Not String.IsNullOrEmpty(fe.Name) Then Return fe.Name
            ' Unnamed elements fall back to their type name, so two unnamed controls of one type
            ' share their entries.
            Return ctrl.GetType.Name
        End Function

        Private Shared Function Inv(ByVal d As Double) As String
            ' Dbl parses with the same invariant culture, so a stored "12.5" reads back the same
            ' on any machine.
            Return d.ToString(Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The values the control's state gives (without adding them).</summary>
        Public Function GetEnumControlPropertyConfig(ByVal strFormName As String, ByVal strConfigName As String, ByVal ctrl As Object) As IEnumerable(Of ControlPropertyConfig)
            Return GetEnumControlPropertyConfig(strFormName, strConfigName, Nothing, ctrl)
        End Function

        ''' <summary>As above for a control inside the user control strParentName (kept as "parent.control").</summary>
        Public Function GetEnumControlPropertyConfig(ByVal strFormName As String, ByVal strConfigName As String, ByVal strParentName As String, ByVal ctrl As Object) As IEnumerable(Of ControlPropertyConfig)
            Dim lst As New List(Of ControlPropertyConfig)
            If ctrl Is Nothing Then Return lst
            Dim name As String = Qualified(strParentName, NameOf_(ctrl))
            Dim add = Sub(p As String, v As String) lst.Add(New ControlPropertyConfig(strFormName, strConfigName, name, p, v))
            If TypeOf ctrl Is Window Then
                Dim w = DirectCast(ctrl, Window)
                ' A maximized window stores RestoreBounds, so it reopens with its normal size and
                ' position behind the maximized state.
                Dim r As Rect = If(w.WindowState = WindowState.Normal, New Rect(w.Left, w.Top, w.ActualWidth, w.ActualHeight), w.RestoreBounds)
                ' RestoreBounds can be empty, for example for a window not yet shown; then only
                ' WindowState is stored.
                If Not r.IsEmpty Then
                    add("Left", Inv(r.Left))
                    add("Top", Inv(r.Top))
                    add("Width", Inv(r.Width))
                    add("Height", Inv(r.Height))
                End If
                ' Minimized is stored as Normal so the screen never comes back minimized.
                add("WindowState", If(w.WindowState = WindowState.Minimized, WindowState.Normal, w.WindowState).ToString)
            ElseIf TypeOf ctrl Is ToggleButton Then
                Dim v = DirectCast(ctrl, ToggleButton).IsChecked
                ' ToggleButton covers check boxes and radio buttons; an undetermined state is
                ' stored as "", which Apply turns back into Nothing.
                add("IsChecked", If(v.HasValue, v.Value.ToString, ""))
            ElseIf TypeOf ctrl Is ComboBox Then
                Dim cb = DirectCast(ctrl, ComboBox)
                add("SelectedIndex", cb.SelectedIndex.ToString)
                ' Text is kept only for editable combo boxes, whose text need not be one of the
                ' items.
                If cb.IsEditable Then add("Text", cb.Text)
            ElseIf TypeOf ctrl Is Expander Then
                add("IsExpanded", DirectCast(ctrl, Expander).IsExpanded.ToString)
            ElseIf TypeOf ctrl Is DataGrid Then
                Dim dg = DirectCast(ctrl, DataGrid)
                For i As Integer = 0 To dg.Columns.Count - 1
                    Dim col = dg.Columns(i)
                    ' Each column gives three entries named by its index; column 2 at 80 pixels
                    ' gives "Columns[2].Width" = "80". ActualWidth is stored, so a star or auto
                    ' width comes back as fixed pixels.
                    add("Columns[" & i & "].Width", Inv(col.ActualWidth))
                    add("Columns[" & i & "].Visibility", col.Visibility.ToString)
                    add("Columns[" & i & "].DisplayIndex", col.DisplayIndex.ToString)
                Next
            Else
                ' other grids (GcSpreadGrid): their Columns, each with Width and IsVisible
                Dim cols As Object = Nothing
                Try
                    ' Late-bound lookup of a Columns property; a control without one raises
                    ' MissingMemberException and adds no entries.
                    cols = CallByName(ctrl, "Columns", CallType.Get)
                Catch ex As MissingMemberException
                End Try
                If cols IsNot Nothing Then
                    Dim i As Integer = 0
                    For Each col In DirectCast(cols, IEnumerable)
                        Try
                            ' A column without Width or IsVisible is skipped, but i still
                            ' advances, so the indices stay those of the grid's columns.
                            add("Columns[" & i & "].Width", Inv(CDbl(col.Width)))
                            add("Columns[" & i & "].IsVisible", CStr(col.IsVisible))
                        Catch ex As MissingMemberException
                        End Try
                        i += 1
                    Next
                End If
            End If
            Return lst
        End Function

        ''' <summary>Adds the control's present state to the values held (replacing its earlier values).</summary>
        Public Sub ConfigAdd(ByVal strFormName As String, ByVal strConfigName As String, ByVal ctrl As Object, Optional ByVal blnColumns As Boolean = True)
            ' Without a parent name the control is kept under its own name only.
            ConfigAdd(strFormName, strConfigName, Nothing, ctrl, blnColumns)
        End Sub

        ''' <summary>As ConfigAdd for a control inside the user control strParentName.</summary>
        Public Sub ConfigAdd(ByVal strFormName As String, ByVal strConfigName As String, ByVal strParentName As String, ByVal ctrl As Object, ByVal blnColumns As Boolean)
            Dim lst = Items()
            For Each c In GetEnumControlPropertyConfig(strFormName, strConfigName, strParentName, ctrl)
                ' With blnColumns False, entries starting with "Columns[" are not taken, so stored
                ' column widths, visibility and order stay as they were.
                If blnColumns OrElse Not c.PropertyName.StartsWith("Columns[") Then Put(lst, c)
            Next
        End Sub

        ''' <summary>Takes the control's present state into the values held (as ConfigAdd).</summary>
        Public Sub ConfigUpdate(ByVal strFormName As String, ByVal strConfigName As String, ByVal ctrl As Object, Optional ByVal blnColumns As Boolean = True)
            ' Does exactly what ConfigAdd does; Put replaces existing entries either way.
            ConfigAdd(strFormName, strConfigName, Nothing, ctrl, blnColumns)
        End Sub

        Public Sub ConfigUpdate(ByVal strFormName As String, ByVal strConfigName As String, ByVal strParentName As String, ByVal ctrl As Object, ByVal blnColumns As Boolean)
            ConfigAdd(strFormName, strConfigName, strParentName, ctrl, blnColumns)
        End Sub

        Private Shared Function Qualified(ByVal strParentName As String, ByVal name As String) As String
            ' Parent "uc1" and control "chk" give "uc1.chk"; without a parent the name stays as it
            ' is.
            If String.IsNullOrEmpty(strParentName) Then Return name
            Return strParentName & "." & name
        End Function

#End Region

#Region "値 → コントロール"

        Private Shared Function Dbl(ByVal s As String, ByRef d As Double) As Boolean
            ' Float style with the invariant culture: "." as decimal point and an exponent
            ' allowed, no thousands separators.
            Return Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d)
        End Function

        ''' <summary>Gives the control the values held for it; values that don't fit are passed over.</summary>
        Public Sub ControlPropertySet(ByVal strFormName As String, ByVal strConfigName As String, ByVal ctrl As Object)
            ControlPropertySet(strFormName, strConfigName, Nothing, ctrl)
        End Sub

        ''' <summary>As ControlPropertySet for a control inside the user control strParentName.</summary>
        Public Sub ControlPropertySet(ByVal strFormName As String, ByVal strConfigName As String, ByVal strParentName As String, ByVal ctrl As Object)
            If ctrl Is Nothing Then Return
            Dim name As String = Qualified(strParentName, NameOf_(ctrl))
            ' Entries are matched on the exact qualified name and applied in their list order.
            Dim mine = Items.Where(Function(x) x.FormName = strFormName AndAlso x.ConfigName = If(strConfigName, "") AndAlso x.ControlName = name).ToList
            If mine.Count = 0 Then Return
            For Each c In mine
                Apply(ctrl, c.PropertyName, c.Value)
            Next
        End Sub

        Private Shared Sub Apply(ByVal ctrl As Object, ByVal prop As String, ByVal value As String)
            Dim d As Double
            Try
                If prop.StartsWith("Columns[") Then
                    Dim close As Integer = prop.IndexOf("]"c)
                    ' For "Columns[12].Width", close is 10, so Substring(8, 2) gives "12". sub_
                    ' starts at close + 2, skipping "].", and gives "Width".
                    Dim idx As Integer = CInt(prop.Substring(8, close - 8))
                    Dim sub_ As String = prop.Substring(close + 2)
                    If TypeOf ctrl Is DataGrid Then
                        Dim dg = DirectCast(ctrl, DataGrid)
                        ' An index past the grid's present columns is ignored, for example when
                        ' the grid now has fewer columns than when it was saved.
                        If idx >= dg.Columns.Count Then Return
                        Select Case sub_
                            Case "Width"
                                ' The width comes back as a fixed pixel width, as it was taken
                                ' from ActualWidth.
                                If Dbl(value, d) Then dg.Columns(idx).Width = New DataGridLength(d)
                            Case "Visibility"
                                ' Enum.Parse accepts the names written by ToString ("Visible",
                                ' "Collapsed", …); other text raises ArgumentException, which is
                                ' caught below.
                                dg.Columns(idx).Visibility = CType([Enum].Parse(GetType(Visibility), value), Visibility)
                            Case "DisplayIndex"
                                Dim n As Integer
                                ' DisplayIndex is applied only within 0 to Columns.Count - 1.
                                If Integer.TryParse(value, n) AndAlso n >= 0 AndAlso n < dg.Columns.Count Then dg.Columns(idx).DisplayIndex = n
                        End Select
                    Else
                        ' Same late binding as when reading; the Columns must have Count and an
                        ' indexer.
                        Dim cols As Object = CallByName(ctrl, "Columns", CallType.Get)
                        If idx >= CInt(cols.Count) Then Return
                        Select Case sub_
                            Case "Width"
                                If Dbl(value, d) Then cols(idx).Width = d
                            Case "IsVisible"
                                cols(idx).IsVisible = CBool(value)
                        End Select
                    End If
                    Return
                End If
                If TypeOf ctrl Is Window Then
                    Dim w = DirectCast(ctrl, Window)
                    Select Case prop
                        ' Left and Top take any number, negative ones included; Width and Height
                        ' only values above 0.
                        Case "Left" : If Dbl(value, d) Then w.Left = d
                        Case "Top" : If Dbl(value, d) Then w.Top = d
                        Case "Width" : If Dbl(value, d) AndAlso d > 0 Then w.Width = d
                        Case "Height" : If Dbl(value, d) AndAlso d > 0 Then w.Height = d
                        Case "WindowState" : w.WindowState = CType([Enum].Parse(GetType(WindowState), value), WindowState)
                    End Select
                ElseIf TypeOf ctrl Is ToggleButton AndAlso prop = "IsChecked" Then
                    ' "" gives Nothing (undetermined) and otherwise CBool reads "True" or "False".
                    DirectCast(ctrl, ToggleButton).IsChecked = If(value = "", CType(Nothing, Boolean?), CBool(value))
                ElseIf TypeOf ctrl Is ComboBox Then
                    Dim cb = DirectCast(ctrl, ComboBox)
                    Dim n As Integer
                    ' The index is used only when it is below the present item count, so a list
                    ' that has shrunk is passed over.
                    If prop = "SelectedIndex" AndAlso Integer.TryParse(value, n) AndAlso n < cb.Items.Count Then cb.SelectedIndex = n
                    If prop = "Text" AndAlso cb.IsEditable Then cb.Text = value
                ElseIf TypeOf ctrl Is Expander AndAlso prop = "IsExpanded" Then
                    DirectCast(ctrl, Expander).IsExpanded = CBool(value)
                End If
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse
                                       TypeOf ex Is ArgumentException OrElse TypeOf ex Is MissingMemberException
                ' a stored value that no longer fits the control is passed over
            End Try
        End Sub

        ''' <summary>Gives the window its remembered position, size and state.</summary>
        Public Sub WindowPropertySet(ByVal strFormName As String, ByVal strConfigName As String, ByVal win As Window)
            ' Only the window's own entries are applied, not those of the controls inside it.
            ControlPropertySet(strFormName, strConfigName, win)
        End Sub

        ''' <summary>Gives the element and every named element inside it the values held for them.</summary>
        Public Sub PropertySet(ByVal strFormName As String, ByVal strConfigName As String, ByVal root As DependencyObject)
            ' Walks the logical tree, so elements that exist only in templates are not visited.
            PropertySet(strFormName, strConfigName, root, Nothing)
        End Sub

        ' Controls inside a named user control are also looked up as "usercontrol.control".
        Private Sub PropertySet(ByVal strFormName As String, ByVal strConfigName As String, ByVal root As DependencyObject, ByVal strParentName As String)
            If root Is Nothing Then Return
            ControlPropertySet(strFormName, strConfigName, root)
            ' Inside a named user control an element is looked up twice: under its own name and as
            ' "uc1.chk". A user control's own name is applied before strParentName switches to it.
            If Not String.IsNullOrEmpty(strParentName) Then ControlPropertySet(strFormName, strConfigName, strParentName, root)
            Dim uc = TryCast(root, UserControl)
            ' A nested named user control replaces the parent name rather than extending it, so
            ' the prefix is always the nearest named user control.
            If uc IsNot Nothing AndAlso Not String.IsNullOrEmpty(uc.Name) Then strParentName = uc.Name
            For Each child In LogicalTreeHelper.GetChildren(root)
                Dim d = TryCast(child, DependencyObject)
                If d IsNot Nothing Then PropertySet(strFormName, strConfigName, d, strParentName)
            Next
        End Sub

        ''' <summary>
        ''' Gives the window and all controls inside it the values held, whatever screen name they were kept
        ''' under, for the settings name strConfigName.
        ''' </summary>
        Public Sub AllControlPropertySet(ByVal root As DependencyObject, ByVal strConfigName As String)
            ' Every form name stored with this config gets its own full walk of the tree; entries
            ' of two forms mean two walks.
            For Each form In Items.Where(Function(x) x.ConfigName = If(strConfigName, "")).Select(Function(x) x.FormName).Distinct.ToList
                PropertySet(form, strConfigName, root)
            Next
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' The 表示幅 (column width) menu of a screen's grids: puts the grid's columns back to the widths and
    ''' visibility the screen started with (the defaults kept at load).
    ''' </summary>
    Public Class DataGridHyojiHabaKanri

        Public Function DataGridHyojiHabaSettei(ByVal strFormName As String, ByVal strConfigName As String, ByVal dgr As DataGrid,
                                                ByVal defaults As IEnumerable(Of ControlPropertyConfig)) As Boolean
            ' Same restore as for a SpreadGrid; the grid kind only decides which Apply branch
            ' runs.
            Return Restore(strFormName, strConfigName, dgr, defaults)
        End Function

        Public Function SpreadGridHyojiHabaSettei(ByVal strFormName As String, ByVal strConfigName As String, ByVal grid As Object,
                                                  ByVal defaults As IEnumerable(Of ControlPropertyConfig)) As Boolean
            Return Restore(strFormName, strConfigName, grid, defaults)
        End Function

        Private Shared Function Restore(ByVal strFormName As String, ByVal strConfigName As String, ByVal grid As Object,
                                        ByVal defaults As IEnumerable(Of ControlPropertyConfig)) As Boolean
            ' False only for a missing grid or defaults. When no entry matches the grid, the
            ' result is still True and nothing changes.
            If grid Is Nothing OrElse defaults Is Nothing Then Return False
            Dim m As New ControlConfigManager
            ' A separate manager holding only the column entries, so window and check box defaults
            ' are not reapplied and the screen's own manager is left as it is.
            m.configsorce = defaults.Where(Function(c) c.PropertyName.StartsWith("Columns[")).ToList
            ' The grid is matched by its own Name, or type name, without a parent prefix.
            m.ControlPropertySet(strFormName, strConfigName, grid)
            Return True
        End Function

        ''' <summary>
        ''' A name for a DataGrid column (DataGridColumn has no Name of its own), set in XAML as
        ''' DataGridColumnUI.ColumnName="…" and read by the screens that fix up column widths; "" when none is set.
        ''' </summary>
        Public Class DataGridColumnUI

            Public Shared ReadOnly ColumnNameProperty As DependencyProperty =
                DependencyProperty.RegisterAttached("ColumnName", GetType(String), GetType(DataGridColumnUI), New PropertyMetadata(""))

            Public Shared Function GetColumnName(ByVal obj As DependencyObject) As String
                If obj Is Nothing Then Return ""
                ' CStr of an unset value gives Nothing, so the If turns it into "".
                Return If(CStr(obj.GetValue(ColumnNameProperty)), "")
            End Function

            Public Shared Sub SetColumnName(ByVal obj As DependencyObject, ByVal value As String)
                obj.SetValue(ColumnNameProperty, value)
            End Sub

        End Class

    End Class

End Namespace

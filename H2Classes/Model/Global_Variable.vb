Namespace H2Classes.Model

    ''' <summary>
    ''' The program-wide settings of an H2 program run: program kind and mode, database connection strings,
    ''' folders and colours. Every member is Shared, so the values are the same whether a caller reads them
    ''' through the type (Global_Variable.CS_User) or through the instance kept in
    ''' Application.Current.Properties("variable"). The starting program fills them in (from the launch
    ''' parameters ProKubu / ProMode and the protection check).
    ''' </summary>
    Public Class Global_Variable

        ''' <summary>Program_Mode values: 1 is the in-house mode (社内モード), 2 the ordinary mode (the default).</summary>
        Public Enum Program_Mode_enum As Integer
            Syanai = 1
            Local = 2
        End Enum

        ''' <summary>Licence kinds a Program_Mode can stand for (Eigyo: sales demonstration licence).</summary>
        Public Enum License_Mode As Integer
            Syanai = 1
            Normal = 2
            Eigyo = 3
        End Enum

#Region "プログラム"

        ''' <summary>The program kind (製品区分, from the protection's ProKubu); resource names end in it, e.g. "Close_13".</summary>
        Public Shared Property Program_Kubu As Integer = 0

        ''' <summary>The program kind as the protection check found it (protect.ProKubu); the selection lists read it by this name.</summary>
        Public Shared ReadOnly Property ProKubu As Integer
            Get
                Return SkProtection.SkProtection.SkProtection_GI.Instance.ProKubu
            End Get
        End Property

        ''' <summary>1: in-house mode, 2: ordinary mode.</summary>
        Public Shared Property Program_Mode As Integer = Program_Mode_enum.Local

        ''' <summary>The product name of the program kind (ViewModel_Path.getsystem_OEM_name, set at start-up); part of its folder names.</summary>
        Public Shared Property Program_OEM_Name As String = ""

        ''' <summary>The special settings read from the registry INI, a ";"-separated list (";IW;", "印刷先頭文字指定=...").</summary>
        Public Shared Property Registry_INI_特殊 As String = ""

        ''' <summary>The version of the Excel installed (12 = 2007), set at start-up; 0 without Excel (outputs are refused).</summary>
        Public Shared Property Excel_Version As Integer = 0

        Public Shared Property IsGr As Boolean = False
        Public Shared Property IsAiTest As Boolean = False

        Private Shared _ApplicationIconImageResourceName As String = Nothing
        ''' <summary>The resource name of the window icon, "ApplicationIcon_" and the program kind unless set.</summary>
        Public Shared Property ApplicationIconImageResourceName As String
            Get
                If _ApplicationIconImageResourceName IsNot Nothing Then Return _ApplicationIconImageResourceName
                Return "ApplicationIcon_" & Program_Kubu.ToString
            End Get
            Set(value As String)
                _ApplicationIconImageResourceName = value
            End Set
        End Property

#End Region

#Region "データベース"

        ''' <summary>Connection strings of the databases (Access/ACE), made with SkClasses.Common.Access.Get_ConnectionString.</summary>
        Public Shared Property CS_Sekkeisyo As String = ""
        Public Shared Property CS_Sagyo As String = ""
        Public Shared Property CS_User As String = ""
        Public Shared Property CS_Hyoujyun As String = ""
        Public Shared Property CS_Sonota As String = ""
        Public Shared Property CS_Gakusyu As String = ""
        Public Shared Property CS_User_KisoTanka As String = ""

        ''' <summary>True while the design document open is a working copy (".tmp").</summary>
        Public Shared Property Sekkeisyo_Data As Boolean = False

        ''' <summary>The design document's M015 text as held between reading and saving; Nothing until read.</summary>
        Public Shared Property _strM015 As String = Nothing

        ''' <summary>The parameter-center settings in their priority order (section → settings); the start-up fills the system level.</summary>
        Public Shared Property dicパラメータセンタ_優先順 As New Dictionary(Of String, Object)

        ''' <summary>The number of T116 rows of the basic unit prices, counted when the search text is made.</summary>
        Public Shared Property int基礎単価T116件数 As Integer = 0

#End Region

#Region "フォルダ"

        ''' <summary>The Access workgroup file (.mdw) the connection strings name.</summary>
        Public Shared Property Workgroup_FilePath As String = ""

        ''' <summary>The folder of the design documents' linked files.</summary>
        Public Shared Property Sekkeisyo_FilesPath As String = ""

        ''' <summary>The program's folder (where xdoc2txt and the other tools lie); the application folder unless set.</summary>
        Public Shared Property System_Path As String = AppDomain.CurrentDomain.BaseDirectory

        ''' <summary>The work folder for files the program writes; %TEMP%\&lt;maker&gt; unless set.</summary>
        Public Shared Property Temp_Path As String = IO.Path.Combine(IO.Path.GetTempPath, Global_Const.MANUFACTURER)

        ''' <summary>
        ''' Today's log file of this program: %TEMP%\&lt;maker&gt;\&lt;program&gt;\yyMMdd&lt;program&gt;.log, the form the
        ''' parts use for their own logs.
        ''' </summary>
        Public Shared Function GetLogFilePath() As String
            Dim name As String
            Dim entry = Reflection.Assembly.GetEntryAssembly
            If entry IsNot Nothing Then
                name = entry.GetName.Name
            Else
                name = Process.GetCurrentProcess.ProcessName
            End If
            Return IO.Path.Combine(IO.Path.GetTempPath, Global_Const.MANUFACTURER, name, Date.Now.ToString("yyMMdd") & name & ".log")
        End Function

#End Region

#Region "色"
        ' Colours as texts for BrushConverter/ColorConverter. Without a colour setting for the program kind
        ' (Isプログラム区分別色設定有り False) they are the system's window colours.

        Public Shared Property Isプログラム区分別色設定有り As Boolean = False

        Private Shared _BackgroundColor_WindowBase As String = Nothing
        Public Shared Property BackgroundColor_WindowBase As String
            Get
                Return If(_BackgroundColor_WindowBase, SystemColors.WindowColor.ToString)
            End Get
            Set(value As String)
                _BackgroundColor_WindowBase = value
            End Set
        End Property

        Private Shared _BackgroundColor_SelectedTabItem As String = Nothing
        Public Shared Property BackgroundColor_SelectedTabItem As String
            Get
                Return If(_BackgroundColor_SelectedTabItem, SystemColors.WindowColor.ToString)
            End Get
            Set(value As String)
                _BackgroundColor_SelectedTabItem = value
            End Set
        End Property

        Private Shared _BackgroundColor_NormalTabItem As String = Nothing
        Public Shared Property BackgroundColor_NormalTabItem As String
            Get
                Return If(_BackgroundColor_NormalTabItem, SystemColors.ControlColor.ToString)
            End Get
            Set(value As String)
                _BackgroundColor_NormalTabItem = value
            End Set
        End Property

        Private Shared _BackgroundColor_Label As String = Nothing
        Public Shared Property BackgroundColor_Label As String
            Get
                Return If(_BackgroundColor_Label, SystemColors.ControlColor.ToString)
            End Get
            Set(value As String)
                _BackgroundColor_Label = value
            End Set
        End Property

        Private Shared _BackgroundColor_WindowButtonPannel As String = Nothing
        Public Shared Property BackgroundColor_WindowButtonPannel As String
            Get
                Return If(_BackgroundColor_WindowButtonPannel, SystemColors.ControlColor.ToString)
            End Get
            Set(value As String)
                _BackgroundColor_WindowButtonPannel = value
            End Set
        End Property

        Private Shared _ForegroundColor_WindowBase As String = Nothing
        Public Shared Property ForegroundColor_WindowBase As String
            Get
                Return If(_ForegroundColor_WindowBase, SystemColors.WindowTextColor.ToString)
            End Get
            Set(value As String)
                _ForegroundColor_WindowBase = value
            End Set
        End Property

        Private Shared _ForegroundColor_Label As String = Nothing
        Public Shared Property ForegroundColor_Label As String
            Get
                Return If(_ForegroundColor_Label, SystemColors.ControlTextColor.ToString)
            End Get
            Set(value As String)
                _ForegroundColor_Label = value
            End Set
        End Property

#End Region

    End Class

End Namespace

' Names the 計算設定 code compares as text (ToString("F")) or as a value; only the members it uses.

''' <summary>The rounding targets of a 明細 kind (設定ID "明細種類_項目名"); used by name.</summary>
Public Enum 端数処理設定対象 As Integer
    明細_数量
    明細_単価
    明細_金額
    表題_単位当り金額
    表題_合計
End Enum

''' <summary>Row attribute of a design-document line: a heading (表題) or a detail line (明細); used by name.</summary>
Public Enum 明細属性type As Integer
    表題
    明細
End Enum

''' <summary>The value names of a rounding setting row (Row_KeisanSettei_Meisai.端数処理設定項目); used by name.</summary>
Public Enum 端数処理設定項目名 As Integer
    端数処理方法
    丸め桁
    小数点位置
    端数処理有効桁
    有効桁数
    一般有効桁数
    有効数字で
    端数処理強制
End Enum

''' <summary>
''' マイナス金額端数処理: 0 rounds a negative amount as it stands; any other value (the view model
''' stores -1 for the T031 values 1 and -1) rounds its absolute value and puts the sign back.
''' </summary>
Public Enum マイナス金額計算処理 As Integer
    そのまま = 0
End Enum

' The program modes the 計算設定 code compares with Global_Variable.Program_Mode. The starting program
' sets Program_Mode only to 1 (Program_Mode_enum.Syanai, the in-house mode) or 2 (Program_Mode_enum.Local,
' the ordinary mode and default), see 005's VB6_Kihon; the values below tie each name to one of them:
' - ProgramMode.代理店 = 1: 代理店 data is locked "unless Can強制編集Mode", and force-edit exists only in
'   mode 1 (004's Master_View_KeisanSettei, Ctrl+F11), so that rule is the in-house mode's.
' - mdl_Enum.ProgramMode.Kihon = 1: the branch shows the maintenance items (all alias functions, the
'   Locked column); the other branch is the 設計書 (ordinary) one.
' - H27定数_Mode.Ver2_積算Mode = 2: the ordinary estimating (積算) mode, the default mode 2.
' - ProgramMode keeps declaration-order values otherwise (Kihon 0, 県版 2); its 県版 Case is empty.

''' <summary>Program modes named in Kihon_ViewModel_KeisanSettei (values: see above).</summary>
Public Enum ProgramMode As Integer
    Kihon = 0
    代理店 = 1
    県版_改良_1_14でカスタマイズ = 2
End Enum

Public Module mdl_Enum
    ''' <summary>Program mode of the alias-function view (values: see above).</summary>
    Public Enum ProgramMode As Integer
        Kihon = 1
    End Enum
End Module

''' <summary>Modes of the H27 (2015) constants; Ver2_積算Mode is Program_Mode 2 (values: see above).</summary>
Public Enum H27定数_Mode As Integer
    Ver2_積算Mode = 2
End Enum

''' <summary>
''' Program kinds (Global_Variable.Program_Kubu, the protection's ProKubu) that Kihon_View_パラメータセンタ設定
''' colours its selected tab for. The other windows apply the program colours only for Program_Kubu 17
''' and 19, and where one handler takes only one of them it is 17 (Kihon_View.Buttons.vb), as this window's first
''' handler takes only 積算; hence 積算 = 17 and 内訳書 = 19.
''' </summary>
Public Enum Kubun As Integer
    積算 = 17
    内訳書 = 19
End Enum

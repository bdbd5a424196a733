''' <summary>
''' Enumerations the printing view models name and no file held.
''' </summary>
''' <remarks>EnmProgram_Mode: Global_Variable.Program_Mode values (H2Classes.Model.Global_Variable.Program_Mode_enum).</remarks>
Public Enum EnmProgram_Mode As Integer
    ''' <summary>The in-house (社内) mode, in which layouts are created.</summary>
    創造モード = H2Classes.Model.Global_Variable.Program_Mode_enum.Syanai
    ''' <summary>The ordinary mode.</summary>
    通常モード = H2Classes.Model.Global_Variable.Program_Mode_enum.Local
End Enum

''' <summary>
''' Report kinds (帳票種類) a template stores (H2Classes_Enum.PrintType); 見積書, the estimate statement the bulk
''' code re-assignment builds its list for, is the 工種別内訳 kind.
''' </summary>
Public Enum PrintType As Integer
    表紙形式 = H2Classes.Model.H2Classes_Enum.PrintType.表紙形式
    工種別内訳形式 = H2Classes.Model.H2Classes_Enum.PrintType.工種別内訳形式
    内訳表_単価表形式 = H2Classes.Model.H2Classes_Enum.PrintType.内訳表_単価表形式
    一覧表形式 = H2Classes.Model.H2Classes_Enum.PrintType.一覧表形式
    見積書 = 工種別内訳形式
End Enum

''' <summary>
''' Item kinds of a template field that are no plain U040 column (テーブルID of a TemplateKomokuProperty): the
''' number is the column code of U040 they stand for (A082 数量, M099 件名, M900 拡張エリア), so they stay apart from
''' the table IDs 20, 205, 230 and 240.
''' </summary>
Public Enum enumU40 As Integer
    A082_数量 = 82
    M099_件名 = 99
    M900_拡張エリア = 900
End Enum

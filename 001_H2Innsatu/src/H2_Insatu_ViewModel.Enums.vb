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
''' Item kinds of a template field that are no plain U040 column (テーブルID of a TemplateKomokuProperty): the
''' number is the column code of U040 they stand for (A082 数量, M099 件名, M900 拡張エリア), so they stay apart from
''' the table IDs 20, 205, 230 and 240.
''' </summary>
Public Enum enumU40 As Integer
    A082_数量 = 82
    M099_件名 = 99
    M900_拡張エリア = 900
End Enum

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

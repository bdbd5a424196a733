Option Strict Off
Option Explicit On

''' <summary>
''' States of H2_SP_Yobidashi.gintgakusyujoken (learned conditions): 通常モード (0) is the state Renkei resets it to
''' (H2_SP_Yobidashi.ModeShori) and the one the window tests with "= 0"; H2_SP_Yobidashi.JyokenMeiYomikomi sets -1 when learned conditions
''' are applied.
''' </summary>
Friend Enum EnumGakusyuKenti As Integer
    通常モード = 0
End Enum

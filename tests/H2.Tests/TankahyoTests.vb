Imports System.IO
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports Xunit

''' <summary>
''' Rules part 007 (H2.Tankahyo, unit-price tables) rests on that need no WPF type. The automatic-posting modes
''' (自動積上_*) read the parameter-center settings the caller hands in dicNet as H2_SP_Yobidashi.12 does: the
''' attribute names from the first "|"-record, the values of each record, the record's period against 歩掛年月, then
''' one attribute (条件タイトル). The 年度改訂 test mode reads its old/new CSV lines from a text file.
''' </summary>
Public Class TankahyoTests

    Private ReadOnly sd As New SkStringData
    Private ReadOnly skdic As New SkClasses.Common.Dictionary

    ' Two records of 条件付合完全一致判定条件タイトル指定機能: one valid in FY2019, one from FY2020 on.
    Private Const strSetting As String =
        "単価表[コード]B3K00011-422510-00[条件タイトル]ブロック種類[開始年月日]2019/04/01[終了年月日]2020/03/31|" &
        "単価表[コード]B3K00011-422510-00[条件タイトル]ブロック規格[開始年月日]2020/04/01[終了年月日]"

    ''' <summary>The 条件タイトル of the records valid for 歩掛年月, read as the 広島 rule reads them.</summary>
    Private Function 有効な条件タイトル(ByVal str歩掛年月 As String) As List(Of String)
        Dim lst As New List(Of String)
        Dim strSplit() As String = Split(strSetting, "|")
        Dim str属性名配列() As String = sd.ParameterCenter属性名配列(strSplit(0))
        For Each item In strSplit
            Dim 属性配列() As String = sd.ParameterCenter値取出(item, str属性名配列)
            If sd.ParameterCenter値取出_有効範囲判定(str歩掛年月, 属性配列) Then
                lst.Add(sd.ParameterCenter値取出(item, str属性名配列, "条件タイトル"))
            End If
        Next
        Return lst
    End Function

    <Fact>
    Public Sub AutoPosting_PicksTheConditionTitleOfTheRecordValidOnTheCostingDate()
        Assert.Equal({"ブロック種類"}, 有効な条件タイトル("2019/10/01").ToArray)
        Assert.Equal({"ブロック規格"}, 有効な条件タイトル("2021/04/01").ToArray)
        ' The period ends are inclusive.
        Assert.Equal({"ブロック種類"}, 有効な条件タイトル("2020/03/31").ToArray)
        Assert.Equal({"ブロック規格"}, 有効な条件タイトル("2020/04/01").ToArray)
        ' Before every period nothing applies; a blank date does not filter.
        Assert.Empty(有効な条件タイトル("2018/04/01"))
        Assert.Equal(2, 有効な条件タイトル("").Count)
    End Sub

    <Fact>
    Public Sub AutoPosting_RecordValues_AreNameTabValue_InTheOrderOfTheFirstRecordsNames()
        Dim names() As String = sd.ParameterCenter属性名配列(Split(strSetting, "|")(0))
        Dim vals() As String = sd.ParameterCenter値取出(Split(strSetting, "|")(1), names)
        Assert.Equal(names.Length, vals.Length)
        ' H2_ViewModelClass.20 compares the code with the second part of an entry.
        Assert.Equal("B3K00011-422510-00", Split(vals(0), vbTab)(1))
        Assert.Equal("ブロック規格", Split(vals(1), vbTab)(1))
        ' An attribute the record leaves blank reads as "" and its value does not run into the next attribute.
        Assert.Equal("", Split(vals(3), vbTab)(1))
        Assert.Equal("2020/04/01", sd.ParameterCenter値取出(Split(strSetting, "|")(1), names, "開始年月日"))
    End Sub

    <Fact>
    Public Sub ParameterCenterSettings_NestedKeyword_ReadsTheValue_OrEmptyWhenASectionIsMissing()
        Dim dic自動計上 As New Dictionary(Of String, Object) From {{"条件設定チェックフラグ", "使用する"}}
        Dim dic優先順 As New Dictionary(Of String, Object) From {{"自動計上設定", dic自動計上}}
        Assert.Equal("使用する", skdic.valueGet2(dic優先順, "自動計上設定[,]条件設定チェックフラグ"))
        Assert.Equal("", skdic.valueGet2(dic優先順, "基本入力設定[,]工種別歩掛年月日"))
        Assert.Null(skdic.ValueGet(dic優先順, "適用基準単価"))
    End Sub

    <Fact>
    Public Sub YearRevisionTestMode_ReadsTheFileLineByLine()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "h2tankahyo_" & Guid.NewGuid.ToString("N") & ".txt")
        Try
            File.WriteAllText(path, "旧CSV a" & vbCrLf & "b" & vbCrLf & "新CSV c" & vbCrLf, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim strLines() As String = {}
            Assert.True(New SkClasses.Common.SkFile.SkFile().Textfile_Input(path, strLines))
            Assert.Equal({"旧CSV a", "b", "新CSV c"}, strLines)
        Finally
            If File.Exists(path) Then File.Delete(path)
        End Try
        Dim missing() As String = {"x"}
        Assert.False(New SkClasses.Common.SkFile.SkFile().Textfile_Input(path, missing))
        Assert.Empty(missing)
    End Sub

End Class

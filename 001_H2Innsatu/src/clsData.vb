''' <summary>
''' Plain data holders and numeric codes for use elsewhere in the program. One class carries a
''' single unit-price entry with its orderer, year, generation and source-page details. Another
''' pairs a current design-document line with a comparison line and derives each side's name and
''' specification from its M032 string rather than storing them. A third is a generic record of two
''' integers, four strings and two decimals. Two enums fix table IDs and line-item kinds to explicit
''' numbers.
''' </summary>
Public Class clsTankahyoItiran
    Public Property 発注者 As String
    Public Property 工種 As String
    Public Property 名称 As String
    Public Property 規格 As String
    Public Property 単位 As String
    Public Property 単価 As Decimal
    Public Property 歩掛年度 As Date
    Public Property 単価世代 As Date
    Public Property 発注者コード As String
    Public Property システムコード As String
    Public Property ページ番号 As Integer
    Public Property ファイル名 As String
    Public Property 備考 As String

    ''' <summary>
    ''' Sets every property in parameter order. The parameterless constructor below leaves strings
    ''' Nothing, numbers zero and dates at Date.MinValue.
    ''' </summary>
    Public Sub New(発注者 As String, 工種 As String, 名称 As String, 規格 As String, 単位 As String, 単価 As Decimal, 歩掛年度 As Date, 単価世代 As Date, 発注者コード As String, システムコード As String, ページ番号 As Integer, ファイル名 As String, 備考 As String)
        Me.発注者 = 発注者
        Me.工種 = 工種
        Me.名称 = 名称
        Me.規格 = 規格
        Me.単位 = 単位
        Me.単価 = 単価
        Me.歩掛年度 = 歩掛年度
        Me.単価世代 = 単価世代
        Me.発注者コード = 発注者コード
        Me.システムコード = システムコード
        Me.ページ番号 = ページ番号
        Me.ファイル名 = ファイル名
        Me.備考 = 備考
    End Sub
    Public Sub New()

    End Sub
End Class
Public Class 設計書比較チェック結果リスト
    ''' <summary>
    ''' One PrmGet helper instance serves the name and spec lookups for both the current and the
    ''' target side.
    ''' </summary>
    Private skData As New SkClasses.Common.SkStringMath.SkStringData
    Public Property コード_カレント As String
    Public ReadOnly Property 名称_カレント As String
        Get
            ' This value is not stored: each read passes M032_カレント to PrmGet with key A011, so
            ' assigning a new M032_カレント changes this result too.
            Return skData.PrmGet(Me.M032_カレント, "A011")
        End Get
    End Property
    Public ReadOnly Property 規格_カレント As String
        Get
            Return skData.PrmGet(Me.M032_カレント, "A012")
        End Get
    End Property
    Public Property 数量_カレント As Decimal

    Public Property 単位_カレント As String

    Public Property 単価_カレント As Decimal

    Public Property 金額_カレント As Decimal

    ''' <summary>
    ''' The source string for the current side's name and spec. While it is unset, those properties
    ''' receive Nothing from PrmGet.
    ''' </summary>
    Public Property M032_カレント As String

    Public Property M900_カレント As String

    Public Property コード_対象 As String

    Public ReadOnly Property 名称_対象 As String
        Get
            Return skData.PrmGet(Me.M032_対象, "A011")
        End Get
    End Property

    Public ReadOnly Property 規格_対象 As String
        Get
            Return skData.PrmGet(Me.M032_対象, "A012")
        End Get
    End Property
    Public Property 数量_対象 As Decimal

    Public Property 単位_対象 As String

    Public Property 単価_対象 As Decimal

    Public Property 金額_対象 As Decimal

    Public Property M032_対象 As String

    Public Property M900_対象 As String
    ''' <summary>
    ''' Joins name and spec with CRLF so they show on two lines. If either part is empty, the line
    ''' break is still present.
    ''' </summary>
    Public ReadOnly Property 名称_規格_カレント As String
        Get
            Return Me.名称_カレント & vbCrLf & Me.規格_カレント
        End Get
    End Property
    Public ReadOnly Property 名称_規格_対象 As String
        Get
            Return Me.名称_対象 & vbCrLf & Me.規格_対象
        End Get
    End Property
    ''' <summary>
    ''' For each side the parameters take M900 before M032, so positional callers must follow that
    ''' order even though the properties are declared the other way round.
    ''' </summary>
    Public Sub New(コード_カレント As String, 数量_カレント As Decimal, 単位_カレント As String, 単価_カレント As Decimal, 金額_カレント As Decimal, M900_カレント As String, M032_カレント As String, コード_対象 As String, 数量_対象 As Decimal, 単位_対象 As String, 単価_対象 As Decimal, 金額_対象 As Decimal, M900_対象 As String, M032_対象 As String)
        Me.コード_カレント = コード_カレント
        Me.数量_カレント = 数量_カレント
        Me.単位_カレント = 単位_カレント
        Me.単価_カレント = 単価_カレント
        Me.金額_カレント = 金額_カレント
        Me.M032_カレント = M032_カレント
        Me.M900_カレント = M900_カレント
        Me.コード_対象 = コード_対象
        Me.数量_対象 = 数量_対象
        Me.単位_対象 = 単位_対象
        Me.単価_対象 = 単価_対象
        Me.金額_対象 = 金額_対象
        Me.M032_対象 = M032_対象
        Me.M900_対象 = M900_対象
    End Sub

    Public Sub New()

    End Sub
End Class
''' <summary>
''' A positional record whose slots have no meaning of their own; each caller decides what every
''' slot holds.
''' </summary>
Public Class cls_int_int_str_str_str_str_dec_dec
    Public Property int1 As Integer
    Public Property int2 As Integer
    Public Property str1 As String
    Public Property str2 As String
    Public Property str3 As String
    Public Property str4 As String
    Public Property dec1 As Decimal
    Public Property dec2 As Decimal
    Public Sub New(int1 As Integer, int2 As Integer, str1 As String, str2 As String, str3 As String, str4 As String, dec1 As Decimal, dec2 As Decimal)
        Me.int1 = int1
        Me.int2 = int2
        Me.str1 = str1
        Me.str2 = str2
        Me.str3 = str3
        Me.str4 = str4
        Me.dec1 = dec1
        Me.dec2 = dec2
    End Sub

    Public Sub New()

    End Sub
End Class

''' <summary>
''' Values are explicit and not contiguous, so an integer cast to this type matches a named member
''' only for these exact numbers. 任意項目 is 20, not 0.
''' </summary>
Enum TableID
    任意項目 = 20
    t_0032_カード_dat_日付 = 32
    t_0030カード_tin_数値byte = 30
    t_0031_カード_mon_通貨 = 31
    t_0033_カード_sin_数値integer = 33
    t_0034_カード_int_数値long = 34
    t_0035_カード_ima_OLE = 35
    t_0036_カード_vch_文字 = 36
    t_0037_カード_tex_メモ = 37
    t_0038_カード_rea_数値single = 38
    t_0040_書類_表 = 40
    t_0041_書類_文章 = 41
    t000_t040_設計書 = 240
    t030_設計書 = 230
End Enum
''' <summary>
''' Stored as Byte. The kinds run from 1 to 3, so a default-initialised value of 0 matches no
''' member.
''' </summary>
Enum MeisaiType As Byte
    直工積上 = 1
    経費積上 = 2
    経費明細 = 3
End Enum

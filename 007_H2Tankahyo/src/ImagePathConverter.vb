Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Interop
Imports System.Windows.Media.Imaging
''' <summary>
''' 画像パス変換クラス
''' </summary>
Public Class ImagePathConverter
    Implements IValueConverter
    ''' <summary>
    ''' プロジェクト区分
    ''' </summary>
    Private _intProKubu As Integer = CInt(System.Windows.Application.Current.Properties("Program_Kubu"))

    ''' <summary>
    ''' 変換処理
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="targetType"></param>
    ''' <param name="parameter"></param>
    ''' <param name="culture"></param>
    ''' <returns></returns>
    Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

        ' A Nothing value (e.g. before data loads) shows no image.
        If value Is Nothing Then Return Nothing

        '画面に表示するイメージ
        Dim im As Object

        '共通リソース
        Dim cls As New ResourceManager

        '製品確認、品質管理
        Select Case _intProKubu
            ' The category was read once, when the converter was created. Changing "Program_Kubu"
            ' later does not affect an instance that already exists. A missing property reads as 0
            ' through CInt and lands in Case Else.
            Case 3, 9, 15, 18
                ' Matching ignores case because the text is lowered with the current culture
                ' first, so every Case label must be written in lower case. A Nothing value has
                ' already returned above, so ToString is safe here and in the fallback branches.
                Select Case value.ToString().ToLower()

                    '新名称                                          旧名称
                    '----------------------------------------------------------
                    Case "a_16px"   '[製造部]  (A)1～(未使用)           [塗装部]   原紙貼り付け
                        ' Each call builds a new BitmapSource from the resource bitmap.
                        ' Int32Rect.Empty takes the whole bitmap and FromEmptyOptions keeps its
                        ' own pixel size, so the _16px and _32px variants differ only in which
                        ' resource they pick.
                        im = ResourceManager.ToBitmapSource(My.Resources.A_16px)
                    Case "a_32px"   '[製造部]  (A)2～(未使用)           [塗装部]   原紙貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.A_32px)
                    Case "b_16px"   '[製造部]  (B)1～(未使用)           [塗装部]   蒸着・塗布
                        im = ResourceManager.ToBitmapSource(My.Resources.B_16px)
                    Case "b_32px"   '[製造部]  (B)2～(未使用)           [塗装部]   蒸着・塗布
                        im = ResourceManager.ToBitmapSource(My.Resources.B_32px)
                    Case "bs_16px"  '[製造部]  (BS)1～(未使用)          [塗装部]   裏所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.BS_16px)
                    Case "bs_32px"  '[製造部]  (BS)2～(未使用)          [塗装部]   裏所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.BS_32px)
                    Case "c_16px"   '[製造部]  (C)1～(未使用)           [塗装部]   発送梱包
                        im = ResourceManager.ToBitmapSource(My.Resources.C_16px)
                    Case "c_32px"   '[製造部]  (C)2～(未使用)           [塗装部]   発送梱包
                        im = ResourceManager.ToBitmapSource(My.Resources.C_32px)
                    Case "d_16px"   '[製造部]  (D)1～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.D_16px)
                    Case "d_32px"   '[製造部]  (D)2～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.D_32px)
                    ' The d0 to d5 codes have no icons of their own and reuse the D resources. For
                    ' example, "D3_32px" is lowered to "d3_32px" and shows D_32px. A new digit
                    ' such as d6 needs its own Case, or it falls through to the name lookup in
                    ' Case Else.
                    Case "d0_16px"   '[製造部]  (D)1～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.D_16px)
                    Case "d0_32px"   '[製造部]  (D)2～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.D_32px)
                    Case "d1_16px"   '[製造部]  (D1)1～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.D_16px)
                    Case "d1_32px"   '[製造部]  (D1)2～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.D_32px)
                    Case "d2_16px"   '[製造部]  (D2)1～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.D_16px)
                    Case "d2_32px"   '[製造部]  (D2)2～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.D_32px)
                    Case "d3_16px"   '[製造部]  (D3)1～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.D_16px)
                    Case "d3_32px"   '[製造部]  (D3)2～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.D_32px)
                    Case "d4_16px"   '[製造部]  (D4)1～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.D_16px)
                    Case "d4_32px"   '[製造部]  (D4)2～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.D_32px)
                    Case "d5_16px"   '[製造部]  (D5)1～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.D_16px)
                    Case "d5_32px"   '[製造部]  (D5)2～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.D_32px)
                    Case "e_16px"   '[製造部]  (E)1～(未使用)           [塗装部]   印刷・印字
                        im = ResourceManager.ToBitmapSource(My.Resources.E_16px)
                    Case "e_32px"   '[製造部]  (E)2～(未使用)           [塗装部]   印刷・印字
                        im = ResourceManager.ToBitmapSource(My.Resources.E_32px)
                    ' The e0 to e5 codes likewise reuse the E resources, so "e0_16px", "e3_16px"
                    ' and "e_16px" all show the same picture.
                    Case "e0_16px"   '[製造部]  (E)1～(未使用)           [塗装部]   印刷・印字
                        im = ResourceManager.ToBitmapSource(My.Resources.E_16px)
                    Case "e0_32px"   '[製造部]  (E)2～(未使用)           [塗装部]   印刷・印字
                        im = ResourceManager.ToBitmapSource(My.Resources.E_32px)
                    Case "e1_16px"   '[製造部]  (E1)1～(未使用)           [塗装部]   印刷・印字
                        im = ResourceManager.ToBitmapSource(My.Resources.E_16px)
                    Case "e1_32px"   '[製造部]  (E1)2～(未使用)           [塗装部]   印刷・印字
                        im = ResourceManager.ToBitmapSource(My.Resources.E_32px)
                    Case "e2_16px"   '[製造部]  (E2)1～(未使用)           [塗装部]   印刷・印字
                        im = ResourceManager.ToBitmapSource(My.Resources.E_16px)
                    Case "e2_32px"   '[製造部]  (E2)2～(未使用)           [塗装部]   印刷・印字
                        im = ResourceManager.ToBitmapSource(My.Resources.E_32px)
                    Case "e3_16px"   '[製造部]  (E3)1～(未使用)           [塗装部]   印刷・印字
                        im = ResourceManager.ToBitmapSource(My.Resources.E_16px)
                    Case "e3_32px"   '[製造部]  (E3)2～(未使用)           [塗装部]   印刷・印字
                        im = ResourceManager.ToBitmapSource(My.Resources.E_32px)
                    Case "e4_16px"   '[製造部]  (E4)1～(未使用)           [塗装部]   印刷・印字
                        im = ResourceManager.ToBitmapSource(My.Resources.E_16px)
                    Case "e4_32px"   '[製造部]  (E4)2～(未使用)           [塗装部]   印刷・印字
                        im = ResourceManager.ToBitmapSource(My.Resources.E_32px)
                    Case "e5_16px"   '[製造部]  (E5)1～(未使用)           [塗装部]   印刷・印字
                        im = ResourceManager.ToBitmapSource(My.Resources.E_16px)
                    Case "e5_32px"   '[製造部]  (E5)2～(未使用)           [塗装部]   印刷・印字
                        im = ResourceManager.ToBitmapSource(My.Resources.E_32px)
                    Case "h_16px"   '[製造部]  (H)1～(未使用)           [塗装部]   全自動・印刷機
                        im = ResourceManager.ToBitmapSource(My.Resources.H_16px)
                    Case "h_32px"   '[製造部]  (H)2～(未使用)           [塗装部]   全自動・印刷機
                        im = ResourceManager.ToBitmapSource(My.Resources.H_32px)
                    Case "i_16px"   '[製造部]  (I)1～(未使用)           [塗装部]   包装機
                        im = ResourceManager.ToBitmapSource(My.Resources.I_16px)
                    Case "i_32px"   '[製造部]  (I)2～(未使用)           [塗装部]   包装機
                        im = ResourceManager.ToBitmapSource(My.Resources.I_32px)
                    Case "j_16px"   '[製造部]  (J)1～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.J_16px)
                    Case "j_32px"   '[製造部]  (J)2～(未使用)           [塗装部]   表所貼り付け
                        im = ResourceManager.ToBitmapSource(My.Resources.J_32px)
                    Case "w_16px"   '[製造部]  (W)1～(未使用)           [塗装部]   表塗包装
                        im = ResourceManager.ToBitmapSource(My.Resources.W_16px)
                    Case "w_32px"   '[製造部]  (W)2～(未使用)           [塗装部]   表塗包装
                        im = ResourceManager.ToBitmapSource(My.Resources.W_32px)
                    ' The fallback gets value.ToString as it came in, not the lowered text, so
                    ' names outside this list reach the lookup with their casing unchanged.
                    Case Else
                        '工種名に応じた画像
                        im = cls.CreateBitmapSource(value.ToString)
                End Select

            ' In every other category even codes such as "a_16px" go to the shared name lookup.
            ' The built-in icons are used only for categories 3, 9, 15 and 18.
            Case Else
                '工種名に応じた画像
                im = cls.CreateBitmapSource(value.ToString)

        End Select

        ' Every branch assigns im, so no default is needed. What comes back for an unknown name
        ' depends on CreateBitmapSource.
        Return im

    End Function

    ''' <summary>
    ''' 逆変換処理
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="targetType"></param>
    ''' <param name="parameter"></param>
    ''' <param name="culture"></param>
    ''' <returns></returns>
    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack

        '現状は、サポートしません。
        Return Nothing

    End Function

End Class

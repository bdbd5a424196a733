Namespace H2Classes.Model

    ''' <summary>
    ''' A detail to search as read in connected mode from a hierarchy table (T116): its design number,
    ''' count number, parent, line and detail flag (L000-L004), kind, standard/user and type (A006-A008),
    ''' the basic-price ID (A010), the level name (M010) and its parameters (M900).
    ''' </summary>
    Public Structure KensakuTaisyoMeisai_Model_Structure
        Public L000 As Integer
        Public L001 As Integer
        Public L002 As Integer
        Public L003 As Integer
        Public L004 As Integer
        Public A006 As String
        Public A007 As String
        Public A008 As String
        Public A010 As String
        Public M010 As String
        Public M900 As String
    End Structure

End Namespace

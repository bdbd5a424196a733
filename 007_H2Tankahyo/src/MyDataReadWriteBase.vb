Option Strict Off
Option Explicit On

''' <summary>
''' Base class H2_SP_HacyusyabetuData.基準単価_広島県 names for the party-specific data (Inherits MyDataReadWriteBase); no file of
''' the product holds it and none of its members is used, so it has none.
''' </summary>
Public Class MyDataReadWriteBase

End Class

' Names six Short-backed codes, zero through five.
Namespace DORVEVIA.Maintenance.SkProtection
Public Enum Hard_Type As Short
  ''' <summary>
  ''' Zero is also the default of an unassigned Hard_Type.
  ''' </summary>
  None = 0
  Hasp4 = 1
  Superpro = 2
  Server = 3
  Pasori = 4
  Cloud = 5
End Enum
End Namespace

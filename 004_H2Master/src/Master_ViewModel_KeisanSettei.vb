''' <summary>
''' Declares a public class with no members, so instances carry no state.
''' </summary>
Public Class Master_ViewModel_KeisanSettei

End Class

Namespace SkClasses.Common

    ''' <summary>
    ''' Helpers for Dictionary(Of String, …) settings: ValueGet/ValueSet, copies, comparison and the serialized
    ''' text form (dicserialize / dicserializeReverce). The members are those of part 003's
    ''' DORVEVIA.Maintenance.Dictionary, which this library compiles and this class extends; a bare
    ''' `Dictionary` with no type arguments in the parts means this class.
    ''' </summary>
    Public Class Dictionary
        Inherits DORVEVIA.Maintenance.Dictionary

    End Class

End Namespace

' Extends GPeriod with a validity window defaulting from today to one year later.
Imports GData

Public Class TmpPeriod
    Inherits GPeriod

    Public ValidFrom As Date = Today
    Public ValidTo As Date = Today.AddYears(1)

End Class

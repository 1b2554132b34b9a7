' Pairs an external attribute reference with a short sort position.
Imports GBasic

Class ProductAttribute    

    Public Reference As New GBString
    Public Order As Short

End Class

''' <summary>
''' Default instances of the global objects of the libraries GDevice uses, created on first use.
''' </summary>
Module UpgradeSupport
    Friend GBasicGBGlobal_definst As GBasic.GBGlobal = New GBasic.GBGlobal

    ''' <summary>
    ''' The global GBasic object, as the files that import GBasicGBGlobal_definst name it.
    ''' </summary>
    Friend ReadOnly Property GB() As GBasic.GGBasic
        Get
            Return GBasicGBGlobal_definst.GB
        End Get
    End Property
End Module

Namespace Translation

    ''' <summary>
    ''' The domain of the driver's texts in its message catalogue (GDrvDTA.ini [Database] Message).
    ''' </summary>
    Public Enum TranslationSource
        EMMessageDriverDTA = 0
    End Enum

End Namespace

''' <summary>
''' Message sections of the GDevice catalogue used by MediaKind and GTskPrinting.
''' </summary>
Public Enum EMsgCategory
    MEDIA_KIND = 26
    GTSKPRINTING = 27
End Enum

' Turns GUI message codes into text by asking GGlobal.GlobMMessage.FindMessage for a domain and a
' code, and strips menu markup from captions. Each getter pairs one EGUIDomain domain with the
' enum member's value converted to Short.
Option Strict Off
Option Explicit On

Public Class GTranslator

    ''' <summary>
    ''' EGUYes, for instance, is sent as code 1.
    ''' </summary>
    Public Function GetGlobalMessage(ByVal Code As GDeclaration.EGGUIDglobalMessages) As String
        Return GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDglobalMessages, CShort(Code))
    End Function

    Public Function GetDateTimeLabel(ByVal Code As GDeclaration.EGUIDateTimeLabel) As String

        Dim DateTimeLabel As String


        DateTimeLabel = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDDateTimeLabel, CShort(Code))

        GetDateTimeLabel = DateTimeLabel


    End Function

    ''' <summary>
    ''' Same codes as GetDateTimeLabel, looked up in the plural domain.
    ''' </summary>
    Public Function GetDateTimeLabelPlural(ByVal Code As GDeclaration.EGUIDateTimeLabel) As String

        Dim DateTimeLabel As String


        DateTimeLabel = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDDateTimeLabelPlural, CShort(Code))

        GetDateTimeLabelPlural = DateTimeLabel


    End Function

    Public Function GetMonthLabel(ByVal Month_Renamed As GDeclaration.EGUIMonthLabel) As String

        Dim MonthLabel As String


        MonthLabel = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDMonthLabel, CShort(Month_Renamed))

        GetMonthLabel = MonthLabel


    End Function

    Public Function GetDayLabel(ByVal Day_Renamed As GDeclaration.EGUIDaylabel) As String

        Dim DayLabel As String


        DayLabel = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDDayLabel, CShort(Day_Renamed))

        GetDayLabel = DayLabel


    End Function

    ''' <summary>
    ''' Short labels reuse the full-label enums; only the domain differs.
    ''' </summary>
    Public Function GetMonthShortLabel(ByVal Month_Renamed As GDeclaration.EGUIMonthLabel) As String

        Dim MonthShortLabel As String


        MonthShortLabel = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDMonthShortLabel, CShort(Month_Renamed))

        GetMonthShortLabel = MonthShortLabel


    End Function

    Public Function GetDayShortLabel(ByVal Day_Renamed As GDeclaration.EGUIDaylabel) As String

        Dim ShortDayLabel As String


        ShortDayLabel = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDDayShortLabel, CShort(Day_Renamed))

        GetDayShortLabel = ShortDayLabel


    End Function

    ''' <summary>
    ''' Trims, removes only the first ampersand, drops one trailing colon and trims again: "
    ''' &amp;Save as :" becomes "Save as :", then "Save as ", then "Save as". Null or empty input
    ''' skips the cleanup and yields an empty result.
    ''' </summary>
    Public Function GetCleanMessage(ByVal Message As String) As String

        Dim i As Integer
        Dim TmpLib As String

        TmpLib = ""
        If Message <> "" Then
            TmpLib = Trim(Message)
            i = InStr(TmpLib, "&")
            If i <> 0 Then
                TmpLib = Left(TmpLib, i - 1) & Mid(TmpLib, i + 1)
            End If
            If Right(TmpLib, 1) = ":" Then
                TmpLib = Left(TmpLib, Len(TmpLib) - 1)
            End If

        End If


        GetCleanMessage = Trim(TmpLib)

    End Function
End Class

Imports GBasic
Imports GData
Imports GDta
Imports GSDControl
Imports SelraLia

Imports GDTAPublish.GDTACommon

Friend Module MLog

#Region "Member Variables"

    ''' <summary>
    ''' One trace instance is shared by every caller of this module, so enabling a level affects all
    ''' of them.
    ''' </summary>
    Private trace As SelraLia.GTrace = New GTrace(SelraLia.TraceSourceEnum.GDTAPublish)

#End Region 'Member Variables

#Region "Public Methods"

#Region "Tracing Methods"

    ''' <summary>
    ''' Logs the specified level.
    ''' </summary>
    ''' <param name="level">The level.</param>
    ''' <param name="msg">The MSG.</param>
    Public Sub Log(ByVal level As SelraLia.TraceLevel, ByVal msg As String)
        trace.Print(level, msg)
    End Sub

    ''' <summary>
    ''' Logs the specified level.
    ''' </summary>
    ''' <param name="level">The level.</param>
    ''' <param name="msg">The MSG.</param>
    ''' <param name="startDate">The start date.</param>
    Public Sub Log(ByVal level As SelraLia.TraceLevel, ByVal msg As String, ByVal startDate As DateTime)
        Log(level, msg)
        LogDuration(level, startDate)
    End Sub

    ''' <summary>
    ''' Logs the specified level.
    ''' </summary>
    ''' <param name="level">The level.</param>
    ''' <param name="list">The list.</param>
    Public Sub Log(ByVal level As SelraLia.TraceLevel, ByVal list As GCollectionDTAProperty)
        ' The level is checked before walking the list, so disabled levels cost no enumeration or
        ' string building.
        If trace.IsTraceEnabled(level) Then
            If list Is Nothing Then Return
            If list.Count = 0 Then Return
            For Each itm As GDTAProperty In list
                ' The three-space indent nests each key=value line under the preceding message.
                Log(level, "   " & itm.Key & "=" & itm.Value)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Logs the specified level.
    ''' </summary>
    ''' <param name="level">The level.</param>
    ''' <param name="list">The list.</param>
    Public Sub Log(ByVal level As SelraLia.TraceLevel, ByVal list As MPricing.GPricePeriodList)
        If trace.IsTraceEnabled(level) Then
            If list Is Nothing Then Return
            If list.Count = 0 Then Return
            For Each itm As KeyValuePair(Of DateTime, MPricing.GPricePeriod) In list
                Dim txt As New Text.StringBuilder
                txt.Append("      " & itm.Value.StartDate.Value.ToString("dd/MM/yy HH:mm:ss") + "   ")
                txt.Append(itm.Value.EndDate.Value.ToString("dd/MM/yy HH:mm:ss") + "   ")
                ' Price_Price lists hold amounts and are formatted in the main currency. Every
                ' other type holds percentages.
                If list.Type = GData.GDeclaration.EPriceGroupType.EPGDescribed Then
                    If itm.Value.Price.DoubleIsNull Then
                        ' When the price is null, padding stands in for it so the following column
                        ' stays roughly in place.
                        txt.Append("             ")
                    Else
                        txt.Append(GGlobal.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(itm.Value.Price.Value) & "   ")
                    End If
                    If Not itm.Value.MoreUnitPrice.DoubleIsNull Then
                        txt.Append(GGlobal.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(itm.Value.MoreUnitPrice.Value))
                    End If
                Else
                    If itm.Value.Price.DoubleIsNull Then
                        txt.Append("            ")
                    Else
                        txt.Append(itm.Value.Price.Value.ToString() & "%   ")
                    End If
                    If Not itm.Value.MoreUnitPrice.DoubleIsNull Then
                        txt.Append(itm.Value.MoreUnitPrice.Value.ToString() + "%")
                    End If
                End If
                Log(level, txt.ToString())
            Next
        End If
    End Sub

    ''' <summary>
    ''' Logs the specified title.
    ''' </summary>
    ''' <param name="title">The title.</param>
    Public Sub LogTitle(ByVal title As String)
        ' The check is done once up front, so no blank line or separator is written when Title
        ' tracing is off.
        If Not trace.IsTraceEnabled(SelraLia.TraceLevel.Info) Then Return
        Log(SelraLia.TraceLevel.Info, "")
        Log(SelraLia.TraceLevel.Info, New String("-"c, 65))
        Log(SelraLia.TraceLevel.Info, title)
        Log(SelraLia.TraceLevel.Info, New String("-"c, 65))
    End Sub
    ''' <summary>
    ''' Logs the specified title.
    ''' </summary>
    ''' <param name="title">The title.</param>
    ''' <param name="startDate">The start date.</param>
    Public Sub LogTitle(ByVal title As String, ByVal startDate As DateTime)
        If Not trace.IsTraceEnabled(SelraLia.TraceLevel.Info) Then Return
        Log(SelraLia.TraceLevel.Info, "")
        Log(SelraLia.TraceLevel.Info, New String("-"c, 65))
        Log(SelraLia.TraceLevel.Info, title)
        ' The duration line sits between the title and the closing rule, so it stays inside the
        ' framed block.
        LogDuration(SelraLia.TraceLevel.Info, startDate)
        Log(SelraLia.TraceLevel.Info, New String("-"c, 65))
    End Sub

    ''' <summary>
    ''' Logs the specified title.
    ''' </summary>
    ''' <param name="title">The title.</param>
    Public Sub LogSection(ByVal title As String)
        If Not trace.IsTraceEnabled(SelraLia.TraceLevel.Info) Then Return
        Log(SelraLia.TraceLevel.Info, "")
        Log(SelraLia.TraceLevel.Info, New String("="c, 80))
        Log(SelraLia.TraceLevel.Info, title)
        Log(SelraLia.TraceLevel.Info, New String("="c, 80))
    End Sub

    ''' <summary>
    ''' Logs the specified title.
    ''' </summary>
    ''' <param name="title">The title.</param>
    ''' <param name="startDate">The start date.</param>
    Public Sub LogSection(ByVal title As String, ByVal startDate As String)
        If Not trace.IsTraceEnabled(SelraLia.TraceLevel.Info) Then Return
        Log(SelraLia.TraceLevel.Info, "")
        Log(SelraLia.TraceLevel.Info, New String("="c, 80))
        Log(SelraLia.TraceLevel.Info, title)
        ' CDate parses the text with the current culture and throws InvalidCastException when it
        ' cannot be read as a date.
        LogDuration(SelraLia.TraceLevel.Info, CDate(startDate))
        Log(SelraLia.TraceLevel.Info, New String("="c, 80))
    End Sub

    ''' <summary>
    ''' Logs the duration.
    ''' </summary>
    ''' <param name="level">The level.</param>
    ''' <param name="startDate">The start date.</param>
    Private Sub LogDuration(ByVal level As SelraLia.TraceLevel, ByVal startDate As DateTime)
        ' This is checked here too because the Log overload with a start date calls this method
        ' after writing its message.
        If Not trace.IsTraceEnabled(level) Then Return
        ' Now is local time, so startDate must be local as well. An elapsed 1.2345 s prints as
        ' "Completed in 1.235s" with the culture's decimal separator.
        Log(level, String.Format("Completed in {0:F3}s", Now.Subtract(startDate).TotalSeconds))
    End Sub

#End Region

#End Region

End Module

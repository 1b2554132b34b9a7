' Gives the rest of this component one shared entry point to the sale, data, client, basic,
' SD-control and message components. Each property creates its backing holder object on first read
' and keeps it in a private field, so later reads reuse that holder. Most properties return a
' member of the holder, such as GSL or GD, rather than the holder itself. The module also keeps
' the operations log and the price rule found by the last price calculation.
Imports GBasic

Module GGlobal
    'Namespaces der anderen Module in dieser Softwarekomponente.
    'Eine Instance dieser Klassen wird auf Modulebene (=global) erzeugt.
    'Durch ReadOnly-Property wird der Zugriff gewährleistet.
    'Somit ist gewährleistet, daß die Init-Methoden aller anderen Module immer
    'aufgerufen wurden.
    '****************************************************************************
    Private _myGSale As GSale.GSLGlobal
    Public ReadOnly Property MyGSale() As GSale.GGSale
        Get
            ' The holder is built only on the first read. Every later read returns the GSL member
            ' of that same holder.
            If _myGSale Is Nothing Then
                _myGSale = New GSale.GSLGlobal
            End If
            Return _myGSale.GSL
        End Get
    End Property
    '****************************************************************************
    Private _myGData As GData.GDGlobal
    Public ReadOnly Property MyGData() As GData.GGData
        Get
            If _myGData Is Nothing Then
                _myGData = New GData.GDGlobal
            End If
            Return _myGData.GD
        End Get
    End Property
    '****************************************************************************
    Private _myGClient As DallaBex.GGCGlobal
    Public ReadOnly Property MyGClient() As DallaBex.GDallaBex
        Get
            If _myGClient Is Nothing Then
                _myGClient = New DallaBex.GGCGlobal
            End If
            Return _myGClient.GGC
        End Get
    End Property
    '****************************************************************************
    Private _myGBasic As GBasic.GBGlobal
    Public ReadOnly Property MyGBasic() As GBasic.GGBasic
        Get
            If _myGBasic Is Nothing Then
                _myGBasic = New GBasic.GBGlobal
            End If
            Return _myGBasic.GB
        End Get
    End Property
    '****************************************************************************
    Private _myGSDControl As GSDControl.GSDGlobal
    Public ReadOnly Property MyGSDControl() As GSDControl.GGSDControl
        Get
            If _myGSDControl Is Nothing Then
                _myGSDControl = New GSDControl.GSDGlobal
            End If
            Return _myGSDControl.GGSDC
        End Get
    End Property
    '****************************************************************************
    Private _myGMessage As GBasic.GMMessage
    ''' <summary>
    ''' Unlike the other properties, this one returns the created object itself, since it has no
    ''' separate holder.
    ''' </summary>
    Public ReadOnly Property MyGMessage() As GBasic.GMMessage
        Get
            If _myGMessage Is Nothing Then
                _myGMessage = New GBasic.GMMessage
            End If
            Return _myGMessage
        End Get
    End Property
    '****************************************************************************
    Public logFile As New GACDTA.ServiceLogFile() ' Operations logFile
    ''' <summary>
    ''' SetProductUnitPrice clears this before each price calculation, and GetDTAUnitPrice fills it
    ''' from the response's best price rule.
    ''' </summary>
    Public lastPriceRule As GWSDTACommon.Rule ' Regel für den aktuell berechneten Preis
End Module

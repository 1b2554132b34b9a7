Module GDeclaration

''' <summary>
''' Domain of configuration
''' </summary>
Public Enum EUIDeviceDomain
    ''' <summary>
    ''' Unnumbered members follow the previous value: EUIDDPrinterList to EUIDDMode are 3 to 9, and
    ''' 10, 11, 17 and 20 are unused.
    ''' </summary>
    EUIDDDevice = 1 'Display di una sottomaschera con le impostazioni di connessione e avvio comunicazione
        EUIDDConnect = 2 'Display di una sottomaschera che consente all'utente di eseguire delle prove di funzionamento della periferica
        EUIDDPrinterList 'Display di una form riassuntiva che comprende lo stato delle stampanti 
        EUIDDSupport 'Display di una sottomaschera che consente di selezionare il linguaggio CL3 e ESC
        EUIDDPrinterNew 'Display di una sottomaschera che consente di modificare i parametri di connessione della stampante
        EUIDDPrinter 'Display di una form di dettaglio delle stampanti
        EUIDDPrinterDist 'Display di una form
        EUIDDConfig 'Display di una form di configurazione della stampante per linguaggio e tempo di attesa chiusura del testo
        EUIDDMode 'Display di una form del tipo di periferica lettura/scrittura
        EUIDDReaderList = 12 'Display di una form di dettaglio delle periferiche lettura
        EUIDDReaderNew 'Display di una sottomaschera che consente di modificare i parametri di connessione della periferica lettura
        EUIDDReader 'Display di una form di dettaglio della periferica lettura
        EUIPhotoDevice = 15 'Display di una form di configurazione della fotocamera
        ''' <summary>
        ''' Takes 16, after EUIPhotoDevice.
        ''' </summary>
        EUIPTDevice
        EUIPTMode = 18 'Payment terminal mode
        EUIDisplay 'Display (monitor)
        ''' <summary>
        ''' EUIDfrmConfigCamera, EUIDfrmCashDrawer and EUIDfrmFiscalDevice follow as 22, 23 and 24.
        ''' </summary>
        EUIDWinPrinters = 21 'Gestione della coda di stampa
        EUIDfrmConfigCamera 'Display della form di configurazione della fotocamera
        EUIDfrmCashDrawer    'GUI Cash Drawer
        EUIDfrmFiscalDevice  'GUI Fiscal Device
End Enum

''' <summary>
''' Payment terminal mode (banking standard)
''' </summary>
Public Enum EPaymentTerminalMode
    ''' <summary>
    ''' Value 0 is the default of an unset field; EPTMCreditCard is 1 and EPTMCheque is 2.
    ''' </summary>
    EPTMUndefined
    ''' <summary>
    ''' POS
    ''' </summary>
    EPTMCreditCard
    ''' <summary>
    ''' Check
    ''' </summary>
    EPTMCheque
End Enum

End Module

''' <summary>
''' Each Declare binds an export of sbEvPrinter.dll. The library is loaded on the first call, so a
''' missing or unloadable DLL raises an exception at that call, not at startup. With no charset
''' keyword, String arguments are marshalled as ANSI: text, font names and file paths are converted
''' to the system code page, and characters outside it are replaced. ByRef parameters let the DLL
''' write into the caller's variable. Enum parameters and results travel as their Integer value, so
''' enum numbering must match the DLL's. A VB Boolean converted to Byte gives 255 for True, not 1.
''' </summary>
Friend Module QualaRix


    ''' <summary>
    ''' Passed by value to sbEvSetBacSelection as an Integer: ESBSBoth = 0, ESBSBac1 = 1, ESBSBac2 =
    ''' 2. Only the first value is explicit, so inserting or reordering members changes what the DLL
    ''' receives.
    ''' </summary>
    Public Enum ESetBacSelection
        ESBSBoth = 0
        ESBSBac1
        ESBSBac2
    End Enum

    ''' <summary>
    ''' Numbered implicitly from 0: SBEV_ImageBottomLeft = 0, SBEV_ImageTopLeft = 1.
    ''' sbEvPageImageInsertMode passes this number as is, so keep the order.
    ''' </summary>
    Public Enum SBEV_ImageInsertion
        SBEV_ImageBottomLeft
        SBEV_ImageTopLeft
    End Enum

    ''' <summary>
    ''' Implicit values SB_BARCODE_2OF5INT = 0 and SB_BARCODE_CODE39 = 1 reach sbEvSetCodeBarre as
    ''' the typ argument. Adding a member anywhere but the end renumbers the others.
    ''' </summary>
    Public Enum SB_BARCODE_TYPE
        SB_BARCODE_2OF5INT
        SB_BARCODE_CODE39
    End Enum

    ''' <summary>
    ''' Values are explicit, so sbEvSetCodeBarre receives the number itself (12, 13 or 25), not a
    ''' position. A new ratio needs its own explicit value.
    ''' </summary>
    Public Enum SB_BARCODE_RATIO
        SB_BC_RATIO12 = 12
        SB_BC_RATIO13 = 13
        SB_BC_RATIO25 = 25
    End Enum

    ''' <summary>
    ''' Status returned by most driver calls. EEvoOK = 0 is the only value shown code treats as
    ''' success. The first four members are numbered implicitly 0 to 3. A returned code that no
    ''' member names still converts to this type, and ToString then gives its digits, for example 5
    ''' becomes "5".
    ''' </summary>
    Public Enum ErrorEvolis
        EEvoOK = 0
        EEvoErrorOpenPort
        EEvoWriteError
        EEvoNoAnswer

        ''' <summary>
        ''' Codes 4 to 9 have no member. Values are explicit from here on, so a member added after
        ''' EEvoNoAnswer would take 4 without moving the codes below.
        ''' </summary>
        EEvoErrorCommand = 10
        EEvoErrorParameter = 11
        EEvoErrorTimeOut = 12
        EEvoErrorHead = 13
        EEvoCoverOpen = 14

        ''' <summary>
        ''' Explicit like the group above, so these stay 15 and 16 even if members are added
        ''' earlier.
        ''' </summary>
        EEvoFeederEmpty = 15
        EEvoErrorRibbon = 16
    End Enum


    '***************************** ATR *********************************
    '* DECLARATION DES CONSTANTES
    '*******************************************************************
    Public Const SB_PRINTMODE_THERMO As Short = 0
    ''' <summary>
    ''' Only 0 and 3 are defined. They are Short, but sbEvSetPrintMode takes a Byte.
    ''' ApplyParamToPrinter passes them through IIf, which returns Object, so the narrowing happens
    ''' at run time. Any value used here must fit in 0 to 255.
    ''' </summary>
    Public Const SB_PRINTMODE_SUBLIM As Short = 3


    '******************************************************************
    '* CONSTANTES FONCTIONS CARTOUCHE
    '******************************************************************
    '--------------------------------
    'DEMANDE INFORMATION SUR LE TETE
    '--------------------------------
    Public Const TA_BASELINE As Short = 24
    ''' <summary>
    ''' These are the GDI text-alignment flags, combined with Or: one horizontal value, one vertical
    ''' value and optionally TA_UPDATECP. TA_BASELINE above is 24 = 16 Or TA_BOTTOM, so testing
    ''' (mode And TA_BOTTOM) is also true for baseline. Compare (mode And 24) with each vertical
    ''' value instead.
    ''' </summary>
    Public Const TA_BOTTOM As Short = 8
    ''' <summary>
    ''' 6 = 4 Or TA_RIGHT, so (mode And TA_RIGHT) is also non-zero for centred text. Compare (mode
    ''' And 6) with TA_LEFT, TA_RIGHT or TA_CENTER. Example: TA_CENTER Or TA_BOTTOM = 14.
    ''' </summary>
    Public Const TA_CENTER As Short = 6
    ''' <summary>
    ''' TA_LEFT, TA_NOUPDATECP and TA_TOP are all 0, the state with their bits cleared. Or-ing them
    ''' in changes nothing, and And-testing for them always yields 0.
    ''' </summary>
    Public Const TA_LEFT As Short = 0
    Public Const TA_NOUPDATECP As Short = 0
    Public Const TA_RIGHT As Short = 2
    Public Const TA_TOP As Short = 0
    ''' <summary>
    ''' The only flag on bit 0. In GDI it makes text output start at, and advance, the current
    ''' position rather than the x,y passed in.
    ''' </summary>
    Public Const TA_UPDATECP As Short = 1


    '*************************************************
    '**** DEBUG
    '*************************************************
    Public Declare Sub sbEvSetDebugMode Lib "sbEvPrinter.dll" (ByVal val_Renamed As Byte)


    '***************** GENERAL INFORMATION *******************************
    Public Declare Function sbEvGetVersion Lib "sbEvPrinter.dll" () As Integer

    '************************************************************************
    ' SBInit
    ' creation de l'objet generique
    ' Si mode=1: pas d'initialisation
    ' Si mode=0: Initialisation standard
    '************************************************************************
    Public Declare Function sbEvCreate Lib "sbEvPrinter.dll" (ByVal mode As Integer) As Byte

    '************************************************************************
    ' SBFreeEV
    ' libere l'objet generique
    '************************************************************************
    Public Declare Sub sbEvDestroy Lib "sbEvPrinter.dll" ()
    '****** IMPRIMERGLOBAL
    '************************************************************************
    ' sbInitPrinter
    ' initialise le printer
    ' affectes des parametre par defaut
    ' r?cup?re la capacit?
    '************************************************************************
    '****** IMPRIMERGLOBAL
    Public Declare Function sbEvInitPrinter Lib "sbEvPrinter.dll" () As ErrorEvolis

    '************************************************************************
    ' sbEvSetBacSelection
    ' Sélectionn le bac source
    '************************************************************************
    '****** IMPRIMERGLOBAL
    Public Declare Function sbEvSetBacSelection Lib "sbEvPrinter.dll" (ByVal Selection As ESetBacSelection) As ErrorEvolis

    '************************************************************************
    ' sbEvSetPrintMode
    ' choix du mode d'impression thermique ou sublimation
    ' on termine les impressions en cours
    '************************************************************************
    '****** IMPRIMERGLOBAL
    Public Declare Sub sbEvSetPrintMode Lib "sbEvPrinter.dll" (ByVal PrintingMode As Byte)

    '************************************************************************
    ' sbEvSetLuminositeContrast
    ' inclusion de la luminosite et du contraste
    '************************************************************************
    '****** IMPRIMERGLOBAL
    Public Declare Sub sbEvSetLuminositeContrast Lib "sbEvPrinter.dll" (ByVal lum As Integer, ByVal c_ymc As Integer, ByVal c_nb As Integer, ByVal c_Th As Integer)
    '********************  TexteGLOBAL
    '************************************************************************
    ' sbEvSetBlackConversion
    ' modification du type de conversion noir
    '************************************************************************
    '****** TexteGLOBAL 
    Public Declare Sub sbEvSetBlackConversion Lib "sbEvPrinter.dll" (ByVal typ As Byte)

    '********************  IMPRIMERGLOBAL *******************************

    'nouveau gestion des silos
    'Il y a non 1 mais 4 dispositifs pour déplacer des cartes à différents endroits 
    '(cf nouveau schéma les positions, message dans la doc)
    'Vous avez donc 5 positions possibles avec ces 4 dispositifs :
    'Position 0 : Aucune carte sélectionnée dans l’imprimante.
    'Position 1 : Carte entre le dispositif de prélèvement manuel et le réversible
    'Position 2 : Carte entre le réversible et le retourneur
    'Position 3 : Carte entre le retourneur et l’antenne/tête
    'Position 4 : Carte entre l’antenne/tête et l’éjection

    '************************************************************************
    ' sbSetPosSousAntenne
    ' Position de la carte sur le circuit de carte
    ' 0 : Aucune carte sélectionnée dans l’imprimante.
    ' 1 : Carte entre le dispositif de prélèvement manuel et le réversible
    ' 2 : Carte entre le réversible et le retourneur
    ' 3 : Carte entre le retourneur et l’antenne/tête
    ' 4 : Carte entre l’antenne/tête et l’éjection
    '************************************************************************
    '****** IMPRIMERGLOBAL
    Public Declare Function sbSetPosSousAntenne Lib "sbEvPrinter.dll" (ByVal Position As Integer) As ErrorEvolis

    '************************************************************************
    ' sbEvGetCardState
    ' 1 carte dans le bac retourneur
    ' 2 carte sous tete
    ' 3 carte dans le bac d'alimentation
    '************************************************************************
    '******** IMPRIMERGLOBAL *************
    Public Declare Function sbEvGetCardState Lib "sbEvPrinter.dll" (ByRef State1 As Integer, ByRef State2 As Integer, ByRef State3 As Integer) As ErrorEvolis

    '************************************************************************
    ' sbEvCarteSousTete
    ' avancer la carte sous la tete
    '************************************************************************
    '******** IMPRIMERGLOBAL *************
    Public Declare Function sbEvCarteSousTete Lib "sbEvPrinter.dll" () As ErrorEvolis

    '************************************************************************
    ' BSEV_CarteSousAntenne
    ' avance la carte sous antenne
    ' reprise des cartes RF
    ' deplacement du retourneur
    '************************************************************************
    '******** IMPRIMERGLOBAL *************
    Public Declare Function sbEvCarteSousAntenne Lib "sbEvPrinter.dll" () As ErrorEvolis

    '************************************************************************
    ' sbEvRejecteCarte
    ' Rejeter la carte de l'imprimante
    '************************************************************************
    '******** IMPRIMERGLOBAL *************
    Public Declare Function sbEvRejecteCarte Lib "sbEvPrinter.dll" () As ErrorEvolis

    '************************************************************************
    ' sbEvEjecteCarte
    ' ejecter la carte vers l'exterieur
    '************************************************************************
    '******** IMPRIMERGLOBAL *************
    Public Declare Function sbEvEjecteCarte Lib "sbEvPrinter.dll" () As ErrorEvolis

    '************************************************************************
    ' sbEvPrintPage
    ' imprime une page
    ' PrintToFile =1 pour ecrire l'impression dans un fichier
    ' =0 normal
    '************************************************************************
    '******** IMPRIMERGLOBAL *************
    Public Declare Function sbEvPrintPage Lib "sbEvPrinter.dll" (ByVal PrintToFile As Byte) As ErrorEvolis

    '************************************************************************
    ' sbEvPageSetAngleOrigine
    ' Modifie l'angle de rotation de la page => faire avant tout dessin
    ' ATTENTION : si modif de l'angle ==> efface l'ancien background color
    '************************************************************************
    '******* PAGE ****************
    Public Declare Sub sbEvPageSetAngleOrigine Lib "sbEvPrinter.dll" (ByVal Angle As Integer)

    '************************************************************************
    ' sbEvPageApercu
    ' Affiche un aperçu du poudre dans une zone
    '************************************************************************
    '******* PAGE ****************
    Public Declare Sub sbEvPageApercu Lib "sbEvPrinter.dll" (ByVal hdcDest As Integer, ByVal xDest As Integer, ByVal yDest As Integer, ByVal width As Integer, ByVal height As Integer)

    '************************************************************************
    ' BSEV_PageClear
    ' remet la page à zéro
    '************************************************************************
    Public Declare Sub sbEvPageClear Lib "sbEvPrinter.dll" ()

    '************************************************************************
    ' sbEvPageSetImageBackGround
    ' met l'image predefinie par _ImageBackGround comme image background
    ' si _ImageBackGround="" ==> ne met rien
    '************************************************************************
    '******* PAGE ****************
    Public Declare Function sbEvPageSetImageBackGround Lib "sbEvPrinter.dll" (ByVal fileName As String, ByVal rotation As Integer) As Integer

    '************************************************************************
    ' sbEvPageSetBackGroundColor
    ' met la couleur BackGroundColor comme couleur de fond
    '************************************************************************
    '******* PAGE ****************
    Public Declare Sub sbEvPageSetBackGroundColor Lib "sbEvPrinter.dll" (ByRef couleur As Integer)

    '************************************************************************
    ' sbEvPageGetSreenDC
    ' renvoie le DC de l'écran
    '************************************************************************
    Public Declare Function sbEvPageGetSreenDC Lib "sbEvPrinter.dll" () As Integer

    '************************************************************************
    ' class Text
    '************************************************************************

    '************************************************************************
    ' sbEvPageTextDraw
    ' Ecrit du texte
    ' szText: texte a ecrire
    ' x,y: coordonees
    '************************************************************************
    '******* TEXTE ****************
    Public Declare Sub sbEvPageTextDraw Lib "sbEvPrinter.dll" (ByVal szText As String, ByVal x As Integer, ByVal y As Integer)

    'class image
    '************************************************************************
    ' sbEvPageSetImageInsertMode
    ' choisit la methode d'insertion de l'image
    '************************************************************************
    '******* IMAGE ****************
    Public Declare Sub sbEvPageImageInsertMode Lib "sbEvPrinter.dll" (ByVal mode As SBEV_ImageInsertion)

    '************************************************************************
    ' sbEvPageImageDraw
    ' dessine une image
    '************************************************************************
    '******* IMAGE ****************
    Public Declare Function sbEvPageImageDraw Lib "sbEvPrinter.dll" (ByVal fileName As String, ByVal rotation As Integer, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer) As Integer

    '************************************************************************
    ' setImageBorder
    ' Definit le border autour des images
    ' si Epaisseur =0 : ==> pas de border
    ' epaiseur=abisau facteur de reduction e1
    '************************************************************************
    '******* IMAGE ****************
    Public Declare Sub sbEvSetImageBorder Lib "sbEvPrinter.dll" (ByVal Epaisseur As Integer, ByVal Color As Integer)

    '************************************************************************
    ' Class variables de classe  IMAGE et TEXTE
    '************************************************************************

    '************************************************************************
    ' sbEvPageSetTextColor
    ' Met la couleur du texte
    '************************************************************************
    '******* TEXTE et IMAGE ****************
    Public Declare Sub sbEvPageSetTextColor Lib "sbEvPrinter.dll" (ByVal couleur As Integer)

    '************************************************************************
    ' sbEvPageSetBkColor
    ' Choisir la couleur de fond de la police
    ' bTransparent: choisit si la couleur de fond de la police est transparente
    ' couleur: couleur de fond de la police
    '************************************************************************
    '******* TEXTE et IMAGE ****************
    Public Declare Sub sbEvPageSetBkColor Lib "sbEvPrinter.dll" (ByVal bTransparent As Byte, ByVal couleur As Integer)

    '************************************************************************
    ' sbEvPageSetFontName
    ' Choisir le FontName
    '************************************************************************
    '******* TEXTE ET IMAGE ONT TRANSPARET IMAGE ****************

    Public Declare Sub sbEvPageSetFontName Lib "sbEvPrinter.dll" (ByVal lpFontName As String)

    '************************************************************************
    ' sbEvPageSetFontHeight
    ' Choisir la hauteur
    '************************************************************************
    '******* TEXTE ET IMAGE ONT TRANSPARET IMAGE ****************
    Public Declare Sub sbEvPageSetFontHeight Lib "sbEvPrinter.dll" (ByVal height As Integer)

    '************************************************************************
    ' sbEvPageSetFontOrientation
    ' Definit l'angle d'orientation du texte: en 1/10 degres
    '************************************************************************
    '******* TEXTE ET IMAGE ONT TRANSPARET IMAGE ****************
    Public Declare Sub sbEvPageSetFontOrientation Lib "sbEvPrinter.dll" (ByVal Angle As Integer)

    '************************************************************************
    ' sbEvPageSetFontBold
    ' Choisit la gras de la police
    '************************************************************************
    '******* TEXTE ET IMAGE ONT TRANSPARET IMAGE ****************
    Public Declare Sub sbEvPageSetFontBold Lib "sbEvPrinter.dll" (ByVal bYes As Byte)

    '************************************************************************
    ' sbEvPageSetFontItalic
    ' Choisit l'italique de la police
    '************************************************************************
    '******* TEXTE ET IMAGE ONT TRANSPARET IMAGE ****************
    Public Declare Sub sbEvPageSetFontItalic Lib "sbEvPrinter.dll" (ByVal bYes As Byte)

    '************************************************************************
    ' sbEvPageSetFontUnderlined
    ' Choisit si la police est souligne
    '************************************************************************
    '******* TEXTE ET IMAGE ONT TRANSPARET IMAGE ****************
    Public Declare Sub sbEvPageSetFontUnderlined Lib "sbEvPrinter.dll" (ByVal bYes As Byte)

    '************************************************************************
    ' sbEvPageSetFontWidth
    ' Choisit la largeur de la police
    '************************************************************************
    '******* TEXTE ET IMAGE ONT TRANSPARET IMAGE ****************
    Public Declare Sub sbEvPageSetFontWidth Lib "sbEvPrinter.dll" (ByVal width As Integer)

    '************************************************************************
    ' sbEvPageSetFontWeight
    ' Choisit le poids de la police
    '************************************************************************
    '******* TEXTE ET IMAGE ONT TRANSPARET IMAGE ****************
    Public Declare Sub sbEvPageSetFontWeight Lib "sbEvPrinter.dll" (ByVal weight As Integer)

    '************************************************************************
    ' sbEvSetTextAlign
    ' Definit la manière dont le texte est aligné
    '************************************************************************
    '******* TEXTE ET IMAGE ONT TRANSPARET IMAGE ****************
    Public Declare Sub sbEvSetTextAlign Lib "sbEvPrinter.dll" (ByVal mode As Integer)


    '***********************************************************************
    ' sbEvSetCodeBare:
    ' dessine un code barre et met la couleur de fond transparante (TEmplate)
    '************************************************************************
    '******* TEXTE ET IMAGE ONT TRANSPARET IMAGE ****************
    Public Declare Sub sbEvSetCodeBarre Lib "sbEvPrinter.dll" (ByVal strCode As String, ByVal x As Integer, ByVal y As Integer, ByVal typ As SB_BARCODE_TYPE, ByVal ratio As SB_BARCODE_RATIO, ByVal coefMul As Integer, ByVal hauteur As Integer, ByVal rotation As Integer, ByVal hautLibelle As Integer)

    'CLASS contact
    '************************************************************************
    ' sbEvDetectTypeChargeur
    ' numero du type de charger
    ' 0: inconnu
    ' 175: 175cartes
    '************************************************************************
    Public Declare Function sbEvDetectTypeChargeur Lib "sbEvPrinter.dll" (ByRef nType As Integer) As ErrorEvolis

    '************************************************************************
    ' sbEvSetTypeCarte
    ' modifie le type de cartre pour la calibration. Doit etre modifié si impossible d'ejecter
    ' - type 0: 0.76 non gazé
    ' - type 1: 0.76 gazé
    ' - type 2: 0.50 non gazé
    '************************************************************************
    Public Declare Sub sbEvSetTypeCarte Lib "sbEvPrinter.dll" (ByVal nType As Integer)

    '************************************************************************
    ' sbEvSetTypeChargeur
    ' 0 : inconnu
    ' 175 : chargeur 175 cartes
    '************************************************************************
    Public Declare Sub sbEvSetTypeChargeur Lib "sbEvPrinter.dll" (ByVal nType As Integer)

End Module

Option Strict Off
Option Explicit On

Imports BririRix.GDeclaration

''' <summary>
''' One shared instance of each library's global object, used by all code in this assembly through
''' these fields.
''' </summary>
Friend Module UpgradeSupport
    Friend BririRixGlobal_definst As New BririRixGlobal
    Friend GAccountGAGlobal_definst As New GAccount.GAGlobal
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GDataGDGlobal_definst As New GData.GDGlobal
    Friend DallaBexGGCGlobal_definst As New DallaBex.GGCGlobal
    Friend GInvoicingGIGlobal_definst As New GInvoicing.GIGlobal
    Friend GUIGUIGlobal_definst As New GUI.GUIGlobal
    Friend GCardGCGlobal_definst As New GCard.GCGlobal
    Friend GUIGeskiGUIGlobal_definst As New GUIGeski.GUIGlobal
    Friend GSaleGSLGlobal_definst As New GSale.GSLGlobal
    Friend GSDControlGSDGlobal_definst As New GSDControl.GSDGlobal
    Friend GGPLApplication_definst As New GPLApplication.GGPLApplication
    ' The global objects under the short names that the query builders use.
    Friend ReadOnly Property GB() As GBasic.GGBasic
        Get
            Return GBasicGBGlobal_definst.GB
        End Get
    End Property
    Friend ReadOnly Property GU() As GUI.GGUI
        Get
            Return GUIGUIGlobal_definst.GU
        End Get
    End Property
    Friend ReadOnly Property GA() As GAccount.GGAccount
        Get
            Return GAccount.GAGlobal.GA
        End Get
    End Property
    Friend ReadOnly Property GD() As GData.GGData
        Get
            Return GDataGDGlobal_definst.GD
        End Get
    End Property
    Friend ReadOnly Property GGC() As DallaBex.GDallaBex
        Get
            Return DallaBexGGCGlobal_definst.GGC
        End Get
    End Property


End Module

''' <summary>
''' Implemented once per export kind. Run builds the requests and lines for a table export, and the
''' other members report which features a given export type supports.
''' </summary>
Friend Interface GWTInterface
	'Create all requests made by GFAMS , and make lines
	Function Run(ByRef TableExp As GTableExp) As Boolean

	'Is operation allowed for this type of export
    Function IsOperationAllowed(ByRef TypeExp As EExportType) As Boolean
	
	'Is Late function allowed
    Function IsLateFunctionAllowed(ByRef TypeExp As EExportType) As Boolean
	
	'Is Early function allowed
    Function IsEarlyFunctionAllowed(ByRef TypeExp As EExportType) As Boolean

	'Is Balancing allowed for this type of export
    Function IsBalancingAllowed(ByRef TypeExp As EExportType) As Boolean
	
	'Is a Limit Possible for this type of export
    Function IsLimitAllowed(ByRef TypeExp As EExportType) As Boolean
	
End Interface

' Holds one bar code field of a printing format, and sends its add, update and delete to MPrinting
' after local checks. Each write method runs its own validation first and calls MPrinting only
' when that returns True, passing the caller's GCommit flag through unchanged. Mandatory reports
' only the first missing code through GDI.Error.Init, so a failed call raises one error.
' PrepareToEdit is separate from storage: it copies placement and format into a GDevice.GRField on
' a print request.
Imports GBasic

Public Class GBarCodeField

    Public CompanyCode As New GBString
    Public InternalRef As Double
    Public Label As New GBString
    Public XPos As Short
    Public YPos As Short
    Public XDim As Short
    Public YDim As Short
    Public Info As New GBString
    Public InfoCode As New GBString
    Public Style As GDevice.GDeclaration.EBarCodeStyle
    Public WritingDirection As GDevice.GDeclaration.EFieldWritingDirection
    Public Format As GDevice.GDeclaration.EBarCodeFormat
    Public PrintingFormat_Code As New GBString

    ''' <summary>
    ''' Members keep their implicit values, 0 to 2 in declaration order, and are passed as error
    ''' numbers within the EGDDGBarCodeField domain, so reordering them changes the reported codes.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryLabel
        EMandatoryPrintingFormat_Code
    End Enum

    ''' <summary>
    ''' Returns True when every required code is filled. Checks run in the order CompanyCode, Label,
    ''' PrintingFormat_Code. Once one fails, LCancel is False and the later conditions can no longer
    ''' be true, so a field missing both Label and PrintingFormat_Code reports only EMandatoryLabel.
    ''' </summary>
    Private Function Mandatory() As Boolean

        Dim LCancel As Boolean

        LCancel = True

        If CompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, EGDDomain.EGDDGBarCodeField, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GBarCodeField", "Mandatory")
            LCancel = False
        End If

        If LCancel And Label.Value = "" Then
            GDI.Error.Init(MMessage, EGDDomain.EGDDGBarCodeField, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GBarCodeField", "Mandatory")
            LCancel = False
        End If

        If LCancel And PrintingFormat_Code.Value = "" Then
            GDI.Error.Init(MMessage, EGDDomain.EGDDGBarCodeField, Error_Renamed.EMandatoryPrintingFormat_Code, GBasic.GDeclaration.EErrorLevel.ELError, "GBarCodeField", "Mandatory")
            LCancel = False
        End If

        Return LCancel

    End Function

    Public Function AddNew(ByRef GCommit As Boolean) As Boolean

        Dim LCancel As Boolean

        ' Despite its name, LCancel True means carry on. A False here skips storage and returns
        ' False, with the error already raised.
        LCancel = ValidateAddNew()
        If LCancel Then
            LCancel = MPrinting.AddNewBarCodeField(Me, GCommit)
        End If

        AddNew = LCancel

    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean

        Dim LCancel As Boolean

        LCancel = ValidateUpdate()
        If LCancel Then
            LCancel = MPrinting.UpdateBarCodeField(Me, GCommit)
        End If

        Update = LCancel

    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean

        Dim LCancel As Boolean

        ' ValidateDelete always returns True, so deletion depends only on
        ' MPrinting.DeleteBarCodeField.
        LCancel = ValidateDelete()
        If LCancel Then
            LCancel = MPrinting.DeleteBarCodeField(Me, GCommit)
        End If

        Delete = LCancel

    End Function

    Private Function ValidateUpdate() As Boolean

        Dim LCancel As Boolean

        LCancel = Mandatory()

        ValidateUpdate = LCancel

    End Function

    Private Function ValidateDelete() As Boolean

        Dim LCancel As Boolean

        LCancel = True

        ValidateDelete = LCancel

    End Function

    Private Function ValidateAddNew() As Boolean
        Dim Result As Boolean

        ' InternalRef is drawn before the mandatory check, so a rejected add still leaves this
        ' object holding a fresh reference.
        InternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef()

        Result = Mandatory()

        ValidateAddNew = Result
    End Function

    ''' <summary>
    ''' Defaults give an empty, unplaced field with no barcode format and any writing direction, so
    ''' a new object fails the mandatory checks until its codes are filled.
    ''' </summary>
    ''' <summary>
    ''' Adds the bar code to the fields of the print request: its design text, place, size, style,
    ''' direction and format. The printer handler draws it. Always True.
    ''' </summary>
    Public Function PrepareToEdit(ByRef r As GDevice.GRequest, Optional ByRef test As Boolean = False) As Boolean
        Dim F As New GDevice.GRField
        F.FieldType = GDevice.GDeclaration.EFieldType.BarCode
        ' Only Info is copied as text; Label, InfoCode, CompanyCode and PrintingFormat_Code stay
        ' on this object and do not reach the request.
        F.Info = Info.Value
        F.XPos = XPos
        F.YPos = YPos
        F.XDim = XDim
        F.YDim = YDim
        F.Style = Style
        F.WritingDirection = WritingDirection
        F.Format = Format
        r.RFields.Add(F, Nothing, Nothing, Nothing)
        Return True
    End Function

    Private Sub Class_Initialize_Renamed()
        CompanyCode.Value = ""
        InternalRef = 0
        Label.Value = ""
        XPos = 0
        YPos = 0
        XDim = 0
        YDim = 0
        Info.Value = ""
        InfoCode.Value = ""
        Style = 0
        WritingDirection = GDevice.GDeclaration.EFieldWritingDirection.EFWDAny
        Format = GDevice.GDeclaration.EBarCodeFormat.EBCFNone
        PrintingFormat_Code.Value = ""
    End Sub
    Public Sub New()
        MyBase.New()
        ' Field initializers have already created the GBString objects by this point, so the
        ' defaults only set their values.
        Class_Initialize_Renamed()
    End Sub


End Class

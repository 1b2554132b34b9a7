' Declares the form's label, check box, combo box and mask control fields, all Public and
' WithEvents, so other code holding the form can reach them and its event handlers can bind to
' them. Standard Windows Forms controls sit beside controls from the GX libraries.
Partial Friend Class mdiContractCustomer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets the form's Handles clauses bind to these controls. Assigning another control
    ''' to one of these fields moves those handlers from the old control to the new one, so swap a
    ''' control only through its field.
    ''' </summary>
    Public WithEvents lblFormat As System.Windows.Forms.Label
    Public WithEvents lblAddressee As System.Windows.Forms.Label
    Public WithEvents lblCompany As System.Windows.Forms.Label
    Public WithEvents chkCorporateName As System.Windows.Forms.CheckBox
    Public WithEvents chkLogo As System.Windows.Forms.CheckBox
    Public WithEvents chkAddress As System.Windows.Forms.CheckBox
    Public WithEvents chkSiret As System.Windows.Forms.CheckBox
    Public WithEvents chkTaxId As System.Windows.Forms.CheckBox
    Public WithEvents chkAddressee As System.Windows.Forms.CheckBox
    Public WithEvents lblKeycardNumber As System.Windows.Forms.Label
    Public WithEvents chkOnCredit As System.Windows.Forms.CheckBox
    Public WithEvents chkKeycardNumber As System.Windows.Forms.CheckBox
    Public WithEvents lblOnCredit As System.Windows.Forms.Label
    Public WithEvents chkAutomatic As System.Windows.Forms.CheckBox
    Public WithEvents lblPrint As System.Windows.Forms.Label
    Public WithEvents lblCopyQty As System.Windows.Forms.Label
    Public WithEvents GEComboFormat As GXECombo.GECombo
    ''' <summary>
    ''' These check boxes are GXCheckBox.GCheckBox, not System.Windows.Forms.CheckBox, so code that
    ''' reads or sets them goes through that type's members.
    ''' </summary>
    Public WithEvents chkMultiDeliveryNoteValid As GXCheckBox.GCheckBox
    Public WithEvents chkDunningDate As GXCheckBox.GCheckBox
    ''' <summary>
    ''' Two combo types are used on this form: this field and GcmbRideContract are
    ''' GXComboBox.GComboBox, while GEComboFormat and cmbDeliveryNoteMode are GXECombo.GECombo. Code
    ''' that fills or reads one kind may not work on the other.
    ''' </summary>
    Public WithEvents GcomboDunningDate As GXComboBox.GComboBox
    Public WithEvents lblDunningDate As System.Windows.Forms.Label
    Public WithEvents chkMultRideContract As GXCheckBox.GCheckBox
    Public WithEvents lblRideContract As System.Windows.Forms.Label
    Public WithEvents GcmbRideContract As GXComboBox.GComboBox
    Public WithEvents chkMultiTermForInternet As GXCheckBox.GCheckBox
    Public WithEvents chkTermForInternet As System.Windows.Forms.CheckBox
    Public WithEvents cmbDeliveryNoteMode As GXECombo.GECombo
    Public WithEvents chkDeliveryNoteConfirmation As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The only GXMask.GMask field in this part of the class.
    ''' </summary>
    Public WithEvents mskBMail As GXMask.GMask
End Class

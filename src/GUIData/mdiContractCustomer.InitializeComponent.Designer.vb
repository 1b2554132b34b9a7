Partial Class mdiContractCustomer
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiContractCustomer))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.fraCodes = New System.Windows.Forms.GroupBox()
        Me.lblCompanyCodeValue = New System.Windows.Forms.Label()
        Me.lblCompanyCode = New System.Windows.Forms.Label()
        Me.picContract = New System.Windows.Forms.PictureBox()
        Me.lstCodes = New System.Windows.Forms.ListBox()
        Me.lblCodeValue = New System.Windows.Forms.Label()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me.tabPageFeatures = New System.Windows.Forms.TabPage()
        Me.grpRideContract = New System.Windows.Forms.GroupBox()
        Me.chkMultRideContract = New GXCheckBox.GCheckBox()
        Me.chkActiveRideContract = New System.Windows.Forms.CheckBox()
        Me.lblRideContract = New System.Windows.Forms.Label()
        Me.GcmbRideContract = New GXComboBox.GComboBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.mskAct = New GXMask.GMask()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.mskStatut = New GXMask.GMask()
        Me.chkMultiStatut = New GXCheckBox.GCheckBox()
        Me.lblStatut = New System.Windows.Forms.Label()
        Me.lblCom = New System.Windows.Forms.Label()
        Me.lblAct = New System.Windows.Forms.Label()
        Me.lblRefExt = New System.Windows.Forms.Label()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.lblCustomerType = New System.Windows.Forms.Label()
        Me.lblNat = New System.Windows.Forms.Label()
        Me.lblDiscountType = New System.Windows.Forms.Label()
        Me.lblContract = New System.Windows.Forms.Label()
        Me.lblIban = New System.Windows.Forms.Label()
        Me.lblTaxID = New System.Windows.Forms.Label()
        Me.mskTaxID = New GXMask.GMask()
        Me.GComboContract = New GXComboBox.GComboBox()
        Me.GEComboDiscountType = New GXECombo.GECombo()
        Me.GComboType = New GXComboBox.GComboBox()
        Me.GComboNat = New GXComboBox.GComboBox()
        Me.mskRefExt = New GXMask.GMask()
        Me.mskLabel = New GXMask.GMask()
        Me.mskCom = New System.Windows.Forms.TextBox()
        Me.chkMultiLabel = New GXCheckBox.GCheckBox()
        Me.chkMultiDiscountType = New GXCheckBox.GCheckBox()
        Me.chkMultiRefExt = New GXCheckBox.GCheckBox()
        Me.chkMultiAct = New GXCheckBox.GCheckBox()
        Me.chkMultiType = New GXCheckBox.GCheckBox()
        Me.chkMultiNat = New GXCheckBox.GCheckBox()
        Me.chkMultiCom = New GXCheckBox.GCheckBox()
        Me.GComboIban = New GXComboBox.GComboBox()
        Me.CheckIban = New GXCheckBox.GCheckBox()
        Me.chkMultiTaxID = New GXCheckBox.GCheckBox()
        Me.tabPageCoordinates = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.mskTel = New GXMask.GMask()
        Me.lblTel = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.mskFax = New GXMask.GMask()
        Me.lblFax = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.mskMail = New GXMask.GMask()
        Me.lblMail = New System.Windows.Forms.Label()
        Me.FraContact = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.mskContactName = New GXMask.GMask()
        Me.lblContactName = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.mskContactSurname = New GXMask.GMask()
        Me.lblContactSurname = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.mskContactJob = New GXMask.GMask()
        Me.lblContactJob = New System.Windows.Forms.Label()
        Me.fraAd = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.mskPost = New GXMask.GMask()
        Me.lblPost = New System.Windows.Forms.Label()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.mskTown = New GXMask.GMask()
        Me.lblTown = New System.Windows.Forms.Label()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.mskCountry = New GXMask.GMask()
        Me.lblCountry = New System.Windows.Forms.Label()
        Me.mskAd2 = New GXMask.GMask()
        Me.mskAd3 = New GXMask.GMask()
        Me.mskAd1 = New GXMask.GMask()
        Me.tabPageSale = New System.Windows.Forms.TabPage()
        Me.grpInternet = New System.Windows.Forms.GroupBox()
        Me.chkMultiTermForInternet = New GXCheckBox.GCheckBox()
        Me.chkTermForInternet = New System.Windows.Forms.CheckBox()
        Me.FraSalePar = New System.Windows.Forms.GroupBox()
        Me.chkMultiOrder = New GXCheckBox.GCheckBox()
        Me.chkMultiCashDeskPayment = New GXCheckBox.GCheckBox()
        Me.chkMultiVoucher = New GXCheckBox.GCheckBox()
        Me.chkOrder = New System.Windows.Forms.CheckBox()
        Me.chkCashDeskPayment = New System.Windows.Forms.CheckBox()
        Me.chkVoucher = New System.Windows.Forms.CheckBox()
        Me.GComboPay = New GXComboBox.GComboBox()
        Me.fraValid = New System.Windows.Forms.GroupBox()
        Me.chkMultiCalAct = New GXCheckBox.GCheckBox()
        Me.chkMultiValid = New GXCheckBox.GCheckBox()
        Me.chkValid = New System.Windows.Forms.CheckBox()
        Me.GComboAct = New GXComboBox.GComboBox()
        Me.lblCalact = New System.Windows.Forms.Label()
        Me.tabPageDeliveryNote = New System.Windows.Forms.TabPage()
        Me.grpProduction = New System.Windows.Forms.GroupBox()
        Me.updDeliveryCopies = New System.Windows.Forms.NumericUpDown()
        Me.lblCopyQty = New System.Windows.Forms.Label()
        Me.cmbDeliveryNoteMode = New GXECombo.GECombo()
        Me.chkDeliveryNoteConfirmation = New System.Windows.Forms.CheckBox()
        Me.chkAutomatic = New System.Windows.Forms.CheckBox()
        Me.lblPrint = New System.Windows.Forms.Label()
        Me.grpDetail = New System.Windows.Forms.GroupBox()
        Me.chkOnCredit = New System.Windows.Forms.CheckBox()
        Me.chkKeycardNumber = New System.Windows.Forms.CheckBox()
        Me.lblOnCredit = New System.Windows.Forms.Label()
        Me.lblKeycardNumber = New System.Windows.Forms.Label()
        Me.chkMultiDeliveryNoteValid = New GXCheckBox.GCheckBox()
        Me.GEComboFormat = New GXECombo.GECombo()
        Me.lblFormat = New System.Windows.Forms.Label()
        Me.grpHeader = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCompany = New System.Windows.Forms.Label()
        Me.chkCorporateName = New System.Windows.Forms.CheckBox()
        Me.chkLogo = New System.Windows.Forms.CheckBox()
        Me.chkAddress = New System.Windows.Forms.CheckBox()
        Me.chkSiret = New System.Windows.Forms.CheckBox()
        Me.chkTaxId = New System.Windows.Forms.CheckBox()
        Me.lblAddressee = New System.Windows.Forms.Label()
        Me.chkAddressee = New System.Windows.Forms.CheckBox()
        Me.chkOverwrite = New System.Windows.Forms.CheckBox()
        Me.chkDeliveryNoteValid = New System.Windows.Forms.CheckBox()
        Me.tabPageInvoicing = New System.Windows.Forms.TabPage()
        Me.chkDunningDate = New GXCheckBox.GCheckBox()
        Me.GcomboDunningDate = New GXComboBox.GComboBox()
        Me.lblDunningDate = New System.Windows.Forms.Label()
        Me.chkMultiDefaultPayment = New GXCheckBox.GCheckBox()
        Me.chkMultiBillingPeriod = New GXCheckBox.GCheckBox()
        Me.chkMultiDateOfPaymentType = New GXCheckBox.GCheckBox()
        Me.chkMultiDateOfPayment = New GXCheckBox.GCheckBox()
        Me.FraGroup = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblInG = New System.Windows.Forms.Label()
        Me.lstInG = New System.Windows.Forms.ListBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdAddG = New System.Windows.Forms.Button()
        Me.cmdDelG = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lstOutG = New System.Windows.Forms.ListBox()
        Me.lblOutG = New System.Windows.Forms.Label()
        Me.chkMultiInvoicingWithGroup = New GXCheckBox.GCheckBox()
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.chkInvoicingWithGroup = New System.Windows.Forms.CheckBox()
        Me.GComboGroup = New GXComboBox.GComboBox()
        Me.lblGroupPay = New System.Windows.Forms.Label()
        Me.GComboDateOfPayment = New GXComboBox.GComboBox()
        Me.GComboDateOfPaymentType = New GXComboBox.GComboBox()
        Me.GComboBillingPeriod = New GXComboBox.GComboBox()
        Me.GComboDefaultPayment = New GXComboBox.GComboBox()
        Me.lblDateOfPayment = New System.Windows.Forms.Label()
        Me.lblDateOfPaymentType = New System.Windows.Forms.Label()
        Me.lblBillingPeriod = New System.Windows.Forms.Label()
        Me.lblDefaultPayment = New System.Windows.Forms.Label()
        Me.tabPageInvoiceCoord = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.mskBTel = New GXMask.GMask()
        Me.lblBTel = New System.Windows.Forms.Label()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.mskBFax = New GXMask.GMask()
        Me.lblBFax = New System.Windows.Forms.Label()
        Me.mskBMail = New GXMask.GMask()
        Me.lblBContact = New System.Windows.Forms.Label()
        Me.lblBMail = New System.Windows.Forms.Label()
        Me.mskBContact = New GXMask.GMask()
        Me.Frabad = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.mskBPost = New GXMask.GMask()
        Me.lblBPost = New System.Windows.Forms.Label()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.mskBTown = New GXMask.GMask()
        Me.lblBTown = New System.Windows.Forms.Label()
        Me.mskBAd1 = New GXMask.GMask()
        Me.mskBCountry = New GXMask.GMask()
        Me.lblBCountry = New System.Windows.Forms.Label()
        Me.mskBAd2 = New GXMask.GMask()
        Me.mskBAd3 = New GXMask.GMask()
        Me.panelValidationButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.fraCodes.SuspendLayout()
        CType(Me.picContract, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1.SuspendLayout()
        Me.tabPageFeatures.SuspendLayout()
        Me.grpRideContract.SuspendLayout()
        CType(Me.GcmbRideContract, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.mskAct, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.mskStatut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskTaxID, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboContract, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GEComboDiscountType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboNat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskRefExt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboIban, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPageCoordinates.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.Panel7.SuspendLayout()
        CType(Me.mskTel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel8.SuspendLayout()
        CType(Me.mskFax, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel9.SuspendLayout()
        CType(Me.mskMail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraContact.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.mskContactName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        CType(Me.mskContactSurname, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        CType(Me.mskContactJob, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraAd.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.Panel10.SuspendLayout()
        CType(Me.mskPost, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel11.SuspendLayout()
        CType(Me.mskTown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel12.SuspendLayout()
        CType(Me.mskCountry, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskAd2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskAd3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskAd1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPageSale.SuspendLayout()
        Me.grpInternet.SuspendLayout()
        Me.FraSalePar.SuspendLayout()
        CType(Me.GComboPay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraValid.SuspendLayout()
        CType(Me.GComboAct, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPageDeliveryNote.SuspendLayout()
        Me.grpProduction.SuspendLayout()
        CType(Me.updDeliveryCopies, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbDeliveryNoteMode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDetail.SuspendLayout()
        CType(Me.GEComboFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpHeader.SuspendLayout()
        Me.TableLayoutPanel9.SuspendLayout()
        Me.tabPageInvoicing.SuspendLayout()
        CType(Me.GcomboDunningDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraGroup.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboDateOfPayment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboDateOfPaymentType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboBillingPeriod, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboDefaultPayment, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPageInvoiceCoord.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.Panel13.SuspendLayout()
        CType(Me.mskBTel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel14.SuspendLayout()
        CType(Me.mskBFax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskBMail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskBContact, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frabad.SuspendLayout()
        Me.TableLayoutPanel8.SuspendLayout()
        Me.Panel15.SuspendLayout()
        CType(Me.mskBPost, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel16.SuspendLayout()
        CType(Me.mskBTown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskBAd1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskBCountry, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskBAd2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskBAd3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelValidationButtons.SuspendLayout()
        Me.SuspendLayout()
        'cmdHelp
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(683, 3)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        'cmdCancel
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(597, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        'cmdOk
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Enabled = False
        Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(511, 3)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(80, 27)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.Text = "&OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        'fraCodes
        Me.fraCodes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraCodes.BackColor = System.Drawing.SystemColors.Control
        Me.fraCodes.Controls.Add(Me.lblCompanyCodeValue)
        Me.fraCodes.Controls.Add(Me.lblCompanyCode)
        Me.fraCodes.Controls.Add(Me.picContract)
        Me.fraCodes.Controls.Add(Me.lstCodes)
        Me.fraCodes.Controls.Add(Me.lblCodeValue)
        Me.fraCodes.Controls.Add(Me.lblCode)
        Me.fraCodes.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCodes.Location = New System.Drawing.Point(8, -1)
        Me.fraCodes.Name = "fraCodes"
        Me.fraCodes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCodes.Size = New System.Drawing.Size(1053, 55)
        Me.fraCodes.TabIndex = 0
        Me.fraCodes.TabStop = False
        Me.fraCodes.Text = "Identification"
        Me.fraCodes.UseCompatibleTextRendering = True
        'lblCompanyCodeValue
        Me.lblCompanyCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCompanyCodeValue.Location = New System.Drawing.Point(511, 25)
        Me.lblCompanyCodeValue.Name = "lblCompanyCodeValue"
        Me.lblCompanyCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCodeValue.Size = New System.Drawing.Size(81, 18)
        Me.lblCompanyCodeValue.TabIndex = 4
        Me.lblCompanyCodeValue.Text = "CompanyCodeValue"
        'lblCompanyCode
        Me.lblCompanyCode.AutoSize = True
        Me.lblCompanyCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompanyCode.Location = New System.Drawing.Point(406, 25)
        Me.lblCompanyCode.Name = "lblCompanyCode"
        Me.lblCompanyCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCode.Size = New System.Drawing.Size(98, 16)
        Me.lblCompanyCode.TabIndex = 3
        Me.lblCompanyCode.Text = "CompanyCode :"
        'picContract
        Me.picContract.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picContract.BackColor = System.Drawing.SystemColors.Control
        Me.picContract.Cursor = System.Windows.Forms.Cursors.Default
        Me.picContract.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picContract.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picContract.Image = CType(resources.GetObject("picContract.Image"), System.Drawing.Image)
        Me.picContract.Location = New System.Drawing.Point(1012, 15)
        Me.picContract.Name = "picContract"
        Me.picContract.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picContract.Size = New System.Drawing.Size(33, 33)
        Me.picContract.TabIndex = 117
        Me.picContract.TabStop = False
        'lstCodes
        Me.lstCodes.BackColor = System.Drawing.SystemColors.Control
        Me.lstCodes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstCodes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCodes.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCodes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lstCodes.ItemHeight = 16
        Me.lstCodes.Location = New System.Drawing.Point(175, 15)
        Me.lstCodes.Name = "lstCodes"
        Me.lstCodes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCodes.Size = New System.Drawing.Size(106, 34)
        Me.lstCodes.TabIndex = 116
        Me.lstCodes.TabStop = False
        'lblCodeValue
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(172, 25)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(81, 18)
        Me.lblCodeValue.TabIndex = 86
        Me.lblCodeValue.Text = "Label2"
        'lblCode
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(69, 25)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(45, 16)
        Me.lblCode.TabIndex = 85
        Me.lblCode.Text = "Code :"
        'SSTab1
        Me.SSTab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me.tabPageFeatures)
        Me.SSTab1.Controls.Add(Me.tabPageCoordinates)
        Me.SSTab1.Controls.Add(Me.tabPageSale)
        Me.SSTab1.Controls.Add(Me.tabPageDeliveryNote)
        Me.SSTab1.Controls.Add(Me.tabPageInvoicing)
        Me.SSTab1.Controls.Add(Me.tabPageInvoiceCoord)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(8, 60)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(1054, 574)
        Me.SSTab1.TabIndex = 1
        'tabPageFeatures
        Me.tabPageFeatures.BackColor = System.Drawing.SystemColors.Control
        Me.tabPageFeatures.Controls.Add(Me.grpRideContract)
        Me.tabPageFeatures.Controls.Add(Me.TableLayoutPanel2)
        Me.tabPageFeatures.Controls.Add(Me.lblCom)
        Me.tabPageFeatures.Controls.Add(Me.lblAct)
        Me.tabPageFeatures.Controls.Add(Me.lblRefExt)
        Me.tabPageFeatures.Controls.Add(Me.lblLabel)
        Me.tabPageFeatures.Controls.Add(Me.lblCustomerType)
        Me.tabPageFeatures.Controls.Add(Me.lblNat)
        Me.tabPageFeatures.Controls.Add(Me.lblDiscountType)
        Me.tabPageFeatures.Controls.Add(Me.lblContract)
        Me.tabPageFeatures.Controls.Add(Me.lblIban)
        Me.tabPageFeatures.Controls.Add(Me.lblTaxID)
        Me.tabPageFeatures.Controls.Add(Me.mskTaxID)
        Me.tabPageFeatures.Controls.Add(Me.GComboContract)
        Me.tabPageFeatures.Controls.Add(Me.GEComboDiscountType)
        Me.tabPageFeatures.Controls.Add(Me.GComboType)
        Me.tabPageFeatures.Controls.Add(Me.GComboNat)
        Me.tabPageFeatures.Controls.Add(Me.mskRefExt)
        Me.tabPageFeatures.Controls.Add(Me.mskLabel)
        Me.tabPageFeatures.Controls.Add(Me.mskCom)
        Me.tabPageFeatures.Controls.Add(Me.chkMultiLabel)
        Me.tabPageFeatures.Controls.Add(Me.chkMultiDiscountType)
        Me.tabPageFeatures.Controls.Add(Me.chkMultiRefExt)
        Me.tabPageFeatures.Controls.Add(Me.chkMultiAct)
        Me.tabPageFeatures.Controls.Add(Me.chkMultiType)
        Me.tabPageFeatures.Controls.Add(Me.chkMultiNat)
        Me.tabPageFeatures.Controls.Add(Me.chkMultiCom)
        Me.tabPageFeatures.Controls.Add(Me.GComboIban)
        Me.tabPageFeatures.Controls.Add(Me.CheckIban)
        Me.tabPageFeatures.Controls.Add(Me.chkMultiTaxID)
        Me.tabPageFeatures.Location = New System.Drawing.Point(4, 22)
        Me.tabPageFeatures.Name = "tabPageFeatures"
        Me.tabPageFeatures.Size = New System.Drawing.Size(1046, 548)
        Me.tabPageFeatures.TabIndex = 0
        Me.tabPageFeatures.Text = "&Caractéristiques"
        'grpRideContract
        Me.grpRideContract.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpRideContract.Controls.Add(Me.chkMultRideContract)
        Me.grpRideContract.Controls.Add(Me.chkActiveRideContract)
        Me.grpRideContract.Controls.Add(Me.lblRideContract)
        Me.grpRideContract.Controls.Add(Me.GcmbRideContract)
        Me.grpRideContract.Location = New System.Drawing.Point(12, 128)
        Me.grpRideContract.Name = "grpRideContract"
        Me.grpRideContract.Size = New System.Drawing.Size(1011, 89)
        Me.grpRideContract.TabIndex = 34
        Me.grpRideContract.TabStop = False
        Me.grpRideContract.Text = "Création de positions de caisse par les passages"
        'chkMultRideContract
        Me.chkMultRideContract.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultRideContract.ImageIndex = 0
        Me.chkMultRideContract.Location = New System.Drawing.Point(21, 23)
        Me.chkMultRideContract.Name = "chkMultRideContract"
        Me.chkMultRideContract.RedGreenMode = True
        Me.chkMultRideContract.Size = New System.Drawing.Size(16, 16)
        Me.chkMultRideContract.TabIndex = 11
        Me.chkMultRideContract.Visible = False
        'chkActiveRideContract
        Me.chkActiveRideContract.AutoSize = True
        Me.chkActiveRideContract.Location = New System.Drawing.Point(56, 22)
        Me.chkActiveRideContract.Name = "chkActiveRideContract"
        Me.chkActiveRideContract.Size = New System.Drawing.Size(60, 20)
        Me.chkActiveRideContract.TabIndex = 10
        Me.chkActiveRideContract.Text = "Active"
        Me.chkActiveRideContract.UseVisualStyleBackColor = True
        'lblRideContract
        Me.lblRideContract.AutoSize = True
        Me.lblRideContract.BackColor = System.Drawing.SystemColors.Control
        Me.lblRideContract.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRideContract.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRideContract.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRideContract.Location = New System.Drawing.Point(53, 55)
        Me.lblRideContract.Name = "lblRideContract"
        Me.lblRideContract.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRideContract.Size = New System.Drawing.Size(170, 16)
        Me.lblRideContract.TabIndex = 8
        Me.lblRideContract.Text = "Contrat à la consommation :"
        'GcmbRideContract
        Me.GcmbRideContract.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcmbRideContract.BackColor = System.Drawing.SystemColors.Window
        Me.GcmbRideContract.FontSize = CType(10, Short)
        Me.GcmbRideContract.GEnabled = True
        Me.GcmbRideContract.Location = New System.Drawing.Point(243, 51)
        Me.GcmbRideContract.Mask = Nothing
        Me.GcmbRideContract.MaxLength = CType(5, Short)
        Me.GcmbRideContract.Name = "GcmbRideContract"
        Me.GcmbRideContract.SelectedIndex = -1
        Me.GcmbRideContract.SelectedItem = Nothing
        Me.GcmbRideContract.Size = New System.Drawing.Size(746, 24)
        Me.GcmbRideContract.TabIndex = 9
        Me.GcmbRideContract.Tabul = True
        Me.GcmbRideContract.TextProportion = 0.2R
        Me.GcmbRideContract.UpperLower = False
        Me.GcmbRideContract.VisibleText = True
        'TableLayoutPanel2
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28.8172!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 71.18279!))
        Me.TableLayoutPanel2.Controls.Add(Me.mskAct, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel3, 1, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(252, 316)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(753, 32)
        Me.TableLayoutPanel2.TabIndex = 33
        'mskAct
        Me.mskAct.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskAct.BackColor = System.Drawing.SystemColors.Window
        Me.mskAct.BorderStyle = CType(1, Short)
        Me.mskAct.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAct.FontBold = False
        Me.mskAct.FontSize = CType(10, Short)
        Me.mskAct.GEnabled = True
        Me.mskAct.Location = New System.Drawing.Point(3, 3)
        Me.mskAct.Mask = Nothing
        Me.mskAct.MaxLength = CType(8, Short)
        Me.mskAct.Name = "mskAct"
        Me.mskAct.PasswordChar = Nothing
        Me.mskAct.PromptInclude = False
        Me.mskAct.Size = New System.Drawing.Size(210, 23)
        Me.mskAct.TabIndex = 16
        Me.mskAct.UpperLower = True
        'Panel3
        Me.Panel3.Controls.Add(Me.mskStatut)
        Me.Panel3.Controls.Add(Me.chkMultiStatut)
        Me.Panel3.Controls.Add(Me.lblStatut)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(219, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(531, 26)
        Me.Panel3.TabIndex = 32
        'mskStatut
        Me.mskStatut.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskStatut.BackColor = System.Drawing.SystemColors.Window
        Me.mskStatut.BorderStyle = CType(1, Short)
        Me.mskStatut.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskStatut.FontBold = False
        Me.mskStatut.FontSize = CType(10, Short)
        Me.mskStatut.GEnabled = True
        Me.mskStatut.Location = New System.Drawing.Point(150, 1)
        Me.mskStatut.Mask = Nothing
        Me.mskStatut.MaxLength = CType(5, Short)
        Me.mskStatut.Name = "mskStatut"
        Me.mskStatut.PasswordChar = Nothing
        Me.mskStatut.PromptInclude = False
        Me.mskStatut.Size = New System.Drawing.Size(380, 23)
        Me.mskStatut.TabIndex = 19
        Me.mskStatut.UpperLower = True
        'chkMultiStatut
        Me.chkMultiStatut.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiStatut.ImageIndex = 0
        Me.chkMultiStatut.Location = New System.Drawing.Point(4, 4)
        Me.chkMultiStatut.Name = "chkMultiStatut"
        Me.chkMultiStatut.RedGreenMode = True
        Me.chkMultiStatut.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiStatut.TabIndex = 17
        Me.chkMultiStatut.Visible = False
        'lblStatut
        Me.lblStatut.AutoSize = True
        Me.lblStatut.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatut.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStatut.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatut.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatut.Location = New System.Drawing.Point(30, 4)
        Me.lblStatut.Name = "lblStatut"
        Me.lblStatut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatut.Size = New System.Drawing.Size(104, 16)
        Me.lblStatut.TabIndex = 18
        Me.lblStatut.Text = "Statut juridique :"
        'lblCom
        Me.lblCom.AutoSize = True
        Me.lblCom.BackColor = System.Drawing.SystemColors.Control
        Me.lblCom.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCom.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCom.Location = New System.Drawing.Point(65, 517)
        Me.lblCom.Name = "lblCom"
        Me.lblCom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCom.Size = New System.Drawing.Size(69, 16)
        Me.lblCom.TabIndex = 30
        Me.lblCom.Text = "comment :"
        'lblAct
        Me.lblAct.AutoSize = True
        Me.lblAct.BackColor = System.Drawing.SystemColors.Control
        Me.lblAct.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAct.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAct.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAct.Location = New System.Drawing.Point(65, 322)
        Me.lblAct.Name = "lblAct"
        Me.lblAct.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAct.Size = New System.Drawing.Size(38, 16)
        Me.lblAct.TabIndex = 15
        Me.lblAct.Text = "lblAct"
        'lblRefExt
        Me.lblRefExt.AutoSize = True
        Me.lblRefExt.BackColor = System.Drawing.SystemColors.Control
        Me.lblRefExt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRefExt.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRefExt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRefExt.Location = New System.Drawing.Point(65, 226)
        Me.lblRefExt.Name = "lblRefExt"
        Me.lblRefExt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRefExt.Size = New System.Drawing.Size(75, 16)
        Me.lblRefExt.TabIndex = 9
        Me.lblRefExt.Text = "ref externe:"
        'lblLabel
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(65, 11)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(52, 16)
        Me.lblLabel.TabIndex = 1
        Me.lblLabel.Text = "&Libellé :"
        'lblCustomerType
        Me.lblCustomerType.AutoSize = True
        Me.lblCustomerType.BackColor = System.Drawing.SystemColors.Control
        Me.lblCustomerType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCustomerType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustomerType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCustomerType.Location = New System.Drawing.Point(65, 421)
        Me.lblCustomerType.Name = "lblCustomerType"
        Me.lblCustomerType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCustomerType.Size = New System.Drawing.Size(103, 16)
        Me.lblCustomerType.TabIndex = 24
        Me.lblCustomerType.Text = "lblCustomerType"
        'lblNat
        Me.lblNat.AutoSize = True
        Me.lblNat.BackColor = System.Drawing.SystemColors.Control
        Me.lblNat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNat.Location = New System.Drawing.Point(65, 469)
        Me.lblNat.Name = "lblNat"
        Me.lblNat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNat.Size = New System.Drawing.Size(39, 16)
        Me.lblNat.TabIndex = 27
        Me.lblNat.Text = "lblNat"
        'lblDiscountType
        Me.lblDiscountType.AutoSize = True
        Me.lblDiscountType.BackColor = System.Drawing.SystemColors.Control
        Me.lblDiscountType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDiscountType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDiscountType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDiscountType.Location = New System.Drawing.Point(65, 56)
        Me.lblDiscountType.Name = "lblDiscountType"
        Me.lblDiscountType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDiscountType.Size = New System.Drawing.Size(54, 16)
        Me.lblDiscountType.TabIndex = 4
        Me.lblDiscountType.Text = "discount"
        'lblContract
        Me.lblContract.AutoSize = True
        Me.lblContract.BackColor = System.Drawing.SystemColors.Control
        Me.lblContract.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContract.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContract.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContract.Location = New System.Drawing.Point(65, 102)
        Me.lblContract.Name = "lblContract"
        Me.lblContract.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContract.Size = New System.Drawing.Size(68, 16)
        Me.lblContract.TabIndex = 6
        Me.lblContract.Text = "lblContract"
        'lblIban
        Me.lblIban.AutoSize = True
        Me.lblIban.BackColor = System.Drawing.SystemColors.Control
        Me.lblIban.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIban.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIban.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIban.Location = New System.Drawing.Point(65, 274)
        Me.lblIban.Name = "lblIban"
        Me.lblIban.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIban.Size = New System.Drawing.Size(54, 16)
        Me.lblIban.TabIndex = 12
        Me.lblIban.Text = "lblIban :"
        'lblTaxID
        Me.lblTaxID.AutoSize = True
        Me.lblTaxID.BackColor = System.Drawing.SystemColors.Control
        Me.lblTaxID.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTaxID.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaxID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTaxID.Location = New System.Drawing.Point(65, 374)
        Me.lblTaxID.Name = "lblTaxID"
        Me.lblTaxID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTaxID.Size = New System.Drawing.Size(178, 16)
        Me.lblTaxID.TabIndex = 21
        Me.lblTaxID.Text = "N° d'dentification à la T.V.A. :"
        'mskTaxID
        Me.mskTaxID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskTaxID.BackColor = System.Drawing.SystemColors.Window
        Me.mskTaxID.BorderStyle = CType(1, Short)
        Me.mskTaxID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskTaxID.FontBold = False
        Me.mskTaxID.FontSize = CType(10, Short)
        Me.mskTaxID.GEnabled = True
        Me.mskTaxID.Location = New System.Drawing.Point(255, 371)
        Me.mskTaxID.Mask = Nothing
        Me.mskTaxID.MaxLength = CType(32, Short)
        Me.mskTaxID.Name = "mskTaxID"
        Me.mskTaxID.PasswordChar = Nothing
        Me.mskTaxID.PromptInclude = False
        Me.mskTaxID.Size = New System.Drawing.Size(746, 23)
        Me.mskTaxID.TabIndex = 22
        Me.mskTaxID.UpperLower = True
        'GComboContract
        Me.GComboContract.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboContract.BackColor = System.Drawing.SystemColors.Window
        Me.GComboContract.FontSize = CType(10, Short)
        Me.GComboContract.GEnabled = True
        Me.GComboContract.Location = New System.Drawing.Point(255, 98)
        Me.GComboContract.Mask = Nothing
        Me.GComboContract.MaxLength = CType(5, Short)
        Me.GComboContract.Name = "GComboContract"
        Me.GComboContract.SelectedIndex = -1
        Me.GComboContract.SelectedItem = Nothing
        Me.GComboContract.Size = New System.Drawing.Size(746, 24)
        Me.GComboContract.TabIndex = 7
        Me.GComboContract.Tabul = True
        Me.GComboContract.TextProportion = 0.2R
        Me.GComboContract.UpperLower = False
        Me.GComboContract.VisibleText = True
        'GEComboDiscountType
        Me.GEComboDiscountType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GEComboDiscountType.BoundText = ""
        Me.GEComboDiscountType.DatabaseName = Nothing
        Me.GEComboDiscountType.Domain = "0"
        Me.GEComboDiscountType.EmptyAllowed = False
        Me.GEComboDiscountType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GEComboDiscountType.FontSize = 10
        Me.GEComboDiscountType.GEnabled = True
        Me.GEComboDiscountType.Language = Nothing
        Me.GEComboDiscountType.Location = New System.Drawing.Point(255, 52)
        Me.GEComboDiscountType.Name = "GEComboDiscountType"
        Me.GEComboDiscountType.Size = New System.Drawing.Size(746, 24)
        Me.GEComboDiscountType.TabIndex = 5
        'GComboType
        Me.GComboType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboType.BackColor = System.Drawing.SystemColors.Window
        Me.GComboType.FontSize = CType(10, Short)
        Me.GComboType.GEnabled = True
        Me.GComboType.Location = New System.Drawing.Point(255, 417)
        Me.GComboType.Mask = Nothing
        Me.GComboType.MaxLength = CType(0, Short)
        Me.GComboType.Name = "GComboType"
        Me.GComboType.SelectedIndex = -1
        Me.GComboType.SelectedItem = Nothing
        Me.GComboType.Size = New System.Drawing.Size(746, 24)
        Me.GComboType.TabIndex = 25
        Me.GComboType.Tabul = True
        Me.GComboType.TextProportion = 0.2R
        Me.GComboType.UpperLower = False
        Me.GComboType.VisibleText = True
        'GComboNat
        Me.GComboNat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboNat.BackColor = System.Drawing.SystemColors.Window
        Me.GComboNat.FontSize = CType(10, Short)
        Me.GComboNat.GEnabled = True
        Me.GComboNat.Location = New System.Drawing.Point(255, 465)
        Me.GComboNat.Mask = Nothing
        Me.GComboNat.MaxLength = CType(5, Short)
        Me.GComboNat.Name = "GComboNat"
        Me.GComboNat.SelectedIndex = -1
        Me.GComboNat.SelectedItem = Nothing
        Me.GComboNat.Size = New System.Drawing.Size(746, 24)
        Me.GComboNat.TabIndex = 28
        Me.GComboNat.Tabul = True
        Me.GComboNat.TextProportion = 0.2R
        Me.GComboNat.UpperLower = False
        Me.GComboNat.VisibleText = True
        'mskRefExt
        Me.mskRefExt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskRefExt.BackColor = System.Drawing.SystemColors.Window
        Me.mskRefExt.BorderStyle = CType(1, Short)
        Me.mskRefExt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskRefExt.FontBold = False
        Me.mskRefExt.FontSize = CType(10, Short)
        Me.mskRefExt.GEnabled = True
        Me.mskRefExt.Location = New System.Drawing.Point(255, 223)
        Me.mskRefExt.Mask = Nothing
        Me.mskRefExt.MaxLength = CType(32, Short)
        Me.mskRefExt.Name = "mskRefExt"
        Me.mskRefExt.PasswordChar = Nothing
        Me.mskRefExt.PromptInclude = False
        Me.mskRefExt.Size = New System.Drawing.Size(746, 23)
        Me.mskRefExt.TabIndex = 10
        Me.mskRefExt.UpperLower = True
        'mskLabel
        Me.mskLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskLabel.BackColor = System.Drawing.SystemColors.Window
        Me.mskLabel.BorderStyle = CType(1, Short)
        Me.mskLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskLabel.FontBold = False
        Me.mskLabel.FontSize = CType(10, Short)
        Me.mskLabel.GEnabled = True
        Me.mskLabel.Location = New System.Drawing.Point(255, 8)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(64, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = Nothing
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(746, 23)
        Me.mskLabel.TabIndex = 2
        Me.mskLabel.UpperLower = True
        'mskCom
        Me.mskCom.AcceptsReturn = True
        Me.mskCom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskCom.BackColor = System.Drawing.SystemColors.Window
        Me.mskCom.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.mskCom.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.mskCom.Location = New System.Drawing.Point(255, 513)
        Me.mskCom.MaxLength = 64
        Me.mskCom.Name = "mskCom"
        Me.mskCom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.mskCom.Size = New System.Drawing.Size(746, 23)
        Me.mskCom.TabIndex = 31
        'chkMultiLabel
        Me.chkMultiLabel.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiLabel.ImageIndex = 0
        Me.chkMultiLabel.Location = New System.Drawing.Point(33, 11)
        Me.chkMultiLabel.Name = "chkMultiLabel"
        Me.chkMultiLabel.RedGreenMode = True
        Me.chkMultiLabel.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiLabel.TabIndex = 0
        Me.chkMultiLabel.Visible = False
        'chkMultiDiscountType
        Me.chkMultiDiscountType.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiDiscountType.ImageIndex = 0
        Me.chkMultiDiscountType.Location = New System.Drawing.Point(33, 56)
        Me.chkMultiDiscountType.Name = "chkMultiDiscountType"
        Me.chkMultiDiscountType.RedGreenMode = True
        Me.chkMultiDiscountType.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiDiscountType.TabIndex = 3
        Me.chkMultiDiscountType.Visible = False
        'chkMultiRefExt
        Me.chkMultiRefExt.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiRefExt.ImageIndex = 0
        Me.chkMultiRefExt.Location = New System.Drawing.Point(33, 226)
        Me.chkMultiRefExt.Name = "chkMultiRefExt"
        Me.chkMultiRefExt.RedGreenMode = True
        Me.chkMultiRefExt.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiRefExt.TabIndex = 8
        Me.chkMultiRefExt.Visible = False
        'chkMultiAct
        Me.chkMultiAct.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiAct.ImageIndex = 0
        Me.chkMultiAct.Location = New System.Drawing.Point(33, 322)
        Me.chkMultiAct.Name = "chkMultiAct"
        Me.chkMultiAct.RedGreenMode = True
        Me.chkMultiAct.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiAct.TabIndex = 14
        Me.chkMultiAct.Visible = False
        'chkMultiType
        Me.chkMultiType.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiType.ImageIndex = 0
        Me.chkMultiType.Location = New System.Drawing.Point(33, 421)
        Me.chkMultiType.Name = "chkMultiType"
        Me.chkMultiType.RedGreenMode = True
        Me.chkMultiType.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiType.TabIndex = 23
        Me.chkMultiType.Visible = False
        'chkMultiNat
        Me.chkMultiNat.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiNat.ImageIndex = 0
        Me.chkMultiNat.Location = New System.Drawing.Point(33, 469)
        Me.chkMultiNat.Name = "chkMultiNat"
        Me.chkMultiNat.RedGreenMode = True
        Me.chkMultiNat.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiNat.TabIndex = 26
        Me.chkMultiNat.Visible = False
        'chkMultiCom
        Me.chkMultiCom.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiCom.ImageIndex = 0
        Me.chkMultiCom.Location = New System.Drawing.Point(33, 517)
        Me.chkMultiCom.Name = "chkMultiCom"
        Me.chkMultiCom.RedGreenMode = True
        Me.chkMultiCom.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiCom.TabIndex = 29
        Me.chkMultiCom.Visible = False
        'GComboIban
        Me.GComboIban.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboIban.BackColor = System.Drawing.SystemColors.Window
        Me.GComboIban.FontSize = CType(10, Short)
        Me.GComboIban.GEnabled = True
        Me.GComboIban.Location = New System.Drawing.Point(255, 270)
        Me.GComboIban.Mask = Nothing
        Me.GComboIban.MaxLength = CType(5, Short)
        Me.GComboIban.Name = "GComboIban"
        Me.GComboIban.SelectedIndex = -1
        Me.GComboIban.SelectedItem = Nothing
        Me.GComboIban.Size = New System.Drawing.Size(746, 24)
        Me.GComboIban.TabIndex = 13
        Me.GComboIban.Tabul = True
        Me.GComboIban.TextProportion = 0.16R
        Me.GComboIban.UpperLower = False
        Me.GComboIban.VisibleText = True
        'CheckIban
        Me.CheckIban.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckIban.ImageIndex = 0
        Me.CheckIban.Location = New System.Drawing.Point(33, 274)
        Me.CheckIban.Name = "CheckIban"
        Me.CheckIban.RedGreenMode = True
        Me.CheckIban.Size = New System.Drawing.Size(16, 16)
        Me.CheckIban.TabIndex = 11
        'chkMultiTaxID
        Me.chkMultiTaxID.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiTaxID.ImageIndex = 0
        Me.chkMultiTaxID.Location = New System.Drawing.Point(33, 374)
        Me.chkMultiTaxID.Name = "chkMultiTaxID"
        Me.chkMultiTaxID.RedGreenMode = True
        Me.chkMultiTaxID.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiTaxID.TabIndex = 20
        Me.chkMultiTaxID.Visible = False
        'tabPageCoordinates
        Me.tabPageCoordinates.BackColor = System.Drawing.SystemColors.Control
        Me.tabPageCoordinates.Controls.Add(Me.GroupBox1)
        Me.tabPageCoordinates.Controls.Add(Me.FraContact)
        Me.tabPageCoordinates.Controls.Add(Me.fraAd)
        Me.tabPageCoordinates.Location = New System.Drawing.Point(4, 22)
        Me.tabPageCoordinates.Name = "tabPageCoordinates"
        Me.tabPageCoordinates.Size = New System.Drawing.Size(1046, 548)
        Me.tabPageCoordinates.TabIndex = 1
        Me.tabPageCoordinates.Text = "coord"
        'GroupBox1
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel4)
        Me.GroupBox1.Location = New System.Drawing.Point(35, 154)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(975, 103)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        'TableLayoutPanel4
        Me.TableLayoutPanel4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 48.4!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 51.6!))
        Me.TableLayoutPanel4.Controls.Add(Me.Panel7, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Panel8, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Panel9, 0, 1)
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, -3)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 2
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(970, 120)
        Me.TableLayoutPanel4.TabIndex = 7
        'Panel7
        Me.Panel7.Controls.Add(Me.mskTel)
        Me.Panel7.Controls.Add(Me.lblTel)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(3, 3)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(463, 54)
        Me.Panel7.TabIndex = 0
        'mskTel
        Me.mskTel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskTel.BackColor = System.Drawing.SystemColors.Window
        Me.mskTel.BorderStyle = CType(1, Short)
        Me.mskTel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskTel.FontBold = False
        Me.mskTel.FontSize = CType(10, Short)
        Me.mskTel.GEnabled = True
        Me.mskTel.Location = New System.Drawing.Point(86, 2)
        Me.mskTel.Mask = Nothing
        Me.mskTel.MaxLength = CType(20, Short)
        Me.mskTel.Name = "mskTel"
        Me.mskTel.PasswordChar = Nothing
        Me.mskTel.PromptInclude = False
        Me.mskTel.Size = New System.Drawing.Size(374, 23)
        Me.mskTel.TabIndex = 2
        Me.mskTel.UpperLower = True
        'lblTel
        Me.lblTel.AutoSize = True
        Me.lblTel.BackColor = System.Drawing.SystemColors.Control
        Me.lblTel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTel.Location = New System.Drawing.Point(7, 5)
        Me.lblTel.Name = "lblTel"
        Me.lblTel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTel.Size = New System.Drawing.Size(52, 16)
        Me.lblTel.TabIndex = 1
        Me.lblTel.Text = "&Libellé :"
        'Panel8
        Me.Panel8.Controls.Add(Me.mskFax)
        Me.Panel8.Controls.Add(Me.lblFax)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel8.Location = New System.Drawing.Point(472, 3)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(495, 54)
        Me.Panel8.TabIndex = 1
        'mskFax
        Me.mskFax.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskFax.BackColor = System.Drawing.SystemColors.Window
        Me.mskFax.BorderStyle = CType(1, Short)
        Me.mskFax.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskFax.FontBold = False
        Me.mskFax.FontSize = CType(10, Short)
        Me.mskFax.GEnabled = True
        Me.mskFax.Location = New System.Drawing.Point(82, 2)
        Me.mskFax.Mask = Nothing
        Me.mskFax.MaxLength = CType(20, Short)
        Me.mskFax.Name = "mskFax"
        Me.mskFax.PasswordChar = Nothing
        Me.mskFax.PromptInclude = False
        Me.mskFax.Size = New System.Drawing.Size(404, 23)
        Me.mskFax.TabIndex = 4
        Me.mskFax.UpperLower = True
        'lblFax
        Me.lblFax.AutoSize = True
        Me.lblFax.BackColor = System.Drawing.SystemColors.Control
        Me.lblFax.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFax.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFax.Location = New System.Drawing.Point(3, 5)
        Me.lblFax.Name = "lblFax"
        Me.lblFax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFax.Size = New System.Drawing.Size(52, 16)
        Me.lblFax.TabIndex = 3
        Me.lblFax.Text = "&Libellé :"
        'Panel9
        Me.TableLayoutPanel4.SetColumnSpan(Me.Panel9, 2)
        Me.Panel9.Controls.Add(Me.mskMail)
        Me.Panel9.Controls.Add(Me.lblMail)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(3, 63)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(964, 54)
        Me.Panel9.TabIndex = 2
        'mskMail
        Me.mskMail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskMail.BackColor = System.Drawing.SystemColors.Window
        Me.mskMail.BorderStyle = CType(1, Short)
        Me.mskMail.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskMail.FontBold = False
        Me.mskMail.FontSize = CType(10, Short)
        Me.mskMail.GEnabled = True
        Me.mskMail.Location = New System.Drawing.Point(85, 3)
        Me.mskMail.Mask = Nothing
        Me.mskMail.MaxLength = CType(128, Short)
        Me.mskMail.Name = "mskMail"
        Me.mskMail.PasswordChar = Nothing
        Me.mskMail.PromptInclude = False
        Me.mskMail.Size = New System.Drawing.Size(871, 23)
        Me.mskMail.TabIndex = 6
        Me.mskMail.UpperLower = True
        'lblMail
        Me.lblMail.AutoSize = True
        Me.lblMail.BackColor = System.Drawing.SystemColors.Control
        Me.lblMail.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMail.Location = New System.Drawing.Point(6, 6)
        Me.lblMail.Name = "lblMail"
        Me.lblMail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMail.Size = New System.Drawing.Size(52, 16)
        Me.lblMail.TabIndex = 5
        Me.lblMail.Text = "&Libellé :"
        'FraContact
        Me.FraContact.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FraContact.BackColor = System.Drawing.SystemColors.Control
        Me.FraContact.Controls.Add(Me.TableLayoutPanel3)
        Me.FraContact.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraContact.Location = New System.Drawing.Point(35, 9)
        Me.FraContact.Name = "FraContact"
        Me.FraContact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraContact.Size = New System.Drawing.Size(976, 120)
        Me.FraContact.TabIndex = 0
        Me.FraContact.TabStop = False
        Me.FraContact.Text = "Frame1"
        Me.FraContact.UseCompatibleTextRendering = True
        'TableLayoutPanel3
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 48.40116!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 51.59884!))
        Me.TableLayoutPanel3.Controls.Add(Me.Panel4, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel5, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel6, 0, 1)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 19)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(970, 98)
        Me.TableLayoutPanel3.TabIndex = 6
        'Panel4
        Me.Panel4.Controls.Add(Me.mskContactName)
        Me.Panel4.Controls.Add(Me.lblContactName)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(3, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(463, 43)
        Me.Panel4.TabIndex = 0
        'mskContactName
        Me.mskContactName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskContactName.BackColor = System.Drawing.SystemColors.Window
        Me.mskContactName.BorderStyle = CType(1, Short)
        Me.mskContactName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskContactName.FontBold = False
        Me.mskContactName.FontSize = CType(10, Short)
        Me.mskContactName.GEnabled = True
        Me.mskContactName.Location = New System.Drawing.Point(86, 0)
        Me.mskContactName.Mask = Nothing
        Me.mskContactName.MaxLength = CType(32, Short)
        Me.mskContactName.Name = "mskContactName"
        Me.mskContactName.PasswordChar = Nothing
        Me.mskContactName.PromptInclude = False
        Me.mskContactName.Size = New System.Drawing.Size(373, 23)
        Me.mskContactName.TabIndex = 1
        Me.mskContactName.UpperLower = True
        'lblContactName
        Me.lblContactName.AutoSize = True
        Me.lblContactName.BackColor = System.Drawing.SystemColors.Control
        Me.lblContactName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContactName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContactName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContactName.Location = New System.Drawing.Point(8, 3)
        Me.lblContactName.Name = "lblContactName"
        Me.lblContactName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContactName.Size = New System.Drawing.Size(52, 16)
        Me.lblContactName.TabIndex = 0
        Me.lblContactName.Text = "&Libellé :"
        'Panel5
        Me.Panel5.Controls.Add(Me.mskContactSurname)
        Me.Panel5.Controls.Add(Me.lblContactSurname)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(472, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(495, 43)
        Me.Panel5.TabIndex = 1
        'mskContactSurname
        Me.mskContactSurname.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskContactSurname.BackColor = System.Drawing.SystemColors.Window
        Me.mskContactSurname.BorderStyle = CType(1, Short)
        Me.mskContactSurname.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskContactSurname.FontBold = False
        Me.mskContactSurname.FontSize = CType(10, Short)
        Me.mskContactSurname.GEnabled = True
        Me.mskContactSurname.Location = New System.Drawing.Point(82, 1)
        Me.mskContactSurname.Mask = Nothing
        Me.mskContactSurname.MaxLength = CType(32, Short)
        Me.mskContactSurname.Name = "mskContactSurname"
        Me.mskContactSurname.PasswordChar = Nothing
        Me.mskContactSurname.PromptInclude = False
        Me.mskContactSurname.Size = New System.Drawing.Size(405, 23)
        Me.mskContactSurname.TabIndex = 3
        Me.mskContactSurname.UpperLower = True
        'lblContactSurname
        Me.lblContactSurname.AutoSize = True
        Me.lblContactSurname.BackColor = System.Drawing.SystemColors.Control
        Me.lblContactSurname.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContactSurname.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContactSurname.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContactSurname.Location = New System.Drawing.Point(6, 3)
        Me.lblContactSurname.Name = "lblContactSurname"
        Me.lblContactSurname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContactSurname.Size = New System.Drawing.Size(52, 16)
        Me.lblContactSurname.TabIndex = 2
        Me.lblContactSurname.Text = "&Libellé :"
        'Panel6
        Me.Panel6.Controls.Add(Me.mskContactJob)
        Me.Panel6.Controls.Add(Me.lblContactJob)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(3, 52)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(463, 43)
        Me.Panel6.TabIndex = 2
        'mskContactJob
        Me.mskContactJob.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskContactJob.BackColor = System.Drawing.SystemColors.Window
        Me.mskContactJob.BorderStyle = CType(1, Short)
        Me.mskContactJob.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskContactJob.FontBold = False
        Me.mskContactJob.FontSize = CType(10, Short)
        Me.mskContactJob.GEnabled = True
        Me.mskContactJob.Location = New System.Drawing.Point(86, 1)
        Me.mskContactJob.Mask = Nothing
        Me.mskContactJob.MaxLength = CType(32, Short)
        Me.mskContactJob.Name = "mskContactJob"
        Me.mskContactJob.PasswordChar = Nothing
        Me.mskContactJob.PromptInclude = False
        Me.mskContactJob.Size = New System.Drawing.Size(373, 23)
        Me.mskContactJob.TabIndex = 5
        Me.mskContactJob.UpperLower = True
        'lblContactJob
        Me.lblContactJob.AutoSize = True
        Me.lblContactJob.BackColor = System.Drawing.SystemColors.Control
        Me.lblContactJob.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContactJob.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContactJob.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContactJob.Location = New System.Drawing.Point(8, 4)
        Me.lblContactJob.Name = "lblContactJob"
        Me.lblContactJob.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContactJob.Size = New System.Drawing.Size(52, 16)
        Me.lblContactJob.TabIndex = 4
        Me.lblContactJob.Text = "&Libellé :"
        'fraAd
        Me.fraAd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraAd.BackColor = System.Drawing.SystemColors.Control
        Me.fraAd.Controls.Add(Me.TableLayoutPanel5)
        Me.fraAd.Controls.Add(Me.mskAd2)
        Me.fraAd.Controls.Add(Me.mskAd3)
        Me.fraAd.Controls.Add(Me.mskAd1)
        Me.fraAd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAd.Location = New System.Drawing.Point(37, 276)
        Me.fraAd.Name = "fraAd"
        Me.fraAd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAd.Size = New System.Drawing.Size(973, 182)
        Me.fraAd.TabIndex = 7
        Me.fraAd.TabStop = False
        Me.fraAd.Text = "Adresse"
        Me.fraAd.UseCompatibleTextRendering = True
        'TableLayoutPanel5
        Me.TableLayoutPanel5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel5.ColumnCount = 3
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 47.38041!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 52.61959!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 344.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.Panel10, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Panel11, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Panel12, 2, 0)
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(1, 150)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(970, 33)
        Me.TableLayoutPanel5.TabIndex = 9
        'Panel10
        Me.Panel10.Controls.Add(Me.mskPost)
        Me.Panel10.Controls.Add(Me.lblPost)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel10.Location = New System.Drawing.Point(3, 3)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(290, 27)
        Me.Panel10.TabIndex = 0
        'mskPost
        Me.mskPost.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskPost.BackColor = System.Drawing.SystemColors.Window
        Me.mskPost.BorderStyle = CType(1, Short)
        Me.mskPost.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskPost.FontBold = False
        Me.mskPost.FontSize = CType(10, Short)
        Me.mskPost.GEnabled = True
        Me.mskPost.Location = New System.Drawing.Point(83, 3)
        Me.mskPost.Mask = Nothing
        Me.mskPost.MaxLength = CType(10, Short)
        Me.mskPost.Name = "mskPost"
        Me.mskPost.PasswordChar = Nothing
        Me.mskPost.PromptInclude = False
        Me.mskPost.Size = New System.Drawing.Size(193, 23)
        Me.mskPost.TabIndex = 4
        Me.mskPost.UpperLower = True
        'lblPost
        Me.lblPost.AutoSize = True
        Me.lblPost.BackColor = System.Drawing.SystemColors.Control
        Me.lblPost.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPost.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPost.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPost.Location = New System.Drawing.Point(4, 6)
        Me.lblPost.Name = "lblPost"
        Me.lblPost.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPost.Size = New System.Drawing.Size(52, 16)
        Me.lblPost.TabIndex = 3
        Me.lblPost.Text = "&Libellé :"
        'Panel11
        Me.Panel11.Controls.Add(Me.mskTown)
        Me.Panel11.Controls.Add(Me.lblTown)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel11.Location = New System.Drawing.Point(299, 3)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(323, 27)
        Me.Panel11.TabIndex = 1
        'mskTown
        Me.mskTown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskTown.BackColor = System.Drawing.SystemColors.Window
        Me.mskTown.BorderStyle = CType(1, Short)
        Me.mskTown.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskTown.FontBold = False
        Me.mskTown.FontSize = CType(10, Short)
        Me.mskTown.GEnabled = True
        Me.mskTown.Location = New System.Drawing.Point(58, 3)
        Me.mskTown.Mask = Nothing
        Me.mskTown.MaxLength = CType(32, Short)
        Me.mskTown.Name = "mskTown"
        Me.mskTown.PasswordChar = Nothing
        Me.mskTown.PromptInclude = False
        Me.mskTown.Size = New System.Drawing.Size(249, 23)
        Me.mskTown.TabIndex = 6
        Me.mskTown.UpperLower = True
        'lblTown
        Me.lblTown.AutoSize = True
        Me.lblTown.BackColor = System.Drawing.SystemColors.Control
        Me.lblTown.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTown.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTown.Location = New System.Drawing.Point(2, 6)
        Me.lblTown.Name = "lblTown"
        Me.lblTown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTown.Size = New System.Drawing.Size(52, 16)
        Me.lblTown.TabIndex = 5
        Me.lblTown.Text = "&Libellé :"
        'Panel12
        Me.Panel12.Controls.Add(Me.mskCountry)
        Me.Panel12.Controls.Add(Me.lblCountry)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel12.Location = New System.Drawing.Point(628, 3)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(339, 27)
        Me.Panel12.TabIndex = 2
        'mskCountry
        Me.mskCountry.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskCountry.BackColor = System.Drawing.SystemColors.Window
        Me.mskCountry.BorderStyle = CType(1, Short)
        Me.mskCountry.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCountry.FontBold = False
        Me.mskCountry.FontSize = CType(10, Short)
        Me.mskCountry.GEnabled = True
        Me.mskCountry.Location = New System.Drawing.Point(70, 3)
        Me.mskCountry.Mask = Nothing
        Me.mskCountry.MaxLength = CType(32, Short)
        Me.mskCountry.Name = "mskCountry"
        Me.mskCountry.PasswordChar = Nothing
        Me.mskCountry.PromptInclude = False
        Me.mskCountry.Size = New System.Drawing.Size(258, 23)
        Me.mskCountry.TabIndex = 8
        Me.mskCountry.UpperLower = True
        'lblCountry
        Me.lblCountry.AutoSize = True
        Me.lblCountry.BackColor = System.Drawing.SystemColors.Control
        Me.lblCountry.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCountry.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCountry.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCountry.Location = New System.Drawing.Point(13, 6)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCountry.Size = New System.Drawing.Size(52, 16)
        Me.lblCountry.TabIndex = 7
        Me.lblCountry.Text = "&Libellé :"
        'mskAd2
        Me.mskAd2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskAd2.BackColor = System.Drawing.SystemColors.Window
        Me.mskAd2.BorderStyle = CType(1, Short)
        Me.mskAd2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAd2.FontBold = False
        Me.mskAd2.FontSize = CType(10, Short)
        Me.mskAd2.GEnabled = True
        Me.mskAd2.Location = New System.Drawing.Point(87, 61)
        Me.mskAd2.Mask = Nothing
        Me.mskAd2.MaxLength = CType(50, Short)
        Me.mskAd2.Name = "mskAd2"
        Me.mskAd2.PasswordChar = Nothing
        Me.mskAd2.PromptInclude = False
        Me.mskAd2.Size = New System.Drawing.Size(870, 23)
        Me.mskAd2.TabIndex = 1
        Me.mskAd2.UpperLower = True
        'mskAd3
        Me.mskAd3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskAd3.BackColor = System.Drawing.SystemColors.Window
        Me.mskAd3.BorderStyle = CType(1, Short)
        Me.mskAd3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAd3.FontBold = False
        Me.mskAd3.FontSize = CType(10, Short)
        Me.mskAd3.GEnabled = True
        Me.mskAd3.Location = New System.Drawing.Point(87, 108)
        Me.mskAd3.Mask = Nothing
        Me.mskAd3.MaxLength = CType(50, Short)
        Me.mskAd3.Name = "mskAd3"
        Me.mskAd3.PasswordChar = Nothing
        Me.mskAd3.PromptInclude = False
        Me.mskAd3.Size = New System.Drawing.Size(870, 23)
        Me.mskAd3.TabIndex = 2
        Me.mskAd3.UpperLower = True
        'mskAd1
        Me.mskAd1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskAd1.BackColor = System.Drawing.SystemColors.Window
        Me.mskAd1.BorderStyle = CType(1, Short)
        Me.mskAd1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAd1.FontBold = False
        Me.mskAd1.FontSize = CType(10, Short)
        Me.mskAd1.GEnabled = True
        Me.mskAd1.Location = New System.Drawing.Point(87, 16)
        Me.mskAd1.Mask = Nothing
        Me.mskAd1.MaxLength = CType(50, Short)
        Me.mskAd1.Name = "mskAd1"
        Me.mskAd1.PasswordChar = Nothing
        Me.mskAd1.PromptInclude = False
        Me.mskAd1.Size = New System.Drawing.Size(870, 23)
        Me.mskAd1.TabIndex = 0
        Me.mskAd1.UpperLower = True
        'tabPageSale
        Me.tabPageSale.BackColor = System.Drawing.SystemColors.Control
        Me.tabPageSale.Controls.Add(Me.grpInternet)
        Me.tabPageSale.Controls.Add(Me.FraSalePar)
        Me.tabPageSale.Controls.Add(Me.fraValid)
        Me.tabPageSale.Location = New System.Drawing.Point(4, 22)
        Me.tabPageSale.Name = "tabPageSale"
        Me.tabPageSale.Size = New System.Drawing.Size(1046, 548)
        Me.tabPageSale.TabIndex = 2
        Me.tabPageSale.Text = "Vente"
        'grpInternet
        Me.grpInternet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpInternet.Controls.Add(Me.chkMultiTermForInternet)
        Me.grpInternet.Controls.Add(Me.chkTermForInternet)
        Me.grpInternet.Location = New System.Drawing.Point(35, 146)
        Me.grpInternet.Name = "grpInternet"
        Me.grpInternet.Size = New System.Drawing.Size(976, 81)
        Me.grpInternet.TabIndex = 93
        Me.grpInternet.TabStop = False
        Me.grpInternet.Text = "Internet"
        'chkMultiTermForInternet
        Me.chkMultiTermForInternet.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiTermForInternet.ImageIndex = 0
        Me.chkMultiTermForInternet.Location = New System.Drawing.Point(12, 35)
        Me.chkMultiTermForInternet.Name = "chkMultiTermForInternet"
        Me.chkMultiTermForInternet.RedGreenMode = True
        Me.chkMultiTermForInternet.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiTermForInternet.TabIndex = 111
        Me.chkMultiTermForInternet.Visible = False
        'chkTermForInternet
        Me.chkTermForInternet.AutoSize = True
        Me.chkTermForInternet.BackColor = System.Drawing.SystemColors.Control
        Me.chkTermForInternet.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTermForInternet.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTermForInternet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTermForInternet.Location = New System.Drawing.Point(38, 35)
        Me.chkTermForInternet.Name = "chkTermForInternet"
        Me.chkTermForInternet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTermForInternet.Size = New System.Drawing.Size(259, 20)
        Me.chkTermForInternet.TabIndex = 110
        Me.chkTermForInternet.Text = "Payment à terme des ventes sur internet"
        Me.chkTermForInternet.UseVisualStyleBackColor = False
        'FraSalePar
        Me.FraSalePar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FraSalePar.BackColor = System.Drawing.SystemColors.Control
        Me.FraSalePar.Controls.Add(Me.chkMultiOrder)
        Me.FraSalePar.Controls.Add(Me.chkMultiCashDeskPayment)
        Me.FraSalePar.Controls.Add(Me.chkMultiVoucher)
        Me.FraSalePar.Controls.Add(Me.chkOrder)
        Me.FraSalePar.Controls.Add(Me.chkCashDeskPayment)
        Me.FraSalePar.Controls.Add(Me.chkVoucher)
        Me.FraSalePar.Controls.Add(Me.GComboPay)
        Me.FraSalePar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraSalePar.Location = New System.Drawing.Point(35, 9)
        Me.FraSalePar.Name = "FraSalePar"
        Me.FraSalePar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraSalePar.Size = New System.Drawing.Size(976, 132)
        Me.FraSalePar.TabIndex = 92
        Me.FraSalePar.TabStop = False
        Me.FraSalePar.Text = "FraSalePar"
        Me.FraSalePar.UseCompatibleTextRendering = True
        'chkMultiOrder
        Me.chkMultiOrder.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiOrder.ImageIndex = 0
        Me.chkMultiOrder.Location = New System.Drawing.Point(12, 25)
        Me.chkMultiOrder.Name = "chkMultiOrder"
        Me.chkMultiOrder.RedGreenMode = True
        Me.chkMultiOrder.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiOrder.TabIndex = 108
        Me.chkMultiOrder.Visible = False
        'chkMultiCashDeskPayment
        Me.chkMultiCashDeskPayment.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiCashDeskPayment.ImageIndex = 0
        Me.chkMultiCashDeskPayment.Location = New System.Drawing.Point(12, 97)
        Me.chkMultiCashDeskPayment.Name = "chkMultiCashDeskPayment"
        Me.chkMultiCashDeskPayment.RedGreenMode = True
        Me.chkMultiCashDeskPayment.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiCashDeskPayment.TabIndex = 106
        Me.chkMultiCashDeskPayment.Visible = False
        'chkMultiVoucher
        Me.chkMultiVoucher.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiVoucher.ImageIndex = 0
        Me.chkMultiVoucher.Location = New System.Drawing.Point(12, 60)
        Me.chkMultiVoucher.Name = "chkMultiVoucher"
        Me.chkMultiVoucher.RedGreenMode = True
        Me.chkMultiVoucher.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiVoucher.TabIndex = 104
        Me.chkMultiVoucher.Visible = False
        'chkOrder
        Me.chkOrder.AutoSize = True
        Me.chkOrder.BackColor = System.Drawing.SystemColors.Control
        Me.chkOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkOrder.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOrder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkOrder.Location = New System.Drawing.Point(38, 25)
        Me.chkOrder.Name = "chkOrder"
        Me.chkOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkOrder.Size = New System.Drawing.Size(78, 20)
        Me.chkOrder.TabIndex = 96
        Me.chkOrder.Text = "chkOrder"
        Me.chkOrder.UseVisualStyleBackColor = False
        'chkCashDeskPayment
        Me.chkCashDeskPayment.AutoSize = True
        Me.chkCashDeskPayment.BackColor = System.Drawing.SystemColors.Control
        Me.chkCashDeskPayment.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCashDeskPayment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCashDeskPayment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCashDeskPayment.Location = New System.Drawing.Point(38, 97)
        Me.chkCashDeskPayment.Name = "chkCashDeskPayment"
        Me.chkCashDeskPayment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCashDeskPayment.Size = New System.Drawing.Size(151, 20)
        Me.chkCashDeskPayment.TabIndex = 95
        Me.chkCashDeskPayment.Text = "ChkCashDeskPayment"
        Me.chkCashDeskPayment.UseVisualStyleBackColor = False
        'chkVoucher
        Me.chkVoucher.AutoSize = True
        Me.chkVoucher.BackColor = System.Drawing.SystemColors.Control
        Me.chkVoucher.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkVoucher.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkVoucher.Location = New System.Drawing.Point(38, 61)
        Me.chkVoucher.Name = "chkVoucher"
        Me.chkVoucher.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkVoucher.Size = New System.Drawing.Size(92, 20)
        Me.chkVoucher.TabIndex = 94
        Me.chkVoucher.Text = "chkVoucher"
        Me.chkVoucher.UseVisualStyleBackColor = False
        'GComboPay
        Me.GComboPay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboPay.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboPay.FontSize = CType(10, Short)
        Me.GComboPay.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboPay.GEnabled = True
        Me.GComboPay.Location = New System.Drawing.Point(338, 93)
        Me.GComboPay.Mask = Nothing
        Me.GComboPay.MaxLength = CType(5, Short)
        Me.GComboPay.Name = "GComboPay"
        Me.GComboPay.SelectedIndex = -1
        Me.GComboPay.SelectedItem = Nothing
        Me.GComboPay.Size = New System.Drawing.Size(632, 29)
        Me.GComboPay.TabIndex = 43
        Me.GComboPay.Tabul = True
        Me.GComboPay.TextProportion = 0.25R
        Me.GComboPay.UpperLower = False
        Me.GComboPay.VisibleText = True
        'fraValid
        Me.fraValid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraValid.BackColor = System.Drawing.SystemColors.Control
        Me.fraValid.Controls.Add(Me.chkMultiCalAct)
        Me.fraValid.Controls.Add(Me.chkMultiValid)
        Me.fraValid.Controls.Add(Me.chkValid)
        Me.fraValid.Controls.Add(Me.GComboAct)
        Me.fraValid.Controls.Add(Me.lblCalact)
        Me.fraValid.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraValid.Location = New System.Drawing.Point(35, 233)
        Me.fraValid.Name = "fraValid"
        Me.fraValid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraValid.Size = New System.Drawing.Size(976, 108)
        Me.fraValid.TabIndex = 90
        Me.fraValid.TabStop = False
        Me.fraValid.Text = "fraValid"
        Me.fraValid.UseCompatibleTextRendering = True
        'chkMultiCalAct
        Me.chkMultiCalAct.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiCalAct.ImageIndex = 0
        Me.chkMultiCalAct.Location = New System.Drawing.Point(11, 68)
        Me.chkMultiCalAct.Name = "chkMultiCalAct"
        Me.chkMultiCalAct.RedGreenMode = True
        Me.chkMultiCalAct.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiCalAct.TabIndex = 110
        Me.chkMultiCalAct.Visible = False
        'chkMultiValid
        Me.chkMultiValid.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiValid.ImageIndex = 0
        Me.chkMultiValid.Location = New System.Drawing.Point(11, 33)
        Me.chkMultiValid.Name = "chkMultiValid"
        Me.chkMultiValid.RedGreenMode = True
        Me.chkMultiValid.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiValid.TabIndex = 109
        Me.chkMultiValid.Visible = False
        'chkValid
        Me.chkValid.AutoSize = True
        Me.chkValid.BackColor = System.Drawing.SystemColors.Control
        Me.chkValid.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkValid.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkValid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkValid.Location = New System.Drawing.Point(37, 33)
        Me.chkValid.Name = "chkValid"
        Me.chkValid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkValid.Size = New System.Drawing.Size(61, 20)
        Me.chkValid.TabIndex = 44
        Me.chkValid.Text = "&Valide"
        Me.chkValid.UseVisualStyleBackColor = False
        'GComboAct
        Me.GComboAct.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboAct.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboAct.FontSize = CType(10, Short)
        Me.GComboAct.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboAct.GEnabled = True
        Me.GComboAct.Location = New System.Drawing.Point(337, 68)
        Me.GComboAct.Mask = Nothing
        Me.GComboAct.MaxLength = CType(5, Short)
        Me.GComboAct.Name = "GComboAct"
        Me.GComboAct.SelectedIndex = -1
        Me.GComboAct.SelectedItem = Nothing
        Me.GComboAct.Size = New System.Drawing.Size(633, 25)
        Me.GComboAct.TabIndex = 46
        Me.GComboAct.Tabul = True
        Me.GComboAct.TextProportion = 0.25R
        Me.GComboAct.UpperLower = False
        Me.GComboAct.VisibleText = True
        'lblCalact
        Me.lblCalact.AutoSize = True
        Me.lblCalact.BackColor = System.Drawing.SystemColors.Control
        Me.lblCalact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCalact.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalact.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCalact.Location = New System.Drawing.Point(34, 68)
        Me.lblCalact.Name = "lblCalact"
        Me.lblCalact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCalact.Size = New System.Drawing.Size(71, 16)
        Me.lblCalact.TabIndex = 45
        Me.lblCalact.Text = "C&alendrier:"
        'tabPageDeliveryNote
        Me.tabPageDeliveryNote.BackColor = System.Drawing.SystemColors.Control
        Me.tabPageDeliveryNote.Controls.Add(Me.grpProduction)
        Me.tabPageDeliveryNote.Controls.Add(Me.grpDetail)
        Me.tabPageDeliveryNote.Controls.Add(Me.chkMultiDeliveryNoteValid)
        Me.tabPageDeliveryNote.Controls.Add(Me.GEComboFormat)
        Me.tabPageDeliveryNote.Controls.Add(Me.lblFormat)
        Me.tabPageDeliveryNote.Controls.Add(Me.grpHeader)
        Me.tabPageDeliveryNote.Controls.Add(Me.chkDeliveryNoteValid)
        Me.tabPageDeliveryNote.Location = New System.Drawing.Point(4, 22)
        Me.tabPageDeliveryNote.Name = "tabPageDeliveryNote"
        Me.tabPageDeliveryNote.Size = New System.Drawing.Size(1046, 548)
        Me.tabPageDeliveryNote.TabIndex = 5
        Me.tabPageDeliveryNote.Text = "Bon de livraison"
        'grpProduction
        Me.grpProduction.BackColor = System.Drawing.SystemColors.Control
        Me.grpProduction.Controls.Add(Me.updDeliveryCopies)
        Me.grpProduction.Controls.Add(Me.lblCopyQty)
        Me.grpProduction.Controls.Add(Me.cmbDeliveryNoteMode)
        Me.grpProduction.Controls.Add(Me.chkDeliveryNoteConfirmation)
        Me.grpProduction.Controls.Add(Me.chkAutomatic)
        Me.grpProduction.Controls.Add(Me.lblPrint)
        Me.grpProduction.Location = New System.Drawing.Point(493, 86)
        Me.grpProduction.Name = "grpProduction"
        Me.grpProduction.Size = New System.Drawing.Size(525, 149)
        Me.grpProduction.TabIndex = 1
        Me.grpProduction.TabStop = False
        Me.grpProduction.Text = "grpProduction"
        'updDeliveryCopies
        Me.updDeliveryCopies.Location = New System.Drawing.Point(189, 117)
        Me.updDeliveryCopies.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.updDeliveryCopies.Name = "updDeliveryCopies"
        Me.updDeliveryCopies.Size = New System.Drawing.Size(45, 23)
        Me.updDeliveryCopies.TabIndex = 4
        Me.updDeliveryCopies.Value = New Decimal(New Integer() {1, 0, 0, 0})
        'lblCopyQty
        Me.lblCopyQty.AutoSize = True
        Me.lblCopyQty.BackColor = System.Drawing.SystemColors.Control
        Me.lblCopyQty.Location = New System.Drawing.Point(6, 120)
        Me.lblCopyQty.Name = "lblCopyQty"
        Me.lblCopyQty.Size = New System.Drawing.Size(144, 16)
        Me.lblCopyQty.TabIndex = 3
        Me.lblCopyQty.Text = "Nombre d'exemplaires :"
        'cmbDeliveryNoteMode
        Me.cmbDeliveryNoteMode.BoundText = ""
        Me.cmbDeliveryNoteMode.DatabaseName = Nothing
        Me.cmbDeliveryNoteMode.Domain = "0"
        Me.cmbDeliveryNoteMode.EmptyAllowed = False
        Me.cmbDeliveryNoteMode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDeliveryNoteMode.FontSize = 10
        Me.cmbDeliveryNoteMode.GEnabled = True
        Me.cmbDeliveryNoteMode.Language = Nothing
        Me.cmbDeliveryNoteMode.Location = New System.Drawing.Point(189, 23)
        Me.cmbDeliveryNoteMode.Name = "cmbDeliveryNoteMode"
        Me.cmbDeliveryNoteMode.Size = New System.Drawing.Size(216, 24)
        Me.cmbDeliveryNoteMode.TabIndex = 0
        'chkDeliveryNoteConfirmation
        Me.chkDeliveryNoteConfirmation.AutoSize = True
        Me.chkDeliveryNoteConfirmation.BackColor = System.Drawing.SystemColors.Control
        Me.chkDeliveryNoteConfirmation.Location = New System.Drawing.Point(189, 56)
        Me.chkDeliveryNoteConfirmation.Name = "chkDeliveryNoteConfirmation"
        Me.chkDeliveryNoteConfirmation.Size = New System.Drawing.Size(189, 20)
        Me.chkDeliveryNoteConfirmation.TabIndex = 1
        Me.chkDeliveryNoteConfirmation.Text = "chkDeliveryNoteConfirmation"
        Me.chkDeliveryNoteConfirmation.UseVisualStyleBackColor = False
        'chkAutomatic
        Me.chkAutomatic.AutoSize = True
        Me.chkAutomatic.BackColor = System.Drawing.SystemColors.Control
        Me.chkAutomatic.Location = New System.Drawing.Point(189, 85)
        Me.chkAutomatic.Name = "chkAutomatic"
        Me.chkAutomatic.Size = New System.Drawing.Size(102, 20)
        Me.chkAutomatic.TabIndex = 2
        Me.chkAutomatic.Text = "chkAutomatic"
        Me.chkAutomatic.UseVisualStyleBackColor = False
        'lblPrint
        Me.lblPrint.AutoSize = True
        Me.lblPrint.BackColor = System.Drawing.SystemColors.Control
        Me.lblPrint.Location = New System.Drawing.Point(11, 27)
        Me.lblPrint.Name = "lblPrint"
        Me.lblPrint.Size = New System.Drawing.Size(79, 16)
        Me.lblPrint.TabIndex = 0
        Me.lblPrint.Text = "Impression :"
        'grpDetail
        Me.grpDetail.BackColor = System.Drawing.SystemColors.Control
        Me.grpDetail.Controls.Add(Me.chkOnCredit)
        Me.grpDetail.Controls.Add(Me.chkKeycardNumber)
        Me.grpDetail.Controls.Add(Me.lblOnCredit)
        Me.grpDetail.Controls.Add(Me.lblKeycardNumber)
        Me.grpDetail.Location = New System.Drawing.Point(493, 238)
        Me.grpDetail.Name = "grpDetail"
        Me.grpDetail.Size = New System.Drawing.Size(525, 99)
        Me.grpDetail.TabIndex = 2
        Me.grpDetail.TabStop = False
        Me.grpDetail.Text = "grpDetail"
        'chkOnCredit
        Me.chkOnCredit.AutoSize = True
        Me.chkOnCredit.BackColor = System.Drawing.SystemColors.Control
        Me.chkOnCredit.Location = New System.Drawing.Point(256, 56)
        Me.chkOnCredit.Name = "chkOnCredit"
        Me.chkOnCredit.Size = New System.Drawing.Size(95, 20)
        Me.chkOnCredit.TabIndex = 1
        Me.chkOnCredit.Text = "chkOnCredit"
        Me.chkOnCredit.UseVisualStyleBackColor = False
        'chkKeycardNumber
        Me.chkKeycardNumber.AutoSize = True
        Me.chkKeycardNumber.BackColor = System.Drawing.SystemColors.Control
        Me.chkKeycardNumber.Location = New System.Drawing.Point(256, 25)
        Me.chkKeycardNumber.Name = "chkKeycardNumber"
        Me.chkKeycardNumber.Size = New System.Drawing.Size(135, 20)
        Me.chkKeycardNumber.TabIndex = 0
        Me.chkKeycardNumber.Text = "chkKeycardNumber"
        Me.chkKeycardNumber.UseVisualStyleBackColor = False
        'lblOnCredit
        Me.lblOnCredit.AutoSize = True
        Me.lblOnCredit.BackColor = System.Drawing.SystemColors.Control
        Me.lblOnCredit.Location = New System.Drawing.Point(6, 58)
        Me.lblOnCredit.Name = "lblOnCredit"
        Me.lblOnCredit.Size = New System.Drawing.Size(131, 16)
        Me.lblOnCredit.TabIndex = 2
        Me.lblOnCredit.Text = "Information à terme :"
        'lblKeycardNumber
        Me.lblKeycardNumber.AutoSize = True
        Me.lblKeycardNumber.BackColor = System.Drawing.SystemColors.Control
        Me.lblKeycardNumber.Location = New System.Drawing.Point(6, 27)
        Me.lblKeycardNumber.Name = "lblKeycardNumber"
        Me.lblKeycardNumber.Size = New System.Drawing.Size(165, 16)
        Me.lblKeycardNumber.TabIndex = 0
        Me.lblKeycardNumber.Text = "N° du support de données :"
        'chkMultiDeliveryNoteValid
        Me.chkMultiDeliveryNoteValid.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiDeliveryNoteValid.ImageIndex = 0
        Me.chkMultiDeliveryNoteValid.Location = New System.Drawing.Point(8, 11)
        Me.chkMultiDeliveryNoteValid.Name = "chkMultiDeliveryNoteValid"
        Me.chkMultiDeliveryNoteValid.RedGreenMode = True
        Me.chkMultiDeliveryNoteValid.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiDeliveryNoteValid.TabIndex = 0
        Me.chkMultiDeliveryNoteValid.Visible = False
        'GEComboFormat
        Me.GEComboFormat.BoundText = ""
        Me.GEComboFormat.DatabaseName = Nothing
        Me.GEComboFormat.Domain = "0"
        Me.GEComboFormat.EmptyAllowed = False
        Me.GEComboFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GEComboFormat.FontSize = 10
        Me.GEComboFormat.GEnabled = True
        Me.GEComboFormat.Language = Nothing
        Me.GEComboFormat.Location = New System.Drawing.Point(201, 47)
        Me.GEComboFormat.Name = "GEComboFormat"
        Me.GEComboFormat.Size = New System.Drawing.Size(235, 24)
        Me.GEComboFormat.TabIndex = 3
        'lblFormat
        Me.lblFormat.AutoSize = True
        Me.lblFormat.BackColor = System.Drawing.SystemColors.Control
        Me.lblFormat.Location = New System.Drawing.Point(34, 51)
        Me.lblFormat.Name = "lblFormat"
        Me.lblFormat.Size = New System.Drawing.Size(66, 16)
        Me.lblFormat.TabIndex = 2
        Me.lblFormat.Text = "lblFormat:"
        'grpHeader
        Me.grpHeader.BackColor = System.Drawing.SystemColors.Control
        Me.grpHeader.Controls.Add(Me.TableLayoutPanel9)
        Me.grpHeader.Location = New System.Drawing.Point(28, 86)
        Me.grpHeader.Name = "grpHeader"
        Me.grpHeader.Size = New System.Drawing.Size(441, 251)
        Me.grpHeader.TabIndex = 0
        Me.grpHeader.TabStop = False
        Me.grpHeader.Text = "grpHeader"
        'TableLayoutPanel9
        Me.TableLayoutPanel9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel9.ColumnCount = 2
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 252.0!))
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 36.2069!))
        Me.TableLayoutPanel9.Controls.Add(Me.lblCompany, 0, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.chkCorporateName, 1, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.chkLogo, 1, 1)
        Me.TableLayoutPanel9.Controls.Add(Me.chkAddress, 1, 2)
        Me.TableLayoutPanel9.Controls.Add(Me.chkSiret, 1, 3)
        Me.TableLayoutPanel9.Controls.Add(Me.chkTaxId, 1, 4)
        Me.TableLayoutPanel9.Controls.Add(Me.lblAddressee, 0, 5)
        Me.TableLayoutPanel9.Controls.Add(Me.chkAddressee, 1, 5)
        Me.TableLayoutPanel9.Controls.Add(Me.chkOverwrite, 1, 6)
        Me.TableLayoutPanel9.Location = New System.Drawing.Point(3, 19)
        Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
        Me.TableLayoutPanel9.RowCount = 7
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.TableLayoutPanel9.Size = New System.Drawing.Size(432, 226)
        Me.TableLayoutPanel9.TabIndex = 0
        'lblCompany
        Me.lblCompany.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCompany.AutoSize = True
        Me.lblCompany.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompany.Location = New System.Drawing.Point(3, 7)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(78, 16)
        Me.lblCompany.TabIndex = 0
        Me.lblCompany.Text = "lblCompany:"
        'chkCorporateName
        Me.chkCorporateName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkCorporateName.AutoSize = True
        Me.chkCorporateName.BackColor = System.Drawing.SystemColors.Control
        Me.chkCorporateName.Location = New System.Drawing.Point(255, 5)
        Me.chkCorporateName.Name = "chkCorporateName"
        Me.chkCorporateName.Size = New System.Drawing.Size(135, 20)
        Me.chkCorporateName.TabIndex = 0
        Me.chkCorporateName.Text = "chkCorporateName"
        Me.chkCorporateName.UseVisualStyleBackColor = False
        'chkLogo
        Me.chkLogo.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkLogo.AutoSize = True
        Me.chkLogo.BackColor = System.Drawing.SystemColors.Control
        Me.chkLogo.Location = New System.Drawing.Point(255, 36)
        Me.chkLogo.Name = "chkLogo"
        Me.chkLogo.Size = New System.Drawing.Size(72, 20)
        Me.chkLogo.TabIndex = 1
        Me.chkLogo.Text = "chkLogo"
        Me.chkLogo.UseVisualStyleBackColor = False
        'chkAddress
        Me.chkAddress.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkAddress.AutoSize = True
        Me.chkAddress.BackColor = System.Drawing.SystemColors.Control
        Me.chkAddress.Location = New System.Drawing.Point(255, 67)
        Me.chkAddress.Name = "chkAddress"
        Me.chkAddress.Size = New System.Drawing.Size(91, 20)
        Me.chkAddress.TabIndex = 2
        Me.chkAddress.Text = "chkAddress"
        Me.chkAddress.UseVisualStyleBackColor = False
        'chkSiret
        Me.chkSiret.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkSiret.AutoSize = True
        Me.chkSiret.BackColor = System.Drawing.SystemColors.Control
        Me.chkSiret.Location = New System.Drawing.Point(255, 99)
        Me.chkSiret.Name = "chkSiret"
        Me.chkSiret.Size = New System.Drawing.Size(72, 20)
        Me.chkSiret.TabIndex = 3
        Me.chkSiret.Text = "chkSiret"
        Me.chkSiret.UseVisualStyleBackColor = False
        'chkTaxId
        Me.chkTaxId.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkTaxId.AutoSize = True
        Me.chkTaxId.BackColor = System.Drawing.SystemColors.Control
        Me.chkTaxId.Location = New System.Drawing.Point(255, 133)
        Me.chkTaxId.Name = "chkTaxId"
        Me.chkTaxId.Size = New System.Drawing.Size(77, 20)
        Me.chkTaxId.TabIndex = 4
        Me.chkTaxId.Text = "chkTaxId"
        Me.chkTaxId.UseVisualStyleBackColor = False
        'lblAddressee
        Me.lblAddressee.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblAddressee.AutoSize = True
        Me.lblAddressee.BackColor = System.Drawing.SystemColors.Control
        Me.lblAddressee.Location = New System.Drawing.Point(3, 168)
        Me.lblAddressee.Name = "lblAddressee"
        Me.lblAddressee.Size = New System.Drawing.Size(85, 16)
        Me.lblAddressee.TabIndex = 6
        Me.lblAddressee.Text = "lblAddressee:"
        'chkAddressee
        Me.chkAddressee.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkAddressee.AutoSize = True
        Me.chkAddressee.BackColor = System.Drawing.SystemColors.Control
        Me.chkAddressee.Location = New System.Drawing.Point(255, 166)
        Me.chkAddressee.Name = "chkAddressee"
        Me.chkAddressee.Size = New System.Drawing.Size(105, 20)
        Me.chkAddressee.TabIndex = 5
        Me.chkAddressee.Text = "chkAddressee"
        Me.chkAddressee.UseVisualStyleBackColor = False
        'chkOverwrite
        Me.chkOverwrite.AutoSize = True
        Me.chkOverwrite.Location = New System.Drawing.Point(255, 196)
        Me.chkOverwrite.Name = "chkOverwrite"
        Me.chkOverwrite.Size = New System.Drawing.Size(101, 20)
        Me.chkOverwrite.TabIndex = 6
        Me.chkOverwrite.Text = "chkOverwrite"
        Me.chkOverwrite.UseVisualStyleBackColor = True
        'chkDeliveryNoteValid
        Me.chkDeliveryNoteValid.AutoSize = True
        Me.chkDeliveryNoteValid.BackColor = System.Drawing.SystemColors.Control
        Me.chkDeliveryNoteValid.Location = New System.Drawing.Point(37, 10)
        Me.chkDeliveryNoteValid.Name = "chkDeliveryNoteValid"
        Me.chkDeliveryNoteValid.Size = New System.Drawing.Size(144, 20)
        Me.chkDeliveryNoteValid.TabIndex = 1
        Me.chkDeliveryNoteValid.Text = "chkDeliveryNoteValid"
        Me.chkDeliveryNoteValid.UseVisualStyleBackColor = False
        'tabPageInvoicing
        Me.tabPageInvoicing.BackColor = System.Drawing.SystemColors.Control
        Me.tabPageInvoicing.Controls.Add(Me.chkDunningDate)
        Me.tabPageInvoicing.Controls.Add(Me.GcomboDunningDate)
        Me.tabPageInvoicing.Controls.Add(Me.lblDunningDate)
        Me.tabPageInvoicing.Controls.Add(Me.chkMultiDefaultPayment)
        Me.tabPageInvoicing.Controls.Add(Me.chkMultiBillingPeriod)
        Me.tabPageInvoicing.Controls.Add(Me.chkMultiDateOfPaymentType)
        Me.tabPageInvoicing.Controls.Add(Me.chkMultiDateOfPayment)
        Me.tabPageInvoicing.Controls.Add(Me.FraGroup)
        Me.tabPageInvoicing.Controls.Add(Me.GComboDateOfPayment)
        Me.tabPageInvoicing.Controls.Add(Me.GComboDateOfPaymentType)
        Me.tabPageInvoicing.Controls.Add(Me.GComboBillingPeriod)
        Me.tabPageInvoicing.Controls.Add(Me.GComboDefaultPayment)
        Me.tabPageInvoicing.Controls.Add(Me.lblDateOfPayment)
        Me.tabPageInvoicing.Controls.Add(Me.lblDateOfPaymentType)
        Me.tabPageInvoicing.Controls.Add(Me.lblBillingPeriod)
        Me.tabPageInvoicing.Controls.Add(Me.lblDefaultPayment)
        Me.tabPageInvoicing.Location = New System.Drawing.Point(4, 22)
        Me.tabPageInvoicing.Name = "tabPageInvoicing"
        Me.tabPageInvoicing.Size = New System.Drawing.Size(1046, 548)
        Me.tabPageInvoicing.TabIndex = 3
        Me.tabPageInvoicing.Text = "Facturation"
        'chkDunningDate
        Me.chkDunningDate.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkDunningDate.ImageIndex = 0
        Me.chkDunningDate.Location = New System.Drawing.Point(35, 185)
        Me.chkDunningDate.Name = "chkDunningDate"
        Me.chkDunningDate.RedGreenMode = True
        Me.chkDunningDate.Size = New System.Drawing.Size(16, 16)
        Me.chkDunningDate.TabIndex = 13
        Me.chkDunningDate.Visible = False
        'GcomboDunningDate
        Me.GcomboDunningDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcomboDunningDate.BackColor = System.Drawing.SystemColors.Window
        Me.GcomboDunningDate.FontSize = CType(10, Short)
        Me.GcomboDunningDate.GEnabled = True
        Me.GcomboDunningDate.Location = New System.Drawing.Point(275, 181)
        Me.GcomboDunningDate.Mask = Nothing
        Me.GcomboDunningDate.MaxLength = CType(5, Short)
        Me.GcomboDunningDate.Name = "GcomboDunningDate"
        Me.GcomboDunningDate.SelectedIndex = -1
        Me.GcomboDunningDate.SelectedItem = Nothing
        Me.GcomboDunningDate.Size = New System.Drawing.Size(731, 25)
        Me.GcomboDunningDate.TabIndex = 15
        Me.GcomboDunningDate.Tabul = True
        Me.GcomboDunningDate.TextProportion = 0.2R
        Me.GcomboDunningDate.UpperLower = False
        Me.GcomboDunningDate.VisibleText = True
        'lblDunningDate
        Me.lblDunningDate.AutoSize = True
        Me.lblDunningDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblDunningDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDunningDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDunningDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDunningDate.Location = New System.Drawing.Point(58, 185)
        Me.lblDunningDate.Name = "lblDunningDate"
        Me.lblDunningDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDunningDate.Size = New System.Drawing.Size(215, 16)
        Me.lblDunningDate.TabIndex = 14
        Me.lblDunningDate.Text = "Echéance entre niveaux de relance :"
        'chkMultiDefaultPayment
        Me.chkMultiDefaultPayment.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiDefaultPayment.ImageIndex = 0
        Me.chkMultiDefaultPayment.Location = New System.Drawing.Point(35, 141)
        Me.chkMultiDefaultPayment.Name = "chkMultiDefaultPayment"
        Me.chkMultiDefaultPayment.RedGreenMode = True
        Me.chkMultiDefaultPayment.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiDefaultPayment.TabIndex = 9
        Me.chkMultiDefaultPayment.Visible = False
        'chkMultiBillingPeriod
        Me.chkMultiBillingPeriod.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiBillingPeriod.ImageIndex = 0
        Me.chkMultiBillingPeriod.Location = New System.Drawing.Point(35, 97)
        Me.chkMultiBillingPeriod.Name = "chkMultiBillingPeriod"
        Me.chkMultiBillingPeriod.RedGreenMode = True
        Me.chkMultiBillingPeriod.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiBillingPeriod.TabIndex = 6
        Me.chkMultiBillingPeriod.Visible = False
        'chkMultiDateOfPaymentType
        Me.chkMultiDateOfPaymentType.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiDateOfPaymentType.ImageIndex = 0
        Me.chkMultiDateOfPaymentType.Location = New System.Drawing.Point(35, 54)
        Me.chkMultiDateOfPaymentType.Name = "chkMultiDateOfPaymentType"
        Me.chkMultiDateOfPaymentType.RedGreenMode = True
        Me.chkMultiDateOfPaymentType.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiDateOfPaymentType.TabIndex = 3
        Me.chkMultiDateOfPaymentType.Visible = False
        'chkMultiDateOfPayment
        Me.chkMultiDateOfPayment.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiDateOfPayment.ImageIndex = 0
        Me.chkMultiDateOfPayment.Location = New System.Drawing.Point(35, 10)
        Me.chkMultiDateOfPayment.Name = "chkMultiDateOfPayment"
        Me.chkMultiDateOfPayment.RedGreenMode = True
        Me.chkMultiDateOfPayment.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiDateOfPayment.TabIndex = 0
        Me.chkMultiDateOfPayment.Visible = False
        'FraGroup
        Me.FraGroup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FraGroup.BackColor = System.Drawing.SystemColors.Control
        Me.FraGroup.Controls.Add(Me.TableLayoutPanel6)
        Me.FraGroup.Controls.Add(Me.chkMultiInvoicingWithGroup)
        Me.FraGroup.Controls.Add(Me.pic)
        Me.FraGroup.Controls.Add(Me.chkInvoicingWithGroup)
        Me.FraGroup.Controls.Add(Me.GComboGroup)
        Me.FraGroup.Controls.Add(Me.lblGroupPay)
        Me.FraGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraGroup.Location = New System.Drawing.Point(35, 221)
        Me.FraGroup.Name = "FraGroup"
        Me.FraGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraGroup.Size = New System.Drawing.Size(976, 318)
        Me.FraGroup.TabIndex = 12
        Me.FraGroup.TabStop = False
        Me.FraGroup.Text = "Frame1"
        Me.FraGroup.UseCompatibleTextRendering = True
        'TableLayoutPanel6
        Me.TableLayoutPanel6.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel6.ColumnCount = 3
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 46.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 54.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.Panel2, 2, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.TableLayoutPanel1, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(2, 61)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 1
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(972, 252)
        Me.TableLayoutPanel6.TabIndex = 13
        'Panel2
        Me.Panel2.Controls.Add(Me.lblInG)
        Me.Panel2.Controls.Add(Me.lstInG)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(477, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(492, 246)
        Me.Panel2.TabIndex = 120
        'lblInG
        Me.lblInG.AutoSize = True
        Me.lblInG.BackColor = System.Drawing.SystemColors.Control
        Me.lblInG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInG.Location = New System.Drawing.Point(4, 3)
        Me.lblInG.Name = "lblInG"
        Me.lblInG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInG.Size = New System.Drawing.Size(102, 16)
        Me.lblInG.TabIndex = 8
        Me.lblInG.Text = "Titres du &groupe"
        'lstInG
        Me.lstInG.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstInG.BackColor = System.Drawing.SystemColors.Window
        Me.lstInG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstInG.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstInG.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstInG.IntegralHeight = False
        Me.lstInG.ItemHeight = 16
        Me.lstInG.Location = New System.Drawing.Point(6, 21)
        Me.lstInG.Name = "lstInG"
        Me.lstInG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstInG.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstInG.Size = New System.Drawing.Size(483, 222)
        Me.lstInG.Sorted = True
        Me.lstInG.TabIndex = 9
        'TableLayoutPanel1
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.cmdAddG, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cmdDelG, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(427, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 59.04762!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40.95238!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(44, 246)
        Me.TableLayoutPanel1.TabIndex = 121
        'cmdAddG
        Me.cmdAddG.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddG.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddG.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddG.Enabled = False
        Me.cmdAddG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddG.Location = New System.Drawing.Point(3, 113)
        Me.cmdAddG.Name = "cmdAddG"
        Me.cmdAddG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddG.Size = New System.Drawing.Size(37, 29)
        Me.cmdAddG.TabIndex = 6
        Me.cmdAddG.Text = ">"
        Me.cmdAddG.UseVisualStyleBackColor = True
        'cmdDelG
        Me.cmdDelG.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelG.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelG.Enabled = False
        Me.cmdDelG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelG.Location = New System.Drawing.Point(3, 148)
        Me.cmdDelG.Name = "cmdDelG"
        Me.cmdDelG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelG.Size = New System.Drawing.Size(37, 29)
        Me.cmdDelG.TabIndex = 7
        Me.cmdDelG.Text = "<"
        Me.cmdDelG.UseVisualStyleBackColor = True
        'Panel1
        Me.Panel1.Controls.Add(Me.lstOutG)
        Me.Panel1.Controls.Add(Me.lblOutG)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(418, 246)
        Me.Panel1.TabIndex = 119
        'lstOutG
        Me.lstOutG.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstOutG.BackColor = System.Drawing.SystemColors.Window
        Me.lstOutG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstOutG.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstOutG.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstOutG.IntegralHeight = False
        Me.lstOutG.ItemHeight = 16
        Me.lstOutG.Location = New System.Drawing.Point(3, 21)
        Me.lstOutG.Name = "lstOutG"
        Me.lstOutG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstOutG.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstOutG.Size = New System.Drawing.Size(412, 222)
        Me.lstOutG.Sorted = True
        Me.lstOutG.TabIndex = 5
        'lblOutG
        Me.lblOutG.AutoSize = True
        Me.lblOutG.BackColor = System.Drawing.SystemColors.Control
        Me.lblOutG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOutG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOutG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOutG.Location = New System.Drawing.Point(5, 3)
        Me.lblOutG.Name = "lblOutG"
        Me.lblOutG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOutG.Size = New System.Drawing.Size(40, 16)
        Me.lblOutG.TabIndex = 4
        Me.lblOutG.Text = "T&itres"
        'chkMultiInvoicingWithGroup
        Me.chkMultiInvoicingWithGroup.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMultiInvoicingWithGroup.ImageIndex = 0
        Me.chkMultiInvoicingWithGroup.Location = New System.Drawing.Point(58, 35)
        Me.chkMultiInvoicingWithGroup.Name = "chkMultiInvoicingWithGroup"
        Me.chkMultiInvoicingWithGroup.RedGreenMode = True
        Me.chkMultiInvoicingWithGroup.Size = New System.Drawing.Size(16, 16)
        Me.chkMultiInvoicingWithGroup.TabIndex = 0
        Me.chkMultiInvoicingWithGroup.Visible = False
        'pic
        Me.pic.BackColor = System.Drawing.SystemColors.Control
        Me.pic.Cursor = System.Windows.Forms.Cursors.Default
        Me.pic.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pic.Image = CType(resources.GetObject("pic.Image"), System.Drawing.Image)
        Me.pic.Location = New System.Drawing.Point(11, 21)
        Me.pic.Name = "pic"
        Me.pic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pic.Size = New System.Drawing.Size(24, 24)
        Me.pic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pic.TabIndex = 118
        Me.pic.TabStop = False
        'chkInvoicingWithGroup
        Me.chkInvoicingWithGroup.BackColor = System.Drawing.SystemColors.Control
        Me.chkInvoicingWithGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkInvoicingWithGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkInvoicingWithGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkInvoicingWithGroup.Location = New System.Drawing.Point(80, 32)
        Me.chkInvoicingWithGroup.Name = "chkInvoicingWithGroup"
        Me.chkInvoicingWithGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkInvoicingWithGroup.Size = New System.Drawing.Size(251, 22)
        Me.chkInvoicingWithGroup.TabIndex = 1
        Me.chkInvoicingWithGroup.Text = "chkInvoicingWithGroup"
        Me.chkInvoicingWithGroup.UseVisualStyleBackColor = False
        'GComboGroup
        Me.GComboGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboGroup.BackColor = System.Drawing.SystemColors.Window
        Me.GComboGroup.FontSize = CType(10, Short)
        Me.GComboGroup.GEnabled = True
        Me.GComboGroup.Location = New System.Drawing.Point(350, 32)
        Me.GComboGroup.Mask = Nothing
        Me.GComboGroup.MaxLength = CType(5, Short)
        Me.GComboGroup.Name = "GComboGroup"
        Me.GComboGroup.SelectedIndex = -1
        Me.GComboGroup.SelectedItem = Nothing
        Me.GComboGroup.Size = New System.Drawing.Size(620, 26)
        Me.GComboGroup.TabIndex = 3
        Me.GComboGroup.Tabul = True
        Me.GComboGroup.TextProportion = 0.2R
        Me.GComboGroup.UpperLower = False
        Me.GComboGroup.VisibleText = True
        'lblGroupPay
        Me.lblGroupPay.AutoSize = True
        Me.lblGroupPay.BackColor = System.Drawing.SystemColors.Control
        Me.lblGroupPay.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGroupPay.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGroupPay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGroupPay.Location = New System.Drawing.Point(350, 15)
        Me.lblGroupPay.Name = "lblGroupPay"
        Me.lblGroupPay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGroupPay.Size = New System.Drawing.Size(99, 16)
        Me.lblGroupPay.TabIndex = 2
        Me.lblGroupPay.Text = "default payment"
        'GComboDateOfPayment
        Me.GComboDateOfPayment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboDateOfPayment.BackColor = System.Drawing.SystemColors.Window
        Me.GComboDateOfPayment.FontSize = CType(10, Short)
        Me.GComboDateOfPayment.GEnabled = True
        Me.GComboDateOfPayment.Location = New System.Drawing.Point(275, 6)
        Me.GComboDateOfPayment.Mask = Nothing
        Me.GComboDateOfPayment.MaxLength = CType(5, Short)
        Me.GComboDateOfPayment.Name = "GComboDateOfPayment"
        Me.GComboDateOfPayment.SelectedIndex = -1
        Me.GComboDateOfPayment.SelectedItem = Nothing
        Me.GComboDateOfPayment.Size = New System.Drawing.Size(731, 25)
        Me.GComboDateOfPayment.TabIndex = 2
        Me.GComboDateOfPayment.Tabul = True
        Me.GComboDateOfPayment.TextProportion = 0.2R
        Me.GComboDateOfPayment.UpperLower = False
        Me.GComboDateOfPayment.VisibleText = True
        'GComboDateOfPaymentType
        Me.GComboDateOfPaymentType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboDateOfPaymentType.BackColor = System.Drawing.SystemColors.Window
        Me.GComboDateOfPaymentType.FontSize = CType(10, Short)
        Me.GComboDateOfPaymentType.GEnabled = True
        Me.GComboDateOfPaymentType.Location = New System.Drawing.Point(275, 49)
        Me.GComboDateOfPaymentType.Mask = Nothing
        Me.GComboDateOfPaymentType.MaxLength = CType(5, Short)
        Me.GComboDateOfPaymentType.Name = "GComboDateOfPaymentType"
        Me.GComboDateOfPaymentType.SelectedIndex = -1
        Me.GComboDateOfPaymentType.SelectedItem = Nothing
        Me.GComboDateOfPaymentType.Size = New System.Drawing.Size(731, 26)
        Me.GComboDateOfPaymentType.TabIndex = 5
        Me.GComboDateOfPaymentType.Tabul = True
        Me.GComboDateOfPaymentType.TextProportion = 0.2R
        Me.GComboDateOfPaymentType.UpperLower = False
        Me.GComboDateOfPaymentType.VisibleText = True
        'GComboBillingPeriod
        Me.GComboBillingPeriod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboBillingPeriod.BackColor = System.Drawing.SystemColors.Window
        Me.GComboBillingPeriod.FontSize = CType(10, Short)
        Me.GComboBillingPeriod.GEnabled = True
        Me.GComboBillingPeriod.Location = New System.Drawing.Point(275, 92)
        Me.GComboBillingPeriod.Mask = Nothing
        Me.GComboBillingPeriod.MaxLength = CType(5, Short)
        Me.GComboBillingPeriod.Name = "GComboBillingPeriod"
        Me.GComboBillingPeriod.SelectedIndex = -1
        Me.GComboBillingPeriod.SelectedItem = Nothing
        Me.GComboBillingPeriod.Size = New System.Drawing.Size(731, 27)
        Me.GComboBillingPeriod.TabIndex = 8
        Me.GComboBillingPeriod.Tabul = True
        Me.GComboBillingPeriod.TextProportion = 0.2R
        Me.GComboBillingPeriod.UpperLower = False
        Me.GComboBillingPeriod.VisibleText = True
        'GComboDefaultPayment
        Me.GComboDefaultPayment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboDefaultPayment.BackColor = System.Drawing.SystemColors.Window
        Me.GComboDefaultPayment.FontSize = CType(10, Short)
        Me.GComboDefaultPayment.GEnabled = True
        Me.GComboDefaultPayment.Location = New System.Drawing.Point(275, 136)
        Me.GComboDefaultPayment.Mask = Nothing
        Me.GComboDefaultPayment.MaxLength = CType(5, Short)
        Me.GComboDefaultPayment.Name = "GComboDefaultPayment"
        Me.GComboDefaultPayment.SelectedIndex = -1
        Me.GComboDefaultPayment.SelectedItem = Nothing
        Me.GComboDefaultPayment.Size = New System.Drawing.Size(731, 27)
        Me.GComboDefaultPayment.TabIndex = 11
        Me.GComboDefaultPayment.Tabul = True
        Me.GComboDefaultPayment.TextProportion = 0.2R
        Me.GComboDefaultPayment.UpperLower = False
        Me.GComboDefaultPayment.VisibleText = True
        'lblDateOfPayment
        Me.lblDateOfPayment.AutoSize = True
        Me.lblDateOfPayment.BackColor = System.Drawing.SystemColors.Control
        Me.lblDateOfPayment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDateOfPayment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateOfPayment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDateOfPayment.Location = New System.Drawing.Point(58, 10)
        Me.lblDateOfPayment.Name = "lblDateOfPayment"
        Me.lblDateOfPayment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDateOfPayment.Size = New System.Drawing.Size(150, 16)
        Me.lblDateOfPayment.TabIndex = 1
        Me.lblDateOfPayment.Text = "Echéance du réglement :"
        'lblDateOfPaymentType
        Me.lblDateOfPaymentType.AutoSize = True
        Me.lblDateOfPaymentType.BackColor = System.Drawing.SystemColors.Control
        Me.lblDateOfPaymentType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDateOfPaymentType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateOfPaymentType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDateOfPaymentType.Location = New System.Drawing.Point(58, 54)
        Me.lblDateOfPaymentType.Name = "lblDateOfPaymentType"
        Me.lblDateOfPaymentType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDateOfPaymentType.Size = New System.Drawing.Size(184, 16)
        Me.lblDateOfPaymentType.TabIndex = 4
        Me.lblDateOfPaymentType.Text = "mode de calcul de l'échéance :"
        'lblBillingPeriod
        Me.lblBillingPeriod.AutoSize = True
        Me.lblBillingPeriod.BackColor = System.Drawing.SystemColors.Control
        Me.lblBillingPeriod.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBillingPeriod.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBillingPeriod.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBillingPeriod.Location = New System.Drawing.Point(58, 97)
        Me.lblBillingPeriod.Name = "lblBillingPeriod"
        Me.lblBillingPeriod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBillingPeriod.Size = New System.Drawing.Size(142, 16)
        Me.lblBillingPeriod.TabIndex = 7
        Me.lblBillingPeriod.Text = "période de facturation :"
        'lblDefaultPayment
        Me.lblDefaultPayment.AutoSize = True
        Me.lblDefaultPayment.BackColor = System.Drawing.SystemColors.Control
        Me.lblDefaultPayment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDefaultPayment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefaultPayment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDefaultPayment.Location = New System.Drawing.Point(58, 141)
        Me.lblDefaultPayment.Name = "lblDefaultPayment"
        Me.lblDefaultPayment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDefaultPayment.Size = New System.Drawing.Size(99, 16)
        Me.lblDefaultPayment.TabIndex = 10
        Me.lblDefaultPayment.Text = "default payment"
        'tabPageInvoiceCoord
        Me.tabPageInvoiceCoord.BackColor = System.Drawing.SystemColors.Control
        Me.tabPageInvoiceCoord.Controls.Add(Me.GroupBox2)
        Me.tabPageInvoiceCoord.Controls.Add(Me.Frabad)
        Me.tabPageInvoiceCoord.Location = New System.Drawing.Point(4, 22)
        Me.tabPageInvoiceCoord.Name = "tabPageInvoiceCoord"
        Me.tabPageInvoiceCoord.Size = New System.Drawing.Size(1046, 548)
        Me.tabPageInvoiceCoord.TabIndex = 4
        Me.tabPageInvoiceCoord.Text = "Coord. Facturat."
        'GroupBox2
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel7)
        Me.GroupBox2.Controls.Add(Me.mskBMail)
        Me.GroupBox2.Controls.Add(Me.lblBContact)
        Me.GroupBox2.Controls.Add(Me.lblBMail)
        Me.GroupBox2.Controls.Add(Me.mskBContact)
        Me.GroupBox2.Location = New System.Drawing.Point(35, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(976, 147)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        'TableLayoutPanel7
        Me.TableLayoutPanel7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel7.ColumnCount = 2
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 54.05008!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.94992!))
        Me.TableLayoutPanel7.Controls.Add(Me.Panel13, 0, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.Panel14, 1, 0)
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(3, 53)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 1
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(967, 38)
        Me.TableLayoutPanel7.TabIndex = 10
        'Panel13
        Me.Panel13.Controls.Add(Me.mskBTel)
        Me.Panel13.Controls.Add(Me.lblBTel)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel13.Location = New System.Drawing.Point(3, 3)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(516, 32)
        Me.Panel13.TabIndex = 0
        'mskBTel
        Me.mskBTel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBTel.BackColor = System.Drawing.SystemColors.Window
        Me.mskBTel.BorderStyle = CType(1, Short)
        Me.mskBTel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBTel.FontBold = False
        Me.mskBTel.FontSize = CType(10, Short)
        Me.mskBTel.GEnabled = True
        Me.mskBTel.Location = New System.Drawing.Point(156, 3)
        Me.mskBTel.Mask = Nothing
        Me.mskBTel.MaxLength = CType(20, Short)
        Me.mskBTel.Name = "mskBTel"
        Me.mskBTel.PasswordChar = Nothing
        Me.mskBTel.PromptInclude = False
        Me.mskBTel.Size = New System.Drawing.Size(355, 23)
        Me.mskBTel.TabIndex = 3
        Me.mskBTel.UpperLower = True
        'lblBTel
        Me.lblBTel.AutoSize = True
        Me.lblBTel.BackColor = System.Drawing.SystemColors.Control
        Me.lblBTel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBTel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBTel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBTel.Location = New System.Drawing.Point(3, 6)
        Me.lblBTel.Name = "lblBTel"
        Me.lblBTel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBTel.Size = New System.Drawing.Size(52, 16)
        Me.lblBTel.TabIndex = 2
        Me.lblBTel.Text = "&Libellé :"
        'Panel14
        Me.Panel14.Controls.Add(Me.mskBFax)
        Me.Panel14.Controls.Add(Me.lblBFax)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel14.Location = New System.Drawing.Point(525, 3)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(439, 32)
        Me.Panel14.TabIndex = 1
        'mskBFax
        Me.mskBFax.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBFax.BackColor = System.Drawing.SystemColors.Window
        Me.mskBFax.BorderStyle = CType(1, Short)
        Me.mskBFax.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBFax.FontBold = False
        Me.mskBFax.FontSize = CType(10, Short)
        Me.mskBFax.GEnabled = True
        Me.mskBFax.Location = New System.Drawing.Point(66, 3)
        Me.mskBFax.Mask = Nothing
        Me.mskBFax.MaxLength = CType(20, Short)
        Me.mskBFax.Name = "mskBFax"
        Me.mskBFax.PasswordChar = Nothing
        Me.mskBFax.PromptInclude = False
        Me.mskBFax.Size = New System.Drawing.Size(366, 23)
        Me.mskBFax.TabIndex = 5
        Me.mskBFax.UpperLower = True
        'lblBFax
        Me.lblBFax.AutoSize = True
        Me.lblBFax.BackColor = System.Drawing.SystemColors.Control
        Me.lblBFax.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBFax.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBFax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBFax.Location = New System.Drawing.Point(4, 6)
        Me.lblBFax.Name = "lblBFax"
        Me.lblBFax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBFax.Size = New System.Drawing.Size(52, 16)
        Me.lblBFax.TabIndex = 4
        Me.lblBFax.Text = "&Libellé :"
        'mskBMail
        Me.mskBMail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBMail.BackColor = System.Drawing.SystemColors.Window
        Me.mskBMail.BorderStyle = CType(1, Short)
        Me.mskBMail.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBMail.FontBold = False
        Me.mskBMail.FontSize = CType(10, Short)
        Me.mskBMail.GEnabled = True
        Me.mskBMail.Location = New System.Drawing.Point(162, 108)
        Me.mskBMail.Mask = Nothing
        Me.mskBMail.MaxLength = CType(128, Short)
        Me.mskBMail.Name = "mskBMail"
        Me.mskBMail.PasswordChar = Nothing
        Me.mskBMail.PromptInclude = False
        Me.mskBMail.Size = New System.Drawing.Size(798, 23)
        Me.mskBMail.TabIndex = 7
        Me.mskBMail.UpperLower = True
        'lblBContact
        Me.lblBContact.AutoSize = True
        Me.lblBContact.BackColor = System.Drawing.SystemColors.Control
        Me.lblBContact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBContact.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBContact.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBContact.Location = New System.Drawing.Point(9, 17)
        Me.lblBContact.Name = "lblBContact"
        Me.lblBContact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBContact.Size = New System.Drawing.Size(52, 16)
        Me.lblBContact.TabIndex = 0
        Me.lblBContact.Text = "&Libellé :"
        'lblBMail
        Me.lblBMail.AutoSize = True
        Me.lblBMail.BackColor = System.Drawing.SystemColors.Control
        Me.lblBMail.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBMail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBMail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBMail.Location = New System.Drawing.Point(9, 111)
        Me.lblBMail.Name = "lblBMail"
        Me.lblBMail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBMail.Size = New System.Drawing.Size(52, 16)
        Me.lblBMail.TabIndex = 6
        Me.lblBMail.Text = "&Libellé :"
        'mskBContact
        Me.mskBContact.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBContact.BackColor = System.Drawing.SystemColors.Window
        Me.mskBContact.BorderStyle = CType(1, Short)
        Me.mskBContact.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBContact.FontBold = False
        Me.mskBContact.FontSize = CType(10, Short)
        Me.mskBContact.GEnabled = True
        Me.mskBContact.Location = New System.Drawing.Point(162, 14)
        Me.mskBContact.Mask = Nothing
        Me.mskBContact.MaxLength = CType(32, Short)
        Me.mskBContact.Name = "mskBContact"
        Me.mskBContact.PasswordChar = Nothing
        Me.mskBContact.PromptInclude = False
        Me.mskBContact.Size = New System.Drawing.Size(798, 23)
        Me.mskBContact.TabIndex = 1
        Me.mskBContact.UpperLower = True
        'Frabad
        Me.Frabad.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frabad.BackColor = System.Drawing.SystemColors.Control
        Me.Frabad.Controls.Add(Me.TableLayoutPanel8)
        Me.Frabad.Controls.Add(Me.mskBAd1)
        Me.Frabad.Controls.Add(Me.mskBCountry)
        Me.Frabad.Controls.Add(Me.lblBCountry)
        Me.Frabad.Controls.Add(Me.mskBAd2)
        Me.Frabad.Controls.Add(Me.mskBAd3)
        Me.Frabad.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frabad.Location = New System.Drawing.Point(35, 175)
        Me.Frabad.Name = "Frabad"
        Me.Frabad.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frabad.Size = New System.Drawing.Size(976, 239)
        Me.Frabad.TabIndex = 8
        Me.Frabad.TabStop = False
        Me.Frabad.Text = "Adresse"
        Me.Frabad.UseCompatibleTextRendering = True
        'TableLayoutPanel8
        Me.TableLayoutPanel8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel8.ColumnCount = 2
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.13174!))
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.86826!))
        Me.TableLayoutPanel8.Controls.Add(Me.Panel15, 0, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.Panel16, 1, 0)
        Me.TableLayoutPanel8.Location = New System.Drawing.Point(13, 146)
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        Me.TableLayoutPanel8.RowCount = 1
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel8.Size = New System.Drawing.Size(956, 36)
        Me.TableLayoutPanel8.TabIndex = 10
        'Panel15
        Me.Panel15.Controls.Add(Me.mskBPost)
        Me.Panel15.Controls.Add(Me.lblBPost)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel15.Location = New System.Drawing.Point(3, 3)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(320, 30)
        Me.Panel15.TabIndex = 0
        'mskBPost
        Me.mskBPost.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBPost.BackColor = System.Drawing.SystemColors.Window
        Me.mskBPost.BorderStyle = CType(1, Short)
        Me.mskBPost.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBPost.FontBold = False
        Me.mskBPost.FontSize = CType(10, Short)
        Me.mskBPost.GEnabled = True
        Me.mskBPost.Location = New System.Drawing.Point(103, 3)
        Me.mskBPost.Mask = Nothing
        Me.mskBPost.MaxLength = CType(10, Short)
        Me.mskBPost.Name = "mskBPost"
        Me.mskBPost.PasswordChar = Nothing
        Me.mskBPost.PromptInclude = False
        Me.mskBPost.Size = New System.Drawing.Size(214, 23)
        Me.mskBPost.TabIndex = 4
        Me.mskBPost.UpperLower = True
        'lblBPost
        Me.lblBPost.AutoSize = True
        Me.lblBPost.BackColor = System.Drawing.SystemColors.Control
        Me.lblBPost.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBPost.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBPost.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBPost.Location = New System.Drawing.Point(3, 7)
        Me.lblBPost.Name = "lblBPost"
        Me.lblBPost.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBPost.Size = New System.Drawing.Size(52, 16)
        Me.lblBPost.TabIndex = 3
        Me.lblBPost.Text = "&Libellé :"
        'Panel16
        Me.Panel16.Controls.Add(Me.mskBTown)
        Me.Panel16.Controls.Add(Me.lblBTown)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel16.Location = New System.Drawing.Point(329, 3)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(624, 30)
        Me.Panel16.TabIndex = 1
        'mskBTown
        Me.mskBTown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBTown.BackColor = System.Drawing.SystemColors.Window
        Me.mskBTown.BorderStyle = CType(1, Short)
        Me.mskBTown.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBTown.FontBold = False
        Me.mskBTown.FontSize = CType(10, Short)
        Me.mskBTown.GEnabled = True
        Me.mskBTown.Location = New System.Drawing.Point(81, 3)
        Me.mskBTown.Mask = Nothing
        Me.mskBTown.MaxLength = CType(32, Short)
        Me.mskBTown.Name = "mskBTown"
        Me.mskBTown.PasswordChar = Nothing
        Me.mskBTown.PromptInclude = False
        Me.mskBTown.Size = New System.Drawing.Size(535, 23)
        Me.mskBTown.TabIndex = 6
        Me.mskBTown.UpperLower = True
        'lblBTown
        Me.lblBTown.AutoSize = True
        Me.lblBTown.BackColor = System.Drawing.SystemColors.Control
        Me.lblBTown.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBTown.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBTown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBTown.Location = New System.Drawing.Point(14, 7)
        Me.lblBTown.Name = "lblBTown"
        Me.lblBTown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBTown.Size = New System.Drawing.Size(52, 16)
        Me.lblBTown.TabIndex = 5
        Me.lblBTown.Text = "&Libellé :"
        'mskBAd1
        Me.mskBAd1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBAd1.BackColor = System.Drawing.SystemColors.Window
        Me.mskBAd1.BorderStyle = CType(1, Short)
        Me.mskBAd1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBAd1.FontBold = False
        Me.mskBAd1.FontSize = CType(10, Short)
        Me.mskBAd1.GEnabled = True
        Me.mskBAd1.Location = New System.Drawing.Point(18, 20)
        Me.mskBAd1.Mask = Nothing
        Me.mskBAd1.MaxLength = CType(50, Short)
        Me.mskBAd1.Name = "mskBAd1"
        Me.mskBAd1.PasswordChar = Nothing
        Me.mskBAd1.PromptInclude = False
        Me.mskBAd1.Size = New System.Drawing.Size(940, 23)
        Me.mskBAd1.TabIndex = 0
        Me.mskBAd1.UpperLower = True
        'mskBCountry
        Me.mskBCountry.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBCountry.BackColor = System.Drawing.SystemColors.Window
        Me.mskBCountry.BorderStyle = CType(1, Short)
        Me.mskBCountry.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBCountry.FontBold = False
        Me.mskBCountry.FontSize = CType(10, Short)
        Me.mskBCountry.GEnabled = True
        Me.mskBCountry.Location = New System.Drawing.Point(119, 200)
        Me.mskBCountry.Mask = Nothing
        Me.mskBCountry.MaxLength = CType(32, Short)
        Me.mskBCountry.Name = "mskBCountry"
        Me.mskBCountry.PasswordChar = Nothing
        Me.mskBCountry.PromptInclude = False
        Me.mskBCountry.Size = New System.Drawing.Size(839, 23)
        Me.mskBCountry.TabIndex = 8
        Me.mskBCountry.UpperLower = True
        'lblBCountry
        Me.lblBCountry.AutoSize = True
        Me.lblBCountry.BackColor = System.Drawing.SystemColors.Control
        Me.lblBCountry.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBCountry.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBCountry.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBCountry.Location = New System.Drawing.Point(19, 203)
        Me.lblBCountry.Name = "lblBCountry"
        Me.lblBCountry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBCountry.Size = New System.Drawing.Size(52, 16)
        Me.lblBCountry.TabIndex = 7
        Me.lblBCountry.Text = "&Libellé :"
        'mskBAd2
        Me.mskBAd2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBAd2.BackColor = System.Drawing.SystemColors.Window
        Me.mskBAd2.BorderStyle = CType(1, Short)
        Me.mskBAd2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBAd2.FontBold = False
        Me.mskBAd2.FontSize = CType(10, Short)
        Me.mskBAd2.GEnabled = True
        Me.mskBAd2.Location = New System.Drawing.Point(18, 62)
        Me.mskBAd2.Mask = Nothing
        Me.mskBAd2.MaxLength = CType(50, Short)
        Me.mskBAd2.Name = "mskBAd2"
        Me.mskBAd2.PasswordChar = Nothing
        Me.mskBAd2.PromptInclude = False
        Me.mskBAd2.Size = New System.Drawing.Size(940, 23)
        Me.mskBAd2.TabIndex = 1
        Me.mskBAd2.UpperLower = True
        'mskBAd3
        Me.mskBAd3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBAd3.BackColor = System.Drawing.SystemColors.Window
        Me.mskBAd3.BorderStyle = CType(1, Short)
        Me.mskBAd3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBAd3.FontBold = False
        Me.mskBAd3.FontSize = CType(10, Short)
        Me.mskBAd3.GEnabled = True
        Me.mskBAd3.Location = New System.Drawing.Point(18, 106)
        Me.mskBAd3.Mask = Nothing
        Me.mskBAd3.MaxLength = CType(50, Short)
        Me.mskBAd3.Name = "mskBAd3"
        Me.mskBAd3.PasswordChar = Nothing
        Me.mskBAd3.PromptInclude = False
        Me.mskBAd3.Size = New System.Drawing.Size(940, 23)
        Me.mskBAd3.TabIndex = 2
        Me.mskBAd3.UpperLower = True
        'panelValidationButtons
        Me.panelValidationButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelValidationButtons.Controls.Add(Me.cmdHelp)
        Me.panelValidationButtons.Controls.Add(Me.cmdCancel)
        Me.panelValidationButtons.Controls.Add(Me.cmdOk)
        Me.panelValidationButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.panelValidationButtons.Location = New System.Drawing.Point(296, 640)
        Me.panelValidationButtons.Name = "panelValidationButtons"
        Me.panelValidationButtons.Size = New System.Drawing.Size(766, 33)
        Me.panelValidationButtons.TabIndex = 8
        'mdiContractCustomer
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(1067, 692)
        Me.Controls.Add(Me.panelValidationButtons)
        Me.Controls.Add(Me.fraCodes)
        Me.Controls.Add(Me.SSTab1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 32)
        Me.MinimumSize = New System.Drawing.Size(787, 511)
        Me.Name = "mdiContractCustomer"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiContractCustomer"
        Me.fraCodes.ResumeLayout(False)
        Me.fraCodes.PerformLayout()
        CType(Me.picContract, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab1.ResumeLayout(False)
        Me.tabPageFeatures.ResumeLayout(False)
        Me.tabPageFeatures.PerformLayout()
        Me.grpRideContract.ResumeLayout(False)
        Me.grpRideContract.PerformLayout()
        CType(Me.GcmbRideContract, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.mskAct, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.mskStatut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskTaxID, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboContract, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GEComboDiscountType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboNat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskRefExt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboIban, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPageCoordinates.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        CType(Me.mskTel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        CType(Me.mskFax, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        CType(Me.mskMail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraContact.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.mskContactName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.mskContactSurname, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        CType(Me.mskContactJob, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraAd.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        CType(Me.mskPost, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        CType(Me.mskTown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        CType(Me.mskCountry, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskAd2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskAd3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskAd1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPageSale.ResumeLayout(False)
        Me.grpInternet.ResumeLayout(False)
        Me.grpInternet.PerformLayout()
        Me.FraSalePar.ResumeLayout(False)
        Me.FraSalePar.PerformLayout()
        CType(Me.GComboPay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraValid.ResumeLayout(False)
        Me.fraValid.PerformLayout()
        CType(Me.GComboAct, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPageDeliveryNote.ResumeLayout(False)
        Me.tabPageDeliveryNote.PerformLayout()
        Me.grpProduction.ResumeLayout(False)
        Me.grpProduction.PerformLayout()
        CType(Me.updDeliveryCopies, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbDeliveryNoteMode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDetail.ResumeLayout(False)
        Me.grpDetail.PerformLayout()
        CType(Me.GEComboFormat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpHeader.ResumeLayout(False)
        Me.TableLayoutPanel9.ResumeLayout(False)
        Me.TableLayoutPanel9.PerformLayout()
        Me.tabPageInvoicing.ResumeLayout(False)
        Me.tabPageInvoicing.PerformLayout()
        CType(Me.GcomboDunningDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraGroup.ResumeLayout(False)
        Me.FraGroup.PerformLayout()
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboDateOfPayment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboDateOfPaymentType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboBillingPeriod, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboDefaultPayment, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPageInvoiceCoord.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        CType(Me.mskBTel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        CType(Me.mskBFax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskBMail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskBContact, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frabad.ResumeLayout(False)
        Me.Frabad.PerformLayout()
        Me.TableLayoutPanel8.ResumeLayout(False)
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        CType(Me.mskBPost, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        CType(Me.mskBTown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskBAd1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskBCountry, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskBAd2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskBAd3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelValidationButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

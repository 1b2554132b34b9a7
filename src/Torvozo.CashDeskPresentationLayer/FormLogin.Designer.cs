namespace Torvozo.CashDeskPresentationLayer
{
    public partial class FormLogin : TorvoZo.Windows.Forms.SecondaryWindowForm
    {
        #region Private enum LocalizationEnum

        private enum LocalizationEnum
        {
            //Labels
            Mode = 0,
            SaleProfile = 1,
            SaleProfilePassword = 2,
            User = 3,
            UserPassword = 4,
            //Button
            DetailsToExpend = 5,
            DetailsToCollapse = 6
        }

        #endregion

        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.GroupBox groupBoxUser;
        private System.Windows.Forms.TextBox textBoxUserPassword;
        private System.Windows.Forms.Label labelUser;
        private System.Windows.Forms.TextBox textBoxUser;
        private System.Windows.Forms.Label labelUserPassword;
        private System.Windows.Forms.GroupBox groupBoxSaleProfile;
        private System.Windows.Forms.TextBox textBoxSaleProfilePassword;
        private System.Windows.Forms.Label labelSaleProfile;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneSaleProfile;
        private System.Windows.Forms.Label labelSaleProfilePassword;
        private System.Windows.Forms.GroupBox groupBoxMode;
        private System.Windows.Forms.Label labelMode;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneSaleMode;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel;
        private System.Windows.Forms.TextBox textBoxSaleProfile;
        private System.Windows.Forms.Button buttonDetails;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelDetails;

        #region static methods

        private static string FindMessage(FormLogin.LocalizationEnum localizationNumber)
        {
            return
                Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName,
                                                                                       FormLogin._cLocalizationDomain,
                                                                                       (int) localizationNumber);
        }

        #endregion

        #region public ctor

        public FormLogin()
            : this(new LoginWindowManager())
        {
        }

        #endregion

        #region Variables Declaration

        private const int _cLocalizationDomain = 14;

        private System.Collections.Generic.Dictionary <string, TorvoZo.Windows.Forms.OneToOneRelationStruct> _availableSaleProfiles = new System.Collections.Generic.Dictionary<string, TorvoZo.Windows.Forms.OneToOneRelationStruct>();
        private int _flowLayoutPanelWidth;
        private int _deltaHeightFormAndFlowLayout;

        private string _detailsToExpend = string.Empty;
        private string _detailsToCollapse = string.Empty;

        private System.Drawing.Size _groupBoxSizeSmall = new System.Drawing.Size(0, 0);
        private System.Drawing.Size _groupBoxSizeBig = new System.Drawing.Size(0, 0);

        private System.Drawing.Point _labelLocationTop = new System.Drawing.Point(0, 0);
        private System.Drawing.Point _labelLocationBottom = new System.Drawing.Point(0, 0);

        private System.Drawing.Point _controlLocationTop = new System.Drawing.Point(0, 0);
        private System.Drawing.Point _controlLocationBottom = new System.Drawing.Point(0, 0);

        private bool _isDetailExpended;

        #endregion

        private ILoginWindowManager _manager;

        #region Public instance constructors

        public FormLogin(ILoginWindowManager manager)
        {
            InitializeComponent();

            _flowLayoutPanelWidth = flowLayoutPanel.Width;
            _deltaHeightFormAndFlowLayout = this.Height - flowLayoutPanel.Height;

            _groupBoxSizeSmall = groupBoxMode.Size;
            _groupBoxSizeBig = groupBoxSaleProfile.Size;

            _labelLocationTop = labelSaleProfile.Location;
            _labelLocationBottom = labelSaleProfilePassword.Location;

            _controlLocationTop = oneToOneSaleProfile.Location;
            _controlLocationBottom = textBoxSaleProfilePassword.Location;

            if (!DesignMode)
            {
                labelMode.Text = FindMessage(LocalizationEnum.Mode) + Torvozo.Internationalization.LocalizedText.Colon;
                labelSaleProfile.Text = FindMessage(LocalizationEnum.SaleProfile) +
                                        Torvozo.Internationalization.LocalizedText.Colon;
                labelSaleProfilePassword.Text = FindMessage(LocalizationEnum.SaleProfilePassword) +
                                        Torvozo.Internationalization.LocalizedText.Colon;
                labelUser.Text = FindMessage(LocalizationEnum.User) + Torvozo.Internationalization.LocalizedText.Colon;
                labelUserPassword.Text = FindMessage(LocalizationEnum.UserPassword) + Torvozo.Internationalization.LocalizedText.Colon;
                _detailsToExpend = FindMessage(LocalizationEnum.DetailsToExpend);
                _detailsToCollapse = FindMessage(LocalizationEnum.DetailsToCollapse);
            }

            _isDetailExpended = false;
            this.buttonDetails.Visible = false;
            this.flowLayoutPanelDetails.Visible = false;

            Manager = manager;
        }

        #endregion

        #region Public Properties

        public ILoginWindowManager Manager
        {
            get
            {
                return _manager;
            }
            set
            {
                if (Manager != null)
                {
                    Manager.CloseWindowRequired -= Manager_CloseWindowRequired;
                    ((System.ComponentModel.INotifyPropertyChanged) Manager).PropertyChanged -=  Manager_PropertyChanged;
                }

                _manager = value;
                base.Manager = _manager;

                if (Manager != null)
                {
                    Manager.CloseWindowRequired += Manager_CloseWindowRequired;
                    ((System.ComponentModel.INotifyPropertyChanged) Manager).PropertyChanged += Manager_PropertyChanged;

                    Manager_PropertyChanged(Manager, new System.ComponentModel.PropertyChangedEventArgs("AllProperties"));
                }
            }
        }

        #endregion

        #region Other functions

        protected override void OnShown(System.EventArgs e)
        {
            base.OnShown(e);

            this.Manager_PropertyChanged(Manager , 
                              new System.ComponentModel.PropertyChangedEventArgs("AvailableSaleProfiles"));

            Manager_PropertyChanged(Manager , 
                                 new System.ComponentModel.PropertyChangedEventArgs("FocusedControl"));
            this.TopMost = false;
        }

        protected override void OnLoad(System.EventArgs e)
        {
            base.OnLoad(e);

            int oldHeight = Height;

            this.UpdateFormSize();

            if (Manager != null && Manager.AllowDetails)
            {
                bool expendDetails = false;

                Controls4LoginWindowEnum hiddenControls = Manager.HiddenControls;

                if (Manager.LoginMode.RelatedObject == null &&
                    ((hiddenControls & Controls4LoginWindowEnum.LoginMode) == 0))
                {
                    expendDetails = true;
                }
                else if (string.IsNullOrEmpty(Manager.SaleProfileId) &&
                         ((hiddenControls & Controls4LoginWindowEnum.SaleProfile)==0))
                {
                    expendDetails = true;
                }
                else if (string.IsNullOrEmpty(Manager.SaleProfilePassword) &&
                         ((hiddenControls & Controls4LoginWindowEnum.SaleProfilePassword)==0))
                    
                {
                    expendDetails = true;
                }

                if (expendDetails)
                {
                    buttonDetails_Click(this, System.EventArgs.Empty);
                }
            }

            int deltaY = oldHeight - Height;
            if (deltaY != 0)
            {
                //re-center window with new size
                this.Location = new System.Drawing.Point(this.Location.X, this.Location.Y + deltaY / 2);
            }

           this.TopMost = true;
        }

        protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
        {
            base.OnClosing(e);

            if (Manager != null)
            {
                Manager.DialogResult = this.DialogResult;
            }

            if (Manager != null && (Manager.DialogResult == System.Windows.Forms.DialogResult.OK))
            {
                System.Windows.Forms.Cursor oldCursor = Cursor;
                Cursor = System.Windows.Forms.Cursors.WaitCursor;
                
                LoginValidityEnum validity = Manager.IsLoginValid();

                Controls4LoginWindowEnum oldFocusedControl = Manager.FocusedControl;
                switch (validity)
                {
                    case LoginValidityEnum.LoginModeIsNotValid:
                        {
                            Manager.FocusedControl = Controls4LoginWindowEnum.LoginMode;
                            break;
                        }
                    case LoginValidityEnum.SaleProfileIsNotValid:
                        {
                            Manager.FocusedControl = Controls4LoginWindowEnum.SaleProfile;
                            break;
                        }
                    case LoginValidityEnum.SaleProfilePasswordIsNotValid:
                        {
                            Manager.FocusedControl = Controls4LoginWindowEnum.SaleProfilePassword;
                            break;
                        }
                    case LoginValidityEnum.UserIsNotValid:
                        {
                            Manager.FocusedControl = Controls4LoginWindowEnum.User;
                            break;
                        }
                    case LoginValidityEnum.UserPasswordIsNotValid:
                        {
                            Manager.FocusedControl = Controls4LoginWindowEnum.UserPassword;
                            break;
                        }
                }

                if (Manager.AllowDetails &&
                    !_isDetailExpended)
                {
                    if (Manager.FocusedControl == Controls4LoginWindowEnum.LoginMode
                        || Manager.FocusedControl == Controls4LoginWindowEnum.SaleProfile
                        || Manager.FocusedControl == Controls4LoginWindowEnum.SaleProfilePassword)
                    {
                        buttonDetails_Click(this, System.EventArgs.Empty);
                    }
                }

                if (oldFocusedControl == Manager.FocusedControl)
                    //if the focusdcontrol property change it will raise an event that will 
                    //update the view and take the focus.
                    Manager_PropertyChanged(Manager, 
                                            new System.ComponentModel.PropertyChangedEventArgs("FocusedControl"));

                e.Cancel = (validity != LoginValidityEnum.AllIsOK);

                Cursor = oldCursor;
            }
        }

        private void Manager_CloseWindowRequired(object sender, System.EventArgs e)
        {
            Close();
        }

        private void Manager_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "AllowDetails" || e.PropertyName == "AllProperties")
            {
                _isDetailExpended = false;
                if (Manager.AllowDetails)
                {
                    this.buttonDetails.Visible = true;
                    this.buttonDetails.Text = _detailsToExpend;

                    this.flowLayoutPanel.Controls.Clear();
                    this.flowLayoutPanel.Controls.AddRange(new System.Windows.Forms.Control[] { groupBoxUser, buttonDetails ,
                                                                                                flowLayoutPanelDetails});

                    this.flowLayoutPanelDetails.Controls.Clear();
                    this.flowLayoutPanelDetails.Controls.AddRange(new System.Windows.Forms.Control[] { groupBoxMode, 
                                                                                                       groupBoxSaleProfile});
                    this.flowLayoutPanelDetails.Visible = false;

                    groupBoxUser.TabIndex = 0;
                    buttonDetails.TabIndex = 1;
                    flowLayoutPanelDetails.TabIndex = 2;

                    groupBoxMode.TabIndex = 0;
                    groupBoxSaleProfile.TabIndex = 1;
                }
                else
                {
                    this.buttonDetails.Visible = false;

                    this.flowLayoutPanel.Controls.Clear();
                    this.flowLayoutPanel.Controls.AddRange(new System.Windows.Forms.Control[] { groupBoxMode,
                                                                                                groupBoxSaleProfile,
                                                                                                groupBoxUser});

                    flowLayoutPanelDetails.Controls.Clear();
                    this.flowLayoutPanelDetails.Visible = false;

                    groupBoxMode.TabIndex = 0;
                    groupBoxSaleProfile.TabIndex = 1;
                    groupBoxUser.TabIndex = 2;
                }
            }

            if (e.PropertyName == "AvailableLoginModes" || e.PropertyName == "AllProperties")
            {
                TorvoZo.Windows.Forms.OneToOneRelationStruct[] modes = Manager.AvailableLoginModes;

                this.groupBoxMode.Visible = (modes != null && modes.Length!=0);

                TorvoZo.Windows.Forms.OneToOneRelationStruct oldSaleProfiles = Manager.LoginMode;
                this.oneToOneSaleMode.FillValuesList( modes);
                this.oneToOneSaleMode.SelectedObject = oldSaleProfiles;
            }

            if (e.PropertyName == "LoginMode" || e.PropertyName == "AllProperties")
            {
                this.oneToOneSaleMode.SelectedObject = Manager.LoginMode;
            }

            if (e.PropertyName == "AvailableSaleProfiles" || e.PropertyName == "AllProperties")
            {
                _availableSaleProfiles.Clear();
                Torvozo.PresentationLayer.ListItem[] saleProfiles = Manager.AvailableSaleProfiles;
                if (saleProfiles != null && saleProfiles.Length != 0)
                {
                    this.oneToOneSaleProfile.Visible = true;
                    this.textBoxSaleProfile.Visible = false;

                    System.Collections.Generic.List<TorvoZo.Windows.Forms.OneToOneRelationStruct> actions; 

                    actions = new System.Collections.Generic.List<TorvoZo.Windows.Forms.OneToOneRelationStruct>(saleProfiles.Length);
                    foreach (Torvozo.PresentationLayer.ListItem skiAppAction in saleProfiles)
                    {
                        actions.Add(new TorvoZo.Windows.Forms.OneToOneRelationStruct(skiAppAction , skiAppAction.Name));
                        _availableSaleProfiles[skiAppAction.Id] = actions[actions.Count-1];
                    }

                    TorvoZo.Windows.Forms.OneToOneRelationStruct oneToOne = 
                            new TorvoZo.Windows.Forms.OneToOneRelationStruct(null , null);
                    if (!string.IsNullOrEmpty(Manager.SaleProfileId) &&
                        _availableSaleProfiles.ContainsKey(Manager.SaleProfileId))
                    {
                        oneToOne = _availableSaleProfiles[Manager.SaleProfileId];
                    }

                    this.oneToOneSaleProfile.FillValuesList(actions.ToArray());
                    this.oneToOneSaleProfile.SelectedObject = oneToOne;
                }
                else
                {
                    this.textBoxSaleProfile.Visible = true;
                    this.oneToOneSaleProfile.Visible = false;
                }
            }

            if (e.PropertyName == "SaleProfileId" || e.PropertyName == "AllProperties")
            {
                string saleProfilId = Manager.SaleProfileId;
                if (_availableSaleProfiles != null && _availableSaleProfiles.Count > 0)
                {
                    if (!string.IsNullOrEmpty(saleProfilId) &&
                        _availableSaleProfiles.ContainsKey(saleProfilId))
                    {
                        oneToOneSaleProfile.SelectedObject = _availableSaleProfiles[saleProfilId];
                    }
                    else
                    {
                        oneToOneSaleProfile.SelectedObject = null;
                    }
                }
                else
                {
                    this.textBoxSaleProfile.Text = saleProfilId;
                }
            }

            if (e.PropertyName == "SaleProfilePassword" || e.PropertyName == "AllProperties")
            {
                this.textBoxSaleProfilePassword.Text = Manager.SaleProfilePassword;
            }

            if (e.PropertyName == "RequiredMessage" || e.PropertyName == "AllProperties")
            {
                if (!string.IsNullOrEmpty(Manager.RequiredMessage))
                {

                    TorvoZo.Windows.Forms.StandardMessageBox.Show(this, 
                                                                          Manager.RequiredMessage,
                                                                          Manager.TitleText,
                                                                          System.Windows.Forms.MessageBoxButtons.OK,
                                                                          System.Windows.Forms.MessageBoxIcon.Exclamation,
                                                                          string.Empty);
                }
            }

            if (e.PropertyName == "UserMaxLength" || e.PropertyName == "AllProperties")
            {
                int msl = Manager.UserMaxLength;
                if (msl > 0)
                {
                    this.textBoxUser.MaxLength = msl;
                }
            }

            if (e.PropertyName == "UserCharacterCasing" || e.PropertyName == "AllProperties")
            {
                this.textBoxUser.CharacterCasing = Manager.UserCharacterCasing;
            }

            if (e.PropertyName == "User" || e.PropertyName == "AllProperties")
            {
                this.textBoxUser.Text = Manager.User;
            }
            
            if (e.PropertyName == "UserPassword" || e.PropertyName == "AllProperties")
            {
                this.textBoxUserPassword.Text = Manager.UserPassword;
            }

            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                if (Manager.UseTouchScreenExtension)
                {
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(oneToOneSaleMode);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(oneToOneSaleProfile);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(textBoxSaleProfile, Torvozo.PresentationLayer.PresentationLayerHelper.PadKeyboard);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(textBoxSaleProfilePassword, Torvozo.PresentationLayer.PresentationLayerHelper.PadKeyboard);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(textBoxUser, Torvozo.PresentationLayer.PresentationLayerHelper.PadKeyboard);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(textBoxUserPassword, Torvozo.PresentationLayer.PresentationLayerHelper.PadKeyboard);
                }
                else
                {
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(oneToOneSaleMode);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(oneToOneSaleProfile);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(textBoxSaleProfile);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(textBoxSaleProfilePassword);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(textBoxUser);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(textBoxUserPassword);
                }
            }

            if (e.PropertyName == "EnabledControls" || e.PropertyName == "AllProperties")
            {
                Controls4LoginWindowEnum enabledControls = Manager.EnabledControls;
                this.oneToOneSaleMode.Enabled = ((enabledControls & Controls4LoginWindowEnum.LoginMode) != 0);
                this.oneToOneSaleProfile.Enabled = ((enabledControls & Controls4LoginWindowEnum.SaleProfile) != 0);
                this.textBoxSaleProfile.Enabled = ((enabledControls & Controls4LoginWindowEnum.SaleProfile) != 0);
                this.textBoxSaleProfilePassword.Enabled = ((enabledControls & Controls4LoginWindowEnum.SaleProfilePassword) != 0);
                this.textBoxUser.Enabled = ((enabledControls & Controls4LoginWindowEnum.User) != 0);
                this.textBoxUserPassword.Enabled = ((enabledControls & Controls4LoginWindowEnum.UserPassword) != 0);
            }
            if (e.PropertyName == "HiddenControls" || e.PropertyName == "AllProperties")
            {
                Controls4LoginWindowEnum hiddenControls = Manager.HiddenControls;

                this.groupBoxMode.Visible = ((hiddenControls & Controls4LoginWindowEnum.LoginMode) == 0);

                bool mustShowSaleProfileOrPassword;
                bool mustShowSaleProfile;
                bool mustShowSaleProfilePassword;

                mustShowSaleProfile = ((hiddenControls & Controls4LoginWindowEnum.SaleProfile) == 0);
                mustShowSaleProfilePassword = ((hiddenControls & Controls4LoginWindowEnum.SaleProfilePassword) == 0);
                mustShowSaleProfileOrPassword = mustShowSaleProfile || mustShowSaleProfilePassword;

                this.groupBoxSaleProfile.Visible = mustShowSaleProfileOrPassword;
                
                //position controls inside group box
                this.labelSaleProfile.Visible = mustShowSaleProfile;
                this.oneToOneSaleProfile.Visible = mustShowSaleProfile && ( _availableSaleProfiles != null && _availableSaleProfiles.Count > 0);
                this.textBoxSaleProfile.Visible = mustShowSaleProfile && (_availableSaleProfiles == null || _availableSaleProfiles.Count == 0);
                this.labelSaleProfilePassword.Visible = mustShowSaleProfilePassword;
                this.textBoxSaleProfilePassword.Visible = mustShowSaleProfilePassword;


                this.labelSaleProfile.Location = _labelLocationTop;
                this.oneToOneSaleProfile.Location = _controlLocationTop;
                this.textBoxSaleProfile.Location = _controlLocationTop;

                this.labelSaleProfilePassword.Location = (mustShowSaleProfile) ? _labelLocationBottom : _labelLocationTop;
                this.textBoxSaleProfilePassword.Location = (mustShowSaleProfile) ? _controlLocationBottom : _controlLocationTop;

                this.groupBoxSaleProfile.Size = (mustShowSaleProfile && mustShowSaleProfilePassword) ? _groupBoxSizeBig : _groupBoxSizeSmall;

                bool mustShowUserOrPassword;
                bool mustShowUser;
                bool mustShowUserPassword;

                mustShowUser = ((hiddenControls & Controls4LoginWindowEnum.User) == 0);
                mustShowUserPassword = ((hiddenControls & Controls4LoginWindowEnum.UserPassword) == 0);
                mustShowUserOrPassword = mustShowUser || mustShowUserPassword;

                this.groupBoxUser.Visible = mustShowUserOrPassword;
                
                //position controls inside group box
                this.labelUser.Visible = mustShowUser;
                this.textBoxUser.Visible = mustShowUser;
                this.labelUserPassword.Visible = mustShowUserPassword;
                this.textBoxUserPassword.Visible = mustShowUserPassword;
                
                this.labelUser.Location = _labelLocationTop;
                this.textBoxUser.Location = _controlLocationTop;

                this.labelUserPassword.Location = (mustShowUser) ? _labelLocationBottom : _labelLocationTop;
                this.textBoxUserPassword.Location = (mustShowUser) ? _controlLocationBottom : _controlLocationTop;

                this.groupBoxUser.Size = (mustShowUser && mustShowUserPassword) ? _groupBoxSizeBig : _groupBoxSizeSmall;

                if (Visible)
                {
                    UpdateFormSize();
                }
            }
            if (e.PropertyName == "FocusedControl" || e.PropertyName == "AllProperties")
            {
                System.Windows.Forms.Control controlToFocus = null;
                switch (Manager.FocusedControl)
                {
                    case Controls4LoginWindowEnum.LoginMode:
                        {
                            controlToFocus = oneToOneSaleMode;
                            break;
                        }
                    case Controls4LoginWindowEnum.SaleProfile:
                        {
                            controlToFocus = (textBoxSaleProfile.CanSelect) ? (System.Windows.Forms.Control) textBoxSaleProfile : oneToOneSaleProfile;
                            
                            break;
                        }
                    case Controls4LoginWindowEnum.SaleProfilePassword:
                        {
                            controlToFocus = textBoxSaleProfilePassword;
                            break;
                        }
                    case Controls4LoginWindowEnum.User:
                        {
                            controlToFocus = textBoxUser;
                            break;
                        }
                    case Controls4LoginWindowEnum.UserPassword:
                        {
                            controlToFocus = textBoxUserPassword;
                            break;
                        }

                }
                if (controlToFocus != null)
                {
                    if (controlToFocus.CanSelect && controlToFocus.CanFocus)
                    {
                        controlToFocus.Select();
                        controlToFocus.Focus();
                    }
                    else
                    {
                        SelectNextControl(controlToFocus, true, true, true, true);
                    }
                }
               
            }
        }

        private void oneToOneSaleMode_SelectedObjectChanged(object sender, System.EventArgs e)
        {
            if (Manager != null)
            {
                Manager.LoginMode = (TorvoZo.Windows.Forms.OneToOneRelationStruct) oneToOneSaleMode.SelectedObject;
            }
        }

        private void oneToOneSaleProfile_SelectedObjectChanged(object sender, System.EventArgs e)
        {
            if (Manager != null && oneToOneSaleProfile.SelectedObject is TorvoZo.Windows.Forms.OneToOneRelationStruct)
            {
                Torvozo.PresentationLayer.ListItem saleProfile = ((TorvoZo.Windows.Forms.OneToOneRelationStruct)oneToOneSaleProfile.SelectedObject).RelatedObject as Torvozo.PresentationLayer.ListItem;
                Manager.SaleProfileId = (saleProfile != null) ? saleProfile.Id : null;
            }
        }

        private void textBoxSaleProfile_Leave(object sender, System.EventArgs e)
        {
            if (Manager != null)
            {
                Manager.SaleProfileId = textBoxSaleProfile.Text;
            }
        }
        
        private void textBoxSaleProfilePassword_Leave(object sender, System.EventArgs e)
        {
            if (Manager != null)
            {
                Manager.SaleProfilePassword = textBoxSaleProfilePassword.Text;
            }
        }

        private void textBoxUser_Leave(object sender, System.EventArgs e)
        {
            if (Manager != null)
            {
                Manager.User = textBoxUser.Text;
            }
        }
        
        private void textBoxUserPassword_Leave(object sender, System.EventArgs e)
        {
            if (Manager != null)
            {
                Manager.UserPassword = textBoxUserPassword.Text;
            }
        }

        private void flowLayoutPanel_Resize(object sender, System.EventArgs e)
        {
            this.flowLayoutPanel.SuspendLayout();

            int deltaWidth = flowLayoutPanel.Width - _flowLayoutPanelWidth;
            this.flowLayoutPanelDetails.Width += deltaWidth;
            this.groupBoxMode.Width += deltaWidth;
            this.groupBoxSaleProfile.Width += deltaWidth;
            this.groupBoxUser.Width += deltaWidth;
            _flowLayoutPanelWidth = flowLayoutPanel.Width;

            this.flowLayoutPanel.ResumeLayout();
        }

        private void buttonDetails_Click(object sender, System.EventArgs e)
        {
            this._isDetailExpended = !this._isDetailExpended;
            this.buttonDetails.Text = (this._isDetailExpended) ? _detailsToCollapse : _detailsToExpend;
            this.flowLayoutPanelDetails.Visible = this._isDetailExpended;

            UpdateFormSize();
        }

        private void UpdateFormSize()
        {
            if (Manager.AllowDetails)
            {
                int height = 0;
                if (groupBoxMode.Visible)
                {
                    height += groupBoxMode.Height + groupBoxMode.Margin.Vertical;
                }
                if (groupBoxSaleProfile.Visible)
                {
                    height += groupBoxSaleProfile.Height + groupBoxSaleProfile.Margin.Vertical;
                }
                if (groupBoxUser.Visible)
                {
                    height += groupBoxUser.Height + groupBoxUser.Margin.Vertical;
                }
                if (this.buttonDetails.Visible )
                {
                    height += buttonDetails.Height + buttonDetails.Margin.Vertical;
                }
                if (this.flowLayoutPanelDetails.Visible)
                {
                    height += flowLayoutPanelDetails.Margin.Vertical;
                }

                if ((_isDetailExpended && height > flowLayoutPanel.Height) || (!_isDetailExpended && height < flowLayoutPanel.Height))
                {
                    Size = new System.Drawing.Size(Width, height + _deltaHeightFormAndFlowLayout);
                }

            }
        }
        #endregion


        #region Standard Dispose and InitializeComponent

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(oneToOneSaleMode);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(oneToOneSaleProfile);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(textBoxSaleProfile);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(textBoxSaleProfilePassword);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(textBoxUser);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(textBoxUserPassword);

                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);

            Manager = null;
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormLogin));
            this.groupBoxUser = new System.Windows.Forms.GroupBox();
            this.textBoxUserPassword = new System.Windows.Forms.TextBox();
            this.labelUser = new System.Windows.Forms.Label();
            this.textBoxUser = new System.Windows.Forms.TextBox();
            this.labelUserPassword = new System.Windows.Forms.Label();
            this.groupBoxSaleProfile = new System.Windows.Forms.GroupBox();
            this.textBoxSaleProfile = new System.Windows.Forms.TextBox();
            this.textBoxSaleProfilePassword = new System.Windows.Forms.TextBox();
            this.labelSaleProfile = new System.Windows.Forms.Label();
            this.oneToOneSaleProfile = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.labelSaleProfilePassword = new System.Windows.Forms.Label();
            this.groupBoxMode = new System.Windows.Forms.GroupBox();
            this.oneToOneSaleMode = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.labelMode = new System.Windows.Forms.Label();
            this.flowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.buttonDetails = new System.Windows.Forms.Button();
            this.flowLayoutPanelDetails = new System.Windows.Forms.FlowLayoutPanel();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            this.groupBoxUser.SuspendLayout();
            this.groupBoxSaleProfile.SuspendLayout();
            this.groupBoxMode.SuspendLayout();
            this.flowLayoutPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelGlossaryDefinition
            // 
            this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 393);
            this.labelGlossaryDefinition.Size = new System.Drawing.Size(260, 52);
            this.labelGlossaryDefinition.TabIndex = 0;
            // 
            // pictureBoxObjectImage
            // 
            this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 400);
            // 
            // panelHeader
            // 
            this.panelHeader.Size = new System.Drawing.Size(492, 26);
            // 
            // panelMain
            // 
            this.panelMain.Size = new System.Drawing.Size(492, 389);
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.flowLayoutPanel);
            this.panelUserControl.Size = new System.Drawing.Size(492, 363);
            // 
            // groupBoxUser
            // 
            this.groupBoxUser.Controls.Add(this.textBoxUserPassword);
            this.groupBoxUser.Controls.Add(this.labelUser);
            this.groupBoxUser.Controls.Add(this.textBoxUser);
            this.groupBoxUser.Controls.Add(this.labelUserPassword);
            this.groupBoxUser.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBoxUser.Location = new System.Drawing.Point(0, 112);
            this.groupBoxUser.Margin = new System.Windows.Forms.Padding(0);
            this.groupBoxUser.Name = "groupBoxUser";
            this.groupBoxUser.Size = new System.Drawing.Size(484, 70);
            this.groupBoxUser.TabIndex = 3;
            this.groupBoxUser.TabStop = false;
            // 
            // textBoxUserPassword
            // 
            this.textBoxUserPassword.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxUserPassword.Location = new System.Drawing.Point(193, 43);
            this.textBoxUserPassword.Name = "textBoxUserPassword";
            this.textBoxUserPassword.Size = new System.Drawing.Size(285, 21);
            this.textBoxUserPassword.TabIndex = 3;
            this.textBoxUserPassword.Text = "UserPassword";
            this.textBoxUserPassword.UseSystemPasswordChar = true;
            this.textBoxUserPassword.Leave += new System.EventHandler(this.textBoxUserPassword_Leave);
            // 
            // labelUser
            // 
            this.labelUser.AutoSize = true;
            this.labelUser.Location = new System.Drawing.Point(6, 19);
            this.labelUser.Name = "labelUser";
            this.labelUser.Size = new System.Drawing.Size(33, 13);
            this.labelUser.TabIndex = 0;
            this.labelUser.Text = "User:";
            // 
            // textBoxUser
            // 
            this.textBoxUser.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxUser.Location = new System.Drawing.Point(193, 16);
            this.textBoxUser.Name = "textBoxUser";
            this.textBoxUser.Size = new System.Drawing.Size(285, 21);
            this.textBoxUser.TabIndex = 1;
            this.textBoxUser.Text = "USERNAME";
            this.textBoxUser.Leave += new System.EventHandler(this.textBoxUser_Leave);
            // 
            // labelUserPassword
            // 
            this.labelUserPassword.AutoSize = true;
            this.labelUserPassword.Location = new System.Drawing.Point(6, 46);
            this.labelUserPassword.Name = "labelUserPassword";
            this.labelUserPassword.Size = new System.Drawing.Size(82, 13);
            this.labelUserPassword.TabIndex = 2;
            this.labelUserPassword.Text = "User Password:";
            // 
            // groupBoxSaleProfile
            // 
            this.groupBoxSaleProfile.Controls.Add(this.textBoxSaleProfile);
            this.groupBoxSaleProfile.Controls.Add(this.textBoxSaleProfilePassword);
            this.groupBoxSaleProfile.Controls.Add(this.labelSaleProfile);
            this.groupBoxSaleProfile.Controls.Add(this.oneToOneSaleProfile);
            this.groupBoxSaleProfile.Controls.Add(this.labelSaleProfilePassword);
            this.groupBoxSaleProfile.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBoxSaleProfile.Location = new System.Drawing.Point(0, 42);
            this.groupBoxSaleProfile.Margin = new System.Windows.Forms.Padding(0);
            this.groupBoxSaleProfile.Name = "groupBoxSaleProfile";
            this.groupBoxSaleProfile.Size = new System.Drawing.Size(484, 70);
            this.groupBoxSaleProfile.TabIndex = 2;
            this.groupBoxSaleProfile.TabStop = false;
            // 
            // textBoxSaleProfile
            // 
            this.textBoxSaleProfile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxSaleProfile.Location = new System.Drawing.Point(193, 16);
            this.textBoxSaleProfile.Name = "textBoxSaleProfile";
            this.textBoxSaleProfile.Size = new System.Drawing.Size(285, 21);
            this.textBoxSaleProfile.TabIndex = 1;
            this.textBoxSaleProfile.Text = "SALEPROFILE";
            this.textBoxSaleProfile.Leave += new System.EventHandler(this.textBoxSaleProfile_Leave);
            // 
            // textBoxSaleProfilePassword
            // 
            this.textBoxSaleProfilePassword.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxSaleProfilePassword.Location = new System.Drawing.Point(193, 43);
            this.textBoxSaleProfilePassword.Name = "textBoxSaleProfilePassword";
            this.textBoxSaleProfilePassword.Size = new System.Drawing.Size(285, 21);
            this.textBoxSaleProfilePassword.TabIndex = 3;
            this.textBoxSaleProfilePassword.Text = "SaleProfilePassword";
            this.textBoxSaleProfilePassword.UseSystemPasswordChar = true;
            this.textBoxSaleProfilePassword.Leave += new System.EventHandler(this.textBoxSaleProfilePassword_Leave);
            // 
            // labelSaleProfile
            // 
            this.labelSaleProfile.AutoSize = true;
            this.labelSaleProfile.Location = new System.Drawing.Point(6, 19);
            this.labelSaleProfile.Name = "labelSaleProfile";
            this.labelSaleProfile.Size = new System.Drawing.Size(64, 13);
            this.labelSaleProfile.TabIndex = 0;
            this.labelSaleProfile.Text = "Sale Profile:";
            // 
            // oneToOneSaleProfile
            // 
            this.oneToOneSaleProfile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneSaleProfile.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneSaleProfile.ButtonBrowseImage")));
            this.oneToOneSaleProfile.ButtonBrowseVisible = false;
            this.oneToOneSaleProfile.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneSaleProfile.ButtonEditImage")));
            this.oneToOneSaleProfile.ButtonEditVisible = false;
            this.oneToOneSaleProfile.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneSaleProfile.Location = new System.Drawing.Point(193, 16);
            this.oneToOneSaleProfile.Name = "oneToOneSaleProfile";
            this.oneToOneSaleProfile.SelectedObject = null;
            this.oneToOneSaleProfile.Size = new System.Drawing.Size(285, 21);
            this.oneToOneSaleProfile.Sorted = false;
            this.oneToOneSaleProfile.TabIndex = 1;
            this.oneToOneSaleProfile.WithNullObject = false;
            this.oneToOneSaleProfile.SelectedObjectChanged += new System.EventHandler(this.oneToOneSaleProfile_SelectedObjectChanged);
            // 
            // labelSaleProfilePassword
            // 
            this.labelSaleProfilePassword.AutoSize = true;
            this.labelSaleProfilePassword.Location = new System.Drawing.Point(6, 46);
            this.labelSaleProfilePassword.Name = "labelSaleProfilePassword";
            this.labelSaleProfilePassword.Size = new System.Drawing.Size(113, 13);
            this.labelSaleProfilePassword.TabIndex = 2;
            this.labelSaleProfilePassword.Text = "Sale Profile Password:";
            // 
            // groupBoxMode
            // 
            this.groupBoxMode.Controls.Add(this.oneToOneSaleMode);
            this.groupBoxMode.Controls.Add(this.labelMode);
            this.groupBoxMode.Location = new System.Drawing.Point(0, 0);
            this.groupBoxMode.Margin = new System.Windows.Forms.Padding(0);
            this.groupBoxMode.Name = "groupBoxMode";
            this.groupBoxMode.Size = new System.Drawing.Size(484, 42);
            this.groupBoxMode.TabIndex = 0;
            this.groupBoxMode.TabStop = false;
            // 
            // oneToOneSaleMode
            // 
            this.oneToOneSaleMode.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneSaleMode.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneSaleMode.ButtonBrowseImage")));
            this.oneToOneSaleMode.ButtonBrowseVisible = false;
            this.oneToOneSaleMode.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneSaleMode.ButtonEditImage")));
            this.oneToOneSaleMode.ButtonEditVisible = false;
            this.oneToOneSaleMode.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneSaleMode.Location = new System.Drawing.Point(193, 16);
            this.oneToOneSaleMode.Name = "oneToOneSaleMode";
            this.oneToOneSaleMode.SelectedObject = null;
            this.oneToOneSaleMode.Size = new System.Drawing.Size(285, 21);
            this.oneToOneSaleMode.Sorted = false;
            this.oneToOneSaleMode.TabIndex = 1;
            this.oneToOneSaleMode.WithNullObject = false;
            this.oneToOneSaleMode.SelectedObjectChanged += new System.EventHandler(this.oneToOneSaleMode_SelectedObjectChanged);
            // 
            // labelMode
            // 
            this.labelMode.AutoSize = true;
            this.labelMode.Location = new System.Drawing.Point(6, 19);
            this.labelMode.Name = "labelMode";
            this.labelMode.Size = new System.Drawing.Size(37, 13);
            this.labelMode.TabIndex = 0;
            this.labelMode.Text = "Mode:";
            // 
            // flowLayoutPanel
            // 
            this.flowLayoutPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.flowLayoutPanel.Controls.Add(this.groupBoxMode);
            this.flowLayoutPanel.Controls.Add(this.groupBoxSaleProfile);
            this.flowLayoutPanel.Controls.Add(this.groupBoxUser);
            this.flowLayoutPanel.Controls.Add(this.buttonDetails);
            this.flowLayoutPanel.Controls.Add(this.flowLayoutPanelDetails);
            this.flowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel.Location = new System.Drawing.Point(3, 1);
            this.flowLayoutPanel.Name = "flowLayoutPanel";
            this.flowLayoutPanel.Size = new System.Drawing.Size(484, 359);
            this.flowLayoutPanel.TabIndex = 1;
            this.flowLayoutPanel.WrapContents = false;
            this.flowLayoutPanel.Resize += new System.EventHandler(this.flowLayoutPanel_Resize);
            // 
            // buttonDetails
            // 
            this.buttonDetails.Location = new System.Drawing.Point(0, 188);
            this.buttonDetails.Margin = new System.Windows.Forms.Padding(0, 6, 3, 0);
            this.buttonDetails.Name = "buttonDetails";
            this.buttonDetails.Size = new System.Drawing.Size(88, 23);
            this.buttonDetails.TabIndex = 0;
            this.buttonDetails.Text = "Advanced >>";
            this.buttonDetails.UseVisualStyleBackColor = true;
            this.buttonDetails.Visible = false;
            this.buttonDetails.Click += new System.EventHandler(this.buttonDetails_Click);
            // 
            // flowLayoutPanelDetails
            // 
            this.flowLayoutPanelDetails.AutoSize = true;
            this.flowLayoutPanelDetails.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanelDetails.Location = new System.Drawing.Point(0, 211);
            this.flowLayoutPanelDetails.Margin = new System.Windows.Forms.Padding(0, 0, 0, 3);
            this.flowLayoutPanelDetails.Name = "flowLayoutPanelDetails";
            this.flowLayoutPanelDetails.Size = new System.Drawing.Size(0, 0);
            this.flowLayoutPanelDetails.TabIndex = 4;
            this.flowLayoutPanelDetails.Visible = false;
            this.flowLayoutPanelDetails.WrapContents = false;
            // 
            // FormLogin
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(492, 449);
            this.Name = "FormLogin";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelUserControl.ResumeLayout(false);
            this.groupBoxUser.ResumeLayout(false);
            this.groupBoxUser.PerformLayout();
            this.groupBoxSaleProfile.ResumeLayout(false);
            this.groupBoxSaleProfile.PerformLayout();
            this.groupBoxMode.ResumeLayout(false);
            this.groupBoxMode.PerformLayout();
            this.flowLayoutPanel.ResumeLayout(false);
            this.flowLayoutPanel.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}

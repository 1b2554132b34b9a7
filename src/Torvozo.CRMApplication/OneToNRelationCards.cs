/*
 * Shows the cards of one B2C customer in a list view and runs the add, open, delete and favourite
 * actions on them through CardServiceManager. The host first passes the login and window manager
 * with InitializeGeneralContextOfUsing, then the customer with InitializeSpecificContextOfUsing,
 * which loads the rows through UpdateListViewItems. Each reload rebuilds the rows from the
 * service, restores the selection, recomputes the toolbar rights in UpdateActions and refits the
 * column widths. A selection change sets _selectedCard, which the handlers act on, and queries the
 * rights again. The Clicking handlers save the customer and can cancel the action. The Clicked
 * handlers call the service, show any failed ValidationView and reload the list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using TorvoZo.Resources;
using TorvoZo.Windows.Forms;

using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Services;
using Torvozo.Internationalization;

namespace Torvozo.CRMApplication
{
	/// <summary>
	/// Card list panel for one B2C customer: rows are ordered valid cards first, then newest first,
	/// and the toolbar actions follow the card rights reported by CardServiceManager for the
	/// selected card.
	/// </summary>
	internal class OneToNRelationCards : TorvoZo.Windows.Forms.OneToNRelation
	{
        /// <summary>
        /// Domain number passed with each LocalizationEnum value to GetLocalizedText. Every text of
        /// this panel is looked up under this domain.
        /// </summary>
        private const int _cLocalizationDomain = 9;

		/// <summary>
		/// The values are message numbers inside that domain, and FindMessage casts them to int
		/// unchanged. Renumbering an entry changes which text appears on screen.
		/// </summary>
		private enum LocalizationEnum
		{
			/// <summary>
			/// The first seven entries are the column captions set in LoadMessages, in the same
			/// order as the columns.
			/// </summary>
			CardNumber = 0,
			ModificationDate = 1,
            DeliveryDate = 2,
            EndValidityDate = 3,
            BlockingDate = 4,
			BlockingReason = 5,
			Contract = 6,
            /// <summary>
            /// The remaining entries are texts for dialog headers, warnings and confirmation
            /// questions.
            /// </summary>
            B2CCustomerMustBeSaved = 7,
            NullCardIsNotAllowed = 8,
            CardCreation = 9,
            CardUpdate = 10,
            CardBlocking = 11,
            BlockAccessControl = 12,
            ConfirmDeleteOneCard = 13,
            ConfirmDeleteOneValidCard = 14,
            ConfirmDeleteSeveralCards = 15,
		}

        /// <summary>
        /// Row status code: 0 marks a card with no blocking reason and 1 marks a blocked card. The
        /// same number serves as the row's image index, as the image key in LoadIcons and as the
        /// first character of the sort key.
        /// </summary>
        private const int _cCardOK = 0;
        private const int _cCardKO = 1;

        /// <summary>
        /// Resolves one message through the shared LocalizedText instance, using this panel's
        /// domain and the message file named by MyLocalization.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
		{
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName,
                _cLocalizationDomain, (int)localizationNumber);
		}

		/// <summary>
		/// Card behind the first selected row, set by listViewSelection_SelectedIndexChanged, and
		/// null when nothing is selected. The rights queries and the open, delete and favourite
		/// handlers all read it.
		/// </summary>
		private CardView _selectedCard;
		/// <summary>
		/// Login passed to every CardServiceManager call. It is set only by
		/// InitializeGeneralContextOfUsing.
		/// </summary>
		private LoginView _login;
		/// <summary>
		/// Default window manager for message boxes. GetWindowManagerToUse replaces it with the
		/// manager of a hosting SecondaryWindowForm when there is one.
		/// </summary>
		private IWindowManager _windowManagerOwner;
		/// <summary>
		/// Customer whose cards are listed. InitializeSpecificContextOfUsing compares it by
		/// reference to decide whether to reload.
		/// </summary>
		private BasicB2CCustomer _b2cCustomer;
		/// <summary>
		/// If either this flag or _forceDisabledActions is set, UpdateActions turns off every
		/// toolbar action without asking the service.
		/// </summary>
		private bool _forceReadOnly;
		private bool _forceDisabledActions;
		/// <summary>
		/// Number of cards counted on the last reload, exposed through CardsQuantity.
		/// </summary>
		private int _cardsQuantity;
        /// <summary>
        /// Selects 32-pixel row icons in LoadIcons when true, and 16-pixel icons otherwise.
        /// </summary>
        private bool _useTouchScreenExtension;

        /// <summary>
        /// The four bitmaps are created together with the instance and released in Dispose.
        /// LoadIcons adds them by key to one of the two image lists.
        /// </summary>
        private System.Drawing.Image _imgSuccess32 = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Status.Success", 32, 32);
        private System.Drawing.Image _imgDelete32 = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Delete", 32, 32);
        private System.Drawing.Image _imgSuccess16 = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Status.Success", 16, 16);
        private System.Drawing.Image _imgDelete16 = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Delete", 16, 16);

		/// <summary>
		/// InitializeComponent must run first because it creates the columns and image lists that
		/// the next steps size, label and fill. In the designer, the icons and localized texts are
		/// not loaded.
		/// </summary>
		public OneToNRelationCards()
		{
			InitializeComponent();

            // Fits the columns before any rows exist. Later calls come from resizing, docking,
            // loading and each reload.
            UpdateColumnsWidth();
            if (!DesignMode)
            {
                LoadIcons();
                LoadMessages();
            }

            // The base control raises these events from its toolbar. Dispose removes each of them
            // again.
            AddClicking += new CancelEventHandler(OneToNRelationCards_AddClicking);
			AddClicked += new EventHandler(OneToNRelationCards_AddClicked);
			OpenClicked += new EventHandler(OneToNRelationCards_OpenClicked);
			DeleteClicking += new CancelEventHandler(OneToNRelationCards_DeleteClicking);
			DeleteClicked += new EventHandler(OneToNRelationCards_DeleteClicked);
			SetAsFavouriteClicked += new EventHandler(OneToNRelationCards_SetAsFavouriteClicked);
        }


		/// <summary>
		/// Call this before any customer is set, because every service call and message box uses
		/// these two values.
		/// </summary>
		public void InitializeGeneralContextOfUsing(LoginView login, IWindowManager windowManagerOwner)
		{
			_login = login;
			_windowManagerOwner = windowManagerOwner;
		}

		/// <summary>
		/// When the customer differs from the current one, its cards are loaded at once. Passing
		/// null in that case empties the list.
		/// </summary>
		public void InitializeSpecificContextOfUsing(BasicB2CCustomer b2cCustomer, bool forceReadOnly)
		{
            // The list is reloaded only when a different customer instance is passed. Passing the
            // same instance again keeps the current list and selection, and updates the actions
            // only when the read-only flag changes.
            bool updateActions = _forceReadOnly != forceReadOnly;
			_forceReadOnly = forceReadOnly;
            if (!object.ReferenceEquals(_b2cCustomer, b2cCustomer))
            {
                _b2cCustomer = b2cCustomer;
                UpdateListViewItems();
            }
            else if (updateActions)
            {
                // The rights depend on the read-only flag, so they are queried again even though
                // the rows stay the same.
                UpdateActions();
            }
        }

		/// <summary>
		/// Lets the host turn every action off or back on, independently of the read-only flag set
		/// with the customer.
		/// </summary>
		public void UpdateActions(bool forceDisabledActions)
		{
			// The flag is stored on every call, but the rights are reloaded from the service only
			// when it changes.
			bool updateActions = _forceDisabledActions != forceDisabledActions;
			
			_forceDisabledActions = forceDisabledActions;

			if (updateActions)
			{
                UpdateActions();
            }
        }

        /// <summary>
        /// Number of cards from the last reload. The decrements made in the delete handler are
        /// replaced by the recount when that handler reloads the list at its end.
        /// </summary>
        public int CardsQuantity
        {
			get
			{
                return _cardsQuantity;
            }
        }

        public bool UseTouchScreenExtension
        {
            get
            {
                return _useTouchScreenExtension;
            }
            set
            {
                // Each call to LoadIcons adds the "0"/"1" keys to an image list again. Reloading
                // is therefore limited to actual changes of the value.
                if (this.UseTouchScreenExtension != value)
                {
                    _useTouchScreenExtension = value;
                    LoadIcons();
               }
            }
        }

        /// <summary>
        /// Image keys "0" and "1" match _cCardOK and _cCardKO, which are also the image indexes
        /// given to each row in UpdateListViewItems.
        /// </summary>
        private void LoadIcons()
        {
            // Each branch resizes its image list and makes it the list view's SmallImageList.
            // Touch mode therefore shows 32-pixel row icons and the normal mode shows 16-pixel
            // ones. Rows refer to images by index, so the OK image must be added before the KO
            // image.
            if (_useTouchScreenExtension)
            {
                // The designer sets both lists to 16x16, so the large list is resized here before
                // its 32-pixel images are added.
                this.largeImageList.ImageSize = new System.Drawing.Size(32, 32);
                this.largeImageList.Images.Add(_cCardOK.ToString(), _imgSuccess32);
                this.largeImageList.Images.Add(_cCardKO.ToString(), _imgDelete32);
                this.listViewSelection.SmallImageList = this.largeImageList;
            }
            else
            {
                this.smallImageList.ImageSize = new System.Drawing.Size(16, 16);
                this.smallImageList.Images.Add(_cCardOK.ToString(), _imgSuccess16);
                this.smallImageList.Images.Add(_cCardKO.ToString(), _imgDelete16);
                this.listViewSelection.SmallImageList = this.smallImageList;
            }
        }

        /// <summary>
        /// Replaces the designer's English captions with localized texts taken from the first seven
        /// LocalizationEnum entries.
        /// </summary>
        private void LoadMessages()
		{
            this.columnCardNumber.Text = FindMessage(LocalizationEnum.CardNumber);
            this.columnCreationDate.Text = FindMessage(LocalizationEnum.ModificationDate);
            this.columnDeliveryDate.Text = FindMessage(LocalizationEnum.DeliveryDate);
            this.columnEndValidityDate.Text = FindMessage(LocalizationEnum.EndValidityDate);
            this.columnBlockingDate.Text = FindMessage(LocalizationEnum.BlockingDate);
            this.columnBlockingReason.Text = FindMessage(LocalizationEnum.BlockingReason);
            this.columnContract.Text = FindMessage(LocalizationEnum.Contract);
        }

        /// <summary>
        /// Setting a column Width to -1 makes the ListView autosize it to its contents. The
        /// designer width is put back if the autosize comes out narrower. The space left over is
        /// split equally between the reason and contract columns. Example: client 783 with widths
        /// 160+70+70+70+70 gives (783-440)/2 = 171 each.
        /// </summary>
        private void UpdateColumnsWidth()
        {
            // The columns are null when this runs from OnResize during base construction, before
            // InitializeComponent has created them.
            if ((columnCreationDate != null) && (columnDeliveryDate != null) &&
				(columnEndValidityDate != null) && (columnBlockingDate != null) &&
				(columnCardNumber != null) &&
                (columnBlockingReason != null) && (columnContract != null))
            {
                // Each of the five fixed columns is autosized and then kept at least at the width
                // it had before this call. On later calls that floor is the width left by the
                // previous call, so these columns can grow to fit their contents but do not
                // shrink.
                int width = columnCardNumber.Width;
                columnCardNumber.Width = -1;
                if (columnCardNumber.Width < width)
                {
                    columnCardNumber.Width = width;
                }
                width = columnCreationDate.Width;
                columnCreationDate.Width = -1;
                if (columnCreationDate.Width < width)
                {
                    columnCreationDate.Width = width;
                }
                width = columnDeliveryDate.Width;
                columnDeliveryDate.Width = -1;
                if (columnDeliveryDate.Width < width)
                {
                    columnDeliveryDate.Width = width;
                }
                width = columnEndValidityDate.Width;
                columnEndValidityDate.Width = -1;
                if (columnEndValidityDate.Width < width)
                {
                    columnEndValidityDate.Width = width;
                }
                width = columnBlockingDate.Width;
                columnBlockingDate.Width = -1;
                if (columnBlockingDate.Width < width)
                {
                    columnBlockingDate.Width = width;
                }
                // Integer division drops an odd pixel. For example, 343 pixels left over gives 171
                // to each of the two columns.
                width = (listViewSelection.ClientSize.Width - columnCardNumber.Width - columnCreationDate.Width - columnDeliveryDate.Width - columnEndValidityDate.Width - columnBlockingDate.Width) / 2;
                columnBlockingReason.Width = width;
				columnContract.Width = width;
            }
        }

        /// <summary>
        /// Rebuilds the rows from the service, sets the favourite, restores the selection, and then
        /// refreshes the rights and the column widths. It is called when the customer changes,
        /// after the card dialog closes, and from the delete and favourite handlers.
        /// </summary>
        private void UpdateListViewItems()
        {
            // Row whose card has the same Id as the card selected before the reload. The match is
            // by Id, not by reference.
            ListViewItem listViewItemSelected = null;
            // The count is taken before Items.Clear so the selection rule below can tell whether
            // the list changed size.
            int itemsQuantityBefore = listViewSelection.Items.Count;

            // The quantity is recounted from the service on every refresh. This overrides the
            // decrements made in the delete handler.
            _cardsQuantity = 0;
            // The rows are ordered by the string keys built at the end of the loop, not by the
            // order the service returns them. The view's own Sorting is None, so this order is the
            // one shown.
            SortedList<string, ListViewItem> listViewItems = new SortedList<string,ListViewItem>();
            // Last card in the loop that has Favourite set. If several cards are flagged, the
            // later one wins.
            CardView favouriteCard = null;
            if(_b2cCustomer != null)
            {
                // Short view of the customer sent to the service. Each handler does the same
                // conversion before its own service call.
                ShortView customerDataShortView = BasicB2CCustomer.BasicB2CCustomerToShortView(_b2cCustomer);

                CardView[] cards = CardServiceManager.MyInstance.GetCards(_login, customerDataShortView);
                // A null array leaves the list empty and the count at zero.
                if (cards != null)
                {
                    string contractName;
                    string blockingReasonName;

                    Dictionary<string, ShortView> contracts = null;
                    Dictionary<string, ShortView> blockingReasons = null;

                    // A card with no contract or no blocking reason gets an empty cell in that
                    // column.
                    foreach (CardView card in cards)
                    {
                        // Carga del diccionario de contratos
                        if (!String.IsNullOrEmpty(card.ContractId))
                        {
                            // The contract dictionary is rebuilt from the list fetched for this
                            // card and replaces the previous one, so each card's contract name is
                            // looked up in its own list.
                            Dictionary<string, ShortView> localContracts = new Dictionary<string,ShortView>();
                            ShortView[] shortViewCards = CardServiceManager.MyInstance.GetListItem(_login, card,
                                CardDataListEnum.Contracts);
                            if (shortViewCards != null)
                            {
                                foreach (ShortView shortView in shortViewCards)
                                {
                                    // Assigning through the indexer keeps the last entry when ids
                                    // repeat, where Add would throw.
                                    localContracts[shortView.Id] = shortView;
                                }
                            }
                            contracts = localContracts;
                        }

                        // Carga del diccionario de razones de bloqueo
						if (!String.IsNullOrEmpty(card.BlockingReasonId))
						{
                            // Blocking reasons are fetched once, from the first blocked card, and
                            // then reused for every later card.
                            if (blockingReasons == null)
                            {
								Dictionary<string, ShortView> localBlockingReasons = new Dictionary<string, ShortView>();
                                ShortView[] shortViewCards = CardServiceManager.MyInstance.GetListItem(_login, card,
                                    CardDataListEnum.BlockingReasons);
                                if (shortViewCards != null)
                                {
                                    foreach (ShortView shortView in shortViewCards)
                                    {
                                        localBlockingReasons[shortView.Id] = shortView;
                                    }
                                }
								blockingReasons = localBlockingReasons;
                            }
                        }

						// Both names are reset for each card, so a name from an earlier card is
						// never carried over.
						blockingReasonName = string.Empty;
						// The null check on the id comes first. Without it, blockingReasons can
						// still be null when ContainsKey runs, because it is only filled once a
						// blocked card has been seen.
						if( !String.IsNullOrEmpty(card.BlockingReasonId) && blockingReasons.ContainsKey(card.BlockingReasonId) )
						{
							blockingReasonName = blockingReasons[card.BlockingReasonId].StringRepresentation;
						}				

						contractName = string.Empty;
						if( !String.IsNullOrEmpty(card.ContractId) && contracts.ContainsKey(card.ContractId) )
						{
							contractName = contracts[card.ContractId].StringRepresentation;
						}							

                        // The cell order matches the designer's column order. The blocking date is
                        // filled only for blocked cards, and the image index is the status code.
                        ListViewItem item = new ListViewItem(new string[] { 
                            card.StringRepresentation, 
                            card.CreationDate.ToString(),
                            card.DeliveryDate.ToShortDateString(), 
                            card.ValidityEndDate.ToShortDateString(), 
                            (!String.IsNullOrEmpty(card.BlockingReasonId) ? card.BlockingDate.ToString() : string.Empty),
						    blockingReasonName,
						    contractName }, 
                            String.IsNullOrEmpty(card.BlockingReasonId) ? (int) _cCardOK : (int)_cCardKO);
                        // The Tag keeps the CardView so that the selection and delete code can get
                        // the card back from a row.
                        item.Tag = card;
                        if ((_selectedCard != null) && (_selectedCard.Id == card.Id))
                        {
                            listViewItemSelected = item;
                        }
                        // Counts every card returned, both valid and blocked.
                        _cardsQuantity += 1;
                        if (card.Favourite)
                        {
                            favouriteCard = card;
                        }
                        // The sort key is the status prefix ("0" valid, "1" blocked), then the
                        // ticks left before DateTime.MaxValue, then the id. A newer creation date
                        // leaves fewer ticks and sorts earlier, so newer cards come first.
                        // SortedList.Add throws on a duplicate key, so two cards sharing status,
                        // creation date and id would fail here.
                        listViewItems.Add(
                            ((String.IsNullOrEmpty(card.BlockingReasonId) ? _cCardOK.ToString() : _cCardKO.ToString())) + // First valid cards, after not
                            ((DateTime.MaxValue - card.CreationDate).Ticks.ToString()) + // Second newest cards
                            card.Id, // If date identical, order by id
                            item);
                    }
                }
            }
            // The old rows are cleared only after all service calls have finished, so an exception
            // in those calls leaves the previous rows in place.
            listViewSelection.Items.Clear();

            if (listViewItems.Count > 0)
            {
                // The values come out in key order. For example, with a valid card and a newer
                // blocked card, the valid card is row 0, because "0..." sorts before "1..."
                // whatever the dates.
                ListViewItem[] newListViewItems = new ListViewItem[listViewItems.Count];
                listViewItems.Values.CopyTo(newListViewItems, 0);

                listViewSelection.Items.AddRange(newListViewItems);
            }
            // Passes the favourite card, or null when none is flagged, to the base control.
            FavouriteObject = favouriteCard;

            // If the item count changed (after an add, a delete or a new customer), the first row
            // is selected. Otherwise the previously selected card is selected again, matched by
            // Id. If it is gone, the first row is selected.
            if (listViewSelection.Items.Count > 0)
            {
                // Items.Clear has removed the old selection, so a row is always selected here when
                // there are rows. Example: after a delete, 3 rows become 2, so row 0 is selected
                // even if the previously selected card is still in the list.
                if (itemsQuantityBefore != listViewSelection.Items.Count)
                {
                    listViewSelection.SelectedIndices.Add(0);
                }
                else
                {
                    if ((listViewItemSelected != null) &&
                        listViewSelection.Items.Contains(listViewItemSelected))
                    {
                        listViewSelection.SelectedIndices.Add(listViewSelection.Items.IndexOf(listViewItemSelected));
                    }
                    else
                    {
                        listViewSelection.SelectedIndices.Add(0);
                    }
                }
            }

            // The rights are refreshed after the selection is set, because they depend on
            // _selectedCard. The widths are refitted because autosizing depends on the new cell
            // texts.
            UpdateActions();
			UpdateColumnsWidth();
        }

        /// <summary>
        /// Asks the service for each action against the current customer and _selectedCard. For Add
        /// and Open the card may be null, while Favourite and Delete also require a selected card.
        /// Up to three rights are fetched on each call.
        /// </summary>
        internal void UpdateActions()
		{
			ShortView customerDataShortView = BasicB2CCustomer.BasicB2CCustomerToShortView(_b2cCustomer);

            ValidationView right = null;
            // Example: with _forceReadOnly true, no right is queried and all four actions end up
            // false.
            bool allowAdd = !_forceReadOnly && !_forceDisabledActions;
            if (allowAdd)
            {
                right = CardServiceManager.MyInstance.GetCardRight(_login, customerDataShortView, _selectedCard, CardFunctionEnum.ActionAdd);
                // A null right means the service gave no verdict, and the action is allowed.
                allowAdd = ((right == null) || right.Value);
            }

			bool allowOpen = !_forceReadOnly && !_forceDisabledActions;
			if (allowOpen)
			{
				right = CardServiceManager.MyInstance.GetCardRight(_login, customerDataShortView, _selectedCard, CardFunctionEnum.ActionGetProperties);
				allowOpen = ((right == null) || right.Value);
			}

            // This reuses the last right that was fetched, normally the ActionGetProperties
            // result, or the ActionAdd result if that was the only one fetched. Favourite has no
            // right of its own.
            bool allowSetAsFavourite = !_forceReadOnly && !_forceDisabledActions && ((right == null) || right.Value) &&
                (_selectedCard != null);

			bool allowDelete = !_forceReadOnly && !_forceDisabledActions && (_selectedCard != null);
			if (allowDelete)
			{
				right = CardServiceManager.MyInstance.GetCardRight(_login, customerDataShortView, _selectedCard, CardFunctionEnum.ActionDelete);
				allowDelete = (_selectedCard != null) && ((right == null) || right.Value);
			}

            // Each Allow* property is assigned only when its value changes, so the base control is
            // not touched on every selection change.
            if (AllowAdd != allowAdd)
            {
                AllowAdd = allowAdd;
            }
			if (AllowOpen != allowOpen)
			{
                AllowOpen = allowOpen;
            }
            if (AllowSetAsFavourite != allowSetAsFavourite)
            {
                AllowSetAsFavourite = allowSetAsFavourite;
            }
			if (AllowDelete != allowDelete)
			{
                AllowDelete = allowDelete;
            }
        }


        /// <summary>
        /// Message boxes go to the window manager of the SecondaryWindowForm that hosts this
        /// control when there is one. Otherwise they go to the manager given in
        /// InitializeGeneralContextOfUsing.
        /// </summary>
        private IWindowManager GetWindowManagerToUse()
        {
            IWindowManager windowManager = _windowManagerOwner;

            Form frame = FindForm();

            if (frame is SecondaryWindowForm)
            {
                windowManager = ((SecondaryWindowForm)frame).Manager;
            }
            return windowManager;
        }

        /// <summary>
        /// Flushes pending customer edits, either through the property sheet, which saves the whole
        /// hierarchy, or directly on the customer object.
        /// </summary>
        private void SaveB2CCustomer()
        {
            // This is a direct cast, so the hosting form must be a PropertySheetForm or null. Any
            // other Form type throws InvalidCastException.
            PropertySheetForm frame = (PropertySheetForm)FindForm();
            if (frame != null)
            {
                frame.SaveStorableObjects(SaveOption.Hierarchically);
            }
            else
            {
                // Cuando estamos en la lista de visitantes, no hay frame, por tanto se debe grabar manualmente el objeto
				if (_b2cCustomer != null)
				{
					_b2cCustomer.Save();
                }
            }
        }

        /// <summary>
        /// Opens the modal card editor for a new or an existing card and writes the result back
        /// through the service. In creation mode, UpdateCard is always called on OK, even when
        /// nothing was edited. A null card only shows a warning and returns without reloading the
        /// list.
        /// </summary>
        private void ShowControlCard(CardView card, bool fromCreation)
        {
            Cursor memoryCursor = this.Cursor;

            if (card == null)
            {
                this.Cursor = Cursors.Default;
                Torvozo.Application.HelperClass.ShowWarningMessageBox(GetWindowManagerToUse(), FindMessage(LocalizationEnum.NullCardIsNotAllowed), string.Empty);
                this.Cursor = memoryCursor;
                return;
            }

            this.Cursor = Cursors.WaitCursor;

            // The manager from HelperClass gets its title, header and validation layout set here,
            // before the form is built from it.
            SecondaryWindowManager secondaryWindowManager = HelperClass.B2CCustomerSecondaryWindowManager;

			if (_b2cCustomer != null)
			{
				secondaryWindowManager.TitleText = _b2cCustomer.ToString();
			}
            // Example: for an existing card the header is the CardUpdate text, a colon, a space
            // and the card's StringRepresentation. The creation header has no card text, because
            // the concatenation belongs only to the second branch.
            secondaryWindowManager.ControlHeader = (fromCreation
                ? FindMessage(LocalizationEnum.CardCreation)
                : FindMessage(LocalizationEnum.CardUpdate) +
                    LocalizedText.Colon + " " + card.StringRepresentation);

            secondaryWindowManager.ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.Top | SecondaryWindowForm.ValidationLayoutEnum.Bottom |
                SecondaryWindowForm.ValidationLayoutEnum.Left | SecondaryWindowForm.ValidationLayoutEnum.Right;

            using (SecondaryWindowForm secondaryWindowForm = new SecondaryWindowForm(secondaryWindowManager))
            {
                secondaryWindowForm.Size = new System.Drawing.Size(400, 330);

                using (ControlCard controlCard = new ControlCard())
                {
                    // The control receives the customer and the card to fill its fields.
                    // GetNewCardProperties later returns the edited values as a separate CardView.
                    controlCard.InitializeProperties(_windowManagerOwner, _login, _b2cCustomer, card, fromCreation);

                    secondaryWindowForm.UserControl = controlCard;

                    Form formMaster = FindForm();
                    if (formMaster != null)
                    {
                        // Setting the owner keeps the dialog above the hosting form. With no
                        // hosting form, the dialog has no owner.
                        secondaryWindowForm.Owner = formMaster;
                    }
                    secondaryWindowForm.CreateControl();

                    ShortView customerDataShortView = BasicB2CCustomer.BasicB2CCustomerToShortView(_b2cCustomer);

                    bool validates = false;
                    // The dialog is shown again only when UpdateCard rejects the data. Block and
                    // unblock failures are reported but do not reopen it.
                    while (!validates)
                    {
                        validates = true;
                        this.Cursor = Cursors.Default;
                        // Cancel leaves validates true, so the loop ends and no service call is
                        // made.
                        if (secondaryWindowForm.ShowDialog(formMaster) == DialogResult.OK)
                        {
                            this.Cursor = Cursors.WaitCursor;
                            // DoEvents lets the closed dialog and the wait cursor repaint before
                            // the service calls start.
                            System.Windows.Forms.Application.DoEvents();

                            // A null result sends nothing to the service, because all three flags
                            // stay false.
                            CardView newCard = controlCard.GetNewCardProperties();

                            bool isBlockingAdded = false;
                            bool isBlockingDeleted = false;
                            bool hasToUpdateCard = false;

                            // Comprobar si hay que hacer un update en la tarjeta
                            if (newCard != null)
                            {
                                // The fields are copied onto the original card so that UpdateCard,
                                // BlockCard and UnblockCard all receive the edited values. After a
                                // cancel or a retry, the card therefore already holds the edits.
                                hasToUpdateCard = fromCreation ||
                                    card.ContractTypeId != newCard.ContractTypeId || 
                                    card.ContractId != newCard.ContractId || 
                                    card.DeliveryDate != newCard.DeliveryDate || 
                                    card.ValidityEndDate != newCard.ValidityEndDate;

                                card.ContractTypeId = newCard.ContractTypeId;
                                card.ContractId = newCard.ContractId;
                                card.DeliveryDate = newCard.DeliveryDate;
                                card.ValidityEndDate = newCard.ValidityEndDate;

								// Verificar si hay cambios en el bloqueo
                                if (String.IsNullOrEmpty(card.BlockingReasonId) && !String.IsNullOrEmpty(newCard.BlockingReasonId))
                                {
                                    isBlockingAdded = true;
                                }
                                else
                                {
                                    if (!String.IsNullOrEmpty(card.BlockingReasonId) && String.IsNullOrEmpty(newCard.BlockingReasonId))
                                    {
                                        isBlockingDeleted = true;
                                    }
                                }

                                // A change of reason or date between two blocked states counts as
                                // an update, but is neither a block nor an unblock.
                                hasToUpdateCard = hasToUpdateCard || isBlockingAdded || isBlockingDeleted ||
                                    card.BlockingReasonId != newCard.BlockingReasonId || card.BlockingDate != newCard.BlockingDate;

                                card.BlockingDate = newCard.BlockingDate;
                                card.BlockingReasonId = newCard.BlockingReasonId;
							}

                            ValidationView validationView = null;
                            if (hasToUpdateCard)
                            {
                                // CardHasToBeIssued comes from the dialog and is passed along with
                                // the update.
                                validationView = CardServiceManager.MyInstance.UpdateCard(_login, customerDataShortView, card, controlCard.CardHasToBeIssued());
								if ((validationView != null) && (!validationView.Value))
                                {
                                    this.Cursor = Cursors.Default;
                                    Torvozo.Application.HelperClass.ShowValidationViewMessage(GetWindowManagerToUse(), validationView);
                                    this.Cursor = Cursors.WaitCursor;
                                    // Only this rejection reopens the dialog. The block or unblock
                                    // below still runs in the same pass, even after a rejected
                                    // update.
                                    validates = false;
                                }
                            }

							// Blocking asks whether access control is locked as well. Unblocking
							// always passes true.
							if (isBlockingAdded == true)
							{
                                this.Cursor = Cursors.Default;
                                StandardMessageBoxButtons messageBoxButton = Torvozo.Application.HelperClass.ShowQuestionMessageBox(GetWindowManagerToUse(),
                                    FindMessage(LocalizationEnum.BlockAccessControl), string.Empty);
                                bool lockAccessControl = (messageBoxButton == StandardMessageBoxButtons.Yes);
                                this.Cursor = Cursors.WaitCursor;
                                // The card already carries the new reason and date from the copy
                                // above.
                                validationView = CardServiceManager.MyInstance.BlockCard(_login, customerDataShortView, card, lockAccessControl);
							    if ((validationView != null) && (!validationView.Value))
							    {
								    this.Cursor = Cursors.Default;
								    Torvozo.Application.HelperClass.ShowValidationViewMessage(GetWindowManagerToUse(), validationView);
								    this.Cursor = Cursors.WaitCursor;
							    }
						    }
                            else
                            {
                                if (isBlockingDeleted == true)
                                {
                                    validationView = CardServiceManager.MyInstance.UnblockCard(_login, customerDataShortView, card, true);
			                        if ((validationView != null) && (!validationView.Value))
			                        {
				                        this.Cursor = Cursors.Default;
				                        Torvozo.Application.HelperClass.ShowValidationViewMessage(GetWindowManagerToUse(), validationView);
				                        this.Cursor = Cursors.WaitCursor;
			                        }
                                }
                            }
                        }
                    }
                }
                secondaryWindowForm.Dispose();
            }
            // The list is always reloaded after the dialog closes, even on cancel, because the
            // card object may have been changed already.
            UpdateListViewItems();

            this.Cursor = memoryCursor;
        }


        #region Eventos sobre cards
        /// <summary>
        /// Edits the selected card in the card dialog. Nothing happens when no card is selected.
        /// </summary>
        private void OneToNRelationCards_OpenClicked(object sender, EventArgs e)
        {
            if (_selectedCard == null)
            {
				return;
            }
            Cursor memoryCursor = Cursor;
            this.Cursor = Cursors.WaitCursor;

			// Pending customer edits are saved before the card dialog opens. This does not happen
			// in read-only mode.
			if (!_forceReadOnly)
			{
				SaveB2CCustomer();
			}

            ShowControlCard(_selectedCard, false);
            this.Cursor = memoryCursor;
        }

        /// <summary>
        /// Saves the customer and checks the add right before the base control goes on to
        /// AddClicked. Setting e.Cancel stops the add.
        /// </summary>
        private void OneToNRelationCards_AddClicking(object sender, CancelEventArgs e)
        {
            Cursor memoryCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            // The customer is saved before the right check and before creation, so CreateCard
            // works with a stored customer.
            SaveB2CCustomer();
			ValidationView right = CardServiceManager.MyInstance.GetCardRight(_login, 
                BasicB2CCustomer.BasicB2CCustomerToShortView(_b2cCustomer), _selectedCard, CardFunctionEnum.ActionAdd);
			// Unlike UpdateActions, a rejected right is shown to the user here with the service's
			// message. A null right lets the add go ahead.
			if ((right != null) && (!right.Value))
            {
                this.Cursor = Cursors.Default;
                Torvozo.Application.HelperClass.ShowValidationViewMessage(GetWindowManagerToUse(), right);
                this.Cursor = Cursors.WaitCursor;
                e.Cancel = true;
            }
            this.Cursor = memoryCursor;
        }

        private void OneToNRelationCards_AddClicked(object sender, EventArgs e)
        {
            Cursor memoryCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            // The service builds the new card, and ShowControlCard opens it in creation mode. A
            // null result only shows the NullCardIsNotAllowed warning.
            CardView card = CardServiceManager.MyInstance.CreateCard(_login, BasicB2CCustomer.BasicB2CCustomerToShortView(_b2cCustomer));
            ShowControlCard(card, true);

            this.Cursor = memoryCursor;
        }

        /// <summary>
        /// Asks for confirmation, choosing the message from the selection count and the status of
        /// the selected card. Any answer other than Yes, or no selection at all, cancels the
        /// delete.
        /// </summary>
        private void OneToNRelationCards_DeleteClicking(object sender, CancelEventArgs e)
        {
            Cursor memoryCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            // The customer is saved before the question is asked, whatever the answer turns out to
            // be.
            SaveB2CCustomer();
            this.Cursor = Cursors.Default;
            if (_selectedCard != null)
            {
                string message = String.Empty;
                // A single valid card gets its own stronger confirmation message. A blocked card,
                // or several selected cards, gets a different message.
                if (listViewSelection.SelectedItems.Count == 1)
                {
                    if (String.IsNullOrEmpty(_selectedCard.BlockingReasonId))
                    {
                        message = FindMessage(LocalizationEnum.ConfirmDeleteOneValidCard);
                    }
                    else
                    {
                        message = FindMessage(LocalizationEnum.ConfirmDeleteOneCard);
                    }
                }
                else
                {
                    message = FindMessage(LocalizationEnum.ConfirmDeleteSeveralCards);
                }
                StandardMessageBoxButtons messageBoxButton = Torvozo.Application.HelperClass.ShowQuestionMessageBox(GetWindowManagerToUse(), message, 
                    string.Empty);
                this.Cursor = Cursors.WaitCursor;
                if (messageBoxButton != StandardMessageBoxButtons.Yes)
				{
                    e.Cancel = true;
                }
            }
            else
            {
                e.Cancel = true;
            }
            this.Cursor = memoryCursor;
        }

        /// <summary>
        /// Deletes the rows confirmed in DeleteClicking and then reloads the list. Nothing happens
        /// when no card is selected.
        /// </summary>
        private void OneToNRelationCards_DeleteClicked(object sender, EventArgs e)
        {
            if (_selectedCard == null)
			{
				return;
            }
            Cursor memoryCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            ShortView customerDataShortView = BasicB2CCustomer.BasicB2CCustomerToShortView(_b2cCustomer);
            // Every selected row is deleted, not just _selectedCard. A failure on one card is
            // shown and the loop continues with the rest.
            foreach (ListViewItem selectedItem in listViewSelection.SelectedItems)
            {
                // The Tag holds the CardView set in UpdateListViewItems.
                CardView card = (CardView)selectedItem.Tag;
                ValidationView validationView = CardServiceManager.MyInstance.DeleteCard(_login, customerDataShortView, card);
                if ((validationView != null) && (!validationView.Value))
                {
                    this.Cursor = Cursors.Default;
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(GetWindowManagerToUse(), validationView);
                    this.Cursor = Cursors.WaitCursor;
                }
                else
                {
                    _cardsQuantity -= 1;
                }
            }
            // The reload recounts _cardsQuantity and selects row 0 when the count changed.
            UpdateListViewItems();
            this.Cursor = memoryCursor;
        }

        /// <summary>
        /// Toggles the Favourite flag of the selected card and saves it with UpdateCard, passing
        /// false as the last argument. On success the list reloads, which sets FavouriteObject from
        /// the flags returned by GetCards. On rejection the list is not reloaded, and the local
        /// card object keeps the toggled flag.
        /// </summary>
        private void OneToNRelationCards_SetAsFavouriteClicked(object sender, EventArgs e)
        {
            Cursor memoryCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            SaveB2CCustomer();
            if (_selectedCard != null)
            {
				// Se cambia la propiedad 'Favourite' por el contenido contrario
				_selectedCard.Favourite = !_selectedCard.Favourite;
                ValidationView validationView = CardServiceManager.MyInstance.UpdateCard(_login, 
                    BasicB2CCustomer.BasicB2CCustomerToShortView(_b2cCustomer), _selectedCard, false);
			    if ((validationView != null) && (!validationView.Value))
			    {
				    this.Cursor = Cursors.Default;
				    Torvozo.Application.HelperClass.ShowValidationViewMessage(GetWindowManagerToUse(), validationView);
				    this.Cursor = Cursors.WaitCursor;
			    }
                else
                {
                    UpdateListViewItems();
                }
            }
            this.Cursor = memoryCursor;
        }

        #endregion

        #region Eventos del control

        /// <summary>
        /// _selectedCard is reset first, so an empty selection leaves it null and UpdateActions
        /// disables the card-bound actions.
        /// </summary>
        private void listViewSelection_SelectedIndexChanged(object sender, EventArgs e)
        {
            _selectedCard = null;
            if (listViewSelection.SelectedItems.Count > 0)
            {
                // The first selected item becomes the card that all actions use, also when several
                // rows are selected.
                listViewSelection.FocusedItem = listViewSelection.SelectedItems[0];
                _selectedCard = (CardView) listViewSelection.SelectedItems[0].Tag;
            }
            UpdateActions();
        }

        /// <summary>
        /// Keeps the reason and contract columns filling the remaining width as the control is
        /// resized.
        /// </summary>
        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            UpdateColumnsWidth();
        }

        /// <summary>
        /// Docking changes the client width, so the columns are refitted in the same way as on
        /// resize.
        /// </summary>
        protected override void OnDockChanged(EventArgs e)
        {
            base.OnDockChanged(e);
            UpdateColumnsWidth();
        }

        /// <summary>
        /// Refits once more when the control loads, after the host has set its final size.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            UpdateColumnsWidth();
        }

        /// <summary>
        /// Unhooks the six handlers and releases the four bitmaps before the components container.
        /// That container owns the two image lists, which are created with it in
        /// InitializeComponent.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                AddClicking -= new CancelEventHandler(OneToNRelationCards_AddClicking);
                AddClicked -= new EventHandler(OneToNRelationCards_AddClicked);
                OpenClicked -= new EventHandler(OneToNRelationCards_OpenClicked);
                DeleteClicking -= new CancelEventHandler(OneToNRelationCards_DeleteClicking);
                DeleteClicked -= new EventHandler(OneToNRelationCards_DeleteClicked);
                SetAsFavouriteClicked -= new EventHandler(OneToNRelationCards_SetAsFavouriteClicked);

                if (_imgDelete16 != null)
                {
                    _imgDelete16.Dispose();
                    _imgDelete16 = null;
                }
                if (_imgDelete32 != null)
                {
                    _imgDelete32.Dispose();
                    _imgDelete32 = null;
                }
                if (_imgSuccess16 != null)
                {
                    _imgSuccess16.Dispose();
                    _imgSuccess16 = null;
                }
                if (_imgSuccess32 != null)
                {
                    _imgSuccess32.Dispose();
                    _imgSuccess32 = null;
                }

                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion

        #region Componentes generados por el diseñador

        private System.Windows.Forms.ColumnHeader columnCardNumber;
        private System.Windows.Forms.ColumnHeader columnCreationDate;
        private System.Windows.Forms.ColumnHeader columnDeliveryDate;
        private System.Windows.Forms.ColumnHeader columnEndValidityDate;
        private System.Windows.Forms.ColumnHeader columnBlockingDate;
        private System.Windows.Forms.ColumnHeader columnBlockingReason;
        private System.Windows.Forms.ColumnHeader columnContract;
        private System.Windows.Forms.ImageList smallImageList;
        private System.Windows.Forms.ImageList largeImageList;

        /// <summary> 
        /// Variable del diseñador necesaria.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary> 
        /// Método necesario para admitir el Diseñador. No se puede modificar
        /// el contenido del método con el editor de código.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.columnCardNumber = new System.Windows.Forms.ColumnHeader();
            this.columnCreationDate = new System.Windows.Forms.ColumnHeader();
            this.columnDeliveryDate = new System.Windows.Forms.ColumnHeader();
            this.columnEndValidityDate = new System.Windows.Forms.ColumnHeader();
            this.columnBlockingDate = new System.Windows.Forms.ColumnHeader();
            this.columnBlockingReason = new System.Windows.Forms.ColumnHeader();
            this.columnContract = new System.Windows.Forms.ColumnHeader();
            this.smallImageList = new System.Windows.Forms.ImageList(this.components);
            this.largeImageList = new System.Windows.Forms.ImageList(this.components);
            this.SuspendLayout();
            // 
            // listViewSelection
            // 
            this.listViewSelection.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnCardNumber,
            this.columnCreationDate,
	        this.columnDeliveryDate,
			this.columnEndValidityDate,
			this.columnBlockingDate,
            this.columnBlockingReason,
            this.columnContract});
            this.listViewSelection.ShowGroups = false;
            this.listViewSelection.ShowItemToolTips = true;
            this.listViewSelection.Size = new System.Drawing.Size(783, 144);
            this.listViewSelection.Sorting = System.Windows.Forms.SortOrder.None;
            this.listViewSelection.SelectedIndexChanged += new System.EventHandler(this.listViewSelection_SelectedIndexChanged);
            // 
            // columnCardNumber
            // 
            this.columnCardNumber.Text = "Card Number";
            this.columnCardNumber.Width = 160;
            // 
            // columnCreationDate
            // 
            this.columnCreationDate.Text = "Creation";
            this.columnCreationDate.Width = 70;
            // 
            // columnDeliveryDate
            // 
            this.columnDeliveryDate.Text = "Delivery";
            this.columnDeliveryDate.Width = 70;
			// 
			// columnEndValidityDate
			// 
			this.columnEndValidityDate.Text = "End Validity";
			this.columnEndValidityDate.Width = 70;
			// 
			// columnBlockingDate
			// 
			this.columnBlockingDate.Text = "Blocking";
			this.columnBlockingDate.Width = 70;
			// 
			// columnBlockingReason
			// 
			this.columnBlockingReason.Text = "Blocking Reason";
			this.columnBlockingReason.Width = 160;
			// 
			// columnContract
			// 
			this.columnContract.Text = "Contract";
			this.columnContract.Width = 160;
            // 
            // smallImageList
            // 
            this.smallImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.smallImageList.ImageSize = new System.Drawing.Size(16, 16);
            this.smallImageList.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // largeImageList
            // 
            this.largeImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.largeImageList.ImageSize = new System.Drawing.Size(16, 16);
            this.largeImageList.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // OneToNRelationCards
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Name = "OneToNRelationCards";
            this.SelectedObjects = new object[0];
            this.Size = new System.Drawing.Size(810, 144);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
	}
}

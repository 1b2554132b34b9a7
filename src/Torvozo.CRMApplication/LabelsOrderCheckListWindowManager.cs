namespace Torvozo.CRMApplication
{
	using System.Drawing;
	using System.Windows.Forms;

	using TorvoZo.Windows.Forms;

	using Torvozo.Application;
	using Torvozo.CRMServices;
	using Torvozo.Internationalization;
	using Torvozo.PresentationLayer;
	using Torvozo.Services;

	///<summary>
	/// The <see cref="Torvozo.PresentationLayer.CheckListWindowManager"/> that presents all possible document types for labels.
	/// </summary> 
	public class LabelsOrderCheckListWindowManager : Torvozo.PresentationLayer.CheckListWindowManager
	{
		#region Data Members

		/// <summary>
		/// The <see cref="Icon"/> that is used as the default icon for any other small icon for this instance (synonym for property <see cref="WindowManager.TitleIcon"/>).
		/// </summary>
		private Icon _defaultIcon = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Objects.LetterLabel", 32, 32);

		/// <summary>
		/// The <see cref="Image"/> that is used as a default image.
		/// </summary>
		private Image _defaultImage = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Objects.LetterLabel", 32, 32);

		#endregion


		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="LabelsOrderCheckListWindowManager"/> class.
		/// </summary>
		public LabelsOrderCheckListWindowManager() : base()
		{
			// Dialog that lets the user pick which of the five letter, mail and label kinds to
			// produce. Without a touch-screen right from the service, the touch extension stays
			// on; only an explicit false turns it off.
			ValidationView TouchScreenRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();

			// A null result counts as allowed.
			this.UseTouchScreenExtension = ((TouchScreenRight == null) || (TouchScreenRight.Value));

			this.Size = PresentationLayerHelper.cSecondaryWindowSmallSize;

			this.TitleIcon = this._defaultIcon;

			// If the localized title or definition is null or empty, the base class's value is
			// kept.
			string tempTitle = FindMessage(LocalizationEnum.ChoiceCheckListTitle);
			if (!string.IsNullOrEmpty(tempTitle))
			{
				this.TitleText = tempTitle;
			}

			this.ControlHeader = string.Empty;

			string tempDefinition = FindMessage(LocalizationEnum.ChoiceCheckListDefinitionText);
			if (!string.IsNullOrEmpty(tempDefinition))
			{
				this.DefinitionText = tempDefinition;
			}

			this.DefinitionImage = this._defaultImage;

			// The order of the entries sets the order of the choices shown. The related objects
			// are LetterLabelProducible values, which
			// LabelsOrderObjectPadWindowManager.FinishProcess tests for.
			this.AvailableItems = new OneToNRelationStruct[]
								  {
									  new OneToNRelationStruct(LetterLabelProducible.DeliveryLetter, FindMessage(LocalizationEnum.Choice_DeliveryLetter)),
									  new OneToNRelationStruct(LetterLabelProducible.DeliveryMail, FindMessage(LocalizationEnum.Choice_DeliveryMail)), 
									  new OneToNRelationStruct(LetterLabelProducible.NoConformityLetter, FindMessage(LocalizationEnum.Choice_NoConformityLetter)),
									  new OneToNRelationStruct(LetterLabelProducible.NoConformityMail, FindMessage(LocalizationEnum.Choice_NoConformityMail)), 
									  new OneToNRelationStruct(LetterLabelProducible.Labels, FindMessage(LocalizationEnum.Choice_Labels))
								  };
		}

		#endregion


		#region Methods - Public

		///<summary>
		///Releases the unmanaged resources used by this object and optionally releases the managed
		///resources.
		///</summary>
		///
		///<param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
		protected override void Dispose(bool disposing)
		{
			// The icon and image are created per instance, so this instance releases them here.
			if (disposing)
			{
				this._defaultIcon.Dispose();
				this._defaultImage.Dispose();
			}
			base.Dispose(disposing);
		}


		#endregion


		#region Methods - Private

		/// <summary>
		/// Determines the localized message that corresponds to the specified localization number.
		/// </summary>
		/// <param name="localizationNumber">
		/// The localization number that specifies the message to be taken from the localization domain.
		/// </param>
		/// <returns>
		/// The localized message determined by the localization number.
		/// </returns>
		private static string FindMessage(LocalizationEnum localizationNumber)
		{
			// Looks up messages in domain 22, which is separate from the helper class's domain 4.
			return Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}
		#endregion

		#region Enumerations
		/// <summary>
		/// The enumeration of the messages to be taken from the localization domain.
		/// </summary>
		private enum LocalizationEnum
		{
			/// <summary>
			/// Message ids within domain 22. The numbering here does not follow the order of the
			/// list shown in the dialog.
			/// </summary>
			ChoiceCheckListTitle = 0,
			ChoiceCheckListDefinitionText = 1,
			Choice_DeliveryLetter = 2,
			Choice_NoConformityLetter = 3,
			Choice_DeliveryMail = 4,
			Choice_NoConformityMail = 5,
			Choice_Labels = 6,
		}
		#endregion

		#region Constants

		/// <summary>
		/// The number of the localization domain the messages are to be taken from.
		/// </summary>
		private const int _cLocalizationDomain = 22;

		#endregion
	}
}

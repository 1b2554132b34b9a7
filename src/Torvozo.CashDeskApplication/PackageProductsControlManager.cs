/*
 * Adapts the base products control so it shows a main operation's package products together with
 * their mandatory, recommended and optional products. The constructor passes the package
 * dictionaries to the base class, leaves the other product slots null, and relabels the "amount
 * with" line. Four text overrides copy the base formatting once and then always return empty text,
 * blanking those rows. Each additional-product window it opens is a PackageProductWindowManager.
 * The window is announced through OnSecondaryWindowRequired and kept in a list so Dispose can
 * release every window created.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.Services;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using CustomText = Torvozo.PresentationLayer.CustomText;

namespace Torvozo.CashDeskApplication
{
    internal class PackageProductsControlManager : BasicProductsControlManager
    {
        private const int _cLocalizationDomain = 4;

        private enum LocalizationEnum
        {
            /// <summary>
            /// Pinned to 2 so the cast in FindMessage reads message number 2 of domain 4.
            /// </summary>
            WithAdditionalProductsAmount = 2,
        }

        private ProductOperationView _mainProductOperation;
        /// <summary>
        /// Every window manager created by ShowAdditionalProductWindowManager, kept so Dispose can
        /// release each one; null until the first window is shown.
        /// </summary>
        private List<ISecondaryWindowManager> _createdWindowManagers;
        private CustomText _labelAmountWithoutCT;
        private CustomText _valueAmountWithoutCT;
        private CustomText _labelAdditionalProductsAmountCT;
        private CustomText _valueAdditionalProductsAmountCT;

        private static String FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int) localizationNumber);
        }

        public PackageProductsControlManager(WindowManager windowManagerOwner, Context context, ProductOperationView mainProductOperation, bool useExtendedProductOperationAdding,
                                             Dictionary<String, ProductOperationView> packageProducts, Dictionary<ProductOperationView, ProductOperationView[]> packageMandatoryProducts,
                                             Dictionary<ProductOperationView, ProductOperationView[]> packageRecommendedProducts, Dictionary<ProductOperationView, ProductOperationView[]> packageOptionalProducts)
            : base(windowManagerOwner, context, mainProductOperation, useExtendedProductOperationAdding, null, packageProducts, null,
                   packageMandatoryProducts, packageRecommendedProducts, packageOptionalProducts, true)
        {
            this._mainProductOperation = mainProductOperation;
            // The localized text is followed by the shared colon string.
            this.LabelAmountWith.Text = PackageProductsControlManager.FindMessage(LocalizationEnum.WithAdditionalProductsAmount) + LocalizedText.Colon;
        }

        /// <summary>
        /// On first access the base label's font, text and color are copied into a separate
        /// CustomText. Its text is then cleared on every get, so the row keeps the base formatting
        /// but always displays nothing. Later changes to the base label's font or color are not
        /// picked up. The three overrides below follow the same pattern.
        /// </summary>
        public override CustomText LabelAmountWithout
        {
            get
            {
                if (_labelAmountWithoutCT == null)
                {
                    _labelAmountWithoutCT = new CustomText(base.LabelAmountWithout.Font, base.LabelAmountWithout.Text, base.LabelAmountWithout.Color);
                }

                if (!String.IsNullOrEmpty(_labelAmountWithoutCT.Text))
                {
                    _labelAmountWithoutCT.Text = String.Empty;
                }

                return _labelAmountWithoutCT;
            }
        }

        public override CustomText ValueAmountWithout
        {
            get
            {
                if (_valueAmountWithoutCT == null)
                {
                    _valueAmountWithoutCT = new CustomText(base.ValueAmountWithout.Font, base.ValueAmountWithout.Text, base.ValueAmountWithout.Color);
                }

                if (!String.IsNullOrEmpty(_valueAmountWithoutCT.Text))
                {
                    _valueAmountWithoutCT.Text = String.Empty;
                }

                return _valueAmountWithoutCT;
            }
        }

        public override CustomText LabelAdditionalProductsAmount
        {
            get
            {
                if (_labelAdditionalProductsAmountCT == null)
                {
                    _labelAdditionalProductsAmountCT = new CustomText(base.LabelAdditionalProductsAmount.Font, base.LabelAdditionalProductsAmount.Text,
                                                                      base.LabelAdditionalProductsAmount.Color);
                }

                if (!String.IsNullOrEmpty(_labelAdditionalProductsAmountCT.Text))
                {
                    _labelAdditionalProductsAmountCT.Text = String.Empty;
                }

                return _labelAdditionalProductsAmountCT;
            }
        }

        public override CustomText ValueAdditionalProductsAmount
        {
            get
            {
                if (_valueAdditionalProductsAmountCT == null)
                {
                    _valueAdditionalProductsAmountCT = new CustomText(base.ValueAdditionalProductsAmount.Font, base.ValueAdditionalProductsAmount.Text,
                                                                      base.ValueAdditionalProductsAmount.Color);
                }

                if (!String.IsNullOrEmpty(_valueAdditionalProductsAmountCT.Text))
                {
                    _valueAdditionalProductsAmountCT.Text = String.Empty;
                }

                return _valueAdditionalProductsAmountCT;
            }
        }

        /// <summary>
        /// The sale flag is true when there is no main operation or it is a Sale, which gives the
        /// plain package icon; any other type gets the combined cancel icon. The window uses a
        /// yes/no validation layout, the big secondary size and the caller's touch-screen setting.
        /// A null header becomes an empty string.
        /// </summary>
        protected override IAdditionalProductWindowManager ShowAdditionalProductWindowManager(bool displayQuantity, int minFirstQuantity, int maxFirstQuantity, int defaultFirstQuantity,
                                                                                              int minSecondQuantity, int maxSecondQuantity, int defaultSecondQuantity,
                                                                                              decimal minUnitPrice, decimal maxUnitPrice, decimal defaultUnitPrice,
                                                                                              bool unitPriceDecimalAllowed, String header, EnabledActions4AdditionalProductWindowEnum enabledActions)
        {
            PackageProductWindowManager mainProductWindowManager = new PackageProductWindowManager(
                (_mainProductOperation == null) || (_mainProductOperation.Type == ProductOperationTypeEnum.Sale),
                displayQuantity, minFirstQuantity, maxFirstQuantity, defaultFirstQuantity, minSecondQuantity, maxSecondQuantity, defaultSecondQuantity,
                minUnitPrice, maxUnitPrice, defaultUnitPrice, unitPriceDecimalAllowed, enabledActions);

            mainProductWindowManager.ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.SelectionYesNo;
            mainProductWindowManager.Size = PresentationLayerHelper.cSecondaryWindowBigSize;
            mainProductWindowManager.UseTouchScreenExtension = base.UseTouchScreenExtension;
            mainProductWindowManager.ControlHeader = (header != null) ? header : String.Empty;

            if (_createdWindowManagers == null)
            {
                _createdWindowManagers = new List<ISecondaryWindowManager>();
            }
            // Recorded before the event is raised, so the window is still disposed with this
            // manager whatever the handler does.
            _createdWindowManagers.Add(mainProductWindowManager);

            OnSecondaryWindowRequired(new SecondaryWindowEventArgs(mainProductWindowManager, null));

            return mainProductWindowManager;
        }

        /// <summary>
        /// Disposes each window manager this control created, then lets the base class clean up its
        /// own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if ((_createdWindowManagers != null) && (_createdWindowManagers.Count > 0))
                {
                    foreach (ISecondaryWindowManager windowManager in _createdWindowManagers)
                    {
                        windowManager.Dispose();
                    }
                }
            }

            base.Dispose(disposing);
        }
    }
}

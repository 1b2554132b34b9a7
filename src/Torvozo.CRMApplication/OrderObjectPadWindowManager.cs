/*
 * Drives an order pad window and acts on the outcome when the user closes it with OK.
 * FinishProcess first records the order that GetCapturedOrder returns. Failing that, with exactly
 * one order selected and the EditMassOrder right granted, it asks the user to choose between
 * simple and mass edition. The mass choice validates the order, lets the user pick B2C customers
 * and has the service create detail orders for them. It then keeps the created ids in MassOrderIds
 * and shows any error report. Texts come from the localization file through FindMessage, keyed by
 * LocalizationEnum values.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Torvozo.Services;
using Torvozo.Internationalization;
using Torvozo.CRMServices;
using Torvozo.Application;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;
using TorvoZo.Resources;
using CrystalDecisions.CrystalReports.Engine;

namespace Torvozo.CRMApplication
{
    public class OrderObjectPadWindowManager : BasicOrderObjectPadWindowManager
    {
        #region Enumerations

        /// <summary>
        /// Each member's integer value is the text number FindMessage asks for, from
        /// MassOrderValidationHeader = 0 to MassOrderErrorReportDefinitionText = 5, so inserting or
        /// reordering members changes which text is shown.
        /// </summary>
        private enum LocalizationEnum
        {
            MassOrderValidationHeader,
            SimpleOrderEdition,
            MassOrderEdition,
            SingularTextForActionChoice,
            GlossaryDefinitionForActionChoice,
            MassOrderErrorReportDefinitionText
        }

        #endregion

        #region Constants

        /// <summary>
        /// Domain under which every text of this class is looked up.
        /// </summary>
        private const int _cLocalizationDomain = 23;

        #endregion

        #region Fields

        private readonly LoginView _login;
        
        /// <summary>
        /// Built on the first read of HandledTypes and reused after that.
        /// </summary>
        private TypeDisplay[] _handledTypes = null;
        private TypeDisplay _myTypeDisplay;

        /// <summary>
        /// Stays null unless FinishProcess finds a captured order.
        /// </summary>
        private object _capturingOrderId = null;

        /// <summary>
        /// Stays null unless a mass creation returns at least one order.
        /// </summary>
        private object[] _massOrderIds = null;

        #endregion

        #region Class methods

        /// <summary>
        /// Looks the text up in the assembly's .mdb file; for example, SimpleOrderEdition fetches
        /// text 1 of domain 23.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Opens the pad with a None limitation.
        /// </summary>
        public OrderObjectPadWindowManager(LoginView login): this(login, new OrderLimitationView(OrderLimitationEnum.None))
        { }

        /// <summary>
        /// The orders of one B2C customer (the holder of a card read at the cash desk). The flag
        /// is the caller's; no use of it is known.
        /// </summary>
        public OrderObjectPadWindowManager(LoginView login, string b2CCustomerId, bool calledByCashDesk)
            : this(login, new OrderLimitationView(OrderLimitationEnum.B2CCustomer, b2CCustomerId))
        { }

        /// <summary>
        /// Keeps its own copy of the login for the service calls in FinishProcess.
        /// </summary>
        protected internal OrderObjectPadWindowManager(LoginView login, OrderLimitationView limitation)
            : base(login, limitation)
        { 
            _login = login;
        }
        #endregion

        #region Properties

        /// <summary>
        /// The order display and the order payment display, in that order.
        /// </summary>
        public override TypeDisplay[] HandledTypes
        {
            get
            {
                if (_handledTypes == null)
                {
                    _handledTypes = new TypeDisplay[] { HelperClass.OrderTypeDisplay, HelperClass.OrderPaymentTypeDisplay };
                }
                return _handledTypes;
            }
        }

        private bool _isMyTypeDisplayInitNeeded = true;

        public override TypeDisplay MyTypeDisplay
        {
            get
            {
                if (_isMyTypeDisplayInitNeeded)
                {
                    _myTypeDisplay = HelperClass.OrderPadTypeDisplayForAllOrders;
                }
                return _myTypeDisplay; 
            }
        }

        /// <summary>
        /// Set only in FinishProcess, from the order GetCapturedOrder returns; a later
        /// FinishProcess without a captured order leaves the earlier id in place.
        /// </summary>
        public object CapturingOrderId
        {
            get { return _capturingOrderId; }
        }

        /// <summary>
        /// Id des commandes du masse.
        /// </summary>
        public object[] MassOrderIds
        {
            get { return _massOrderIds; }
        }

        #endregion

        #region Class methods

        /// <summary>
        /// Returns the base class's result on every path but one: it returns false when the
        /// simple/mass choice is cancelled or left without a value. Nothing beyond the base call
        /// happens unless the window closed with OK.
        /// </summary>
        public override bool FinishProcess()
        {
            bool result = base.FinishProcess();

            if (this.DialogResult == DialogResult.OK)
            {
                // A captured order takes priority: its id is recorded, and the single-selection
                // and mass-order steps are skipped.
                OrderView capturedOrder = OrderServiceManager.MyInstance.GetCapturedOrder(_login);
                if (capturedOrder != null)
                {
                    _capturingOrderId = capturedOrder.Id;
                }

                else
                {
                    // Zero or several selected ids skip the follow-up entirely, and only an id
                    // whose full view is an OrderView goes on.
                    if (this.SelectedIds != null && this.SelectedIds.Length == 1)
                    {
                        // si une seule commande a été sélectionnée
                        BaseView bv = OrderServiceManager.MyInstance.GetFullView(_login, this.SelectedIds[0].ToString());

                        if (bv != null && bv is OrderView)
                        {
                            // si cette commande est bien une commande
                            OrderView order = (OrderView)bv;
                            // A null result counts as granted, as does a true Value.
                            ValidationView vvGestionMasse = OrderServiceManager.MyInstance.GetOrderRight(_login, (OrderView)bv, OrderFunctionEnum.EditMassOrder);

                            if ( vvGestionMasse == null || vvGestionMasse.Value)
                            {
                                bool isCreationOfMassOrders = false;

                                // on demande l'edition à effectuer pour la commande sélectionnée (simple ou de masse)
                                this.Cursor = Cursors.WaitCursor;
                                // Choice window; its icon and bitmap are disposed explicitly, both
                                // when the choice is cancelled and when it completes.
                                using (SecondaryWindowManager swm = new SecondaryWindowManager())
                                {
                                    // copie des paramètres du manager
                                    swm.TitleIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Order");
                                    swm.DefinitionImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Order", 32, 32);
                                    swm.DefinitionText = FindMessage(LocalizationEnum.GlossaryDefinitionForActionChoice);
                                    swm.TitleText = FindMessage(LocalizationEnum.SingularTextForActionChoice);
                                    swm.Size = PresentationLayerHelper.cSecondaryWindowBigSize;

                                    // choix de l'edition à effectuer
                                    ListItemView lvSimpleOrder = new ListItemView("MassOrder", FindMessage(LocalizationEnum.MassOrderEdition));
                                    // lvSimpleOrder holds the item with id "MassOrder" and the
                                    // mass-edition text, and lvMassOrder holds the "SimpleOrder"
                                    // item with the simple-edition text; only picking the
                                    // "MassOrder" item sets isCreationOfMassOrders.
                                    ListItemView lvMassOrder = new ListItemView("SimpleOrder", FindMessage(LocalizationEnum.SimpleOrderEdition));

                                    ListItemView[] lisLists = new ListItemView[] { lvSimpleOrder, lvMassOrder };

                                    // A fresh Guid gives this one-off list attribute its own id
                                    // each time.
                                    ListAttributeTypeView latv = new ListAttributeTypeView(Guid.NewGuid().ToString(), null, lvMassOrder, AttributeValueRestrictionsEnum.DelimitatesLength, lisLists, false, false, null);

                                    using (var controlManager = Torvozo.Application.HelperClass.GetListAttributeTypeViewControlManager(latv))
                                    {
                                        using (var control = new ControlListData(controlManager))
                                        {
                                            OnSecondaryWindowRequired(new SecondaryWindowEventArgs(swm, control));

                                            // A choice that is not OK, or that leaves no value or
                                            // a value that is not a ListItem, ends with false
                                            // after resetting the cursor and disposing the icon
                                            // and bitmap; the using blocks still dispose the
                                            // control, its manager and the window.
                                            if (swm.DialogResult != DialogResult.OK
                                                || controlManager.Value == null
                                                || !(controlManager.Value is ListItem)
                                                )
                                            {
                                                this.Cursor = Cursors.Default;
                                                swm.TitleIcon.Dispose();
                                                swm.DefinitionImage.Dispose();
                                                return false;
                                            }

                                            // si on a choisi l'ecran de masse
                                            if (((ListItem)controlManager.Value).Id == lvSimpleOrder.Id)
                                            {
                                                // en cas de choix de masse, on met la variable a TRUE pour la future creation des commandes detail
                                                isCreationOfMassOrders = true;
                                            }
                                        }
                                    }
                                    swm.TitleIcon.Dispose();
                                    swm.DefinitionImage.Dispose();
                                }
                                this.Cursor = Cursors.Default;

                                #region if n'est pas obligatoire si isCreationOfMassOrders

                                // Mass path: the order is validated as a mass order, and that
                                // result replaces the earlier right check.
                                if (isCreationOfMassOrders)
                                {
                                    // on valide la commande de masse
                                    vvGestionMasse = OrderServiceManager.MyInstance.ValidateMassOrder(_login, order);

                                    // s'il y a des erreurs dans la commande de masse, les afficher et ne pas aller plus
                                    string messagePrefix = null;
                                    // The header gets the reference in brackets, so an
                                    // InternalReference of R-42 gives "<header> (R-42)".
                                    if (order != null)
                                    {
                                        messagePrefix = FindMessage(LocalizationEnum.MassOrderValidationHeader) + " (" + order.InternalReference + ")";
                                    }
                                    Torvozo.Application.HelperClass.ShowValidationViewMessage(this, vvGestionMasse, messagePrefix);

                                    // A failed mass validation stops here, after its message is
                                    // shown; a null or true result goes on to customer selection.
                                    if (vvGestionMasse == null || vvGestionMasse.Value)
                                    {
                                        // on ouvre la fenêtre de sélection des compagnies et individus
                                        this.Cursor = Cursors.WaitCursor;
                                        // Customer picker shown as a secondary window; its
                                        // DialogResult and SelectedIds are read after the event
                                        // call.
                                        using (var companyIndividualPicker = new B2CCustomerObjectPadWindowManager(_login, false))
                                        {
                                            OnSecondaryWindowRequired(new SecondaryWindowEventArgs(companyIndividualPicker, null));
                                            this.Cursor = Cursors.Default;

                                            // Needs OK and at least one selected id; otherwise
                                            // nothing is created and MassOrderIds keeps its
                                            // previous value.
                                            if (companyIndividualPicker.DialogResult == DialogResult.OK && companyIndividualPicker.SelectedIds != null && companyIndividualPicker.SelectedIds.Length > 0)
                                            {
                                                // on a sélectionné des compagnies ou des individus
                                                // on les transforme tous en ShortView
                                                List<ShortView> resultCustomers = new List<ShortView>();
                                                // Ids without a short view are dropped: three picked
                                                // customers, one of them without a short view, give
                                                // two customers to CreateMassOrders.
                                                for (int i = 0; i < companyIndividualPicker.SelectedIds.Length; i++)
                                                {
                                                    ShortView customerShort = B2CCustomerServiceManager.MyInstance.GetShortView(_login, companyIndividualPicker.SelectedIds[i].ToString());
                                                    if (customerShort != null)
                                                    {
                                                        resultCustomers.Add(customerShort);
                                                    }
                                                }

                                                // si on a trouvé des ShortViews pour les compagnies ou individus selectionnés
                                                if (resultCustomers.Count > 0)
                                                {
                                                    // lancer la création des commandes détail
                                                    OrderView[] createdSubOrders = OrderServiceManager.MyInstance.CreateMassOrders(_login, order, resultCustomers.ToArray());

                                                    // affectation de la liste des ids des commandes de masse créées
                                                    List<string> lsids = new List<string>();
                                                    // A null or empty result leaves MassOrderIds
                                                    // unchanged and shows no report.
                                                    if (createdSubOrders != null && createdSubOrders.Length > 0)
                                                    {
                                                        foreach (var orderz in createdSubOrders)
                                                        {
                                                            lsids.Add(orderz.Id);
                                                        }

                                                        // Holds the created orders' ids in the order the
                                                        // service returned them.
                                                        this._massOrderIds = lsids.ToArray();

                                                        this.Cursor = Cursors.WaitCursor;
                                                        // The error report is fetched only after a creation
                                                        // that returned orders, and it is shown only if the
                                                        // service returns one.
                                                        ReportDocument crystalErrorResults = OrderServiceManager.MyInstance.GetMassOrdersErrorsReport(_login);
                                                        if (crystalErrorResults != null)
                                                        {
                                                            // on affiche le rapport d'erreur dans une fenêtre de validation
                                                            using (SecondaryWindowManager winMgr = new SecondaryWindowManager())
                                                            {
                                                                winMgr.TitleIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Order");
                                                                winMgr.DefinitionImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Order", 32, 32);
                                                                winMgr.DefinitionText = FindMessage(LocalizationEnum.MassOrderErrorReportDefinitionText);
                                                                // The window title is the report's own summary
                                                                // title.
                                                                winMgr.TitleText = crystalErrorResults.SummaryInfo.ReportTitle;
                                                                winMgr.Size = PresentationLayerHelper.cStandardWindowSize;
                                                                winMgr.ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.RightDown;

                                                                using (ReportViewerControl rvc = new ReportViewerControl())
                                                                {
                                                                    rvc.ReportDocument = crystalErrorResults;

                                                                    // With the touch-screen extension on, the viewer is
                                                                    // added to it before the window is requested and
                                                                    // removed right after that call.
                                                                    if (UseTouchScreenExtension)
                                                                    {
                                                                        TouchScreenExtension.Add(rvc);
                                                                    }

                                                                    OnSecondaryWindowRequired(new SecondaryWindowEventArgs(winMgr, rvc));

                                                                    if (UseTouchScreenExtension)
                                                                    {
                                                                        TouchScreenExtension.Remove(rvc);
                                                                    }
                                                                }

                                                                winMgr.TitleIcon.Dispose();
                                                                winMgr.DefinitionImage.Dispose();
                                                            }
                                                        }
                                                        this.Cursor = Cursors.Default;
                                                    }
                                                }
                                            }
                                        }

                                        // Restores the cursor whether or not any customers were
                                        // picked.
                                        this.Cursor = Cursors.Default;
                                    }
                                }
                            }
                            #endregion
                        }
                    }
                }
            }

            return result;
        }
        #endregion
    }
}

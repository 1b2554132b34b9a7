using System.Collections.Generic;
using System.Reflection;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// Forwards the card questions to the registered services: rights are what all of them grant,
    /// any other answer is the first one given (no warning when no service answers).
    /// </summary>
    public sealed class CardServiceManager : ICardService
    {
        private static CardServiceManager _myInstance;

        private CardServiceManager()
        {
        }

        public static CardServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new CardServiceManager();
                }
                return _myInstance;
            }
        }

        private List<ICardService> _registeredServices;

        public List<ICardService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    _registeredServices = new List<ICardService>();
                }
                return _registeredServices;
            }
        }

        private object Call(MethodBase method, params object[] parameters)
        {
            return ServicesHelper.CallMethod(RegisteredServices, method, parameters);
        }

        private static bool ToBool(object answer)
        {
            return (answer is bool) ? (bool)answer : false;
        }

        public CardView[] GetCards(LoginView login, ShortView b2cCustomer) { return (CardView[])Call(MethodBase.GetCurrentMethod(), login, b2cCustomer); }
        public CardView GetCard(LoginView login, ShortView b2cCustomer, string cardId) { return (CardView)Call(MethodBase.GetCurrentMethod(), login, b2cCustomer, cardId); }
        public CardView CreateCard(LoginView login, ShortView b2cCustomer) { return (CardView)Call(MethodBase.GetCurrentMethod(), login, b2cCustomer); }
        public ValidationView UpdateCard(LoginView login, ShortView b2cCustomer, CardView card, bool cardHasToBeIssued) { return (ValidationView)Call(MethodBase.GetCurrentMethod(), login, b2cCustomer, card, cardHasToBeIssued); }
        public ValidationView BlockCard(LoginView login, ShortView b2cCustomer, CardView card, bool lockAccessControl) { return (ValidationView)Call(MethodBase.GetCurrentMethod(), login, b2cCustomer, card, lockAccessControl); }
        public ValidationView UnblockCard(LoginView login, ShortView b2cCustomer, CardView card, bool unlockAccessControl) { return (ValidationView)Call(MethodBase.GetCurrentMethod(), login, b2cCustomer, card, unlockAccessControl); }
        public ValidationView DeleteCard(LoginView login, ShortView b2cCustomer, CardView card) { return (ValidationView)Call(MethodBase.GetCurrentMethod(), login, b2cCustomer, card); }
        public ValidationView GetCardRight(LoginView login, ShortView b2cCustomer, CardView card, CardFunctionEnum function) { return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), login, b2cCustomer, card, function); }
        public ShortView[] GetListItem(LoginView login, CardView card, CardDataListEnum dataList) { return (ShortView[])Call(MethodBase.GetCurrentMethod(), login, card, dataList); }
        public string GetCapturedCardId(LoginView login) { return (string)Call(MethodBase.GetCurrentMethod(), login); }

        /// <summary>
        /// Every registered service is told, as none answers.
        /// </summary>
        public void SetCapturedCardId(LoginView login, string cardId) { Call(MethodBase.GetCurrentMethod(), login, cardId); }

        public bool WarnIfNullOnB2CCustomerSelection(LoginView login) { return ToBool(Call(MethodBase.GetCurrentMethod(), login)); }
        public bool WarnIfBlockedOnB2CCustomerSelection(LoginView login, ShortView b2cCustomer, CardView card) { return ToBool(Call(MethodBase.GetCurrentMethod(), login, b2cCustomer, card)); }
        public bool WarnIfOutOfDateOnB2CCustomerSelection(LoginView login, ShortView b2cCustomer, CardView card) { return ToBool(Call(MethodBase.GetCurrentMethod(), login, b2cCustomer, card)); }
    }
}

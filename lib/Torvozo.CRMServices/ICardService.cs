using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// The cards of a customer (given by its short view): their life (creation, change, blocking,
    /// deletion), rights, choice lists, the card captured at the cash desk, and the warnings asked
    /// for when a customer is selected by card.
    /// </summary>
    public interface ICardService
    {
        CardView[] GetCards(LoginView login, ShortView b2cCustomer);
        CardView GetCard(LoginView login, ShortView b2cCustomer, string cardId);
        CardView CreateCard(LoginView login, ShortView b2cCustomer);
        ValidationView UpdateCard(LoginView login, ShortView b2cCustomer, CardView card, bool cardHasToBeIssued);
        ValidationView BlockCard(LoginView login, ShortView b2cCustomer, CardView card, bool lockAccessControl);
        ValidationView UnblockCard(LoginView login, ShortView b2cCustomer, CardView card, bool unlockAccessControl);
        ValidationView DeleteCard(LoginView login, ShortView b2cCustomer, CardView card);
        ValidationView GetCardRight(LoginView login, ShortView b2cCustomer, CardView card, CardFunctionEnum function);
        ShortView[] GetListItem(LoginView login, CardView card, CardDataListEnum dataList);
        string GetCapturedCardId(LoginView login);
        void SetCapturedCardId(LoginView login, string cardId);
        bool WarnIfNullOnB2CCustomerSelection(LoginView login);
        bool WarnIfBlockedOnB2CCustomerSelection(LoginView login, ShortView b2cCustomer, CardView card);
        bool WarnIfOutOfDateOnB2CCustomerSelection(LoginView login, ShortView b2cCustomer, CardView card);
    }
}

using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// The links between customers (a group and its members, parents and children).
    /// </summary>
    public interface IB2CCustomerLinkService
    {
        ValidationView RemoveChildLink(LoginView login, ShortView parent, ShortView child);
    }
}

/*
 * Restricts the payment-type object pad to the given ids by passing the base manager an Authorized
 * limitation built from them rather than a null list.
 */
using TorvoZo.Windows.Forms;
using Torvozo.ConfiguratorServices;
using Torvozo.Services;

namespace Torvozo.ConfiguratorApplication
{
    public class LimitedPaymentTypeObjectPadWindowManager : PaymentTypeObjectPadWindowManager
    {
        public LimitedPaymentTypeObjectPadWindowManager(LoginView login, string[] allowedPaymentTypeIds)
            : base(login, new PaymentTypeLimitationView(PaymentTypeLimitationEnum.Authorized, allowedPaymentTypeIds))
        {
        }
    }
}

/*
 * Lists products with the product type display, starting from the given items, or from null for
 * the one-argument constructor.
 */
using Torvozo.Services;

namespace Torvozo.ConfiguratorApplication
{
    public class ProductListWindowManager : Torvozo.Application.ListWindowManager
    {
        public ProductListWindowManager(LoginView login) : this(login, null) { }
        public ProductListWindowManager(LoginView login, object[] items) : base(HelperClass.ProductTypeDisplay, items) { }
    }
}

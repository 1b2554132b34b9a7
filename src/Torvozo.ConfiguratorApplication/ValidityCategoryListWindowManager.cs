/*
 * Lists validity categories with their type display, starting from the given items, or from null
 * for the one-argument constructor.
 */
using Torvozo.Services;

namespace Torvozo.ConfiguratorApplication
{
    public class ValidityCategoryListWindowManager : Torvozo.Application.ListWindowManager
    {
        public ValidityCategoryListWindowManager(LoginView login) : this(login, null) { }
        public ValidityCategoryListWindowManager(LoginView login, object[] items) : base(HelperClass.ValidityCategoryTypeDisplay, items) { }
    }
}

using System.Reflection;
using Torvozo.Services;
using Xunit;

namespace TorvoZo.Tests
{
    public class ServicesHelperTests
    {
        private sealed class PadManager : ObjectPadServiceManager
        {
        }

        private sealed class PadProvider : ObjectPadService
        {
            private readonly bool _grants;

            public PadProvider(bool grants)
            {
                _grants = grants;
            }

            public override ShortView GetShortView(LoginView login, string id)
            {
                return new ShortView(id, "object " + id + " of " + login.UserId);
            }

            public override ValidationView GetObjectPadRight(LoginView login, ObjectPadFunctionEnum function)
            {
                return _grants ? new ValidationView(true) : new ValidationView(false, "not for " + function);
            }
        }

        [Fact]
        public void ManagerCallsTheRegisteredProvider()
        {
            PadManager manager = new PadManager();
            manager.RegisteredServices.Add(new PadProvider(true));

            ShortView view = manager.GetShortView(new LoginView { UserId = "u1" }, "7");

            Assert.Equal("7", view.Id);
            Assert.Equal("object 7 of u1", view.StringRepresentation);
        }

        [Fact]
        public void WithoutProviderTheManagerAnswersNothing()
        {
            PadManager manager = new PadManager();

            Assert.Null(manager.GetShortView(new LoginView(), "7"));
            Assert.Equal(0, manager.GetPagesQuantity(new LoginView()));
        }

        [Fact]
        public void RightIsGrantedOnlyWhenEveryProviderGrantsIt()
        {
            PadManager manager = new PadManager();
            manager.RegisteredServices.Add(new PadProvider(true));
            manager.RegisteredServices.Add(new PadProvider(false));

            ValidationView right = manager.GetObjectPadRight(new LoginView(), ObjectPadFunctionEnum.Filter);

            Assert.False(right.Value);
            Assert.Equal("not for Filter", right.Message);
        }

        public interface IListService
        {
            ShortView[] GetItems(string kind);
        }

        private sealed class ListProvider : IListService
        {
            private readonly string _name;

            public ListProvider(string name)
            {
                _name = name;
            }

            public ShortView[] GetItems(string kind)
            {
                return new[] { new ShortView(_name, kind) };
            }
        }

        [Fact]
        public void UnionGathersTheListsOfAllProviders()
        {
            IListService[] services = { new ListProvider("a"), new ListProvider("b") };
            MethodBase method = typeof(IListService).GetMethod("GetItems");

            ShortView[] items = (ShortView[])ServicesHelper.CallMethodWithUnion(services, method, "k");

            Assert.Equal(new[] { "a", "b" }, System.Array.ConvertAll(items, i => i.Id));
        }
    }
}

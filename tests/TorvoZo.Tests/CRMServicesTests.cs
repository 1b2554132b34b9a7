using Torvozo.CRMServices;
using Torvozo.Services;
using Xunit;

namespace TorvoZo.Tests
{
    public class CRMServicesTests
    {
        private sealed class OrderListProvider : ObjectPadService
        {
            public ShortView[] GetListItem(LoginView login, OrderView order, OrderDataListEnum dataList)
            {
                return new[] { new ShortView("order", dataList.ToString()) };
            }

            public ShortView[] GetListItem(LoginView login, OrderPaymentView orderPayment, OrderPaymentDataListEnum dataList)
            {
                return new[] { new ShortView("payment", dataList.ToString()) };
            }
        }

        [Fact]
        public void OrderManagerAsksTheProviderMethodOfTheSameParameters()
        {
            OrderListProvider provider = new OrderListProvider();
            OrderServiceManager.MyInstance.RegisteredServices.Add(provider);
            try
            {
                ShortView[] orderItems = OrderServiceManager.MyInstance.GetListItem(new LoginView(), (OrderView)null, OrderDataListEnum.Locations);
                ShortView[] paymentItems = OrderServiceManager.MyInstance.GetListItem(new LoginView(), (OrderPaymentView)null, OrderPaymentDataListEnum.CurrencyId);

                Assert.Equal("order", orderItems[0].Id);
                Assert.Equal("Locations", orderItems[0].StringRepresentation);
                Assert.Equal("payment", paymentItems[0].Id);
                Assert.Equal("CurrencyId", paymentItems[0].StringRepresentation);
            }
            finally
            {
                OrderServiceManager.MyInstance.RegisteredServices.Remove(provider);
            }
        }
    }
}

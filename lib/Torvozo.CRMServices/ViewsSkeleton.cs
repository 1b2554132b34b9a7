using System; using Torvozo.Services; namespace Torvozo.CRMServices {
    [Serializable] public class B2CCustomerView : BaseView { }
    [Serializable] public class OrderView : BaseView { }
    [Serializable] public class OrderOperationView : BaseView { }
    [Serializable] public class OrderOperationItemView : BaseView { }
    [Serializable] public class OrderPaymentView : BaseView { }
    [Serializable] public class CardView : BaseView { }
    [Serializable] public class FamilyView : BaseView { }
    [Serializable] public class LetterConfigurationView : BaseView { }
    [Serializable] public class LetterConfigurationValidationView : BaseView { }
    [Serializable] public class CurrencyView : BaseView { }
}

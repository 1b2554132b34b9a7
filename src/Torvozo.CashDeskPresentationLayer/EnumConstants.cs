namespace Torvozo.CashDeskPresentationLayer
{
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;
    using TorvoZo.Resources.CashDeskServices;

    #region HostPresentationLayer Enums

    #region Configuration Enums

    /// <summary>
    /// Describes the PreferredIssuingMediaType.
    /// </summary>
    public enum PreferredIssuingMediaTypeEnum
    {
        /// <summary>
        /// Unknown media type.
        /// </summary>
        Unknown,
        /// <summary>
        /// Keycard media type.
        /// </summary>
        Keycard,
        /// <summary>
        /// Barcode media type.
        /// </summary>
        Barcode,
        /// <summary>
        /// Swatch media type.
        /// </summary>
        Swatch,
        None = Unknown,
        Card,
        Voucher,
        TransferableVoucher,
    }
    #endregion

      #endregion HostPresentationLayer Enums

    #region MoneyWindow Enums

    /// <summary>
    /// Describes Movement types.
    /// </summary>
    public enum MoneyMovementTypeEnum
    {
        /// <summary>
        /// Movements.
        /// </summary>
        Movements,
        /// <summary>
        /// In payment.
        /// </summary>
        InPayment,
        /// <summary>
        /// Out payment.
        /// </summary>
        OutPayment,
        /// <summary>
        /// Corrections.
        /// </summary>
        Corrections,
        /// <summary>
        /// Overage correction.
        /// </summary>
        OverageCorrection,
        /// <summary>
        /// Shortage correction.
        /// </summary>
        ShortageCorrection
    }
    /// <summary>
    /// Describes the money validity.
    /// </summary>
    public enum MoneyValidityEnum
    {
        /// <summary>
        /// All is valid.
        /// </summary>
        AllIsValid,
        /// <summary>
        /// Amount validity.
        /// </summary>
        AmountIsNotValid
    }

    #endregion

    /// <summary>
    /// Describes Capture types.
    /// </summary>
    public enum MoneyCaptureTypeEnum
    {
        /// <summary>
        /// Header.
        /// </summary>
        Header,
        /// <summary>
        /// Capture.
        /// </summary>
        Capture
    }

    /// <summary>
    /// Describes an issuing configuration validity.
    /// </summary>
    public enum IssuingConfigurationValidityEnum
    {
        /// <summary>
        /// All is Ok.
        /// </summary>
        AllIsOK,
        /// <summary>
        /// Use local printer validity.
        /// </summary>
        UseLocalPrinterIsNotSupported,
        /// <summary>
        /// Printer type validity.
        /// </summary>
        PrinterTypeIsNotValid,
        /// <summary>
        /// Printer port validity.
        /// </summary>
        PrinterPortIsNotValid,
        /// <summary>
        /// Use Coder sharing validity.
        /// </summary>
        UseCoderSharingIsNotSupported,
        /// <summary>
        /// Printer server validity.
        /// </summary>
        PrinterServerIsNotValid,
        /// <summary>
        /// TicketSoft Eject validity.
        /// </summary>
        TicketSoftEjectIsNotSupported,
        /// <summary>
        /// Erase Imprint Before Production validity.
        /// </summary>
        EraseImprintBeforeProductionIsNotSupported,
        IsProvidedPortWrong = PrinterPortIsNotValid,
        IsProvidedPrinterWrong = PrinterTypeIsNotValid,
        IsProvidedServerWrong = PrinterServerIsNotValid,
        NoPortProvided,
        NoPrinterProvided,
        IsValid = AllIsOK,
    }

    /// <summary>
    /// Administration modes states.
    /// </summary>
    public enum LightsModeEnum
    {
        /// <summary>
        /// None.
        /// </summary>
        None,
        /// <summary>
        /// Fix green.
        /// </summary>
        FixGreen,
        /// <summary>
        /// Fix red.             
        /// </summary>
        FixRed,
        Invalid,
        Data,
        Default,
    }

    /// <summary>
    /// Describes the secondary window available start size.
    /// </summary>
    public enum SecondaryWindowStartSizeEnum
    {
        /// <summary>
        /// Small screeen size for modal window.
        /// </summary>
        Small,
        /// <summary>
        /// Big screen size for modal window.
        /// </summary>
        Big
    }

    /// <summary>
    /// Describes the Login validity.
    /// </summary>
    public enum LoginValidityEnum
    {
        /// <summary>
        /// All is Ok.
        /// </summary>
        AllIsOK,
        /// <summary>
        /// LoginMode validity.
        /// </summary>
        LoginModeIsNotValid,
        /// <summary>
        /// SaleProfile validity.
        /// </summary>
        SaleProfileIsNotValid,
        /// <summary>
        /// SaleProfilePassword validity.
        /// </summary>
        SaleProfilePasswordIsNotValid,
        /// <summary>
        /// User validity.
        /// </summary>
        UserIsNotValid,
        /// <summary>
        /// UserPassword validity.
        /// </summary>
        UserPasswordIsNotValid
    }

    /// <summary>
    /// Describes the product type.
    /// </summary>
    public enum PresentationLayerProductTypeEnum
    {
        /// <summary>
        /// No product type.
        /// </summary>
        None = 0x0,
        /// <summary>
        /// Merchandise product type.
        /// </summary>
        Merchandise = 0x1,
        /// <summary>
        /// Ticket product type.
        /// </summary>
        Ticket = 0x2,
        /// <summary>
        /// Package product type.
        /// </summary>
        Package = 0x3,
        Card,
        Voucher,
        TransferableVoucher,
    }
}

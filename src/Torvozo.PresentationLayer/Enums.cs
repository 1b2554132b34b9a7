using System;

namespace Torvozo.PresentationLayer
{
    #region ENUMERATOR
    #region Controls4GenericWindowEnum
    /// <summary>
    /// The controls of the generic window; flags, so a manager shows and enables any set of them.
    /// </summary>
    [Flags]
    public enum Controls4GenericWindowEnum
    {
        None = 0,
        FirstOneToOneRelationControl = 0x0001,
        SecondOneToOneRelationControl = 0x0002,
        ThirdOneToOneRelationControl = 0x0004,
        FirstTextBoxControl = 0x0008,
        SecondTextBoxControl = 0x0010,
        ThirdTextBoxControl = 0x0020,
        FirstTimePeriodControl = 0x0040,
        SecondTimePeriodControl = 0x0080,
        FirstOneToOneListComboBox = 0x0100,
        SecondOneToOneListComboBox = 0x0200,
        FirstOneToOneControl = FirstOneToOneRelationControl,
        SecondOneToOneControl = SecondOneToOneRelationControl,
        SerialNumber = 0x0400,
        One2OneCombo = 0x0800,
        FirstTextBox = FirstTextBoxControl,
        SecondTextBox = SecondTextBoxControl,
        ThirdTextBox = ThirdTextBoxControl,
        FirstOneToOne = FirstOneToOneRelationControl,
        SecondOneToOne = SecondOneToOneRelationControl,
        ThirdOneToOne = ThirdOneToOneRelationControl,
        FirstPeriod = FirstTimePeriodControl,
        SecondPeriod = SecondTimePeriodControl,
        FirstOneToOneList = 0x1000,
        SecondOneToOneList = 0x2000,
    }
    #endregion Controls4GenericWindowEnum

    #region DateTimeTypeEnum
    /// <summary>
    /// What a date/time capture asks for: a date (today or now as default), a time, or both.
    /// </summary>
    public enum DateTimeTypeEnum
    {
        DateTime,
        Date,
        DateUsingNowInsteadOfToday,
        Time,
        OnlyDateWithoutConstraints,
        OnlyDateWithMinMaxConstraints,
        DateTimeWithMinMaxConstraints,
        OnlyTimeWithMinMaxConstraints,
        OnlyTime,
        DateNumericTextBox,
        DateAndTime,
        DateCalendar,
    }
    #endregion DateTimeTypeEnum

    #region DateTypeEnum
    /// <summary>
    /// Which pickers a small date/time control shows; Date | Time shows both.
    /// </summary>
    [Flags]
    public enum DateTypeEnum
    {
        Date = 0x0001,
        Time = 0x0002,
    }
    #endregion DateTypeEnum

    #region EnabledActions4AdditionalDataWindowEnum
    /// <summary>
    /// The buttons of the additional data window: which ones are offered (Allow*, GoTo*,
    /// FinishProcess) and which ones are enabled (Enabled*). A manager that can go back or next
    /// allows navigation; one that can finish (its step's mandatory data filled) enables next and
    /// finish, as the quick group wizard's manager gives them.
    /// </summary>
    [Flags]
    public enum EnabledActions4AdditionalDataWindowEnum
    {
        None = 0,
        AllowNavigation = GoToBack | GoToNext,
        AllowSkipping = 0x0002,
        AllowApplyToAll = 0x0004,
        EnabledApplyToAll = 0x0008,
        GoToBack = 0x0010,
        GoToNext = 0x0020,
        FinishProcess = 0x0040,
        EnabledNextFinish = FinishProcess,
        EnabledNextFinishWithSkip = 0x0100,
        EnabledCancelProcess = 0x0200,
        EnabledText = 0x0400,
        GoToPrevious = GoToBack,
        Cancel = 0x0800,
        ResetTransactionAttribute = 0x1000,
        Ok = 0x2000,
        ResetFormatAttribute = 0x4000,
        Skip = AllowSkipping,
        SelectAll = 0x8000,
        FinalOk = 0x10000,
        ShowOnlyCashDesk = 0x20000,
    }
    #endregion EnabledActions4AdditionalDataWindowEnum

    #region EMailConfigurationValidityEnum
    /// <summary>
    /// The first field of an e-mail configuration that is not valid.
    /// </summary>
    public enum EMailConfigurationValidityEnum
    {
        EMailConfigurationIsValid,
        ShipperAddressIsNotValid,
        SMTPServerAddressIsNotValid,
        SMTPPortNumberIsNotValid,
        LoginIsNotValid,
        PasswordIsNotValid,
        FeedbackEMailAddressIsNotValid,
        MissingEMailAddressFeedback,
        MissingEMailAddressShipper,
        MissingLogin,
        MissingPassword,
        MissingPort,
        MissingSMTPServer,
        Valid = EMailConfigurationIsValid,
    }
    #endregion EMailConfigurationValidityEnum
    #endregion ENUMERATOR
}

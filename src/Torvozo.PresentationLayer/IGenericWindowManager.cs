using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IGenericWindowManager
    /// <summary>
    /// Manages the generic window.
    /// </summary>
    public interface IGenericWindowManager : ISecondaryWindowManager,
        IWindowManager, INotifyPropertyChanged, IDisposable
    {
        Controls4GenericWindowEnum EnabledControls { get; set; }
        string FirstOneToOneLabel { get; set; }
        OneToOneRelationStruct[] FirstOneToOneObjects { get; set; }
        OneToOneRelationStruct FirstOneToOneSelectedObject { get; set; }
        DateTime FirstPeriodEndDatePickerMaxDate { get; set; }
        DateTime FirstPeriodEndDatePickerMinDate { get; set; }
        DateTime FirstPeriodEndDatePickerValue { get; set; }
        bool FirstPeriodIsSpecified { get; set; }
        string FirstPeriodLabel { get; set; }
        DateTime FirstPeriodStartDatePickerMaxDate { get; set; }
        DateTime FirstPeriodStartDatePickerMinDate { get; set; }
        DateTime FirstPeriodStartDatePickerValue { get; set; }
        string FirstTextBoxLabel { get; set; }
        int FirstTextBoxMaxLength { get; set; }
        string FirstTextBoxValue { get; set; }
        string SecondOneToOneLabel { get; set; }
        OneToOneRelationStruct[] SecondOneToOneObjects { get; set; }
        OneToOneRelationStruct SecondOneToOneSelectedObject { get; set; }
        DateTime SecondPeriodEndDatePickerMaxDate { get; set; }
        DateTime SecondPeriodEndDatePickerMinDate { get; set; }
        DateTime SecondPeriodEndDatePickerValue { get; set; }
        bool SecondPeriodIsSpecified { get; set; }
        string SecondPeriodLabel { get; set; }
        DateTime SecondPeriodStartDatePickerMaxDate { get; set; }
        DateTime SecondPeriodStartDatePickerMinDate { get; set; }
        DateTime SecondPeriodStartDatePickerValue { get; set; }
        string SecondTextBoxLabel { get; set; }
        int SecondTextBoxMaxLength { get; set; }
        string SecondTextBoxValue { get; set; }
        string ThirdOneToOneLabel { get; set; }
        OneToOneRelationStruct[] ThirdOneToOneObjects { get; set; }
        OneToOneRelationStruct ThirdOneToOneSelectedObject { get; set; }
        string ThirdTextBoxLabel { get; set; }
        int ThirdTextBoxMaxLength { get; set; }
        string ThirdTextBoxValue { get; set; }
        Controls4GenericWindowEnum VisibleControls { get; set; }
    }
    #endregion IGenericWindowManager
}

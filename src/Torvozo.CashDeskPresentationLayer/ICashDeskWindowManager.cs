using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;

using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>describes the functionality of the cash desk window manager</summary>
    public interface ICashDeskWindowManager : IWindowManager
    {
        /// <summary>gets an information data for middle left</summary>
        string InformationDataMiddleLeft { get; }

        /// <summary>gets an information data for bottom</summary>
        string InformationDataBottom { get; }

        /// <summary>gets an information data for middle right</summary>
        string InformationDataMiddleRight { get; }

        /// <summary>gets an information data for top right</summary>
        string InformationDataTopRight { get; }

        /// <summary>gets the mode of the lights</summary>
        LightsModeEnum LightsMode { get; }

        /// <summary>gets the application logo</summary>
        Image ApplicationLogo { get; }

        /// <summary>gets the connection status first line</summary>
        CustomText Connection1stLine { get; }

        /// <summary>gets the connection status second line</summary>
        CustomText Connection2ndLine { get; }

        #region Operation details
        
        /// <summary>gets the operations</summary>
        BindingList<Operation> Operations { get; }

        /// <summary>gets or sets the selected operation</summary>
        Operation SelectedOperation { get; set; }

        /// <summary>gets a value indicates whether the transaction is ended</summary>
        bool ShowTransactionEnd { get; }

        /// <summary>gets the end transaction label</summary>
        CustomText EndTransactionLabel { get; }

        /// <summary>gets the B2BCustomerInfo</summary>
        CustomText B2BCustomerInfo { get; }
        
        /// <summary>gets the transaction amount value</summary>
        CustomText TransactionAmountValue { get; }

        /// <summary>gets the transaction image</summary>
        Image TransactionImage { get; }

        /// <summary>gets the current operation quantity</summary>
        CustomText CurrentOperationQuantity { get; }

        /// <summary>gets the data for an current operation: first line</summary>
        CustomText CurrentOperationData1stLine { get; }

        /// <summary>gets the data for an current operation: second line</summary>
        CustomText CurrentOperationData2ndLine { get; }

        /// <summary>gets the data for an current operation: third line</summary>
        CustomText CurrentOperationData3rdLine { get; }

        /// <summary>gets the data for an current operation: fourth line</summary>
        CustomText CurrentOperationData4thLine { get; }

        /// <summary>gets the current operation unit price</summary>
        CustomText CurrentOperationUnitPrice { get; }

        /// <summary>gets the current operation price</summary>
        CustomText CurrentOperationPrice { get; }

        /// <summary>gets or sets a value indicates whether the current operation is a sale</summary>
        bool CurrentOperationTypeIsSale { get; set; }
        
        /// <summary>gets an action pad for cash desk</summary>
        ActionPad CashDeskPad { get; }

        /// <summary>gets or sets the enabled actions</summary>
        EnabledActions4CashDeskWindowEnum EnabledActions { get; set; }

        /// <summary>gets a time span for day change</summary>
        TimeSpan DayChangeTimeSpan { get; }

        /// <summary>gets an interval in seconds for refreshing the servers status</summary>
        int ChannelPadRefreshingIntervalInSeconds { get; }

        /// <summary>gets a status of services a central processer</summary>
        List<Information> ServersStatus { get; }

        /// <summary>gets a value indicating whether or not the window manager is locked</summary>
        bool IsLocked { get; }
        #endregion // Operation details

        /// <summary>occurs when waiting form required</summary>
        event WaitingFormEventHandler WaitingFormRequired;

        /// <summary>occurs when data carrier view window required</summary>
        event DataCarrierViewWindowEventHandler DataCarrierViewWindowRequired;

        /// <summary>occurs when open file dialog requuired</summary>
        event OpenFileDialogEventHandler OpenFileDialogRequired;

        /// <summary>gets a status of services a central processer</summary>
        List<Information> GetServersStatus();

        /// <summary>gets more information for the cash desk</summary>
        List<Information> GetAdditionalInformations();
        
        /// <summary>show whole Information Data Middle Left</summary>
        void ShowWholeInformationDataMiddleLeft();

        /// <summary>show whole Information Data Bottom</summary>
        void ShowWholeInformationDataBottom();

        /// <summary>show whole Information Data Middle Right</summary>
        void ShowWholeInformationDataMiddleRight();

        /// <summary>show whole Information Data Top Right</summary>
        void ShowWholeInformationDataTopRight();

        /// <summary>show whole InformationData Status Image A</summary>
        void ShowWholeInformationDataStatusImageA();

        /// <summary>show whole InformationData Status Image B</summary>
        void ShowWholeInformationDataStatusImageB();

        /// <summary>show whole InformationData Status Image C</summary>
        void ShowWholeInformationDataStatusImageC();

        /// <summary>show whole InformationData Status Image D</summary>
        void ShowWholeInformationDataStatusImageD();

        #region Operation details

        /// <summary>add an operation to the current transaction </summary>
        void AddCurrentOperation();

        /// <summary>edit an operation</summary>
        /// <param name="operationId">an operation id</param>
        void EditOperation(string operationId);

        /// <summary>view an operation</summary>
        /// <param name="operationId">operation id</param>
        void ShowOperationDetails(string operationId);

        /// <summary>view a transaction</summary>
        /// <param name="transactionId">an transaction id</param>
        void ShowTransactionDetails(string transactionId);

        /// <summary>delete an operation</summary>
        /// <param name="operationId">an operation id</param>
        void DeleteOperation(string operationId);

        /// <summary>is called after presentation layer is shown</summary>
        void OnShown();

        /// <summary>performs processes that are necessary to close presentation layer without risk</summary>
        /// <return></return>
        bool FinishProcess();

        /// <summary>performs processes for day change</summary>
        void DoDayChange();
        #endregion // Operation details
    }
}

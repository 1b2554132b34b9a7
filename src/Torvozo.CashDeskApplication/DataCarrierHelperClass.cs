/*
 * Reads a data carrier for the cash desk, either through a reading medium obtained from the data
 * carrier service or from an identifier the user types. ReadDataCarrier switches to a wait cursor
 * and puts the caller's cursor back in its finally block. For the card-based media it resolves a
 * medium, caches it in a static field that later calls share, and passes it to the service read.
 * For an external identifier it keeps showing an entry dialog until the value validates or the
 * user cancels.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.PresentationLayer;
using Torvozo.Application;
using Torvozo.Services;

namespace Torvozo.CashDeskApplication
{
    /// <summary> Defines a helper class for the data carrier functionality. </summary>
    internal static class DataCarrierHelperClass
    {
        /// <summary>
        /// Reading medium last resolved by any call, kept between calls. Assisted reads reuse it
        /// once it is set, so a medium resolved during a Compact or CardHolder read also serves
        /// later Assisted reads.
        /// </summary>
        private static AttributeView _readingMedium = null;

        /// <summary> Reads a data carrier using the specified medium. </summary>
        /// <param name="windowManager"> A window manager. </param>
        /// <param name="medium"> The reading medium.</param>
        /// <param name="cancelledByUser"> True, if the user cancels the operation; otherwise, false. </param>
        /// <returns> The requested data carrier or null, if the operation could not be performed. </returns>
        internal static ReadDataCarrierExView ReadDataCarrier(IWindowManager windowManager, DataCarrierLoadingMediumEnum medium, Context context, out bool cancelledByUser)
        {
            // Cleared first; only a declined medium selection or a cancelled identifier dialog
            // sets it to true.
            cancelledByUser = false;
            if (windowManager == null) { throw new ArgumentNullException("windowManager"); }

            // The caller's cursor is saved here and restored in the finally block, whichever
            // return or exception ends the read.
            Cursor cursor = windowManager.Cursor;
            windowManager.Cursor = Cursors.WaitCursor;
            try
            {
                DataCarrierView dataCarrier = null;
                if (medium == DataCarrierLoadingMediumEnum.Compact || medium == DataCarrierLoadingMediumEnum.Assisted || medium == DataCarrierLoadingMediumEnum.CardHolder)
                {
                    // Compact and the card holder's card always ask the service for the media
                    // again. Assisted asks only while nothing is cached.
                    if (medium == DataCarrierLoadingMediumEnum.Compact || medium == DataCarrierLoadingMediumEnum.CardHolder ||
                        (medium == DataCarrierLoadingMediumEnum.Assisted && _readingMedium == null))
                    {
                        // Asks for the media allowed in the current login, shift, transaction and
                        // product operation. When the result is null or its list is empty, neither
                        // branch below runs, so _readingMedium keeps its earlier value, possibly
                        // null, and that value is what the read receives.
                        ListAttributeTypeView readingMedia = DataCarrierServiceManager.MyInstance.GetReadingMedia(context.Login, context.Shift, context.Transaction, context.ProductOperation);
                        if (readingMedia != null && readingMedia.List != null && readingMedia.List.Length == 1)
                        {
                            // The use does not need to select a medium.
                            _readingMedium = new AttributeView(string.Empty, string.Empty, readingMedia.Id, readingMedia.List[0], 0);
                        }
                        else if (readingMedia != null && readingMedia.List != null && readingMedia.List.Length > 0)
                        {
                            // The user needs to select a medium.
                            using (IListDataControlManager mediumManager = HelperClass.GetListAttributeTypeViewControlManager(readingMedia))
                            {
                                // The list control, the list manager and the window are disposed
                                // in reverse order when the selection ends.
                                using (ControlListData mediumControl = new ControlListData(mediumManager))
                                {
                                    using (SecondaryWindowManager windowManagerMedium = new SecondaryWindowManager())
                                    {
                                        windowManagerMedium.TitleIcon = MediumTypeDisplay.MyInstanceForReading.Icon;
                                        windowManagerMedium.DefinitionImage = MediumTypeDisplay.MyInstanceForReading.Image;
                                        windowManagerMedium.DefinitionText = MediumTypeDisplay.MyInstanceForReading.GlossaryDefinition;
                                        windowManagerMedium.TitleText = MediumTypeDisplay.MyInstanceForReading.PluralText;
                                        windowManagerMedium.Size = PresentationLayerHelper.cSecondaryWindowBigSize;
                                        // The outcome is read from DialogResult and the list
                                        // manager's Value right after this call returns.
                                        PresentationLayerHelper.ShowSecondaryWindow(windowManager, new SecondaryWindowEventArgs(windowManagerMedium, mediumControl));
                                        if (windowManagerMedium.DialogResult == DialogResult.OK)
                                        {
                                            // An OK with no item selected leaves listItem null, so
                                            // the cached medium then carries a null item instead
                                            // of keeping the previous one.
                                            ListItem listItem = (ListItem)mediumManager.Value;
                                            ListItemView mediumView = null;
                                            if (listItem != null)
                                            {
                                                mediumView = new ListItemView(listItem.Id, listItem.Name);
                                            }
                                            _readingMedium = new AttributeView(string.Empty, string.Empty, readingMedia.Id, mediumView, 0);
                                        }
                                        else
                                        {
                                            // Closing the window any other way skips the service
                                            // read below, and the method returns a view that wraps
                                            // a null carrier.
                                            cancelledByUser = true;
                                        }
                                    }
                                }
                            }
                        }
                    }

                    if (!cancelledByUser)
                    {
                        // Returns the service's view directly; the dataCarrier variable is used
                        // only by the identifier branch.
                        return DataCarrierServiceManager.MyInstance.ReadDataCarrier(context.Login, context.Shift, context.Transaction, context.ProductOperation, _readingMedium);
                    }
                }
                else if (medium == DataCarrierLoadingMediumEnum.ExternalId)
                {
                    using (DataCarrierIdWindowManager windowManagerId = new DataCarrierIdWindowManager(context))
                    {
                        bool looping = true;
                        while (looping)
                        {
                            // The wait cursor is dropped while the user types and set again before
                            // the service calls that follow.
                            windowManager.Cursor = Cursors.Default;
                            PresentationLayerHelper.ShowSecondaryWindow(windowManager, new SecondaryWindowEventArgs(windowManagerId, null));
                            windowManager.Cursor = Cursors.WaitCursor;
                            if (windowManagerId.DialogResult == DialogResult.OK)
                            {
                                ValidationView validation = DataCarrierServiceManager.MyInstance.ValidateDataCarrierId(context.Login, context.Shift, context.Transaction, context.ProductOperation, windowManagerId.FirstTextBoxValue);
                                HelperClass.ShowValidationViewMessage(windowManager, validation);
                                // A null validation counts as success. A failed one has already
                                // been shown above, and the loop then shows the same dialog
                                // instance again.
                                if (validation == null || validation.Value)
                                {
                                    looping = false;
                                    string uniqueDataCarrierId = DataCarrierServiceManager.MyInstance.TranslateDataCarrierId(context.Login, context.Shift, context.Transaction, context.ProductOperation, windowManagerId.FirstTextBoxValue);
                                    // If the service gives no translation, the raw text becomes
                                    // the carrier id: typing "A1" with an empty translation gives
                                    // a DataCarrierView of ("A1", "A1").
                                    if (string.IsNullOrEmpty(uniqueDataCarrierId)) { uniqueDataCarrierId = windowManagerId.FirstTextBoxValue; }
                                    dataCarrier = new DataCarrierView(uniqueDataCarrierId, uniqueDataCarrierId);
                                }
                            }
                            else
                            {
                                looping = false;
                                cancelledByUser = true;
                            }
                        }
                    }
                }

                // Reached after the identifier branch, after a cancelled medium selection, and for
                // any other medium value. The last two cases wrap a null carrier.
                return new ReadDataCarrierExView(dataCarrier);
            }
            finally
            {
                windowManager.Cursor = cursor;
            }
        }
    }
}
